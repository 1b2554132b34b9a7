''' <summary>
''' An ODBC data source name, as unixODBC keeps them: the machine's in odbc.ini of ODBCSYSINI
''' (/etc), the user's in ODBCINI (~/.odbc.ini), where Save writes. Every database is PostgreSQL,
''' which GBasic reports as SQL Server; a data source made for an Access file (InitAccess) reaches
''' the PostgreSQL database named after the file (DB\GData.MDB: GData), with the server and login
''' of the machine's PostgreSQL data sources.
''' </summary>
Public Class GDsn

    Public Name As String = ""
    Public Type As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer
    Public SQLServer As String = ""
    Public Database As String = ""
    ' The Access file of InitAccess.
    Public Path As String = ""

    Private Shared Function SystemIni() As String
        Dim dir As String = Environment.GetEnvironmentVariable("ODBCSYSINI")
        If String.IsNullOrEmpty(dir) Then dir = "/etc"
        Return IO.Path.Combine(dir, "odbc.ini")
    End Function

    Private Shared Function UserIni() As String
        Dim f As String = Environment.GetEnvironmentVariable("ODBCINI")
        If String.IsNullOrEmpty(f) Then f = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ".odbc.ini")
        Return f
    End Function

    ''' <summary>
    ''' Reads the data source DSN (the user's before the machine's). False when there is none, or
    ''' when Type is given and the data source is of another type.
    ''' </summary>
    Public Function Find(ByVal DSN As String, Optional ByVal Type As GDeclaration.EDBDriverType = 0) As Boolean
        For Each ini As String In New String() {UserIni(), SystemIni()}
            Dim config As New GConfig(ini)
            Dim driver As String = ""
            If config.ReadString(DSN, "Driver", "", driver) Then
                Name = DSN
                Dim file As String = ""
                If config.ReadString(DSN, "DBQ", "", file) OrElse driver.IndexOf("Access", StringComparison.OrdinalIgnoreCase) >= 0 Then
                    Me.Type = GDeclaration.EDBDriverType.EDBDriverTypeAccess
                    Path = file
                Else
                    Me.Type = GDeclaration.EDBDriverType.GDBOSQLServer
                End If
                config.ReadString(DSN, "Servername", "", SQLServer)
                config.ReadString(DSN, "Database", "", Database)
                Return Type = 0 OrElse Type = Me.Type
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The data source DSN, or Nothing.
    ''' </summary>
    Public Shared Function GetDSN(ByVal DSN As String) As GDsn
        Dim d As New GDsn
        If d.Find(DSN) Then Return d
        Return Nothing
    End Function

    Public Sub InitAccess(ByVal DSN As String, ByVal FileName As String)
        Name = DSN
        Type = GDeclaration.EDBDriverType.EDBDriverTypeAccess
        Path = FileName
        SQLServer = ""
        Database = IO.Path.GetFileNameWithoutExtension(FileName.Replace("\"c, "/"c))
    End Sub

    Public Sub InitSQLServer(ByVal DSN As String, ByVal Server As String, ByVal DBName As String)
        Name = DSN
        Type = GDeclaration.EDBDriverType.GDBOSQLServer
        SQLServer = Server
        Database = DBName
        Path = ""
    End Sub

    Public Shared Function MakeDsnAccess(ByVal DSN As String, ByVal FileName As String) As GDsn
        Dim d As New GDsn
        d.InitAccess(DSN, FileName)
        Return d
    End Function

    Public Shared Function MakeDsnSQLServer(ByVal DSN As String, ByVal Server As String, ByVal DBName As String) As GDsn
        Dim d As New GDsn
        d.InitSQLServer(DSN, Server, DBName)
        Return d
    End Function

    ''' <summary>
    ''' Writes the data source into the user's odbc.ini, made like the machine's PostgreSQL data
    ''' sources (driver, port, login) on the database Database; False (and GB.Error) when the
    ''' machine has none to follow or the file can't be written. WithMessage shows the error.
    ''' </summary>
    Public Function Save(Optional ByVal WithMessage As Boolean = True) As Boolean
        Dim values As Dictionary(Of String, String) = PostgreSQLTemplate()
        If values IsNot Nothing Then
            Dim user As New GConfig(UserIni())
            user.DeleteSection(Name)
            Dim ok As Boolean = True
            For Each k As String In values.Keys
                Dim v As String = values(k)
                If String.Equals(k, "Database", StringComparison.OrdinalIgnoreCase) Then v = Database
                If String.Equals(k, "Servername", StringComparison.OrdinalIgnoreCase) AndAlso Type = GDeclaration.EDBDriverType.GDBOSQLServer AndAlso SQLServer <> "" Then v = SQLServer
                ok = ok AndAlso user.WriteString(Name, k, v)
            Next
            If ok Then Return True
        End If
        GBGlobal.Instance.Error.InitWithString("Cannot write the data source", GDeclaration.EErrorLevel.ELError, "GDsn", "Save", Name)
        If WithMessage Then MsgBox(GBGlobal.Instance.Error.ToString(), MsgBoxStyle.Critical)
        Return False
    End Function

    ''' <summary>
    ''' The keys of the first PostgreSQL data source of the machine; Nothing when it has none.
    ''' </summary>
    Friend Shared Function PostgreSQLTemplate() As Dictionary(Of String, String)
        For Each s As String In SectionNames(SystemIni())
            Dim values As Dictionary(Of String, String) = New GConfig().ReadSection(SystemIni(), s)
            If values.ContainsKey("Driver") AndAlso values("Driver").IndexOf("PostgreSQL", StringComparison.OrdinalIgnoreCase) >= 0 Then Return values
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The servers that the data sources of the machine and of the user reach.
    ''' </summary>
    Friend Shared Function ServerNames() As String()
        Dim names As New List(Of String)
        For Each ini As String In New String() {SystemIni(), UserIni()}
            For Each s As String In SectionNames(ini)
                Dim values As Dictionary(Of String, String) = New GConfig().ReadSection(ini, s)
                If values.ContainsKey("Servername") AndAlso Not names.Contains(values("Servername")) Then names.Add(values("Servername"))
            Next
        Next
        Return names.ToArray()
    End Function

    Private Shared Function SectionNames(ByVal FileName As String) As List(Of String)
        Dim sections As New List(Of String)
        If Not File.Exists(FileName) Then Return sections
        For Each line As String In File.ReadAllLines(FileName)
            Dim t As String = line.Trim()
            If t.StartsWith("[") AndAlso t.EndsWith("]") Then sections.Add(t.Substring(1, t.Length - 2))
        Next
        Return sections
    End Function

    ''' <summary>
    ''' Makes the data source (written as Save does).
    ''' </summary>
    Public Function AddNew(Optional ByVal WithMessage As Boolean = True) As Boolean
        Return Save(WithMessage)
    End Function

    ''' <summary>
    ''' Removes the user's data source of this name.
    ''' </summary>
    Public Function Delete() As Boolean
        Return New GConfig(UserIni()).DeleteSection(Name)
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class
