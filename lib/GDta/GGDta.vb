''' <summary>
''' The GDta database of the partner booking: partners, their contracts, the published catalogues
''' and tickets, the orders. Reached through the DSN that Ini\GDta.ini names under [Database] GDta
''' (the DSN GDta when the file names none); the web service gives its DSN itself.
''' </summary>
Public Class GGDta

    Friend Shared MDB As GMDB
    Private Shared mDSN As String = "GDta"
    Private Shared mIsConnected As Boolean

    Private Shared ReadOnly Property GB() As GGBasic
        Get
            Return (New GBGlobal).GB
        End Get
    End Property

    Public Shared ReadOnly Property BaseType() As GBasic.GDeclaration.EDBDriverType
        Get
            Return GBasic.GDeclaration.EDBDriverType.GDBOSQLServer
        End Get
    End Property

    Public Shared ReadOnly Property IsConnected() As Boolean
        Get
            Return mIsConnected
        End Get
    End Property

    ''' <summary>
    ''' Reads the DSN from Ini\GDta.ini and connects.
    ''' </summary>
    Public Shared Function Init() As Boolean
        Dim Config As New GBasic.GConfig(GB.ConcatDirectoryFile(GB.GPath, "Ini\GDta.ini"))
        Config.ReadString("Database", "GDta", "GDta", mDSN)
        Return ConnectDB()
    End Function

    ''' <summary>
    ''' The web service's start: GBasic without windows, and the DSN of its settings.
    ''' </summary>
    Public Shared Function InitFromWebService(ByVal DSN As String) As Boolean
        If Not GB.InitFromWebService() Then Return False
        mDSN = DSN
        Return ConnectDB()
    End Function

    Public Shared Function ConnectDB() As Boolean
        If MDB IsNot Nothing Then MDB.Dispose()
        MDB = New GMDB
        mIsConnected = MDB.Init(mDSN)
        Return mIsConnected
    End Function

    ''' <summary>
    ''' Opens a connection of its own to the GDta database (one per web service session).
    ''' </summary>
    Public Shared Function ConnectDB(ByRef Connection As GMDB) As Boolean
        If Connection IsNot Nothing Then Connection.Dispose()
        Connection = New GMDB
        Return Connection.Init(mDSN)
    End Function

    Public Shared Sub DisconnectDB()
        If MDB IsNot Nothing Then MDB.Dispose()
        MDB = Nothing
        mIsConnected = False
    End Sub

    Public Shared Function BeginTransaction() As Boolean
        Return MDB.BeginTransaction()
    End Function

    Public Shared Function EndTransaction(ByVal Result As Boolean) As Boolean
        Return MDB.EndTransaction(Result)
    End Function

    Public Shared Function ExecuteQueryWithResultNoNbr(ByVal Query As String, ByRef Result As GMDBResultSet) As Boolean
        If MDB.ExecuteQueryWithResultNoNbr(Query, Result) Then Return True
        If mManageOfflineMode Then mIsConnected = MDB.TestConnection()
        Return False
    End Function

    ''' <summary>
    ''' The partner booking config of a company; False (GB.Error set) when it has none.
    ''' </summary>
    Public Shared Function GetConfig(ByVal CompanyCode As GBString, ByRef Config As GConfig) As Boolean
        Config = New GConfig(CompanyCode.Value)
        Return Config.Find()
    End Function

    ''' <summary>
    ''' The partners of a company, by code.
    ''' </summary>
    Public Shared Function GetPartners(ByVal CompanyCode As GBString, ByVal Connection As GMDB) As List(Of GPartner)
        Dim list As New List(Of GPartner)
        Dim rs As GMDBResultSet = Nothing
        If Not Connection.ExecuteQueryWithResult("SELECT " & GPartner.Columns & " FROM Partner WHERE CompanyCode=? ORDER BY Code", rs, 0, CompanyCode.Value) Then Return list
        Do While Not rs.EOF
            Dim p As New GPartner
            p.Read(rs)
            list.Add(p)
            rs.MoveNext()
        Loop
        Return list
    End Function

    Public Shared Function GetPartners(ByVal CompanyCode As String) As List(Of GPartner)
        Return GetPartners(New GBString(CompanyCode), MDB)
    End Function

#Region "Rows"

    Friend Shared Function Connection(ByVal mdb As GMDB) As GMDB
        If mdb Is Nothing Then Return GGDta.MDB
        Return mdb
    End Function

    ''' <summary>
    ''' Runs the statements of one change; WithTransaction wraps them in a transaction of their own.
    ''' </summary>
    Friend Shared Function Execute(ByVal mdb As GMDB, ByVal WithTransaction As Boolean, ByVal ParamArray Statements As Object()()) As Boolean
        Dim ok As Boolean = True
        If WithTransaction Then ok = mdb.BeginTransaction()
        For Each s As Object() In Statements
            If Not ok Then Exit For
            Dim values(s.Length - 2) As Object
            Array.Copy(s, 1, values, 0, values.Length)
            ok = mdb.ExecuteQuery(CStr(s(0)), values)
        Next
        If WithTransaction Then ok = mdb.EndTransaction(ok) And ok
        Return ok
    End Function

    Friend Shared Function Query(ByVal mdb As GMDB, ByVal Sql As String, ByRef Result As GMDBResultSet, ByVal ParamArray Values() As Object) As Boolean
        Return mdb.ExecuteQueryWithResult(Sql, Result, 0, Values)
    End Function

    ''' <summary>
    ''' A date as a parameter: the null date is NULL.
    ''' </summary>
    Friend Shared Function DateParam(ByVal d As GBDate) As Object
        If d.DateTimeIsNull() Then Return Nothing
        Return d.Value
    End Function

    Friend Shared Function Col(ByVal rs As GMDBResultSet, ByVal Name As String) As Object
        Return rs.rdoColumns(Name).Value
    End Function

#End Region

End Class
