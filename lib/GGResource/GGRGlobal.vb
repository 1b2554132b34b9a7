''' <summary>
''' Every GGRGlobal instance returns the same GGR.
''' </summary>
Public Class GGRGlobal

    Private Shared GGRI As GGR

    Public ReadOnly Property GGR() As GGR
        Get
            If GGRI Is Nothing Then GGRI = New GGR
            GGR = GGRI
        End Get
    End Property

End Class

''' <summary>
''' The resources database: the resources, their reservations and the invoice that billed each
''' reservation, reached through the DSN that Ini\GResource.ini names under [Database] GResource.
''' </summary>
Public Class GGR

    Private MDB As GBasic.GMDB

    Public Function Init() As Boolean
        If MDB IsNot Nothing Then Return True
        Dim DSN As String = ""
        Dim Config As New GBasic.GConfig
        Config.Init(GBasic.GBGlobal.GB.ConcatDirectoryFile(GBasic.GBGlobal.GB.GPath, "Ini\GResource.ini"))
        Init = Config.ReadString("Database", "GResource", "", DSN)
        If Init Then
            MDB = New GBasic.GMDB
            Init = MDB.Init(DSN)
            If Not Init Then MDB = Nothing
        End If
    End Function

    Public Function BeginTransaction() As Boolean
        Return MDB.BeginTransaction()
    End Function

    Public Function EndTransaction(ByVal Result As Boolean) As Boolean
        Return MDB.EndTransaction(Result)
    End Function

    Public Function ExecuteQuery(ByVal Query As String) As Boolean
        Return MDB.ExecuteQuery(Query)
    End Function

    Public Function ExecuteQueryWithResult(ByVal Query As String, ByRef Result As GBasic.GMDBResultSet, ByRef Nbr As Integer) As Boolean
        Return MDB.ExecuteQueryWithResult(Query, Result, Nbr)
    End Function

End Class
