' Holds one cashier record as GBasic value objects and applies the rules for checking and saving
' it. AddNew and Update run the same checks in order (Mandatory, then ValidateCalendar, then
' ValidateProfile), while Delete runs none. Each of the three may open a transaction on MDB, hands
' the object to MCashier, and passes its result to MDB.EndTransaction. Admin and super-admin
' status come from comparing Code and Password with the [Administrator] settings, and Allow uses
' that status to choose among full access, the company's rights or the profile's rights. A failed
' check reports through GDI.Error.Init with an Error_Renamed code and then returns False.
Imports GSafe
Imports GBasic

Public Class GCashier

  ''' <summary>
  ''' Created with the object and only readable from outside; Allow and Disconnect delegate to it.
  ''' Profile_Code and Profile_CompanyCode are separate strings that nothing shown here links to
  ''' this object.
  ''' </summary>
  Private mvarProfile As New GProfile
  ''' <summary>
  ''' Plain Byte with no wrapper, unlike the other fields; the initializer sets it to 1.
  ''' </summary>
  Private mvarStatus As Byte
  Private mvarCalendar_Code As New GBString
  Private mvarCalendar_CompanyCode As New GBString
  Private mvarCalendar_Type As New GBEnum
  Private mvarStartCash As New GBDouble
  Private mvarAmountMonitoring As New GBBoolean
  Private mvarExternalRef As New GBString
  Private mvarEndDate As New GBDate
  Private mvarStartDate As New GBDate
  Private mvarPortableNumber As New GBString
  Private mvarCompanyCode As New GBString
  Private mvarJob As New GBString
  Private mvarSurname As New GBString
  Private mvarPassword As New GBString
  Private mvarUpdateDate As New GBDate
  Private mvarInsertDate As New GBDate
  Private mvarValid As New GBBoolean
  Private mvarComment As New GBString
  Private mvarMail As New GBString
  Private mvarFaxNumber As New GBString
  Private mvarTelephonNumber As New GBString
  Private mvarName As New GBString
  Private mvarCode As New GBString
  Private mvarProfile_Code As New GBString
  Private mvarProfile_CompanyCode As New GBString
  ''' <summary>
  ''' Class_Initialize_Renamed sets four of these five advert fields to None. MailAdvertInvoice
  ''' keeps the enum default of 0, which is also None.
  ''' </summary>
  Private mvarMailAdvertExport As GCashier.EMailAdvertType
  Private mvarMailAdvertDTA As GCashier.EMailAdvertType
  Private mvarMailAdvertCompta As GCashier.EMailAdvertType
  Private mvarMailAdvertRide As GCashier.EMailAdvertType
  Private mvarMailAdvertInvoice As GCashier.EMailAdvertType

  ''' <summary>
  ''' Numerically, All (3) equals OKOnly Or ErrorOnly (1 Or 2).
  ''' </summary>
  Public Enum EMailAdvertType
    None = 0
    OKOnly = 1
    ErrorOnly = 2
    All = 3
  End Enum

  ''' <summary>
  ''' Lists the cashiers of one company, sorted by company and then code. VBtoSQLEgal supplies the
  ''' comparison text that follows the column name in the WHERE clause. GItemList uses Code and
  ''' CompanyCode as the item key and Name as the displayed text.
  ''' </summary>
  Public Shared Function MakeItemList(ByVal CompanyCode As GBString) As GItemList
    Dim ls_SQL As String = "SELECT CompanyCode, Code, Name"
    ls_SQL = ls_SQL & " FROM Cashier"
    ls_SQL = ls_SQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
    ls_SQL = ls_SQL & " ORDER BY CompanyCode,Code"
    MakeItemList = GItemList.MakeListCodeAndCompany(MDB, False, False, ls_SQL, "Code", "CompanyCode", "Name", True, 5)
  End Function

  ''' <summary>
  ''' Builds the same query as MakeItemList. Only the Boolean arguments passed to
  ''' MakeListCodeAndCompany differ: True/False here against False/True there.
  ''' </summary>
  Public Shared Function MakeItemListWithoutCode(ByVal CompanyCode As GBString, ByVal WithSuppliers As Boolean) As GItemList
    Dim ls_SQL As String = "SELECT CompanyCode, Code, Name"
    ls_SQL = ls_SQL & " FROM Cashier"
    ls_SQL = ls_SQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
    ls_SQL = ls_SQL & " ORDER BY CompanyCode, Code"
    MakeItemListWithoutCode = GItemList.MakeListCodeAndCompany(MDB, True, False, ls_SQL, "Code", "CompanyCode", "Name", False, 5)
  End Function

  Public Property MailAdvertInvoice() As EMailAdvertType
    Get
      MailAdvertInvoice = mvarMailAdvertInvoice
    End Get
    Set(ByVal value As EMailAdvertType)
      mvarMailAdvertInvoice = value
    End Set
  End Property

  Public Property MailAdvertExport() As EMailAdvertType
    Get
      MailAdvertExport = mvarMailAdvertExport
    End Get
    Set(ByVal value As EMailAdvertType)
      mvarMailAdvertExport = value
    End Set
  End Property

  Public Property MailAdvertDTA() As EMailAdvertType
    Get
      MailAdvertDTA = mvarMailAdvertDTA
    End Get
    Set(ByVal value As EMailAdvertType)
      mvarMailAdvertDTA = value
    End Set
  End Property

  Public Property MailAdvertCompta() As EMailAdvertType
    Get
      MailAdvertCompta = mvarMailAdvertCompta
    End Get
    Set(ByVal value As EMailAdvertType)
      mvarMailAdvertCompta = value
    End Set
  End Property

  Public Property MailAdvertRide() As EMailAdvertType
    Get
      MailAdvertRide = mvarMailAdvertRide
    End Get
    Set(ByVal value As EMailAdvertType)
      mvarMailAdvertRide = value
    End Set
  End Property
  ' type:GProfile
  '<command>GDI.class.gprofile</command>
  Public ReadOnly Property Profile() As GSafe.GProfile
    Get
      Profile = mvarProfile
    End Get
  End Property

  ' type:string
  '<command>GDI.basics.gbstring</command>
  Public Property ExternalRef() As GBasic.GBString
    Get
      ExternalRef = mvarExternalRef
    End Get
    Set(ByVal value As GBasic.GBString)
      mvarExternalRef = value
    End Set
  End Property

  ' type:integer
  '<command>GDI.basics.gbint</command>
  Public Property Status() As Byte
    Get
      Status = mvarStatus
    End Get
    Set(ByVal value As Byte)
      mvarStatus = value
    End Set
  End Property


  ' type:gbdate
  '<command>GDI.basics.gbdate</command>
  Public Property EndDate() As GBasic.GBDate
    Get
      EndDate = mvarEndDate
    End Get
    Set(ByVal value As GBasic.GBDate)
      mvarEndDate = value
    End Set
  End Property

  ' type:gbdate
  '<command>GDI.basics.gbdate</command>
  Public Property StartDate() As GBasic.GBDate
    Get
      StartDate = mvarStartDate
    End Get
    Set(ByVal value As GBasic.GBDate)
      mvarStartDate = value
    End Set
  End Property

  ' type:gbstring
  '<command>GDI.basics.gbstring</command>
  Public Property PortableNumber() As GBasic.GBString
    Get
      PortableNumber = mvarPortableNumber
    End Get
    Set(ByVal value As GBasic.GBString)
      mvarPortableNumber = value
    End Set
  End Property

  ' type:gbstring
  '<command>GDI.basics.gbstring</command>
  Public Property CompanyCode() As GBasic.GBString
    Get
      CompanyCode = mvarCompanyCode
    End Get
    Set(ByVal value As GBasic.GBString)
      mvarCompanyCode = value
    End Set
  End Property

  ' type:gbstring
  '<command>GDI.basics.gbstring</command>
  Public Property Job() As GBasic.GBString
    Get
      Job = mvarJob
    End Get
    Set(ByVal value As GBasic.GBString)
      mvarJob = value
    End Set
  End Property

  ' type:gbstring
  '<command>GDI.basics.gbstring</command>
  Public Property Surname() As GBasic.GBString
    Get
      Surname = mvarSurname
    End Get
    Set(ByVal value As GBasic.GBString)
      mvarSurname = value
    End Set
  End Property

  ' type:gbstring
  '<command>GDI.basics.gbstring</command>
  Public Property Password() As GBasic.GBString
    Get
      Password = mvarPassword
    End Get
    Set(ByVal value As GBasic.GBString)
      mvarPassword = value
    End Set
  End Property

  ' type:gbdate
  '<command>GDI.basics.gbdate</command>
  Public Property UpdateDate() As GBasic.GBDate
    Get
      UpdateDate = mvarUpdateDate
    End Get
    Set(ByVal value As GBasic.GBDate)
      mvarUpdateDate = value
    End Set
  End Property

  ' type:gbdate
  '<command>GDI.basics.gbdate</command>
  Public Property InsertDate() As GBasic.GBDate
    Get
      InsertDate = mvarInsertDate
    End Get
    Set(ByVal value As GBasic.GBDate)
      mvarInsertDate = value
    End Set
  End Property

  ' type:gbboolean
  '<command>GDI.basics.gbbool</command>
  Public Property Valid() As GBasic.GBBoolean
    Get
      Valid = mvarValid
    End Get
    Set(ByVal value As GBasic.GBBoolean)
      mvarValid = value
    End Set
  End Property

  ' type:gbstring
  '<command>GDI.basics.gbstring</command>
  Public Property Comment() As GBasic.GBString
    Get
      Comment = mvarComment
    End Get
    Set(ByVal value As GBasic.GBString)
      mvarComment = value
    End Set
  End Property

  ' type:gbstring
  '<command>GDI.basics.gbstring</command>
  Public Property Mail() As GBasic.GBString
    Get
      Mail = mvarMail
    End Get
    Set(ByVal value As GBasic.GBString)
      mvarMail = value
    End Set
  End Property

  ' type:gbstring
  '<command>GDI.basics.gbstring</command>
  Public Property FaxNumber() As GBasic.GBString
    Get
      FaxNumber = mvarFaxNumber
    End Get
    Set(ByVal value As GBasic.GBString)
      mvarFaxNumber = value
    End Set
  End Property

  ' type:gbstring
  '<command>GDI.basics.gbstring</command>
  Public Property TelephonNumber() As GBasic.GBString
    Get
      TelephonNumber = mvarTelephonNumber
    End Get
    Set(ByVal value As GBasic.GBString)
      mvarTelephonNumber = value
    End Set
  End Property

  ' type:gbstring
  '<command>GDI.basics.gbstring</command>
  Public Property Name() As GBasic.GBString
    Get
      Name = mvarName
    End Get
    Set(ByVal value As GBasic.GBString)
      mvarName = value
    End Set
  End Property


  ' type:gbstring
  '<command>GDI.basics.gbstring</command>
  Public Property Code() As GBasic.GBString
    Get
      Code = mvarCode
    End Get
    Set(ByVal value As GBasic.GBString)
      mvarCode = value
    End Set
  End Property
  ' type:gbstring
  '<command>GDI.basics.gbstring</command>
  Public Property Calendar_CompanyCode() As GBasic.GBString
    Get
      Calendar_CompanyCode = mvarCalendar_CompanyCode
    End Get
    Set(ByVal value As GBasic.GBString)
      mvarCalendar_CompanyCode = value
    End Set
  End Property
  ' type:gbstring
  '<command>GDI.basics.gbstring</command>
  Public Property Calendar_Code() As GBasic.GBString
    Get
      Calendar_Code = mvarCalendar_Code
    End Get
    Set(ByVal value As GBasic.GBString)
      mvarCalendar_Code = value
    End Set
  End Property
  ' type:gbenum
  '<command>GDI.basics.gbenum</command>
  Public Property Calendar_Type() As GBasic.GBEnum
    Get
      Calendar_Type = mvarCalendar_Type
    End Get
    Set(ByVal value As GBasic.GBEnum)
      mvarCalendar_Type = value
    End Set
  End Property

  ' type:gbdouble
  '<command>GDI.basics.gbdouble</command>
  Public Property StartCash() As GBasic.GBDouble
    Get
      StartCash = mvarStartCash
    End Get
    Set(ByVal value As GBasic.GBDouble)
      mvarStartCash = value
    End Set
  End Property

  ' type:gbboolean
  '<command>GDI.basics.gbboolean</command>
  Public Property AmountMonitoring() As GBasic.GBBoolean
    Get
      AmountMonitoring = mvarAmountMonitoring
    End Get
    Set(ByVal value As GBasic.GBBoolean)
      mvarAmountMonitoring = value
    End Set
  End Property

  ' type:gbstring
  '<command>GDI.basics.gbstring</command>
  Public Property Profile_CompanyCode() As GBasic.GBString
    Get
      Profile_CompanyCode = mvarProfile_CompanyCode
    End Get
    Set(ByVal value As GBasic.GBString)
      mvarProfile_CompanyCode = value
    End Set
  End Property

  ' type:gbstring
  '<command>GDI.basics.gbstring</command>
  Public Property Profile_Code() As GBasic.GBString
    Get
      Profile_Code = mvarProfile_Code
    End Get
    Set(ByVal value As GBasic.GBString)
      mvarProfile_Code = value
    End Set
  End Property

  ' type:gcashier
  '<command>GDI.class.gcashier</command>
  Public Function AddNew(ByRef GCommit As Boolean) As Boolean

    ' Validation comes before any transaction, so invalid data never opens one. With GCommit
    ' False, the call runs inside whatever transaction the caller manages and never ends it.
    AddNew = ValidateAddNew
    If AddNew Then
      If GCommit Then
        AddNew = MDB.BeginTransaction()
      End If
      If AddNew Then
        AddNew = MCashier.AddNewCashier(Me, False)
      End If
      If GCommit Then
        ' The Boolean outcome of AddNewCashier is what MDB.EndTransaction receives, so a failed
        ' insert ends the transaction with False.
        MDB.EndTransaction(AddNew)
      End If
    End If

  End Function

  ' type:gcashier
  '<command>GDI.class.gcashier</command>
  Public Function Delete(ByRef GCommit As Boolean) As Boolean

    ' ValidateDelete always returns True, so Delete can only fail in BeginTransaction or in
    ' MCashier.DeleteCashier.
    Delete = ValidateDelete
    If Delete Then
      If GCommit Then
        Delete = MDB.BeginTransaction()
      End If
      If Delete Then
        Delete = MCashier.DeleteCashier(Me, False)
      End If
      If GCommit Then
        MDB.EndTransaction(Delete)
      End If
    End If

  End Function

  ' type:gcashier
  '<command>GDI.class.gcashier</command>
  Public Function Update(ByRef GCommit As Boolean) As Boolean

    Update = ValidateUpdate
    If Update Then
      If GCommit Then
        Update = MDB.BeginTransaction()
      End If
      If Update Then
        Update = MCashier.UpdateCashier(Me, False)
        ' Here EndTransaction is nested inside the success branch. It is reached only when
        ' BeginTransaction (or the GCommit-False path) succeeded, and it receives the result of
        ' UpdateCashier.
        If GCommit Then
          MDB.EndTransaction(Update)
        End If
      End If
    End If

  End Function

  ' type:gcashier
  '<command>GDI.class.gcashier</command>
  Public Shared Function FindByExternalRef(ByVal ExternalRef As GBString) As GGenericCollection(Of GCashier)
    ' Returns a collection, so several cashiers may come back for one external reference.
    FindByExternalRef = MCashier.FindCashierByExternalRef(ExternalRef)
  End Function

  ' type:boolean
  '<command>GDI.basics.log</command>
  Public Function ValidateActivity() As Boolean
    Dim ld_RefDate As GBasic.GBDate

    ' A cashier with no Calendar_Code counts as active at any time, so the result stays True.
    ValidateActivity = True

    ' The reference moment is the current local time taken at the call.
    ld_RefDate = New GBasic.GBDate(Now)
    If mvarCalendar_Code.Value <> "" Then
      Dim la_Calendar As GPeriodType = New GPeriodType()
      ' MCashier.FindPeriodType decides from this cashier and the reference date. False means no
      ' matching period, and the EValidateActivity error is logged.
      ValidateActivity = MCashier.FindPeriodType(Me, ld_RefDate, la_Calendar)
      If Not ValidateActivity Then
        GDI.Error.Init(MMessage, EGDDomain.EGDDGCashier, GCashier.Error_Renamed.EValidateActivity, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "ValidateActivity", "", "", 0, "")
      End If
    End If

  End Function

  ' True when Value is the setting Key of [Administrator] in Ini\GData.ini under GPath: the
  ' built-in administrator's and super-administrator's codes and passwords (AdminCode,
  ' AdminPassword, SAdmCode, SAdmPassword). A missing or empty setting matches nothing.
  Private Shared Function IsAdminSetting(ByVal Key As String, ByVal Value As String) As Boolean
    ' A new GConfig reads the ini file on every call; nothing is cached between calls.
    Dim Config As New GBasic.GConfig
    Dim Setting As String = ""
    Config.Init(GGlobal.GB.ConcatDirectoryFile(GGlobal.GB.GPath, "Ini\GData.ini"))
    ' AndAlso stops at the first failing part, so a failed read or an empty setting returns False
    ' before Value is compared.
    IsAdminSetting = Config.ReadString("Administrator", Key, "", Setting) AndAlso Setting <> "" AndAlso Value = Setting
  End Function

  ' type:boolean
  '<command>GDI.basics.gbool</command>
  Public Shared Function IsAdminPassword(ByVal password As String) As Boolean
    ' Checks only the password and ignores which code is used. Example: any Code with the
    ' configured AdminPassword gives True.
    IsAdminPassword = IsAdminSetting("AdminPassword", password)
  End Function

  ' type:boolean
  '<command>GDI.basics.gbool</command>
  Public Function IsAdmin() As Boolean

    ' Master login 
    IsAdmin = IsSuperAdmin()

    If Not IsAdmin Then
      ' A regular admin needs both halves to match. Example: Code equal to AdminCode but a
      ' different Password gives False. And evaluates both calls, so the ini file is read twice.
      IsAdmin = (IsAdminSetting("AdminCode", mvarCode.Value) And IsAdminSetting("AdminPassword", mvarPassword.Value))
    End If

    ' Calling IsAdmin changes the object: an admin, including a super admin, with an empty Name
    ' gets the EAdminName message text as Name. After that, Mandatory's name check passes.
    If IsAdmin Then
      If mvarName.Value = "" Then
        mvarName.Value = MMessage.FindMessage(EGDDomain.EGDDGCashier, GCashier.Error_Renamed.EAdminName)
      End If
    End If
  End Function

  ' type:boolean
  '<command>GDI.basics.gbool</command>
  Public Function IsSuperAdmin() As Boolean

    ' Matches against the separate SAdmCode/SAdmPassword pair. Unlike IsAdmin, this never fills in
    ' Name.
    IsSuperAdmin = (IsAdminSetting("SAdmCode", mvarCode.Value) And IsAdminSetting("SAdmPassword", mvarPassword.Value))
  End Function

  ' type:none
  '<command>GDI.class.gcashier</command>
  Public Sub Disconnect()

    ' Only forwards to the profile; the cashier's own fields stay unchanged.
    Profile.Disconnect()

  End Sub

  ' type:boolean
  '<command>GDI.basics.log</command>
  Public Function ValidatePassword(ByRef Password As GBString) As Boolean

    ' Compares the stored Value with the given one by plain string equality. On a mismatch,
    ' EValidatePassword is logged before the False result.
    If mvarPassword.Value = Password.Value Then
      ValidatePassword = True
    Else
      ValidatePassword = False
      GDI.Error.Init(MMessage, EGDDomain.EGDDGCashier, GCashier.Error_Renamed.EValidatePassword, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "ValidatePassword", "", "", 0, "")
    End If
  End Function

  ' type:boolean
  '<command>GDI.basics.log</command>
  Public Function ValidateDate() As Boolean

    ' Decides solely from the Valid flag and reports the EValidateFlag code. StartDate and EndDate
    ' are not read here.
    If Not mvarValid.Value Then
      GDI.Error.Init(MMessage, EGDDomain.EGDDGCashier, GCashier.Error_Renamed.EValidateFlag, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "ValidateDate", "", "", 0, "")
      ValidateDate = False
    Else
      ValidateDate = True
    End If
  End Function

  ' type:boolean
  '<command>GDI.basics.gbool</command>
  Public Function Allow(ByRef ps_serviceCode As String) As Boolean
    Dim la_Company As GCompany
    ' The super admin is checked first and allowed every service without any company or profile
    ' lookup.
    If IsSuperAdmin() Then
      Allow = True
      Exit Function
    End If

    ' An admin gets the rights of the company named by CompanyCode. Example: an admin whose
    ' company GDataProxy cannot find gets True for any service.
    If IsAdmin() Then
      la_Company = GDataProxy.GetCompany(CompanyCode)
      If Not IsNothing(la_Company) Then
        Allow = la_Company.Allow(ps_serviceCode)
      Else
        Allow = True
      End If
    Else
      ' Any other cashier is limited to what its Profile allows.
      Allow = Profile.Allow(ps_serviceCode)
    End If


  End Function
