Friend Class GMCashier
	Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMCashier
	''' <summary>
	''' Table Cashier
	'''  Updates
	'''   Name                                  Type    Bytes   Constraints
	'''   -----                                 -------- ------  ------------
	''' * AmountMonitoring                      Number(18,4)      NOT NULL
	''' * Calendar_Code                         Text     12 Bytes
	''' * Calendar_CompanyCode                  Text     12 Bytes
	''' * Calendar_Type                         Number     1 Byte NOT NULL
	''' * Code                                  Text     12 Bytes NOT NULL
	''' * Comment                               Text 255 bytes
	''' * CompanyCode                           Text     12 Bytes NOT NULL
	''' * EndDate                               DateTime
	''' * ExternalRef                           Text     20 Bytes
	''' * FaxNumber                             Text     30 Bytes
	''' * InsertDate                            DateTime          NOT NULL
	''' * Job                                   Text     30 Bytes
	''' * MailAdvertExport                      Number     1 Byte
	''' * MailAdvertDTA                         Number     1 Byte
	''' * MailAdvertCompta                      Number     1 Byte
	''' * MailAdvertRide                        Number     1 Byte
	''' * MailAdvertInvoice                     Number     1 Byte
	''' * Mail                                  Text     60 Bytes
	''' * Name                                  Text     30 Bytes NOT NULL
	''' * Password                              Text     10 Bytes
	''' * PortableNumber                        Text     30 Bytes
	''' * Profile_Code                          Text     12 Bytes
	''' * Profile_CompanyCode                   Text     12 Bytes
	''' * StartCash                             Text      1 Byte  NOT NULL
	''' * StartDate                             DateTime          NOT NULL
	''' * Surname                               Text     30 Bytes NOT NULL
	''' * TelephonNumber                        Text     30 Bytes
	''' * UpdateDate                            DateTime          NOT NULL
	''' * Valid                                 Text      1 Byte  NOT NULL
	''' 
	''' Key
	''' 	Name                                  Type    Bytes   Constraints
	''' 	-----                                 -------- ------  ------------
	''' * CompanyCode                           Text     12 Bytes NOT NULL
	''' * Code                                  Text     12 Bytes NOT NULL
	''' </summary>
	''' <param name="Cashier">[I/O]</param>
	''' <param name="GCommit">True if validate the changes</param>
	''' <returns>True if the changes have been made else False</returns>
    ''' <remarks></remarks>
    Public Function UpdateCashier(ByVal Cashier As GCashier, ByVal GCommit As Boolean) As Boolean
        Dim MyResult As Boolean
        Dim MyCommand As String

        MyResult = True

        MyCommand = "UPDATE Cashier SET"
        MyCommand = MyCommand & "  AmountMonitoring=" & Cashier.AmountMonitoring.VBtoSQL(GGlobal.MDB.BaseType)
        MyCommand = MyCommand & ", Calendar_Code=" & Cashier.Calendar_Code.VBtoSQL()
        MyCommand = MyCommand & ", Calendar_CompanyCode=" & Cashier.Calendar_CompanyCode.VBtoSQL()
        MyCommand = MyCommand & ", Calendar_Type=" & Cashier.Calendar_Type.VBtoSQL()
        MyCommand = MyCommand & ", Comment=" & Cashier.Comment.VBtoSQL()
        MyCommand = MyCommand & ", EndDate=" & Cashier.EndDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MyCommand = MyCommand & ", ExternalRef=" & Cashier.ExternalRef.VBtoSQL()
        MyCommand = MyCommand & ", FaxNumber=" & Cashier.FaxNumber.VBtoSQL()
        MyCommand = MyCommand & ", InsertDate=" & Cashier.InsertDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MyCommand = MyCommand & ", Job=" & Cashier.Job.VBtoSQL()
        MyCommand = MyCommand & ", Mail=" & Cashier.Mail.VBtoSQL()
        MyCommand = MyCommand & ", MailAdvertCompta=" & Cashier.MailAdvertCompta
        MyCommand = MyCommand & ", MailAdvertDTA=" & Cashier.MailAdvertDTA
        MyCommand = MyCommand & ", MailAdvertExport=" & Cashier.MailAdvertExport
        MyCommand = MyCommand & ", MailAdvertRide=" & Cashier.MailAdvertRide
        MyCommand = MyCommand & ", MailAdvertInvoice=" & Cashier.MailAdvertInvoice
        MyCommand = MyCommand & ", Name=" & Cashier.Name.VBtoSQL()
        MyCommand = MyCommand & ", Password=" & Cashier.Password.VBtoSQL()
        MyCommand = MyCommand & ", PortableNumber=" & Cashier.PortableNumber.VBtoSQL()
        MyCommand = MyCommand & ", Profile_Code=" & Cashier.Profile_Code.VBtoSQL()
        MyCommand = MyCommand & ", Profile_CompanyCode=" & Cashier.Profile_CompanyCode.VBtoSQL()
        MyCommand = MyCommand & ", StartCash=" & Cashier.StartCash.VBtoSQL()
        MyCommand = MyCommand & ", StartDate=" & Cashier.StartDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MyCommand = MyCommand & ", Surname=" & Cashier.Surname.VBtoSQL()
        MyCommand = MyCommand & ", TelephonNumber=" & Cashier.TelephonNumber.VBtoSQL()
        MyCommand = MyCommand & ", UpdateDate=" & Cashier.UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MyCommand = MyCommand & ", Valid=" & Cashier.Valid.VBtoSQL(GGlobal.MDB.BaseType)

        MyCommand = MyCommand & " WHERE CompanyCode" & Cashier.CompanyCode.VBtoSQLEgal()
        MyCommand = MyCommand & " AND Code" & Cashier.Code.VBtoSQLEgal()

        If GCommit = True Then
            MyResult = GGlobal.MDB.BeginTransaction()
        End If

        If MyResult = True Then
            MyResult = GGlobal.MDB.ExecuteQuery(MyCommand)
        End If

        If GCommit = True Then
            Call GGlobal.MDB.EndTransaction(MyResult)
        End If

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMCashier"
            GGlobal.GDI.Error.Method = "UpdateCashier"
            GGlobal.GDI.Error.Info = Cashier.CompanyCode.Value & " " & Cashier.Code.Value
        End If

        UpdateCashier = MyResult

    End Function

	''' <summary>
	''' Authentify a cashier.
	'''  Default Administrator.
	'''  Specific cashier
	''' </summary>
	''' <param name="CompanyCode">Company of the cashier</param>
	''' <param name="Code">Code of the cashier</param>
	''' <param name="Password">Password of the cashier</param>
	''' <param name="Cashier">[O]Cashier</param>
	''' <returns>True if has been found</returns>
    ''' <remarks></remarks>
    Public Function FindCashierAndAdministrator(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Password As GBasic.GBString, ByRef Cashier As GCashier) As Boolean
        If Cashier.IsAdmin() = False Then
            FindCashierAndAdministrator = FindCashier(CompanyCode, Code, True, Cashier)
        Else
            Cashier.CompanyCode.Value = CompanyCode.Value
            Cashier.Code.Value = Code.Value
            Cashier.Password.Value = Password.Value

            FindCashierAndAdministrator = True
        End If
    End Function

	''' <summary>
	''' Load Cashier table
	''' </summary>
	''' <param name="CompanyCode">Company of the cashier</param>
	''' <param name="Code">Code of the cashier</param>
	''' <param name="WithProfile">True if we want the profile too</param>
	''' <param name="Cashier">[O]Cashier value</param>
	''' <returns>True if has been found</returns>
    ''' <remarks></remarks>
    Public Function FindCashier(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal WithProfile As Boolean, ByRef Cashier As GCashier) As Boolean
        Dim MyResult As Boolean
        Dim MyRs As GBasic.GMDBResultSet
        Dim MyCommand As String
        Dim MyNbrResult As Integer

        MyResult = True
        MyRs = Nothing

        MyCommand = "SELECT AmountMonitoring, Calendar_Code, Calendar_CompanyCode, Calendar_Type,"
        MyCommand = MyCommand & " Code, Comment, CompanyCode, EndDate, ExternalRef, FaxNumber, InsertDate, Job,"
        MyCommand = MyCommand & " Mail, Name, Password, PortableNumber, Profile_Code, Profile_CompanyCode,"
        MyCommand = MyCommand & " StartCash, StartDate, Surname, TelephonNumber, UpdateDate, Valid,"
        MyCommand = MyCommand & " MailAdvertExport, MailAdvertDTA, MailAdvertCompta, MailAdvertRide, MailAdvertInvoice"
        MyCommand = MyCommand & " FROM Cashier "
        MyCommand = MyCommand & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        MyCommand = MyCommand & " AND Code" & Code.VBtoSQLEgal()

        MyResult = GGlobal.MDB.ExecuteQueryWithResult(MyCommand, MyRs, MyNbrResult)

        If MyResult = True Then
            If MyNbrResult <> 1 Then
                'Error Not Found
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, CInt(Error_Renamed.EFindCashier), GBasic.GDeclaration.EErrorLevel.Fatal, "GMCashier", "FindCashier", CompanyCode.Value, "", 0, "")
                MyResult = False
            Else
                Call InitCashier(MyRs, Cashier)
            End If
        End If

        If MyRs IsNot Nothing Then
            MyRs.Close()
        End If

        'Read Profile
        If MyResult = True And WithProfile = True Then
            MyResult = GSafe.GSGlobal.GSA.FindProfile(Cashier.Profile_CompanyCode, Cashier.Profile_Code, Cashier.Profile)
        End If

        FindCashier = MyResult

    End Function

	''' <summary>
	''' Find the cashier depends on the external reference
	''' </summary>
	''' <param name="ExternalRef">the external reference</param>
	''' <returns>Return the cashiers</returns>
    ''' <remarks></remarks>
    Public Function FindCashierByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GCashier)
        Dim MyRs As GBasic.GMDBResultSet = Nothing
        Dim MyNbrResult As Integer
        Dim MyCashier As GCashier
        Dim MyCashiers As GBasic.GGenericCollection(Of GCashier) = Nothing

        Dim MyCommand As String = "SELECT AmountMonitoring, Calendar_Code, Calendar_CompanyCode, Calendar_Type,"
        MyCommand = MyCommand & " Code, Comment, CompanyCode, EndDate, ExternalRef, FaxNumber, InsertDate, Job,"
        MyCommand = MyCommand & " Mail, Name, Password, PortableNumber, Profile_Code, Profile_CompanyCode,"
        MyCommand = MyCommand & " StartCash, StartDate, Surname, TelephonNumber, UpdateDate, Valid,"
        MyCommand = MyCommand & " MailAdvertExport, MailAdvertDTA, MailAdvertCompta, MailAdvertRide, MailAdvertInvoice"
        MyCommand = MyCommand & " FROM Cashier "
        MyCommand = MyCommand & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal()

        If GGlobal.MDB.ExecuteQueryWithResult(MyCommand, MyRs, MyNbrResult) Then
            MyCashiers = New GBasic.GGenericCollection(Of GCashier)
            Do Until MyRs.EOF = True
                MyCashier = New GCashier
                Call InitCashier(MyRs, MyCashier)
                Call GSafe.GSGlobal.GSA.FindProfile(MyCashier.Profile_CompanyCode, MyCashier.Profile_Code, MyCashier.Profile)
                MyCashiers.Add(MyCashier)
                MyRs.MoveNext()
            Loop
        End If

        If MyRs IsNot Nothing Then
            MyRs.Close()
        End If

        FindCashierByExternalRef = MyCashiers
    End Function

	''' <summary>
	''' Init Cashier with a result set (query selectallcashier)
	''' </summary>
	''' <param name="MyResult">Result set</param>
	''' <param name="Cashier">Cashier object to be filled</param>
	''' <remarks>Don't Update the profile (or other) field</remarks>
	Private Sub InitCashier(ByVal MyResult As GBasic.GMDBResultSet, ByRef Cashier As GCashier)
        Cashier.AmountMonitoring.SQLToVB(MyResult.rdoColumns("AmountMonitoring").Value, GGlobal.MDB.BaseType)
        Cashier.Calendar_Code.SQLToVB(MyResult.rdoColumns("Calendar_Code").Value)
        Cashier.Calendar_CompanyCode.SQLToVB(MyResult.rdoColumns("Calendar_CompanyCode").Value)
        Cashier.Calendar_Type.SQLToVB(MyResult.rdoColumns("Calendar_Type").Value)
        Cashier.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
        Cashier.Comment.SQLToVB(MyResult.rdoColumns("Comment").Value)
        Cashier.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        Cashier.EndDate.SQLToVB(MyResult.rdoColumns("EndDate").Value)
        Cashier.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)
        Cashier.FaxNumber.SQLToVB(MyResult.rdoColumns("FaxNumber").Value)
        Cashier.InsertDate.SQLToVB(MyResult.rdoColumns("InsertDate").Value)
        Cashier.Job.SQLToVB(MyResult.rdoColumns("Job").Value)
        Cashier.Mail.SQLToVB(MyResult.rdoColumns("Mail").Value)

        Cashier.Name.SQLToVB(MyResult.rdoColumns("Name").Value)
        Cashier.Password.SQLToVB(MyResult.rdoColumns("Password").Value)
        Cashier.PortableNumber.SQLToVB(MyResult.rdoColumns("PortableNumber").Value)
        Cashier.Profile_Code.SQLToVB(MyResult.rdoColumns("Profile_Code").Value)
        Cashier.Profile_CompanyCode.SQLToVB(MyResult.rdoColumns("Profile_CompanyCode").Value)
        Cashier.StartCash.SQLToVB(MyResult.rdoColumns("StartCash").Value)
        Cashier.StartDate.SQLToVB(MyResult.rdoColumns("StartDate").Value)
        Cashier.Surname.SQLToVB(MyResult.rdoColumns("Surname").Value)
        Cashier.TelephonNumber.SQLToVB(MyResult.rdoColumns("TelephonNumber").Value)
        Cashier.UpdateDate.SQLToVB(MyResult.rdoColumns("UpdateDate").Value)
        Cashier.Valid.SQLToVB(MyResult.rdoColumns("Valid").Value)
        Cashier.MailAdvertCompta = CInt(MyResult.rdoColumns("MailAdvertCompta").Value)
        Cashier.MailAdvertDTA = CInt(MyResult.rdoColumns("MailAdvertDTA").Value)
        Cashier.MailAdvertExport = CInt(MyResult.rdoColumns("MailAdvertExport").Value)
        Cashier.MailAdvertRide = CInt(MyResult.rdoColumns("MailAdvertRide").Value)
        Cashier.MailAdvertInvoice = CInt(MyResult.rdoColumns("MailAdvertInvoice").Value)
    End Sub

	''' <summary>
	''' Table Cashier
	'''  Deletes
	''' </summary>
	''' <param name="Cashier">[I]</param>
	''' <param name="GCommit">True if validate the changes</param>
	''' <returns>True if the changes have been made else False</returns>
    ''' <remarks></remarks>
    Public Function DeleteCashier(ByVal Cashier As GCashier, ByVal GCommit As Boolean) As Boolean
        Dim MyResult As Boolean
        Dim MyCommand As String

        MyResult = True

        MyCommand = " DELETE FROM Cashier"

        MyCommand = MyCommand & " WHERE CompanyCode" & Cashier.CompanyCode.VBtoSQLEgal()
        MyCommand = MyCommand & " AND Code" & Cashier.Code.VBtoSQLEgal()

        If GCommit = True Then
            MyResult = GGlobal.MDB.BeginTransaction()
        End If

        If MyResult = True Then
            MyResult = GGlobal.MDB.ExecuteQuery(MyCommand)
        End If

        If GCommit = True Then
            Call GGlobal.MDB.EndTransaction(MyResult)
        End If

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMCashier"
            GGlobal.GDI.Error.Method = "DeleteCashier"
            GGlobal.GDI.Error.Info = Cashier.CompanyCode.Value & " " & Cashier.Code.Value
        End If

        DeleteCashier = MyResult

    End Function

	''' <summary>
	''' Table Cashier
	'''  Inserts
	'''   Name                                  Type   Bytes    Constraints
	'''   -----                                 -------- ------  ------------
	'''   AmountMonitoring                      Number(18,4)        NOT NULL
	'''   Calendar_Code                         Text     12 Bytes
	'''   Calendar_CompanyCode                  Text     12 Bytes
	'''   Calendar_Type                         Number     1 Byte   NOT NULL
	'''   Code                                  Text     12 Bytes NOT NULL
	'''   Comment                               Text 255 bytes
	'''   CompanyCode                           Text     12 Bytes NOT NULL
	'''   EndDate                               DateTime
	'''   ExternalRef                           Text     20 Bytes
	'''   FaxNumber                             Text     30 Bytes
	'''   InsertDate                            DateTime         NOT NULL
	'''   Job                                   Text     30 Bytes
	'''   Mail                                  Text     60 Bytes
	'''   MailAdvertExport                      Number     1 Byte
	'''  MailAdvertDTA                          Number     1 Byte
	'''   MailAdvertCompta                      Number     1 Byte
	'''  MailAdvertRide     		                Number     1 Byte
	'''  MailAdvertInvoice			                  Number     1 Byte
	'''   Name                                  Text     30 Bytes NOT NULL
	'''   Password                              Text     10 Bytes
	'''   PortableNumber                        Text     30 Bytes
	'''   Profile_Code                          Text     12 Bytes
	'''   Profile_CompanyCode                   Text     12 Bytes
	'''   StartCash                             Text      1 Byte  NOT NULL
	'''   StartDate                             DateTime         NOT NULL
	'''   Surname                               Text     30 Bytes NOT NULL
	'''   TelephonNumber                        Text     30 Bytes
	'''   UpdateDate                            DateTime         NOT NULL
	'''   Valid                                 Text      1 Byte  NOT NULL
	''' </summary>
	''' <param name="Cashier">[I/O]</param>
	''' <param name="GCommit">True if validate the changes</param>
	''' <returns>True if the changes have been made else False</returns>
    ''' <remarks></remarks>
    Public Function AddNewCashier(ByVal Cashier As GCashier, ByVal GCommit As Boolean) As Boolean
        Dim MyResult As Boolean
        Dim MyCommand As String

        MyResult = True

        MyCommand = " INSERT INTO Cashier (CompanyCode, Code, Calendar_CompanyCode, Calendar_Type, Calendar_Code,"
        MyCommand = MyCommand & " StartCash, AmountMonitoring, ExternalRef,  Password, Name, Surname, Job, TelephonNumber, FaxNumber,"
        MyCommand = MyCommand & " PortableNumber, Mail, Comment, Valid, StartDate, EndDate, InsertDate, UpdateDate, Profile_CompanyCode,"
        MyCommand = MyCommand & " Profile_Code, MailAdvertExport, MailAdvertDTA, MailAdvertCompta, MailAdvertRide, MailAdvertInvoice)"
        MyCommand = MyCommand & " VALUES (" & Cashier.CompanyCode.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.Code.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.Calendar_CompanyCode.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.Calendar_Type.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.Calendar_Code.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.StartCash.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.AmountMonitoring.VBtoSQL(GGlobal.MDB.BaseType)
        MyCommand = MyCommand & ", " & Cashier.ExternalRef.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.Password.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.Name.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.Surname.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.Job.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.TelephonNumber.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.FaxNumber.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.PortableNumber.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.Mail.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.Comment.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.Valid.VBtoSQL(GGlobal.MDB.BaseType)
        MyCommand = MyCommand & ", " & Cashier.StartDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MyCommand = MyCommand & ", " & Cashier.EndDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MyCommand = MyCommand & ", " & Cashier.InsertDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MyCommand = MyCommand & ", " & Cashier.UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        MyCommand = MyCommand & ", " & Cashier.Profile_CompanyCode.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.Profile_Code.VBtoSQL()
        MyCommand = MyCommand & ", " & Cashier.MailAdvertExport
        MyCommand = MyCommand & ", " & Cashier.MailAdvertDTA
        MyCommand = MyCommand & ", " & Cashier.MailAdvertCompta
        MyCommand = MyCommand & ", " & Cashier.MailAdvertRide
        MyCommand = MyCommand & "," & Cashier.MailAdvertInvoice
        MyCommand = MyCommand & ")"

        If GCommit = True Then
            MyResult = GGlobal.MDB.BeginTransaction()
        End If

        If MyResult = True Then
            MyResult = GGlobal.MDB.ExecuteQuery(MyCommand)
        End If

        If GCommit = True Then
            Call GGlobal.MDB.EndTransaction(MyResult)
        End If

        If MyResult = False Then
            GGlobal.GDI.Error.Class = "GMCashier"
            GGlobal.GDI.Error.Method = "AddNewCashier"
            GGlobal.GDI.Error.Info = Cashier.CompanyCode.Value & " " & Cashier.Code.Value
        End If

        AddNewCashier = MyResult

    End Function

	''' <summary>
	''' Find the period type object.
	'''  Uses the planning calendar.
	'''  Find the calendar of the cashier.
	''' </summary>
	''' <param name="Cashier">A cashier</param>
	''' <param name="DateValidity">The date of refrence</param>
	''' <returns>The period type or Nothing</returns>
    ''' <remarks></remarks>
    Public Function FindPeriodType(ByVal Cashier As GCashier, ByVal DateValidity As GBasic.GBDate, ByRef PeriodType As GPeriodType) As Boolean
        Dim Calendar As New GCalendar
        Dim MyResult As Boolean

        'Read Calendar
        MyResult = GGlobal.MPlanning.FindCalendar(Cashier.Calendar_CompanyCode, Cashier.Calendar_Code, CType(Cashier.Calendar_Type.Value, GDeclaration.ECalendarType), Calendar)
        If MyResult = True Then
            MyResult = Calendar.FindPeriodType(DateValidity, PeriodType)
        End If

        FindPeriodType = MyResult
    End Function

	''' <summary>
	''' Find all the cashiers, for a given company.
	'''  Use fewer informations than findcashier.
	''' </summary>
	''' <param name="CompanyCode">Company of the cashier</param>
	''' <param name="Cashiers">[I/O]Collection of cashiers</param>
	''' <returns>True if success else False</returns>
    ''' <remarks></remarks>
    Public Function FindAllCashier(ByVal CompanyCode As GBasic.GBString, ByRef Cashiers As List(Of GCashier)) As Boolean
        Dim MyResult As Boolean
        Dim MyRs As GBasic.GMDBResultSet = Nothing
        Dim MyCashier As GCashier = New GCashier
        Dim Command As String

        Try
            Command = "SELECT AmountMonitoring, Calendar_Code, Calendar_CompanyCode, Calendar_Type,"
            Command = Command & " Code, Comment, CompanyCode, EndDate, ExternalRef, FaxNumber, InsertDate, Job,"
            Command = Command & " Mail, Name, Password, PortableNumber, Profile_Code, Profile_CompanyCode,"
            Command = Command & " StartCash, StartDate, Surname, TelephonNumber, UpdateDate, Valid,"
            Command = Command & " MailAdvertExport, MailAdvertDTA, MailAdvertCompta, MailAdvertRide, MailAdvertInvoice"
            Command = Command & " FROM Cashier "
            Command = Command & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
            Command = Command & " ORDER BY Code, CompanyCode"

            MyResult = GGlobal.MDB.ExecuteQueryWithResultNoNbr(Command, MyRs)

            If MyResult = True Then
                Do Until MyRs.EOF = True
                    Call InitCashier(MyRs, MyCashier)
                    Cashiers.Add(MyCashier)

                    MyCashier = Nothing
                    MyCashier = New GCashier

                    MyRs.MoveNext()
                Loop
            End If

            FindAllCashier = MyResult
        Finally
            If MyRs IsNot Nothing Then
                MyRs.Close()
            End If
        End Try
    End Function

	''' <summary>
	''' Validate if the profile can be deleted,
	''' The profile can be deleted only if there is no cashier assigned
	''' </summary>
	'''<param name="profile_CompanyCode">Company of the profile</param>
	'''<param name="profile_Code">Profile code to validate</param>
	''' <returns>True if the profile can be deleted else false</returns>
	'''<remarks></remarks>
    Public Function ValidateDeleteProfile(ByVal profile_CompanyCode As GBasic.GBString, ByVal profile_Code As GBasic.GBString) As Boolean
        Dim MyResult As Boolean
        Dim MyCommand As String
        Dim MyRs As GBasic.GMDBResultSet = Nothing
        Dim MyNbrResult As Integer

        MyCommand = "SELECT COUNT(*) AS Nbr FROM Cashier"
        MyCommand = MyCommand & " WHERE Profile_CompanyCode " & profile_CompanyCode.VBtoSQLEgal()
        MyCommand = MyCommand & " AND Profile_Code" & profile_Code.VBtoSQLEgal()

        MyResult = GGlobal.MDB.ExecuteQueryWithResult(MyCommand, MyRs, MyNbrResult)

        If MyResult AndAlso MyNbrResult = 1 AndAlso CInt(MyRs.rdoColumns("Nbr").Value) <> 0 Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, CInt(Error_Renamed.EError_DeleteUsedProfile), GBasic.GDeclaration.EErrorLevel.Fatal, "GMCashier", "ValidateDeleteProfile", profile_CompanyCode.Value & " " & profile_Code.Value, "", 0, "")
            MyResult = False
        End If

        If MyRs IsNot Nothing Then
            MyRs.Close()
        End If

        ValidateDeleteProfile = MyResult
    End Function

    ''' <summary>
    ''' Return the cashiers who have to reccover an advert email alert
    ''' </summary>
    ''' <param name="CompanyCode">Company to which the cashiers are related</param>
    ''' <param name="moduleType">The module type : EXPORT, DTA, COMPTA, RIDE, INVOICE</param>
    ''' <param name="AlertType">The alert type even 1 or odd 2</param>
    ''' <returns>The required cashiers</returns>
    ''' <remarks></remarks>
    Public Function GetCashiersPerMailAlert(ByVal CompanyCode As GBasic.GBString, ByVal moduleType As String, ByVal AlertType As GCashier.EMailAdvertType) As List(Of GCashier)
        Dim MyCashiers As New List(Of GCashier)
        Dim MyCashier As GCashier
        Dim MyRs As GBasic.GMDBResultSet = Nothing
        Dim MyCommand As String

        MyCommand = "SELECT AmountMonitoring, Calendar_Code, Calendar_CompanyCode, Calendar_Type,"
        MyCommand &= " Code, Comment, CompanyCode, EndDate, ExternalRef, FaxNumber, InsertDate, Job,"
        MyCommand &= " Mail, Name, Password, PortableNumber, Profile_Code, Profile_CompanyCode,"
        MyCommand &= " StartCash, StartDate, Surname, TelephonNumber, UpdateDate, Valid,"
        MyCommand &= " MailAdvertExport, MailAdvertDTA, MailAdvertCompta, MailAdvertRide, MailAdvertInvoice"
        MyCommand &= " FROM Cashier "
        MyCommand &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        MyCommand &= " AND Mail IS NOT NULL"
        MyCommand &= " AND Mail <> ''"

        Select Case moduleType
            Case "EXPORT"
                MyCommand &= " AND (MailAdvertExport=" & AlertType
                MyCommand &= " OR MailAdvertExport=" & 3 & ")"
            Case "DTA"
                MyCommand &= " AND (MailAdvertDTA=" & AlertType
                MyCommand &= " OR MailAdvertDTA=" & 3 & ")"
            Case "COMPTA"
                MyCommand &= " AND (MailAdvertCompta=" & AlertType
                MyCommand &= " OR MailAdvertCompta=" & 3 & ")"
            Case "RIDE"
                MyCommand &= " AND (MailAdvertRide=" & AlertType
                MyCommand &= " OR MailAdvertRide=" & 3 & ")"
            Case "INVOICE"
                MyCommand &= " AND (MailAdvertInvoice=" & AlertType
                MyCommand &= " OR MailAdvertInvoice=" & 3 & ")"
        End Select

        MyCommand &= " ORDER BY Code"

        If GGlobal.MDB.ExecuteQueryWithResultNoNbr(MyCommand, MyRs) Then
            Do Until MyRs.EOF = True
                MyCashier = New GCashier
                Call InitCashier(MyRs, MyCashier)
                MyCashiers.Add(MyCashier)
                MyRs.MoveNext()
            Loop

            If MyRs IsNot Nothing Then
                MyRs.Close()
            End If
        End If

        Return MyCashiers
    End Function

    Private Enum Error_Renamed
        EFindCashier = 0
        EError_DeleteUsedProfile = 1
    End Enum

End Class
