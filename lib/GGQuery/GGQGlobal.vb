''' <summary>
''' The global object of GGQuery: every New GGQGlobal gives the same GGQ.
''' </summary>
Public Class GGQGlobal

    Friend Shared ReadOnly Instance As New GGGQuery

    Public ReadOnly Property GGQ() As GGGQuery
        Get
            Return Instance
        End Get
    End Property

End Class

''' <summary>
''' Keeps the statements handed to it in the table Query of the database behind the DSN that
''' Ini\GGQuery.ini names under [Database] GGQuery (the DSN GGQuery when the file names none).
''' </summary>
Public Class GGGQuery

    Friend MDB As GMDB

    Public Function Init() As Boolean
        Dim Config As New GConfig(GB.ConcatDirectoryFile(GB.GPath, "Ini\GGQuery.ini"))
        Dim DSN As String = ""
        If MDB IsNot Nothing Then Return True
        Config.ReadString("Database", "GGQuery", "GGQuery", DSN, False)
        MDB = New GMDB
        If Not MDB.Init(DSN) Then
            MDB = Nothing
            Return False
        End If
        Return True
    End Function

End Class
