Imports System.Data.Odbc

''' <summary>
''' A database server, reached without a data source to make a database on it. The servers are
''' PostgreSQL, reached with the driver, port and login of the machine's data sources (GDsn).
''' </summary>
Public Class GSQLServer

    Private mConnection As OdbcConnection
    Private mServer As String = ""
    Private mUser As String = ""
    Private mPassword As String = ""

    ''' <summary>
    ''' The servers that the data sources of the machine reach.
    ''' </summary>
    Public Shared Function GetAvailableServerNames() As String()
        Return GDsn.ServerNames()
    End Function

    ''' <summary>
    ''' The file of a database creation script: Script\ScriptName of the programs' folder.
    ''' </summary>
    Public Shared Function GetScriptPath(ByVal ScriptName As String) As String
        Return GBGlobal.Instance.ConcatDirectoryFile(GBGlobal.Instance.G7Path & "\Script", ScriptName)
    End Function

    ''' <summary>
    ''' Opens the server with this login (the data sources' one when User is "").
    ''' </summary>
    Public Function Connect(ByVal Server As String, ByVal User As String, ByVal Password As String) As Boolean
        mServer = Server
        mUser = User
        mPassword = Password
        mConnection = Open("postgres")
        Return mConnection IsNot Nothing
    End Function

    ''' <summary>
    ''' Makes the database DBName, then runs the script ScriptPath in it.
    ''' </summary>
    Public Function CreateDatabase(ByVal DBName As String, ByVal ScriptPath As String) As Boolean
        Dim script As String
        Try
            script = File.ReadAllText(ScriptPath)
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            SetError(ex, "CreateDatabase", ScriptPath)
            Return False
        End Try
        If Not Execute(mConnection, "CREATE DATABASE """ & DBName.Replace("""", """""") & """", DBName) Then Return False
        Using cn As OdbcConnection = Open(DBName)
            Return cn IsNot Nothing AndAlso Execute(cn, script, ScriptPath)
        End Using
    End Function

    Public Sub Disconnect()
        If mConnection IsNot Nothing Then
            mConnection.Dispose()
            mConnection = Nothing
        End If
    End Sub

    Private Function Open(ByVal Database As String) As OdbcConnection
        Dim template As Dictionary(Of String, String) = GDsn.PostgreSQLTemplate()
        If template Is Nothing Then
            GBGlobal.Instance.Error.InitWithString("No PostgreSQL data source to follow", GDeclaration.EErrorLevel.ELError, "GSQLServer", "Connect", mServer)
            Return Nothing
        End If
        Dim cs As New Text.StringBuilder
        For Each k As String In template.Keys
            Dim v As String = template(k)
            Select Case k.ToLowerInvariant()
                Case "driver"
                    v = "{" & v & "}"
                Case "servername"
                    If mServer <> "" Then v = mServer
                Case "database"
                    v = Database
                Case "username"
                    If mUser <> "" Then v = mUser
                Case "password"
                    If mUser <> "" Then v = mPassword
            End Select
            cs.Append(k).Append("=").Append(v).Append(";")
        Next
        Dim cn As New OdbcConnection(cs.ToString())
        Try
            cn.Open()
            Return cn
        Catch ex As OdbcException
            cn.Dispose()
            SetError(ex, "Connect", mServer & " " & Database)
            Return Nothing
        End Try
    End Function

    Private Shared Function Execute(ByVal cn As OdbcConnection, ByVal Sql As String, ByVal Info As String) As Boolean
        Try
            Using cmd As New OdbcCommand(Sql, cn)
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception When TypeOf ex Is OdbcException OrElse TypeOf ex Is InvalidOperationException
            SetError(ex, "CreateDatabase", Info)
            Return False
        End Try
    End Function

    Private Shared Sub SetError(ByVal ex As Exception, ByVal Method As String, ByVal Info As String)
        GBGlobal.Instance.Error.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GSQLServer", Method, Info, ex.Message)
    End Sub

End Class
