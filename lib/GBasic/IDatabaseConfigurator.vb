''' <summary>
''' A component with a database of its own (invoicing, CRM, sale, stock, ...): its data source
''' per company, its creation scripts and its connection, for the tools that set up and show the
''' databases of a site.
''' </summary>
Public Interface IDatabaseConfigurator

    ReadOnly Property Name() As String
    ReadOnly Property BaseType() As GDeclaration.EDBDriverType
    ReadOnly Property DSN() As String
    ReadOnly Property JobType() As GDeclaration.EDBJob
    Function GetDSN(ByVal CompanyCode As String) As GDsn
    ReadOnly Property DataTransfertScriptName() As String
    ReadOnly Property ScriptName() As String
    ReadOnly Property SQLServerDBName(ByVal CompanyCode As String, ByVal SeasonCode As String) As String
    ReadOnly Property HasPhotoPath() As Boolean
    Property PhotoPath() As String

    Function MakeQueryUnicode(ByVal query As String) As String
    Function IsDataBaseUnicode() As Boolean
    Function ConnectDB() As Boolean
    Sub DisconnectDB()
    Function LockDatabase() As Boolean
    Function UnLockDatabase() As Boolean
    Function LockTable(ByRef table As String) As Boolean
    Function UnLockTable(ByRef table As String) As Boolean
    Function BeginTransaction() As Boolean
    Function EndTransaction(ByRef result As Boolean) As Boolean
    Function ExecuteQuery(ByRef query As String) As Boolean
    Function ExecuteQueryWithResult(ByRef query As String, ByRef result As GMDBResultSet, ByRef Nbr As Integer) As Boolean
    Function ExecuteQueryWithResultNoNbr(ByRef query As String, ByRef result As GMDBResultSet) As Boolean
    Function WriteDriverTypeInConfig(ByRef BaseType As GDeclaration.EDBDriverType, ByRef Server As String) As Boolean

End Interface

''' <summary>
''' A component whose database may be on a server that comes and goes: its connection state and
''' the event raised when it changes.
''' </summary>
Public Interface IServerManager

    ReadOnly Property Name() As String
    ReadOnly Property DSN() As String
    ReadOnly Property BaseType() As GDeclaration.EDBDriverType
    ReadOnly Property JobType() As GDeclaration.EDBJob
    ReadOnly Property IsConnected() As Boolean
    Event ServerStatusChanged()
    Function Reconnect() As Boolean
    Function TestConnection(ByVal UpdateStatus As Boolean) As Boolean
    Function GetDSN(ByVal CompanyCode As String) As GDsn

End Interface
