''' <summary>
''' The state that every component of the suite shares: install paths, language, database login
''' and the last error.
''' </summary>
Public Class GGBasic

    Private mGPath As String = ""
    Private mWithMessageBox As Boolean

    Public Language As String = ""
    Public UserName As String = ""
    Public Password As String = ""
    Public [Error] As New GError

    ''' <summary>
    ''' The install root, from the environment variable G7PATH.
    ''' </summary>
    Public ReadOnly Property GPath() As String
        Get
            Return mGPath
        End Get
    End Property

    ''' <summary>
    ''' Reads the install root and the settings of Ini\GBasic.ini. WithMessageBox shows the errors
    ''' of ErrorInitMessage in a box; UserName and Password, when given, are the database login.
    ''' </summary>
    Public Function Init(Optional ByVal WithMessageBox As Boolean = True, Optional ByVal UserName As String = "", Optional ByVal Password As String = "") As Boolean
        mWithMessageBox = WithMessageBox
        mGPath = Environment.GetEnvironmentVariable("G7PATH")
        If String.IsNullOrEmpty(mGPath) OrElse Not Directory.Exists(mGPath) Then
            [Error].InitWithString("G7PATH is not set to the install folder", GDeclaration.EErrorLevel.Fatal, "GGBasic", "Init", mGPath)
            If mWithMessageBox Then MsgBox([Error].ToString(), MsgBoxStyle.Critical)
            Return False
        End If
        mGPath = mGPath.TrimEnd("\"c, "/"c)
        Dim config As New GConfig(mGPath & "\Ini\GBasic.ini")
        config.ReadString("Database", "Language", "", Language)
        If UserName <> "" Then
            Me.UserName = UserName
            Me.Password = Password
        End If
        Return True
    End Function

End Class
