''' <summary>
''' The GDta database as one of the databases of the site (one for every company), and its
''' offline mode.
''' </summary>
Partial Public Class GGDta

    Private Shared ReadOnly mConfigurator As New DatabaseConfigurator
    Private Shared mManageOfflineMode As Boolean

    Public Shared Function GetDatabaseConfigurator() As IDatabaseConfigurator
        Return mConfigurator
    End Function

    ''' <summary>
    ''' In offline mode a failed query checks the connection, so IsConnected tells whether the
    ''' database is still there.
    ''' </summary>
    Public Shared Sub SetManageOfflineMode(ByVal Value As Boolean)
        mManageOfflineMode = Value
    End Sub

    Private Class DatabaseConfigurator
        Implements IDatabaseConfigurator

        Public ReadOnly Property Name() As String Implements IDatabaseConfigurator.Name
            Get
                Return "GDta"
            End Get
        End Property

        Public ReadOnly Property DSN() As String Implements IDatabaseConfigurator.DSN
            Get
                If GGDta.MDB IsNot Nothing Then Return GGDta.MDB.DSN
                Dim value As String = ""
                Call New GBasic.GConfig(GB.ConcatDirectoryFile(GB.GPath, "Ini\GDta.ini")).ReadString("Database", "GDta", "GDta", value)
                Return value
            End Get
        End Property

        Public ReadOnly Property BaseType() As GBasic.GDeclaration.EDBDriverType Implements IDatabaseConfigurator.BaseType
            Get
                Return GGDta.BaseType
            End Get
        End Property

        Public ReadOnly Property JobType() As GBasic.GDeclaration.EDBJob Implements IDatabaseConfigurator.JobType
            Get
                Return GBasic.GDeclaration.EDBJob.EDBJobRW
            End Get
        End Property

        Public Function GetDSN(ByVal CompanyCode As String) As GDsn Implements IDatabaseConfigurator.GetDSN
            Return GDsn.GetDSN(DSN)
        End Function

        Public ReadOnly Property DataTransfertScriptName() As String Implements IDatabaseConfigurator.DataTransfertScriptName
            Get
                Return "CGDta.G7"
            End Get
        End Property

        Public ReadOnly Property ScriptName() As String Implements IDatabaseConfigurator.ScriptName
            Get
                Return "CGDta.JPA"
            End Get
        End Property

        Public ReadOnly Property SQLServerDBName(ByVal CompanyCode As String, ByVal SeasonCode As String) As String Implements IDatabaseConfigurator.SQLServerDBName
            Get
                Return "GDta"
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
            If GGDta.MDB Is Nothing Then Return query
            Return GGDta.MDB.MakeQueryUnicode(query)
        End Function

        Public Function IsDataBaseUnicode() As Boolean Implements IDatabaseConfigurator.IsDataBaseUnicode
            Return GGDta.MDB IsNot Nothing AndAlso GGDta.MDB.IsSQLServerUnicode
        End Function

        Public Function ConnectDB() As Boolean Implements IDatabaseConfigurator.ConnectDB
            Return GGDta.Init()
        End Function

        Public Sub DisconnectDB() Implements IDatabaseConfigurator.DisconnectDB
            GGDta.DisconnectDB()
        End Sub

        Public Function LockDatabase() As Boolean Implements IDatabaseConfigurator.LockDatabase
            Return GGDta.MDB.LockDatabase
        End Function

        Public Function UnLockDatabase() As Boolean Implements IDatabaseConfigurator.UnLockDatabase
            Return GGDta.MDB.UnLockDatabase
        End Function

        Public Function LockTable(ByRef table As String) As Boolean Implements IDatabaseConfigurator.LockTable
            Return GGDta.MDB.LockTable(table)
        End Function

        Public Function UnLockTable(ByRef table As String) As Boolean Implements IDatabaseConfigurator.UnLockTable
            Return GGDta.MDB.UnLockTable(table)
        End Function

        Public Function BeginTransaction() As Boolean Implements IDatabaseConfigurator.BeginTransaction
            Return GGDta.BeginTransaction()
        End Function

        Public Function EndTransaction(ByRef result As Boolean) As Boolean Implements IDatabaseConfigurator.EndTransaction
            Return GGDta.EndTransaction(result)
        End Function

        Public Function ExecuteQuery(ByRef query As String) As Boolean Implements IDatabaseConfigurator.ExecuteQuery
            Return GGDta.MDB.ExecuteQuery(query)
        End Function

        Public Function ExecuteQueryWithResult(ByRef query As String, ByRef result As GMDBResultSet, ByRef Nbr As Integer) As Boolean Implements IDatabaseConfigurator.ExecuteQueryWithResult
            Return GGDta.MDB.ExecuteQueryWithResult(query, result, Nbr)
        End Function

        Public Function ExecuteQueryWithResultNoNbr(ByRef query As String, ByRef result As GMDBResultSet) As Boolean Implements IDatabaseConfigurator.ExecuteQueryWithResultNoNbr
            Return GGDta.ExecuteQueryWithResultNoNbr(query, result)
        End Function

        Public Function WriteDriverTypeInConfig(ByRef BaseType As GBasic.GDeclaration.EDBDriverType, ByRef Server As String) As Boolean Implements IDatabaseConfigurator.WriteDriverTypeInConfig
            Dim Config As New GBasic.GConfig(GB.ConcatDirectoryFile(GB.GPath, "Ini\GDta.ini"))
            If BaseType = GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess Then
                Return Config.WriteString("Database", "DriverType", "ACCESS") And Config.WriteString("Database", "Server", "")
            End If
            Return Config.WriteString("Database", "DriverType", "SQL") And Config.WriteString("Database", "Server", Server)
        End Function
    End Class

End Class
