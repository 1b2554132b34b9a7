''' <summary>
''' The global object of GGCardSystem: every New GCSGlobal gives the same GGCS.
''' </summary>
Public Class GCSGlobal

    Friend Shared ReadOnly Instance As New GGGCardSystem

    Public ReadOnly Property GGCS() As GGGCardSystem
        Get
            Return Instance
        End Get
    End Property

End Class

''' <summary>
''' The card-system component shared by its callers.
''' </summary>
Public Class GGGCardSystem

    Private MDB As GMDB

    ''' <summary>
    ''' Opens the database of the card systems: the GData database, by the DSN that Ini\GData.ini
    ''' names under [Database] GData.
    ''' </summary>
    Public Function ConnectDB() As Boolean
        Dim Config As New GConfig(GB.ConcatDirectoryFile(GB.GPath, "Ini\GData.ini"))
        Dim DSN As String = ""
        Config.ReadString("Database", "GData", "GData", DSN, False)
        MDB = New GMDB
        Return MDB.Init(DSN)
    End Function

    Public Sub DisconnectDB()
        If MDB Is Nothing Then Return
        MDB.Dispose()
        MDB = Nothing
    End Sub

End Class
