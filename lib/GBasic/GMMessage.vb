Imports System.Data.Odbc

''' <summary>
''' A message catalogue. The catalogues, once Access files (Message\GM*.mdb), are rows of the
''' table Message of the database behind the DSN GMessage: Catalogue is the file's base name,
''' then Domain, Code, Language (as GB.Language names it) and Text. A text that is missing shows
''' its key.
''' </summary>
Public Class GMMessage

    Public Const MessageDSN As String = "GMessage"

    Private mSource As String = ""
    Private mCatalogue As String = ""
    Private mLanguage As String = ""
    Private ReadOnly mTexts As New SortedDictionary(Of Long, String)
    Private mCursor As IEnumerator(Of KeyValuePair(Of Long, String))
    Private mCursorDomain As Integer

    ''' <summary>
    ''' The catalogue file that Init was given.
    ''' </summary>
    Public ReadOnly Property Source() As String
        Get
            Return mSource
        End Get
    End Property

    ''' <summary>
    ''' Loads the texts of the catalogue FileName in the language of GB (again once GB's language
    ''' has changed). False when the message database can't be read.
    ''' </summary>
    Public Function Init(ByVal FileName As String) As Boolean
        mSource = FileName
        mLanguage = GBGlobal.Instance.Language
        mCatalogue = Path.GetFileNameWithoutExtension(FileName.Replace("\"c, "/"c))
        mTexts.Clear()
        Try
            Using cn As New OdbcConnection("DSN=" & MessageDSN)
                cn.Open()
                Using cmd As New OdbcCommand("SELECT Domain, Code, Text FROM Message WHERE Catalogue = ? AND Language = ?", cn)
                    cmd.Parameters.AddWithValue("@Catalogue", mCatalogue)
                    cmd.Parameters.AddWithValue("@Language", mLanguage)
                    Using reader As OdbcDataReader = cmd.ExecuteReader()
                        While reader.Read()
                            mTexts(MakeKey(CInt(reader.GetValue(0)), CInt(reader.GetValue(1)))) = CStr(reader.GetValue(2))
                        End While
                    End Using
                End Using
            End Using
            Return True
        Catch ex As OdbcException
            GBGlobal.Instance.Error.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GMMessage", "Init", FileName, ex.Message, 0, MessageDSN)
            Return False
        End Try
    End Function

    Public Function FindMessage(ByVal Domain As Integer, Optional ByVal Code As Integer = 0) As String
        Dim text As String = Nothing
        If mLanguage <> GBGlobal.Instance.Language AndAlso mSource <> "" Then Init(mSource)
        If mTexts.TryGetValue(MakeKey(Domain, Code), text) Then Return text
        Return mCatalogue & " " & Domain & "." & Code
    End Function

    ''' <summary>
    ''' The first text of Domain (lowest code); False when the domain has none.
    ''' </summary>
    Public Function FindFirstMessage(ByVal Domain As Integer, ByRef Message As GMessage) As Boolean
        If mLanguage <> GBGlobal.Instance.Language AndAlso mSource <> "" Then Init(mSource)
        mCursor = mTexts.GetEnumerator()
        mCursorDomain = Domain
        Return FindNextMessage(Message)
    End Function

    Public Function FindNextMessage(ByRef Message As GMessage) As Boolean
        If mCursor Is Nothing Then Return False
        While mCursor.MoveNext()
            Dim key As Long = mCursor.Current.Key
            If CInt(key >> 32) = mCursorDomain Then
                Message = New GMessage
                Message.Domain = mCursorDomain
                Message.Code = CInt(key And &HFFFFFFFFL)
                Message.Message = mCursor.Current.Value
                Return True
            End If
        End While
        mCursor = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Fills List with the texts of Domain, in the order of their codes.
    ''' </summary>
    Public Sub GetList(ByVal Domain As Integer, ByVal List As GCollectionGMessage)
        Dim message As GMessage = Nothing
        If FindFirstMessage(Domain, message) Then
            Do
                List.Add(message)
            Loop While FindNextMessage(message)
        End If
    End Sub

    ''' <summary>
    ''' The text of Domain and Code in Language (a language as GB.Language names them); its key
    ''' when there is none.
    ''' </summary>
    Public Function FindMessageWithLanguage(ByVal Domain As Integer, ByVal Code As Integer, ByVal Language As String) As String
        Try
            Using cn As New OdbcConnection("DSN=" & MessageDSN)
                cn.Open()
                Using cmd As New OdbcCommand("SELECT Text FROM Message WHERE Catalogue = ? AND Domain = ? AND Code = ? AND Language = ?", cn)
                    cmd.Parameters.AddWithValue("@Catalogue", mCatalogue)
                    cmd.Parameters.AddWithValue("@Domain", Domain)
                    cmd.Parameters.AddWithValue("@Code", Code)
                    cmd.Parameters.AddWithValue("@Language", Language)
                    Dim text As Object = cmd.ExecuteScalar()
                    If text IsNot Nothing AndAlso Not IsDBNull(text) Then Return CStr(text)
                End Using
            End Using
        Catch ex As OdbcException
            GBGlobal.Instance.Error.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GMMessage", "FindMessageWithLanguage", mSource, ex.Message, 0, MessageDSN)
        End Try
        Return mCatalogue & " " & Domain & "." & Code
    End Function

    ''' <summary>
    ''' Shows the error in a box.
    ''' </summary>
    Public Sub Display(ByVal [Error] As GError)
        MsgBox([Error].ToString(), MsgBoxStyle.Exclamation)
    End Sub

    Private Shared Function MakeKey(ByVal Domain As Integer, ByVal Code As Integer) As Long
        Return (CLng(Domain) << 32) Or (CLng(Code) And &HFFFFFFFFL)
    End Function

End Class

''' <summary>
''' The text (in the developers' language) of a message number given as an enumeration value.
''' </summary>
<AttributeUsage(AttributeTargets.Field)>
Public Class GMessageDescriptionAttribute
    Inherits Attribute

    Public ReadOnly Description As String

    Public Sub New(ByVal Description As String)
        Me.Description = Description
    End Sub

End Class
