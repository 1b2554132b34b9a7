''' <summary>
''' GSafe: the rights of the suite, in the database behind the DSN that Ini\GSafe.ini names under
''' [Database] GSafe (the DSN GSafe when the file names none).
''' </summary>
Public Class GGSafe

    Private MDB As GMDB
    Private mDSN As String = ""
    ' The company and result of FindFirstProfile, read on by FindNextProfile.
    Private ProfileResult As GMDBResultSet

    Public ReadOnly Property DSN() As String
        Get
            Return mDSN
        End Get
    End Property

    Private ReadOnly Property GB() As GGBasic
        Get
            Return (New GBGlobal).GB
        End Get
    End Property

    Public Function Init() As Boolean
        Dim Config As New GConfig(GB.ConcatDirectoryFile(GB.GPath, "Ini\GSafe.ini"))
        Config.ReadString("Database", "GSafe", "GSafe", mDSN)
        Return True
    End Function

    Public Function ConnectDB() As Boolean
        MDB = New GMDB
        Return MDB.Init(mDSN)
    End Function

    Public Sub DisconnectDB()
        If MDB IsNot Nothing Then
            MDB.Dispose()
            MDB = Nothing
        End If
    End Sub

    Public Function BeginTransaction() As Boolean
        Return MDB.BeginTransaction()
    End Function

    Public Function EndTransaction(ByVal Result As Boolean) As Boolean
        Return MDB.EndTransaction(Result)
    End Function

    Public Function ExecuteQuery(ByVal Query As String, ByVal ParamArray Values() As Object) As Boolean
        Return MDB.ExecuteQuery(Query, Values)
    End Function

    Public Function ExecuteQueryWithResult(ByVal Query As String, ByRef Result As GMDBResultSet, ByRef Nbr As Integer) As Boolean
        Return MDB.ExecuteQueryWithResult(Query, Result, Nbr)
    End Function

    Public Function ExecuteQueryWithResultNoNbr(ByVal Query As String, ByRef Result As GMDBResultSet) As Boolean
        Return MDB.ExecuteQueryWithResultNoNbr(Query, Result)
    End Function

    ''' <summary>
    ''' Reads the profile and the services it allows. False, with GB.Error set, when no profile
    ''' has this key.
    ''' </summary>
    Public Function FindProfile(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Profile As GProfile) As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim Query As String = "SELECT CompanyCode,Code,Label FROM Profile WHERE CompanyCode" & CompanyCode.VBtoSQLEgal() & " AND Code" & Code.VBtoSQLEgal()
        Dim OK As Boolean = MDB.ExecuteQueryWithResult(Query, rs, Nbr)
        If OK And Nbr <> 1 Then
            GB.Error.InitWithString("Profile not found", GBasic.GDeclaration.EErrorLevel.ELError, "GGSafe", "FindProfile", CompanyCode.Value & " " & Code.Value)
            OK = False
        End If
        If OK Then
            If Profile Is Nothing Then Profile = New GProfile
            InitProfile(rs, Profile)
        End If
        If rs IsNot Nothing Then rs.Close()
        If OK Then OK = LoadServices(Profile)
        Return OK
    End Function

    ''' <summary>
    ''' The profiles of a company, one by one, in code order.
    ''' </summary>
    Public Function FindFirstProfile(ByVal CompanyCode As GBString, ByRef Profile As GProfile) As Boolean
        If ProfileResult IsNot Nothing Then ProfileResult.Close()
        ProfileResult = Nothing
        Dim Query As String = "SELECT CompanyCode,Code,Label FROM Profile WHERE CompanyCode" & CompanyCode.VBtoSQLEgal() & " ORDER BY Code"
        If Not MDB.ExecuteQueryWithResultNoNbr(Query, ProfileResult) Then Return False
        Return ReadProfile(Profile)
    End Function

    Public Function FindNextProfile(ByRef Profile As GProfile) As Boolean
        If ProfileResult Is Nothing Then Return False
        ProfileResult.MoveNext()
        Return ReadProfile(Profile)
    End Function

    Private Function ReadProfile(ByRef Profile As GProfile) As Boolean
        If ProfileResult.EOF Then
            ProfileResult.Close()
            ProfileResult = Nothing
            Return False
        End If
        If Profile Is Nothing Then Profile = New GProfile
        InitProfile(ProfileResult, Profile)
        Return LoadServices(Profile)
    End Function

    Private Sub InitProfile(ByVal rs As GMDBResultSet, ByVal Profile As GProfile)
        Profile.CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
        Profile.Code.SQLToVB(rs.rdoColumns("Code").Value)
        Profile.Label.SQLToVB(rs.rdoColumns("Label").Value)
    End Sub

    Private Function LoadServices(ByVal Profile As GProfile) As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim Query As String = "SELECT S.Code,S.Flag,S.Label FROM ProfileService PS, Service S"
        Query &= " WHERE PS.Profile_CompanyCode" & Profile.CompanyCode.VBtoSQLEgal() & " AND PS.Profile_Code" & Profile.Code.VBtoSQLEgal()
        Query &= " AND S.Code = PS.Service_Code ORDER BY S.Flag"
        Profile.CServices = New Collection
        If Not MDB.ExecuteQueryWithResultNoNbr(Query, rs) Then Return False
        Do While Not rs.EOF
            Dim Service As New GService
            InitService(rs, Service)
            If Not Profile.CServices.Contains(Service.Code.Value) Then Profile.CServices.Add(Service, Service.Code.Value)
            rs.MoveNext()
        Loop
        rs.Close()
        Return True
    End Function

    Public Function FindService(ByVal Code As GBString, ByRef Service As GService) As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim OK As Boolean = MDB.ExecuteQueryWithResult("SELECT Code,Flag,Label FROM Service WHERE Code" & Code.VBtoSQLEgal(), rs, Nbr)
        If OK And Nbr <> 1 Then
            GB.Error.InitWithString("Service not found", GBasic.GDeclaration.EErrorLevel.ELError, "GGSafe", "FindService", Code.Value)
            OK = False
        End If
        If OK Then
            If Service Is Nothing Then Service = New GService
            InitService(rs, Service)
        End If
        If rs IsNot Nothing Then rs.Close()
        Return OK
    End Function

    Private Sub InitService(ByVal rs As GMDBResultSet, ByVal Service As GService)
        Service.Code.SQLToVB(rs.rdoColumns("Code").Value)
        Service.Flag.SQLToVB(rs.rdoColumns("Flag").Value)
        Service.Label.SQLToVB(rs.rdoColumns("Label").Value)
    End Sub

    ''' <summary>
    ''' Removes the profiles of a company and their services.
    ''' </summary>
    Public Function DeleteAll(ByVal CompanyCode As GBString, ByVal GCommit As Boolean) As Boolean
        Dim OK As Boolean = True
        If GCommit Then OK = BeginTransaction()
        If OK Then OK = MDB.ExecuteQuery("DELETE FROM ProfileService WHERE Profile_CompanyCode" & CompanyCode.VBtoSQLEgal())
        If OK Then OK = MDB.ExecuteQuery("DELETE FROM Profile WHERE CompanyCode" & CompanyCode.VBtoSQLEgal())
        If GCommit Then EndTransaction(OK)
        Return OK
    End Function

    ''' <summary>
    ''' Removes the rows that no company owns any more: services of profiles that are gone.
    ''' </summary>
    Public Function DeleteAllCommon(ByVal GCommit As Boolean) As Boolean
        Dim OK As Boolean = True
        If GCommit Then OK = BeginTransaction()
        If OK Then OK = MDB.ExecuteQuery("DELETE FROM ProfileService WHERE NOT EXISTS (SELECT 1 FROM Profile P WHERE P.CompanyCode = ProfileService.Profile_CompanyCode AND P.Code = ProfileService.Profile_Code)")
        If GCommit Then EndTransaction(OK)
        Return OK
    End Function

End Class
