''' <summary>
''' GAccount as one of the databases of a site (GBasic's IDatabaseConfigurator), for the tools
''' that list and set up the databases: the accounting database of a company, GAccount&lt;company&gt;.
''' </summary>
Partial Public Class GGAccount
    Implements IDatabaseConfigurator

    Private ReadOnly Property IDatabaseConfigurator_Name() As String Implements IDatabaseConfigurator.Name
        Get
            Return "GAccount"
        End Get
    End Property

    Private ReadOnly Property IDatabaseConfigurator_DSN() As String Implements IDatabaseConfigurator.DSN
        Get
            Return DSN
        End Get
    End Property

    ''' <summary>
    ''' The data source of the company's accounting database (the name that Ini\GAccount.ini gives
    ''' followed by the company code), or Nothing.
    ''' </summary>
    Private Function IDatabaseConfigurator_GetDSN(ByVal CompanyCode As String) As GDsn Implements IDatabaseConfigurator.GetDSN
        Dim Name As String = ""
        Dim Config As New GConfig(GB.ConcatDirectoryFile(GB.GPath, "Ini\GAccount.ini"))
        Config.ReadString("Database", "GAccount", "GAccount", Name)
        Return GDsn.GetDSN(Name & Trim(CompanyCode))
    End Function

    Private ReadOnly Property IDatabaseConfigurator_SQLServerDBName(ByVal CompanyCode As String, ByVal SeasonCode As String) As String Implements IDatabaseConfigurator.SQLServerDBName
        Get
            Return "GAccount" & CompanyCode
        End Get
    End Property

    Private Function IDatabaseConfigurator_ConnectDB() As Boolean Implements IDatabaseConfigurator.ConnectDB
        If MDB IsNot Nothing Then MDB.Dispose()
        MDB = New GMDB
        Return MDB.Init(DSN)
    End Function

    Private ReadOnly Property IDatabaseConfigurator_BaseType() As GBasic.GDeclaration.EDBDriverType Implements IDatabaseConfigurator.BaseType
        Get
            Return BaseType
        End Get
    End Property

    Private ReadOnly Property IDatabaseConfigurator_JobType() As GBasic.GDeclaration.EDBJob Implements IDatabaseConfigurator.JobType
        Get
            Return GBasic.GDeclaration.EDBJob.EDBJobRW
        End Get
    End Property

    Private ReadOnly Property IDatabaseConfigurator_DataTransfertScriptName() As String Implements IDatabaseConfigurator.DataTransfertScriptName
        Get
            Return "CGAccount.G7"
        End Get
    End Property

    Private ReadOnly Property IDatabaseConfigurator_ScriptName() As String Implements IDatabaseConfigurator.ScriptName
        Get
            Return "CGAccount.JPA"
        End Get
    End Property

    Private ReadOnly Property IDatabaseConfigurator_HasPhotoPath() As Boolean Implements IDatabaseConfigurator.HasPhotoPath
        Get
            Return False
        End Get
    End Property

    Private Property IDatabaseConfigurator_PhotoPath() As String Implements IDatabaseConfigurator.PhotoPath
        Get
            Return ""
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Private Function IDatabaseConfigurator_MakeQueryUnicode(ByVal query As String) As String Implements IDatabaseConfigurator.MakeQueryUnicode
        If MDB Is Nothing Then Return query
        Return MDB.MakeQueryUnicode(query)
    End Function

    Private Function IDatabaseConfigurator_IsDataBaseUnicode() As Boolean Implements IDatabaseConfigurator.IsDataBaseUnicode
        Return MDB IsNot Nothing AndAlso MDB.IsSQLServerUnicode
    End Function

    Private Sub IDatabaseConfigurator_DisconnectDB() Implements IDatabaseConfigurator.DisconnectDB
        If MDB IsNot Nothing Then MDB.Dispose()
        MDB = Nothing
    End Sub

    Private Function IDatabaseConfigurator_LockDatabase() As Boolean Implements IDatabaseConfigurator.LockDatabase
        Return MDB.LockDatabase
    End Function

    Private Function IDatabaseConfigurator_UnLockDatabase() As Boolean Implements IDatabaseConfigurator.UnLockDatabase
        Return MDB.UnLockDatabase
    End Function

    Private Function IDatabaseConfigurator_LockTable(ByRef table As String) As Boolean Implements IDatabaseConfigurator.LockTable
        Return MDB.LockTable(table)
    End Function

    Private Function IDatabaseConfigurator_UnLockTable(ByRef table As String) As Boolean Implements IDatabaseConfigurator.UnLockTable
        Return MDB.UnLockTable(table)
    End Function

    Private Function IDatabaseConfigurator_BeginTransaction() As Boolean Implements IDatabaseConfigurator.BeginTransaction
        Return MDB.BeginTransaction()
    End Function

    Private Function IDatabaseConfigurator_EndTransaction(ByRef result As Boolean) As Boolean Implements IDatabaseConfigurator.EndTransaction
        Return MDB.EndTransaction(result)
    End Function

    Private Function IDatabaseConfigurator_ExecuteQuery(ByRef query As String) As Boolean Implements IDatabaseConfigurator.ExecuteQuery
        Return MDB.ExecuteQuery(query)
    End Function

    Private Function IDatabaseConfigurator_ExecuteQueryWithResult(ByRef query As String, ByRef result As GMDBResultSet, ByRef Nbr As Integer) As Boolean Implements IDatabaseConfigurator.ExecuteQueryWithResult
        Return MDB.ExecuteQueryWithResult(query, result, Nbr)
    End Function

    Private Function IDatabaseConfigurator_ExecuteQueryWithResultNoNbr(ByRef query As String, ByRef result As GMDBResultSet) As Boolean Implements IDatabaseConfigurator.ExecuteQueryWithResultNoNbr
        Return MDB.ExecuteQueryWithResultNoNbr(query, result)
    End Function

    ''' <summary>
    ''' Writes the driver type (ACCESS or SQL) and the server to Ini\GAccount.ini.
    ''' </summary>
    Private Function IDatabaseConfigurator_WriteDriverTypeInConfig(ByRef BaseType As GBasic.GDeclaration.EDBDriverType, ByRef Server As String) As Boolean Implements IDatabaseConfigurator.WriteDriverTypeInConfig
        Dim Config As New GConfig(GB.ConcatDirectoryFile(GB.GPath, "Ini\GAccount.ini"))
        If BaseType = GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess Then
            Return Config.WriteString("Database", "DriverType", "ACCESS") And Config.WriteString("Database", "Server", "")
        End If
        Return Config.WriteString("Database", "DriverType", "SQL") And Config.WriteString("Database", "Server", Server)
    End Function

End Class
