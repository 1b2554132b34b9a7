''' <summary>
''' GAccount: the accounting database of one company. Its DSN is the name that Ini\GAccount.ini
''' gives under [Database] GAccount (GAccount when the file names none) followed by the company
''' code, e.g. GAccount1.
''' </summary>
Public Class GGAccount

    Private MDB As GMDB
    Private mDSN As String = ""

    Private ReadOnly Property GB() As GGBasic
        Get
            Return (New GBGlobal).GB
        End Get
    End Property

    Public ReadOnly Property DSN() As String
        Get
            Return mDSN
        End Get
    End Property

    Public ReadOnly Property BaseType() As GBasic.GDeclaration.EDBDriverType
        Get
            Return GBasic.GDeclaration.EDBDriverType.GDBOSQLServer
        End Get
    End Property

    ''' <summary>
    ''' Connects to the accounting database of the company.
    ''' </summary>
    Public Function Init(ByVal CompanyCode As GBString) As Boolean
        Dim Name As String = ""
        Dim Config As New GConfig(GB.ConcatDirectoryFile(GB.GPath, "Ini\GAccount.ini"))
        Config.ReadString("Database", "GAccount", "GAccount", Name)
        mDSN = Name & Trim(CompanyCode.Value)
        If MDB IsNot Nothing Then MDB.Dispose()
        MDB = New GMDB
        Return MDB.Init(mDSN)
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

    Public Function ExecuteQueryWithResultNoNbr(ByVal Query As String, ByRef Result As GMDBResultSet) As Boolean
        Return MDB.ExecuteQueryWithResultNoNbr(Query, Result)
    End Function

End Class
