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

    ''' <summary>
    ''' The configs of every company, each with its access control details (GDTAPersist.Config
    ''' through Config.FromConfig).
    ''' </summary>
    Public Shared Function GetAllConfigs(ByVal mdb As GMDB) As List(Of GConfig)
        Dim list As New List(Of GConfig)
        Dim rs As GMDBResultSet = Nothing
        If Not Query(mdb, "SELECT CompanyCode, ACType, PublishWarning FROM Config ORDER BY CompanyCode", rs) Then Return list
        Do While Not rs.EOF
            Dim c As New GConfig(GBString.ConvertFromSQL(Col(rs, "CompanyCode")))
            c.ACType = CType(CInt(Col(rs, "ACType")), GDeclaration.EControlType)
            c.PublishWarning = CType(CInt(Col(rs, "PublishWarning")), GDeclaration.EPublishWarning)
            list.Add(c)
            rs.MoveNext()
        Loop
        For Each c As GConfig In list
            c.Persist = GDTAPersist.Config.Retrieve(c.CompanyCode.Value, mdb)
        Next
        list.RemoveAll(Function(c) c.Persist Is Nothing)
        Return list
    End Function

    ''' <summary>
    ''' The version of the GDta database (table DBVersion); "" when it has none.
    ''' </summary>
    Public Shared Function GetVersion(ByVal mdb As GMDB) As String
        Dim rs As GMDBResultSet = Nothing
        If Not Query(mdb, "SELECT Version FROM DBVersion", rs) OrElse rs.EOF Then Return ""
        Return GBString.ConvertFromSQL(Col(rs, "Version"))
    End Function

    ''' <summary>
    ''' The number of the last contact of the cash desk: contact ids are the cash desk code followed
    ''' by a number of 7 digits (or more), e.g. "A10000042" gives 42; 0 when the desk has none.
    ''' </summary>
    Public Shared Function GetLastContactID(ByVal CompanyCode As GBString, ByVal CashDeskCode As GBString, ByVal mdb As GMDB) As Long
        Dim last As Long = 0
        Dim rs As GMDBResultSet = Nothing
        If Not Query(mdb, "SELECT ContactID FROM Contact WHERE CompanyCode=? AND ContactID LIKE ?", rs, CompanyCode.Value, CashDeskCode.Value & "%") Then Return last
        Do While Not rs.EOF
            Dim number As String = GBString.ConvertFromSQL(Col(rs, "ContactID")).Substring(CashDeskCode.Value.Length)
            Dim n As Long
            If number.Length >= 7 AndAlso Long.TryParse(number, n) AndAlso n > last Then last = n
            rs.MoveNext()
        Loop
        Return last
    End Function

    ''' <summary>
    ''' The serial number that the access control (370) gave to the permission booked as
    ''' PermissionSerialNumber; False when no booked ticket has it.
    ''' </summary>
    Public Shared Function GetACPermissionSerialNumber(ByVal PermissionSerialNumber As GBString, ByVal mdb As GMDB, ByRef ACPermissionSerialNumber As String) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not Query(mdb, "SELECT ACPermissionSerialNumber FROM TicketItem WHERE PermissionSerialNumber=? AND ACPermissionSerialNumber IS NOT NULL AND ACPermissionSerialNumber<>''", rs, PermissionSerialNumber.Value) OrElse rs.EOF Then Return False
        ACPermissionSerialNumber = GBString.ConvertFromSQL(Col(rs, "ACPermissionSerialNumber"))
        Return True
    End Function

    ''' <summary>
    ''' The reverse of GetACPermissionSerialNumber: the booked serial number of the access control's.
    ''' </summary>
    Public Shared Function GetPermissionSerialNumber(ByVal ACPermissionSerialNumber As GBString, ByVal mdb As GMDB, ByRef PermissionSerialNumber As String) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not Query(mdb, "SELECT PermissionSerialNumber FROM TicketItem WHERE ACPermissionSerialNumber=?", rs, ACPermissionSerialNumber.Value) OrElse rs.EOF Then Return False
        PermissionSerialNumber = GBString.ConvertFromSQL(Col(rs, "PermissionSerialNumber"))
        Return True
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