#Region "Accesseurs INTERNES A LA CLASSE"


#End Region     ' Accesseurs INTERNES A LA CLASSE

#Region "Methodes INTERNES A LA CLASSE"

  ''' <summary>
  ''' These numbers are the codes passed with domain EGDDGCashier to GDI.Error.Init and
  ''' MMessage.FindMessage. Renumbering them changes which message is shown.
  ''' </summary>
  Private Enum Error_Renamed
    EMandatoryCode = 0
    EMandatoryCompanyCode = 1
    EValidateActivity = 2
    EValidateCalendar = 3
    EMandatoryName = 4
    EMandatoryProfile = 5
    EValidateProfile = 6
    EValidatePassword = 7
    EValidateFlag = 8
    EValidateDate = 9
    EAdminName = 10
  End Enum

  ''' <summary>
  ''' Checks run in the order Code, CompanyCode, profile pair, Name, and each check runs only if the
  ''' previous ones passed. Only the first missing field is reported. Example: with both Code and
  ''' Name empty, only EMandatoryCode is logged.
  ''' </summary>
  Private Function Mandatory() As Boolean
    Dim lb_Mandatory As Boolean

    lb_Mandatory = True
    If mvarCode.Value = "" Then
      ' Le code est obligatoire
      GDI.Error.Init(MMessage, EGDDomain.EGDDGCashier, GCashier.Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "Mandatory", "", "", 0, "")
      lb_Mandatory = False
    End If

    If lb_Mandatory Then
      If mvarCompanyCode.Value = "" Then
        ' Le code CompanyCode est obligatoire
        GDI.Error.Init(MMessage, EGDDomain.EGDDGCashier, GCashier.Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "Mandatory", "", "", 0, "")
        lb_Mandatory = False
      End If
    End If

    If lb_Mandatory Then
      ' The profile key needs both parts; either one empty fails.
      If mvarProfile_Code.Value = "" Or mvarProfile_CompanyCode.Value = "" Then
        ' Le profile est obligatoire
        GDI.Error.Init(MMessage, EGDDomain.EGDDGCashier, GCashier.Error_Renamed.EMandatoryProfile, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "Mandatory", "", "", 0, "")
        lb_Mandatory = False
      End If
    End If

    If lb_Mandatory Then
      If mvarName.Value = "" Then
        ' Le nom est obligatoire
        GDI.Error.Init(MMessage, EGDDomain.EGDDGCashier, GCashier.Error_Renamed.EMandatoryName, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "Mandatory", "", "", 0, "")
        lb_Mandatory = False
      End If
    End If

    Mandatory = lb_Mandatory
  End Function

  Private Function ValidateCalendar() As Boolean

    ValidateCalendar = True

    ' An empty Calendar_CompanyCode means no calendar is linked, and the check passes. Otherwise
    ' it must equal the cashier's CompanyCode. Example: CompanyCode "A" with Calendar_CompanyCode
    ' "B" gives False.
    If mvarCalendar_CompanyCode.Value <> "" Then
      If mvarCompanyCode.Value <> mvarCalendar_CompanyCode.Value Then
        ' Erreur : le calendrier doit être directement défini 
        GDI.Error.Init(MMessage, EGDDomain.EGDDGCashier, GCashier.Error_Renamed.EValidateCalendar, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "ValidateCalendar", "", "", 0, "")
        ValidateCalendar = False
      End If
    End If

  End Function

  ' type:boolean
  '<command>GDI.basics.gbool</command>
  Private Function ValidateProfile() As Boolean

    ValidateProfile = True

    ' Same rule as ValidateCalendar, applied to the profile's company. AddNew and Update call it
    ' only after Mandatory has required Profile_CompanyCode, so there the company comparison
    ' always runs.
    If mvarProfile_CompanyCode.Value <> "" Then
      If mvarCompanyCode.Value <> mvarProfile_CompanyCode.Value Then
        ' Erreur : le profil doit être directement défini 
        GDI.Error.Init(MMessage, EGDDomain.EGDDGCashier, GCashier.Error_Renamed.EValidateProfile, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "ValidateProfile", "", "", 0, "")
        ValidateProfile = False
      End If
    End If

  End Function

  ' type:boolean
  '<command>GDI.basics.gbool</command>
  Private Function ValidateDelete() As Boolean
    ValidateDelete = True
  End Function

  ' type:boolean
  '<command>GDI.basics.gbool</command>
  Private Function ValidateUpdate() As Boolean

    ' Stops at the first failing step, so at most one error from this chain is logged.
    ValidateUpdate = Mandatory
    If ValidateUpdate Then
      ValidateUpdate = ValidateCalendar
    End If
    If ValidateUpdate Then
      ValidateUpdate = ValidateProfile
    End If
  End Function

  ' type:boolean
  '<command>GDI.basics.gbool</command>
  Private Function ValidateAddNew() As Boolean

    ' Same chain as ValidateUpdate; changing one without the other makes inserts and updates
    ' accept different data.
    ValidateAddNew = Mandatory
    If ValidateAddNew Then
      ValidateAddNew = ValidateCalendar
    End If
    If ValidateAddNew Then
      ValidateAddNew = ValidateProfile
    End If
  End Function

  ''' <summary>
  ''' Gives a new cashier Valid = True and Status = 1, sets InsertDate, StartDate and UpdateDate to
  ''' now, and leaves EndDate null. Such an object passes ValidateDate but fails Mandatory until
  ''' Code, CompanyCode, both profile fields and Name are set.
  ''' </summary>
  Private Sub Class_Initialize_Renamed()

    mvarAmountMonitoring.Value = False
    mvarCalendar_Code.Value = ""
    mvarCalendar_CompanyCode.Value = ""
    mvarCalendar_Type.Value = 0
    mvarCode.Value = ""
    mvarComment.Value = ""
    mvarCompanyCode.Value = ""
    mvarEndDate.SetDateNull()
    mvarExternalRef.Value = ""
    mvarFaxNumber.Value = ""
    mvarInsertDate.Value = Now
    mvarJob.Value = ""
    mvarMail.Value = ""
    mvarName.Value = ""
    mvarPassword.Value = ""
    mvarPortableNumber.Value = ""
    mvarProfile_Code.Value = ""
    mvarProfile_CompanyCode.Value = ""
    mvarStartCash.Value = 0
    mvarStartDate.Value = Now
    mvarStatus = 1
    mvarSurname.Value = ""
    mvarTelephonNumber.Value = ""
    mvarUpdateDate.Value = Now
    mvarValid.Value = True
    mvarMailAdvertCompta = EMailAdvertType.None
    mvarMailAdvertDTA = EMailAdvertType.None
    mvarMailAdvertExport = EMailAdvertType.None
    mvarMailAdvertRide = EMailAdvertType.None
  End Sub


  ' Modules privés liés aux class Events
  Public Sub New()
    MyBase.New()

    ' The field objects already exist from their As New declarations, so this call only assigns
    ' their starting values.
    Class_Initialize_Renamed()

  End Sub

  ''' <summary>Culture of the program's language (GBasic.ini), used for this cashier's session.</summary>
  Public Function GetMyLanguage() As Globalization.CultureInfo
    ' Uses the program-wide GBasic.GB.Language setting and none of this instance's fields, so
    ' every cashier gets the same culture.
    Return GDI.GetCultureInfoFromLanguage(GDI.GetLanguageFromString(GBasic.GB.Language))
  End Function

#End Region     ' Methodes INTERNES A LA CLASSE

End Class
