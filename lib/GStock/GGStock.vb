''' <summary>
''' GStock: the stock database of the site, behind the DSN that Ini\GStock.ini names under
''' [Database] GStock (the DSN GStock when the file names none); one database for every company.
''' </summary>
Public Class GGStock
    Implements IDatabaseConfigurator

    Private Shared ReadOnly Instance As New GGStock
    Private MDB As GMDB
    Private mDSN As String = ""

    ''' <summary>
    ''' The stock database as one of the databases of the site: always the same object.
    ''' </summary>
    Public Shared Function GetDatabaseConfigurator() As IDatabaseConfigurator
        Return Instance
    End Function

    Private ReadOnly Property GB() As GGBasic
        Get
            Return (New GBGlobal).GB
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IDatabaseConfigurator.Name
        Get
            Return "GStock"
        End Get
    End Property

    ''' <summary>
    ''' The DSN read from Ini\GStock.ini.
    ''' </summary>
    Public ReadOnly Property DSN() As String Implements IDatabaseConfigurator.DSN
        Get
            If mDSN = "" Then
                Dim Config As New GConfig(GB.ConcatDirectoryFile(GB.GPath, "Ini\GStock.ini"))
                Config.ReadString("Database", "GStock", "GStock", mDSN)
            End If
            Return mDSN
        End Get
    End Property

    Public ReadOnly Property BaseType() As GBasic.GDeclaration.EDBDriverType Implements IDatabaseConfigurator.BaseType
        Get
            Return GBasic.GDeclaration.EDBDriverType.GDBOSQLServer
        End Get
    End Property

    Public ReadOnly Property JobType() As GBasic.GDeclaration.EDBJob Implements IDatabaseConfigurator.JobType
        Get
            Return GBasic.GDeclaration.EDBJob.EDBJobRW
        End Get
    End Property

    ''' <summary>
    ''' The data source of the stock database, or Nothing when the machine has none. The company
    ''' is not used: every company shares the database.
    ''' </summary>
    Public Function GetDSN(ByVal CompanyCode As String) As GDsn Implements IDatabaseConfigurator.GetDSN
        Return GDsn.GetDSN(DSN)
    End Function

    Public ReadOnly Property DataTransfertScriptName() As String Implements IDatabaseConfigurator.DataTransfertScriptName
        Get
            Return "CGStock.G7"
        End Get
    End Property

    Public ReadOnly Property ScriptName() As String Implements IDatabaseConfigurator.ScriptName
        Get
            Return "CGStock.JPA"
        End Get
    End Property

    Public ReadOnly Property SQLServerDBName(ByVal CompanyCode As String, ByVal SeasonCode As String) As String Implements IDatabaseConfigurator.SQLServerDBName
        Get
            Return "GStock"
        End Get
    End Property

    Public ReadOnly Property HasPhotoPath() As Boolean Implements IDatabaseConfigurator.HasPhotoPath
        Get
            Return False
        End Get
    End Property

    Public Property PhotoPath() As String Implements IDatabaseConfigurator.PhotoPath
        Get
            Return ""
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Function MakeQueryUnicode(ByVal query As String) As String Implements IDatabaseConfigurator.MakeQueryUnicode
        If MDB Is Nothing Then Return query
        Return MDB.MakeQueryUnicode(query)
    End Function

    Public Function IsDataBaseUnicode() As Boolean Implements IDatabaseConfigurator.IsDataBaseUnicode
        Return MDB IsNot Nothing AndAlso MDB.IsSQLServerUnicode
    End Function

    Public Function ConnectDB() As Boolean Implements IDatabaseConfigurator.ConnectDB
        If MDB IsNot Nothing Then MDB.Dispose()
        MDB = New GMDB
        Return MDB.Init(DSN)
    End Function

    Public Sub DisconnectDB() Implements IDatabaseConfigurator.DisconnectDB
        If MDB IsNot Nothing Then MDB.Dispose()
        MDB = Nothing
    End Sub

    Public Function LockDatabase() As Boolean Implements IDatabaseConfigurator.LockDatabase
        Return MDB.LockDatabase
    End Function

    Public Function UnLockDatabase() As Boolean Implements IDatabaseConfigurator.UnLockDatabase
        Return MDB.UnLockDatabase
    End Function

    Public Function LockTable(ByRef table As String) As Boolean Implements IDatabaseConfigurator.LockTable
        Return MDB.LockTable(table)
    End Function

    Public Function UnLockTable(ByRef table As String) As Boolean Implements IDatabaseConfigurator.UnLockTable
        Return MDB.UnLockTable(table)
    End Function

    Public Function BeginTransaction() As Boolean Implements IDatabaseConfigurator.BeginTransaction
        Return MDB.BeginTransaction()
    End Function

    Public Function EndTransaction(ByRef result As Boolean) As Boolean Implements IDatabaseConfigurator.EndTransaction
        Return MDB.EndTransaction(result)
    End Function

    Public Function ExecuteQuery(ByRef query As String) As Boolean Implements IDatabaseConfigurator.ExecuteQuery
        Return MDB.ExecuteQuery(query)
    End Function

    Public Function ExecuteQueryWithResult(ByRef query As String, ByRef result As GMDBResultSet, ByRef Nbr As Integer) As Boolean Implements IDatabaseConfigurator.ExecuteQueryWithResult
        Return MDB.ExecuteQueryWithResult(query, result, Nbr)
    End Function

    Public Function ExecuteQueryWithResultNoNbr(ByRef query As String, ByRef result As GMDBResultSet) As Boolean Implements IDatabaseConfigurator.ExecuteQueryWithResultNoNbr
        Return MDB.ExecuteQueryWithResultNoNbr(query, result)
    End Function

    ''' <summary>
    ''' Writes the driver type (ACCESS or SQL) and the server to Ini\GStock.ini.
    ''' </summary>
    Public Function WriteDriverTypeInConfig(ByRef BaseType As GBasic.GDeclaration.EDBDriverType, ByRef Server As String) As Boolean Implements IDatabaseConfigurator.WriteDriverTypeInConfig
        Dim Config As New GConfig(GB.ConcatDirectoryFile(GB.GPath, "Ini\GStock.ini"))
        If BaseType = GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess Then
            Return Config.WriteString("Database", "DriverType", "ACCESS") And Config.WriteString("Database", "Server", "")
        End If
        Return Config.WriteString("Database", "DriverType", "SQL") And Config.WriteString("Database", "Server", Server)
    End Function

End Class
