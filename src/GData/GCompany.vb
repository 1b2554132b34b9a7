' Holds one company record as wrapped field values behind properties, and hands persistence and
' lookups to MCompany, GDI and MLocalizedLabel. Writes follow one pattern: AddNew, Update and
' Delete first run validators whose False result stops the write, and only then call the store
' with the caller's commit flag. Init builds a new company's default records as a chain in which
' each step runs only while the previous ones succeeded. When the store holds no company yet, it
' also seeds payment types, currencies, taxes, info lists, more-info records and configuration.
' Service permissions live in one shared collection that Allow rebuilds when the company code
' changes.
Imports GSafe
Imports GDevice
Imports GBasic

''' <summary>
''' Company Description
''' </summary>
Partial Public Class GCompany

    Private Const MyDomain As EGDDomain = EGDDomain.EGDDGCompany

    ''' <summary>
    ''' Id domaine des devises
    ''' </summary>
    Private MyDomainCurrencyLabel As EGDDomain = EGDDomain.ECNCTCurrencyLabel

    ''' <summary>
    ''' Id domaine des types de paiement
    ''' </summary>
    Private MyDomainPaymentTypeCode As EGDDomain = EGDDomain.ECNCPaymentTypeCode

    ''' <summary>
    ''' Id domaine des types de paiement
    ''' </summary>
    Private MyDomainPaymentTypeLabel As EGDDomain = EGDDomain.ECNCPaymentTypeLabel

    ''' <summary>
    ''' Id domaine des donnees par defaut
    ''' </summary>
    Private MyDomainDefaultDataLabel As EGDDomain = EGDDomain.ECNDDefaultData

    ''' <summary>
    ''' Id domaine des items de listes d'informations
    ''' </summary>
    Private MyDomainInfoListItemLabel As EGDDomain = EGDDomain.ECNDInfoListItemLabel

    ''' <summary>
    ''' Id domaine des items de listes d'informations
    ''' </summary>
    Private MyDomainInfoListItemCode As EGDDomain = EGDDomain.ECNDInfoListItemCode

    ''' <summary>
    ''' Every text field here is a GBasic.GBString created at declaration, and
    ''' Class_Initialize_Renamed sets most of them to an empty Value, so callers can read .Value at
    ''' once. The property setters replace the whole wrapper object rather than its Value, so a
    ''' reference a caller took earlier no longer tracks the property after a set.
    ''' </summary>
    Private mvarCode As New GBasic.GBString
    Private mvarName As New GBasic.GBString
    Private mvarAddress1 As New GBasic.GBString
    Private mvarAddress2 As New GBasic.GBString
    Private mvarAddress3 As New GBasic.GBString
    Private mvarPostCode As New GBasic.GBString
    Private mvarTown As New GBasic.GBString
    Private mvarCountry As New GBasic.GBString
    Private mvarTelephonNumber As New GBasic.GBString
    Private mvarFaxNumber As New GBasic.GBString
    Private mvarMail As New GBasic.GBString
    Private mvarContactName As New GBasic.GBString
    Private mvarExternRef As New GBasic.GBString
    Private mvarActivityCode As New GBasic.GBString
    Private mvarLegalStatus As New GBasic.GBString
    Private mvarCapital As New GBasic.GBString
    Private mvarComment As New GBasic.GBString
    ''' <summary>
    ''' Left Nothing by the constructor. Logo returns this array itself, so a caller that changes
    ''' its bytes changes this company's logo.
    ''' </summary>
    Private mvarLogo() As Byte
    Private mvarAutorisation As Integer
    ''' <summary>
    ''' Starts at 0. For the first company, Init raises it to 1 when it is still 0 and WithDongle is
    ''' False, and saves that before the central cash desk is added.
    ''' </summary>
    Private mvarCashDeskLimit As Short
    ''' <summary>
    ''' Each calendar reference is a company code, a code and a type. The calendar validators reject
    ''' a non-empty company code that differs from this company's Code, and the constructor sets
    ''' each type to ECATNone.
    ''' </summary>
    Private mvarActCalendar_Code As New GBasic.GBString
    Private mvarActCalendar_CompanyCode As New GBasic.GBString
    Private mvarActCalendar_Type As New GBasic.GBEnum
    Private mvarDayCalendar_Code As New GBasic.GBString
    Private mvarDayCalendar_CompanyCode As New GBasic.GBString
    Private mvarDayCalendar_Type As New GBasic.GBEnum
    Private mvarWeaCalendar_Code As New GBasic.GBString
    Private mvarWeaCalendar_CompanyCode As New GBasic.GBString
    Private mvarWeaCalendar_Type As New GBasic.GBEnum
    Private mvarDuplicateSupport_Code As New GBasic.GBString
    Private mvarDuplicateSupport_CompanyCode As New GBasic.GBString
    Private mvarReceiptSupport_Code As New GBasic.GBString
    Private mvarReceiptSupport_CompanyCode As New GBasic.GBString
    Private mvarCDuplicateSupport_Code As New GBasic.GBString
    Private mvarCDuplicateSupport_CompanyCode As New GBasic.GBString
    ''' <summary>
    ''' ValidatePriceGroup requires this pair to name a group of this company with type EPGDescribed
    ''' and an empty Group_Code. Init points it at the STAND group it creates.
    ''' </summary>
    Private mvarPriceGroup_Code As New GBasic.GBString
    Private mvarPriceGroup_CompanyCode As New GBasic.GBString

    ''' <summary>
    ''' Seen company status
    ''' </summary>
    Private mvarStatus As Byte

    ''' <summary>
    ''' Enabled if TRUE
    ''' </summary>
    Private mvarValid As New GBasic.GBBoolean

    ''' <summary>
    ''' insert dates
    ''' </summary>
    Private mvarInsertDate As New GBasic.GBDate

    ''' <summary>
    ''' update dates
    ''' </summary>
    Private mvarUpdateDate As New GBasic.GBDate
    Private mvarTaxID As New GBasic.GBString
    Private mvarWithDongle As New GBasic.GBBoolean
    Private mvarCDKOrderLimit As Short
    ''' <summary>
    ''' Starts True. When it is False, ValidateUpdate also runs ValidateTax, which can insert the
    ''' exempt tax as a side effect of validating.
    ''' </summary>
    Private mvarUseTax As New GBasic.GBBoolean
    Private mvarB2BOrderBy As EOrderContractCustomer
    Private mvarAutomaticMoreInfoCancel As New GBasic.GBBoolean
    Private mvarSecondCurrency_CompanyCode As New GBasic.GBString
    Private mvarSecondCurrency_Code As New GBasic.GBString

    ''' <summary>
    ''' Filled by InitCompanySuppliers from the company-link store. A Count greater than 1 is read
    ''' as having other suppliers, and AddNew records a link from the company to itself with both
    ''' data flags True.
    ''' </summary>
    Private mvarConfigCompanys As New GCollectionGCompanyCode
    Private mvarExploitCompanys As New GCollectionGCompanyCode

    ''' <summary>
    ''' BookInfo libre
    ''' </summary>
    Private mvarFreeBookSaleDiscount_CompanyCode As New GBasic.GBString
    ''' <summary>
    ''' InitFirstCompany sets this pair, and the FreeBookInfo1, FreeBookInfo2 and TermBookInfo
    ''' pairs, to the company code and the codes of more-info records it has just created. It does
    ''' so only in memory.
    ''' </summary>
    Private mvarFreeBookSaleDiscount_Code As New GBasic.GBString

    ''' <summary>
    ''' BookInfo libre 1
    ''' </summary>
    Private mvarFreeBookInfo1_CompanyCode As New GBasic.GBString
    Private mvarFreeBookInfo1_Code As New GBasic.GBString

    ''' <summary>
    ''' BookInfo libre 2
    ''' </summary>
    Private mvarFreeBookInfo2_CompanyCode As New GBasic.GBString
    Private mvarFreeBookInfo2_Code As New GBasic.GBString

    ''' <summary>
    ''' BookInfo pour les terms
    ''' </summary>
    Private mvarTermBookInfo_CompanyCode As New GBasic.GBString
    Private mvarTermBookInfo_Code As New GBasic.GBString

    Private mvarExternalRef As New GBasic.GBString

    ''' <summary>
    ''' Among the mail fields, Class_Initialize_Renamed sets only MailServerPort, to 0. The other
    ''' mail fields keep the Value of a freshly created wrapper.
    ''' </summary>
    Private mvarMailServerName As New GBasic.GBString
    Private mvarMailServerPort As Integer
    Private mvarMailServerLogin As New GBasic.GBString
    Private mvarMailServerPwd As New GBasic.GBString
    Private mvarMailSSL As New GBasic.GBBoolean
    Private mvarAddReportInfo_CompanyCode As New GBasic.GBString
    Private mvarAddReportInfo_Code As New GBasic.GBString

    ''' <summary>
    ''' Collects, in insertion order, each payment type that InitFirstCompany inserted successfully.
    ''' AddNewDataPresentation hands this list to GDI.UpdatePaymentTypeSortOrder for the payment
    ''' presentation, so the payment types must be added before the data presentations.
    ''' </summary>
    Private _paymentTypesOrder As New List(Of GPaymentType)

    ''' <summary>
    ''' These auto-implemented properties are not touched by Class_Initialize_Renamed, so they start
    ''' as False and Nothing.
    ''' </summary>
    Public Property FtpEnabled As Boolean
    Public Property FtpHost As String
    Public Property FtpUser As String
    Public Property FtpPassword As String

    ''' <summary>
    ''' Like every wrapper property here, the setter swaps the stored object. Assigning a new
    ''' GBString detaches any reference previously obtained through the getter.
    ''' </summary>
    Public Property AddReportInfo_Code() As GBasic.GBString
        Get
            Return mvarAddReportInfo_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarAddReportInfo_Code = Value
        End Set
    End Property

    Public Property AddReportInfo_CompanyCode() As GBasic.GBString
        Get
            Return mvarAddReportInfo_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarAddReportInfo_CompanyCode = Value
        End Set
    End Property

    Public Property MailSSL() As GBasic.GBBoolean
        Get
            Return mvarMailSSL
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarMailSSL = Value
        End Set
    End Property

    Public Property MailServerPwd() As GBasic.GBString
        Get
            Return mvarMailServerPwd
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarMailServerPwd = Value
        End Set
    End Property

    Public Property MailServerLogin() As GBasic.GBString
        Get
            Return mvarMailServerLogin
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarMailServerLogin = Value
        End Set
    End Property

    Public Property MailServerPort() As Integer
        Get
            Return mvarMailServerPort
        End Get
        Set(ByVal Value As Integer)
            mvarMailServerPort = Value
        End Set
    End Property

    Public Property MailServerName() As GBasic.GBString
        Get
            Return mvarMailServerName
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarMailServerName = Value
        End Set
    End Property

    Public Property ExternalRef() As GBasic.GBString
        Get
            Return mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
    End Property

    Public Property B2BOrderBy() As EOrderContractCustomer
        Get
            Return mvarB2BOrderBy
        End Get
        Set(ByVal Value As EOrderContractCustomer)
            mvarB2BOrderBy = Value
        End Set
    End Property

    Public Property SecondCurrency_CompanyCode() As GBasic.GBString
        Get
            Return mvarSecondCurrency_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarSecondCurrency_CompanyCode = Value
        End Set
    End Property

    Public Property SecondCurrency_Code() As GBasic.GBString
        Get
            Return mvarSecondCurrency_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarSecondCurrency_Code = Value
        End Set
    End Property

    Public Property AutomaticMoreInfoCancel() As GBasic.GBBoolean
        Get
            Return mvarAutomaticMoreInfoCancel
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarAutomaticMoreInfoCancel = Value
        End Set
    End Property

    Public Property FreeBookSaleDiscount_CompanyCode() As GBasic.GBString
        Get
            Return mvarFreeBookSaleDiscount_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFreeBookSaleDiscount_CompanyCode = Value
        End Set
    End Property

    Public Property FreeBookSaleDiscount_Code() As GBasic.GBString
        Get
            Return mvarFreeBookSaleDiscount_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFreeBookSaleDiscount_Code = Value
        End Set
    End Property

    Public Property FreeBookInfo1_CompanyCode() As GBasic.GBString
        Get
            Return mvarFreeBookInfo1_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFreeBookInfo1_CompanyCode = Value
        End Set
    End Property

    Public Property FreeBookInfo1_Code() As GBasic.GBString
        Get
            Return mvarFreeBookInfo1_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFreeBookInfo1_Code = Value
        End Set
    End Property

    Public Property FreeBookInfo2_CompanyCode() As GBasic.GBString
        Get
            Return mvarFreeBookInfo2_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFreeBookInfo2_CompanyCode = Value
        End Set
    End Property

    Public Property FreeBookInfo2_Code() As GBasic.GBString
        Get
            Return mvarFreeBookInfo2_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFreeBookInfo2_Code = Value
        End Set
    End Property

    Public Property TermBookInfo_CompanyCode() As GBasic.GBString
        Get
            Return mvarTermBookInfo_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTermBookInfo_CompanyCode = Value
        End Set
    End Property

    Public Property TermBookInfo_Code() As GBasic.GBString
        Get
            Return mvarTermBookInfo_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTermBookInfo_Code = Value
        End Set
    End Property

    Public Property UpdateDate() As GBasic.GBDate
        Get
            Return mvarUpdateDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarUpdateDate = Value
        End Set
    End Property

    Public Property InsertDate() As GBasic.GBDate
        Get
            Return mvarInsertDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarInsertDate = Value
        End Set
    End Property

    Public Property Valid() As GBasic.GBBoolean
        Get
            Return mvarValid
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarValid = Value
        End Set
    End Property

    Public Property Status() As Byte
        Get
            Return mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property

    Public Property WeaCalendar_CompanyCode() As GBasic.GBString
        Get
            Return mvarWeaCalendar_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarWeaCalendar_CompanyCode = Value
        End Set
    End Property

    Public Property WeaCalendar_Code() As GBasic.GBString
        Get
            Return mvarWeaCalendar_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarWeaCalendar_Code = Value
        End Set
    End Property

    Public Property WeaCalendar_Type() As GBasic.GBEnum
        Get
            Return mvarWeaCalendar_Type
        End Get
        Set(ByVal Value As GBasic.GBEnum)
            mvarWeaCalendar_Type = Value
        End Set
    End Property

    Public Property DuplicateSupport_CompanyCode() As GBasic.GBString
        Get
            Return mvarDuplicateSupport_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarDuplicateSupport_CompanyCode = Value
        End Set
    End Property

    Public Property DuplicateSupport_Code() As GBasic.GBString
        Get
            Return mvarDuplicateSupport_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarDuplicateSupport_Code = Value
        End Set
    End Property

    Public Property ReceiptSupport_CompanyCode() As GBasic.GBString
        Get
            Return mvarReceiptSupport_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarReceiptSupport_CompanyCode = Value
        End Set
    End Property

    Public Property ReceiptSupport_Code() As GBasic.GBString
        Get
            Return mvarReceiptSupport_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarReceiptSupport_Code = Value
        End Set
    End Property

    Public Property CDuplicateSupport_CompanyCode() As GBasic.GBString
        Get
            Return mvarCDuplicateSupport_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCDuplicateSupport_CompanyCode = Value
        End Set
    End Property

    Public Property CDuplicateSupport_Code() As GBasic.GBString
        Get
            Return mvarCDuplicateSupport_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCDuplicateSupport_Code = Value
        End Set
    End Property

    Public Property PriceGroup_CompanyCode() As GBasic.GBString
        Get
            Return mvarPriceGroup_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPriceGroup_CompanyCode = Value
        End Set
    End Property

    Public Property PriceGroup_Code() As GBasic.GBString
        Get
            Return mvarPriceGroup_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPriceGroup_Code = Value
        End Set
    End Property

    Public Property DayCalendar_CompanyCode() As GBasic.GBString
        Get
            Return mvarDayCalendar_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarDayCalendar_CompanyCode = Value
        End Set
    End Property

    Public Property DayCalendar_Code() As GBasic.GBString
        Get
            Return mvarDayCalendar_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarDayCalendar_Code = Value
        End Set
    End Property

    Public Property DayCalendar_Type() As GBasic.GBEnum
        Get
            Return mvarDayCalendar_Type
        End Get
        Set(ByVal Value As GBasic.GBEnum)
            mvarDayCalendar_Type = Value
        End Set
    End Property

    Public Property ActCalendar_CompanyCode() As GBasic.GBString
        Get
            Return mvarActCalendar_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarActCalendar_CompanyCode = Value
        End Set
    End Property

    Public Property ActCalendar_Code() As GBasic.GBString
        Get
            Return mvarActCalendar_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarActCalendar_Code = Value
        End Set
    End Property

    Public Property ActCalendar_Type() As GBasic.GBEnum
        Get
            Return mvarActCalendar_Type
        End Get
        Set(ByVal Value As GBasic.GBEnum)
            mvarActCalendar_Type = Value
        End Set
    End Property

    Public Property CashDeskLimit() As Short
        Get
            Return mvarCashDeskLimit
        End Get
        Set(ByVal Value As Short)
            mvarCashDeskLimit = Value
        End Set
    End Property

    Public Property CDKOrderLimit() As Short
        Get
            Return mvarCDKOrderLimit
        End Get
        Set(ByVal Value As Short)
            mvarCDKOrderLimit = Value
        End Set
    End Property

    Public Property UseTax() As GBasic.GBBoolean
        Get
            Return mvarUseTax
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarUseTax = Value
        End Set
    End Property

    Public Property Autorisation() As Integer
        Get
            Return mvarAutorisation
        End Get
        Set(ByVal Value As Integer)
            mvarAutorisation = Value
        End Set
    End Property

    Public Property Comment() As GBasic.GBString
        Get
            Return mvarComment
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarComment = Value
        End Set
    End Property

    Public Property Logo() As Byte()
        Get
            Return mvarLogo
        End Get
        Set(ByVal Value As Byte())
            mvarLogo = Value
        End Set
    End Property

    Public Property Capital() As GBasic.GBString
        Get
            Return mvarCapital
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCapital = Value
        End Set
    End Property

    Public Property LegalStatus() As GBasic.GBString
        Get
            Return mvarLegalStatus
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLegalStatus = Value
        End Set
    End Property

    Public Property ActivityCode() As GBasic.GBString
        Get
            Return mvarActivityCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarActivityCode = Value
        End Set
    End Property

    Public Property TaxID() As GBasic.GBString
        Get
            Return mvarTaxID
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTaxID = Value
        End Set
    End Property

    Public Property ExternRef() As GBasic.GBString
        Get
            Return mvarExternRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternRef = Value
        End Set
    End Property

    Public Property ContactName() As GBasic.GBString
        Get
            Return mvarContactName
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarContactName = Value
        End Set
    End Property

    Public Property Mail() As GBasic.GBString
        Get
            Return mvarMail
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarMail = Value
        End Set
    End Property

    Public Property FaxNumber() As GBasic.GBString
        Get
            Return mvarFaxNumber
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFaxNumber = Value
        End Set
    End Property

    Public Property TelephonNumber() As GBasic.GBString
        Get
            Return mvarTelephonNumber
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTelephonNumber = Value
        End Set
    End Property

    Public Property Country() As GBasic.GBString
        Get
            Return mvarCountry
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCountry = Value
        End Set
    End Property

    Public Property Town() As GBasic.GBString
        Get
            Return mvarTown
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTown = Value
        End Set
    End Property

    Public Property PostCode() As GBasic.GBString
        Get
            Return mvarPostCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPostCode = Value
        End Set
    End Property

    Public Property Address3() As GBasic.GBString
        Get
            Return mvarAddress3
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarAddress3 = Value
        End Set
    End Property

    Public Property Address2() As GBasic.GBString
        Get
            Return mvarAddress2
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarAddress2 = Value
        End Set
    End Property

    Public Property Address1() As GBasic.GBString
        Get
            Return mvarAddress1
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarAddress1 = Value
        End Set
    End Property

    Public Property Name() As GBasic.GBString
        Get
            Return mvarName
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarName = Value
        End Set
    End Property

    ''' <summary>
    ''' GetCompanyByCode caches instances by the code string used at lookup time. Changing Code on a
    ''' cached instance does not move its cache entry.
    ''' </summary>
    Public Property Code() As GBasic.GBString
        Get
            Return mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
    End Property

    Public Property WithDongle() As GBasic.GBBoolean
        Get
            Return mvarWithDongle
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarWithDongle = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing this collection also changes what ConfigCodeToSQLEgal and ConfigCodeToSQLDiff
    ''' return when WithSuppliers is True.
    ''' </summary>
    Public Property ConfigCompanys() As GCollectionGCompanyCode
        Get
            Return mvarConfigCompanys
        End Get
        Set(ByVal Value As GCollectionGCompanyCode)
            mvarConfigCompanys = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing this collection changes what ExploitCodeToSQLEgal and ExploitCodeToSQLDiff return
    ''' when WithSuppliers is True.
    ''' </summary>
    Public Property ExploitCompanys() As GCollectionGCompanyCode
        Get
            Return mvarExploitCompanys
        End Get
        Set(ByVal Value As GCollectionGCompanyCode)
            mvarExploitCompanys = Value
        End Set
    End Property

    Public Shared Function MakeItemList() As GItemList
        ' Reads every company row through MDB ordered by Code, and gives GItemList Code as the key
        ' column and Name as the display column.
        Return GItemList.MakeListCodeOnly(MDB, "Select Code, Name FROM Company ORDER BY Code", "Code", "Name", 5)
    End Function


    ''' <summary>
    ''' Walks the store with the FindFirst/FindNext cursor pair and hands each call a fresh
    ''' GCompany, so the list holds distinct objects. The instance passed to the call that returns
    ''' False is dropped. With no companies the result is an empty array, not Nothing.
    ''' </summary>
    Public Shared Function GetAllCompanies() As GCompany()
        Dim ResultList As New List(Of GCompany)
        Dim NewCompany As New GCompany()
        Dim Res As Boolean = MCompany.FindFirst(NewCompany)
        While Res
            ResultList.Add(NewCompany)
            NewCompany = New GCompany()
            Res = MCompany.FindNext(NewCompany)
        End While

        Return ResultList.ToArray()
    End Function

    ''' <summary>
    ''' Process-wide cache keyed by the code string exactly as the caller passed it.
    ''' GetCompanyByCode only adds entries and never refreshes them, so later store changes to a
    ''' cached company are not seen through it. Failed lookups are not cached.
    ''' </summary>
    Private Shared Companies As New Dictionary(Of String, GCompany)()

    ''' <summary>
    ''' Keys are not normalised, so "7" and "07" make separate lookups and entries. A Nothing code
    ''' makes Dictionary.TryGetValue throw ArgumentNullException before any store access.
    ''' </summary>
    Public Shared Function GetCompanyByCode(ByVal Code As String) As GCompany
        Dim Found As GCompany = Nothing
        If Companies.TryGetValue(Code, Found) Then
            Return Found
        Else
            Found = New GCompany()
            ' On a cache miss, a fresh instance is filled by MCompany.FindCompany. Only when that
            ' returns True is the instance cached and returned; otherwise the caller gets Nothing.
            If MCompany.FindCompany(New GBString(Code), Found) Then
                Companies.Add(Code, Found)
                Return Found
            Else
                Return Nothing
            End If
        End If
    End Function


    ''' <summary>
    ''' Code TOString
    ''' </summary>
    ''' <returns>Label of the company</returns>
    Public Overrides Function ToString() As String
        ' Code TOString

        Return Code.Value.PadRight(4) + Name.Value

    End Function

    ''' <summary>
    ''' Init CServices
    ''' </summary>
    Private Sub ResetCServices()

        ' mvarCServices is Shared, so clearing it drops the service collection for every GCompany
        ' instance. The next Allow call finds Nothing and rebuilds it.
        mvarCServices = Nothing

    End Sub

    ''' <summary>
    ''' One service collection for the whole process, not one per instance. LastCompanyAllow records
    ''' the company code Allow last built it for.
    ''' </summary>
    Private Shared mvarCServices As Collection

    ''' <summary>
    ''' returns the collection.
    ''' </summary>
    ''' <param name="key">key of element</param>
    ''' <returns>Service</returns>
    Private Function FindServiceCollection(ByVal key As String) As GSafe.GService

        ' Returns Nothing for an empty or Nothing key, when no collection has been built, or when
        ' the key is absent. Collection.Item is therefore only reached for a key that Contains has
        ' confirmed, and never raises for a missing key.
        If (String.IsNullOrEmpty(key) = True) OrElse (mvarCServices Is Nothing = True) OrElse (mvarCServices.Contains(key) = False) Then

            FindServiceCollection = Nothing

        Else

            FindServiceCollection = mvarCServices.Item(key)

        End If

    End Function


    ''' <summary>
    ''' The getter and setter read and write the shared field. Assigning through one instance
    ''' changes what Allow and FindServiceCollection see on all instances.
    ''' </summary>
    Public Property CServices() As Collection

        Get

            CServices = mvarCServices

        End Get

        Set(ByVal Value As Collection)

            mvarCServices = Value

        End Set

    End Property


    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GGenericCollection(Of GCompany)
        ' Searches by ExternalRef, which is a separate field from ExternRef. The result is
        ' whatever collection MCompany returns for that value.
        Return MCompany.FindCompanyByExternalRef(ExternalRef)
    End Function

    Public Function FindFirstCashier(ByRef Cashier As GCashier) As Boolean
        ' Cursor pair over this company's cashiers: call FindFirstCashier once, then
        ' FindNextCashier until it returns False, the same pattern GetAllCompanies uses for
        ' companies.
        Return MCompany.FindFirstCashier(Me, Cashier)
    End Function

    Public Function FindNextCashier(ByRef Cashier As GCashier) As Boolean
        Return MCompany.FindNextCashier(Me, Cashier)
    End Function

    Public Function FindFirstCashDeskModel(ByRef CashDeskModel As GCashDeskModel) As Boolean
        ' Cursor pair over this company's cash desk models. Start with FindFirstCashDeskModel and
        ' continue with FindNextCashDeskModel until it returns False.
        Return MCompany.FindFirstCashDeskModel(Me, CashDeskModel)
    End Function

    Public Function FindNextCashDeskModel(ByRef CashDeskModel As GCashDeskModel) As Boolean
        Return MCompany.FindNextCashDeskModel(Me, CashDeskModel)
    End Function

    ''' <summary>
    ''' Returns the collection of services for a user.
    ''' </summary>
    ''' <returns>An collection list</returns>
    Public Function BuildCollection() As Boolean

        ' Replaces the shared collection with a new empty one before MCompany.BuildCollection
        ' runs, so services from a collection built for another company do not remain. The return
        ' value is MCompany's result.
        mvarCServices = New Collection

        BuildCollection = MCompany.BuildCollection(Me)

    End Function

    Private Shared LastCompanyAllow As String

    ''' <summary>
    ''' Dit si le user a accés à ce service
    ''' </summary>
    ''' <param name="ServiceCode">Code du service demandé</param>
    ''' <returns>true si oui, false sinon</returns>
    Public Function Allow(ByRef ServiceCode As String) As Boolean
        ' The value assigned by BuildCollection below does not reach the caller. Allow's final
        ' value comes only from the lookup that follows.
        Allow = False
        ' Rebuilds when no collection exists or when it was built for another code. Example: Allow
        ' on company "1", then on "2", sets LastCompanyAllow to "2" and rebuilds; a later Allow on
        ' "1" rebuilds again. Repeated calls on the same company reuse the collection.
        If mvarCServices Is Nothing Or Code.Value <> LastCompanyAllow Then
            LastCompanyAllow = Code.Value
            mvarCServices = Nothing
            Allow = BuildCollection()
        End If
        ' First, am I in the collection

        If FindServiceCollection(ServiceCode) IsNot Nothing Then
            Allow = True
        Else
            ' A refused service is also reported through GDI.Error with EAllow. A caller that only
            ' tests a permission therefore still leaves an error recorded.
            Allow = False
            ' Access refused
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCompany, Error_Renamed.EAllow, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "Allow", "", "", 0, "")
        End If
    End Function

    ''' <summary>
    ''' insert
    ''' </summary>
    ''' <param name="GCommit">commit</param>
    ''' <returns>True if added, False in other case</returns>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        ' The reserved price group is built from GDI.ReservedPriceGroup as both code and label,
        ' with type EPGTNone. It is inserted last, after the company, its authorisations and its
        ' self-link. Every inner call gets False so that only the EndTransaction below settles the
        ' work.
        Dim PriceGroup As New GPriceGroup

        ' Validation runs before any transaction is opened. If it fails, nothing is written and no
        ' transaction is begun or ended.
        AddNew = ValidateAddNew()
        If AddNew = True Then

            ' When GCommit is False, no transaction is begun or ended here, and that is left to
            ' the caller.
            If GCommit = True Then

                AddNew = MDB.BeginTransaction()

            End If
            If AddNew = True Then

                AddNew = MCompany.AddNewCompany(Me, False)

            End If

            If AddNew = True Then

                ' Links every service to the new company. It also clears the shared service
                ' collection, so the next Allow rebuilds it.
                AddNew = AddAllAutorisations(False)

            End If

            If AddNew = True Then

                ' Links the company to itself as supplier for both configuration and exploitation
                ' data. FindConfigDataSuppliers and FindExploitDataSuppliers later read this link
                ' back.
                Dim NewCompanyLink As GCompanyLink = New GCompanyLink()
                NewCompanyLink.CompanyCode.Value = Code.Value
                NewCompanyLink.SupplierCompany_Code.Value = Code.Value
                NewCompanyLink.UseConfigData.Value = True
                NewCompanyLink.UseExploitationData.Value = True

                AddNew = NewCompanyLink.AddNew(False)

            End If

            ' These fields are filled even when an earlier step failed. Only the insert below is
            ' skipped in that case.
            PriceGroup.CompanyCode.Value = mvarCode.Value
            PriceGroup.Code.Value = GDI.ReservedPriceGroup.Value
            PriceGroup.Label.Value = GDI.ReservedPriceGroup.Value
            PriceGroup.PGType = EPriceGroupType.EPGTNone

            If AddNew = True Then
                AddNew = PriceGroup.AddNew(False)
            End If
            If GCommit = True Then

                ' EndTransaction receives the combined result, so a failure in any step after
                ' BeginTransaction arrives as False. It is also reached when BeginTransaction
                ' itself returned False.
                MDB.EndTransaction(AddNew)

            End If

        Else

            ' No Cascading insert

        End If

    End Function

    ''' <summary>
    ''' Suppression dans toute la base d'un service d'une company
    ''' </summary>
    ''' <param name="CompanyCode">Company to delete</param>
    ''' <param name="GCommit">Valid transaction conditions </param>
    ''' <returns>True ou False </returns>
    Public Function DeleteAll(ByRef CompanyCode As GBasic.GBString, ByRef GCommit As Boolean) As Boolean

        ' here the suppression of the company without verification.

        DeleteAll = MCompany.DeleteAll(CompanyCode, GCommit)

    End Function

    ''' <summary>
    ''' Uses no field of this instance; the work and the commit flag go straight to MCompany.
    ''' </summary>
    Public Function DeleteAllCommon(ByRef GCommit As Boolean) As Boolean

        ' Delete common informations in the base
        DeleteAllCommon = MCompany.DeleteAllCommon(GCommit)

    End Function

    ''' <summary>
    ''' delete
    ''' </summary>
    ''' <param name="GCommit">commit</param>
    ''' <returns>True if added, False in other case</returns>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean

        ' The store-side check MCompany.ValidateDeleteCompany decides whether deletion may go
        ' ahead. GCommit is passed to DeleteCompany unchanged.
        Delete = ValidateDelete()
        If Delete = True Then

            Delete = MCompany.DeleteCompany(Me, GCommit)

        Else

            ' No Cascading delete

        End If

    End Function

    ''' <summary>
    ''' update
    ''' </summary>
    ''' <param name="GCommit">commit</param>
    ''' <returns>True if added, False in other case</returns>
    Public Function Update(ByRef GCommit As Boolean) As Boolean

        ' validation of the data of this record.
        Update = ValidateUpdate()
        ' When this branch runs, ValidateUpdate has already stamped UpdateDate and may have
        ' rewritten Code and created the exempt tax, all before the store call.
        If Update = True Then

            ' update call.
            Update = MCompany.UpdateCompany(Me, GCommit)

        Else
            ' No cascading Update.
        End If

    End Function

    ''' <summary>
    ''' Ajout d'un compte
    ''' </summary>
    ''' <param name="Account">Account to add</param>
    ''' <param name="GCommit">commit</param>
    ''' <returns>True if added, False in other case</returns>
    Public Function AddNewAccount(ByRef Account As GAccount, ByRef GCommit As Boolean) As Boolean

        ' Refuses an account that belongs to another company. Example: company "7" given an
        ' account whose CompanyCode is "8" records EAddNewAccount carrying "8" and returns False
        ' without touching the store. The comparison is exact string equality, so "07" is refused
        ' too.
        AddNewAccount = True

        If Code.Value <> Account.CompanyCode.Value Then
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCompany, Error_Renamed.EAddNewAccount, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "AddNewAccount", Account.CompanyCode.Value, "", 0, "")
            AddNewAccount = False
            Exit Function
        End If
        AddNewAccount = MCompany.AddNewAccount(Me, Account, GCommit)

    End Function

    ''' <summary>
    ''' Suppression d'un compte
    ''' </summary>
    ''' <param name="Account">Account to delete</param>
    ''' <param name="GCommit">committed</param>
    ''' <returns>True if doned, False in other case</returns>
    Public Function DeleteAccount(ByRef Account As GAccount, ByRef GCommit As Boolean) As Boolean

        ' Same ownership rule as AddNewAccount: an account whose CompanyCode differs from this
        ' Code records EDeleteAccount and returns False before MCompany is called.
        DeleteAccount = True

        If Code.Value <> Account.CompanyCode.Value Then
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCompany, Error_Renamed.EDeleteAccount, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "DeleteAccount", Account.CompanyCode.Value, "", 0, "")
            DeleteAccount = False
            Exit Function
        End If
        DeleteAccount = MCompany.DeleteAccount(Me, Account, GCommit)

    End Function

    ''' <summary>
    ''' Link an account to an printing format
    ''' </summary>
    ''' <param name="PrintingFormat">Duplicate or receipt format</param>
    ''' <param name="GCommit">committed</param>
    ''' <returns>True if added, False in other case</returns>
    Public Function LinkReceiptPrintingFormat(ByRef PrintingFormat As GPrintingFormat, ByRef GCommit As Boolean) As Boolean

        ' ValidateLinkPrintingFormat always returns True, so in practice the result is
        ' MCompany.LinkReceiptPrintingFormat's result.
        LinkReceiptPrintingFormat = ValidateLinkPrintingFormat(PrintingFormat)
        If LinkReceiptPrintingFormat = True Then

            LinkReceiptPrintingFormat = MCompany.LinkReceiptPrintingFormat(Me, PrintingFormat, GCommit)

        Else

            ' No Cascading insert

        End If

    End Function

    ''' <summary>
    ''' Link an account to an printing format
    ''' </summary>
    ''' <param name="PrintingFormat">Duplicate or receipt format</param>
    ''' <param name="FormatType">Printing format type</param>
    ''' <param name="GCommit">committed</param>
    ''' <returns>True if added or retry a num autoinc if the num is a double in case of !!</returns>
    Public Function LinkDuplicatePrintingFormat(ByRef PrintingFormat As GPrintingFormat, ByRef FormatType As EPFType, ByRef GCommit As Boolean) As Boolean

        ' Same gate as LinkReceiptPrintingFormat. FormatType and GCommit are passed through to
        ' MCompany unchanged.
        LinkDuplicatePrintingFormat = ValidateLinkPrintingFormat(PrintingFormat)
        If LinkDuplicatePrintingFormat = True Then

            LinkDuplicatePrintingFormat = MCompany.LinkDuplicatePrintingFormat(Me, PrintingFormat, FormatType, GCommit)

        Else

            ' No Cascading insert

        End If

    End Function

    ''' <summary>
    ''' Delete link Receipt-printingFormat for all customer
    ''' </summary>
    ''' <param name="GCommit">commit</param>
    Public Function DeleteAllLinkReceiptPrintingFormat(ByRef GCommit As Boolean) As Boolean

        ' Removes every receipt printing format link of this company in one store call.
        DeleteAllLinkReceiptPrintingFormat = MCompany.DeleteAllLinkReceiptPrintingFormat(Me, GCommit)

    End Function

    ''' <summary>
    '''  Delete link Duplicate-printingFormat for all customer
    ''' </summary>
    ''' <param name="FormatType">Type of the printing format</param>
    ''' <param name="GCommit">commit</param>
    Public Function DeleteAllLinkDuplicatePrintingFormat(ByRef FormatType As EPFType, ByRef GCommit As Boolean) As Boolean

        ' Removes every duplicate printing format link of this company for the given FormatType.
        DeleteAllLinkDuplicatePrintingFormat = MCompany.DeleteAllLinkDuplicatePrintingFormat(Me, FormatType, GCommit)

    End Function

    ''' <summary>
    ''' Get the duplicate format collection 
    ''' </summary>
    ''' <param name="PrinterTypeCode">Printer Type Code</param>
    ''' <param name="FormatType">Printing Format Type</param>
    ''' <param name="PrintingFormat">Printing format</param>
    ''' <returns>True if found</returns>
    Public Function FindDuplicatePrintingFormat(ByRef PrinterTypeCode As GDevice.GDeclaration.EPrinterType, ByRef FormatType As EPFType, ByRef PrintingFormat As GPrintingFormat) As Boolean

        ' Looks up by this company's code field plus the printer type and format type.
        ' PrintingFormat is the ByRef target MCompany fills when the result is True.
        FindDuplicatePrintingFormat = MCompany.FindDuplicatePrintingFormat(mvarCode, PrinterTypeCode, FormatType, PrintingFormat)

    End Function

    ''' <summary>
    ''' Get the receipt format collection 
    ''' </summary>
    ''' <param name="PrinterTypeCode">Printer Type Code</param>
    ''' <param name="PrintingFormat">Printing format</param>
    ''' <returns>True if found</returns>
    Public Function FindReceiptPrintingFormat(ByRef PrinterTypeCode As GDevice.GDeclaration.EPrinterType, ByRef PrintingFormat As GPrintingFormat) As Boolean

        ' Same lookup as FindDuplicatePrintingFormat, without a format type.
        FindReceiptPrintingFormat = MCompany.FindReceiptPrintingFormat(mvarCode, PrinterTypeCode, PrintingFormat)

    End Function

    ''' <summary>
    ''' Add a service to the GCompany.
    ''' </summary>
    ''' <param name="Service">Service</param>
    ''' <param name="GCommit">commit</param>
    ''' <returns>True if is added, False in other case</returns>
    Public Function LinkAutorisation(ByRef Service As GSafe.GService, ByRef GCommit As Boolean) As Boolean
        ' The shared service collection is cleared before the link is written, so the next Allow
        ' rebuilds and sees the new service even for the same company code.
        ResetCServices()

        ' add a service to a GCompany.
        LinkAutorisation = MCompany.LinkAutorisation(Me, Service, GCommit)

    End Function

    ''' <summary>
    ''' remove a service from the GCompany.
    ''' </summary>
    ''' <param name="Service">Service</param>
    ''' <param name="GCommit">commit</param>
    ''' <returns>True if is added, False in other case</returns>
    Public Function UnlinkAutorisation(ByRef Service As GSafe.GService, ByRef GCommit As Boolean) As Boolean
        ' Clears the shared collection before the unlink, so a later Allow no longer finds the
        ' removed service.
        ResetCServices()

        ' remove a service from the GCompany.
        UnlinkAutorisation = MCompany.UnlinkAutorisation(Me, Service, GCommit)

    End Function

    ''' <summary>
    ''' Add automatically all the services to a user
    ''' </summary>
    ''' <param name="GCommit">commit</param>
    ''' <returns>True if is added, False in other case</returns>
    Private Function AddAllAutorisations(ByRef GCommit As Boolean) As Boolean
        ' Private because only AddNew uses it, inside AddNew's transaction with commit False.
        ResetCServices()

        ' add automatically all the services to the company.
        AddAllAutorisations = MCompany.AddAllAutorisations(Me, GCommit)

    End Function

    ''' <summary>
    ''' Remove automatically all the services from a user.
    ''' </summary>
    ''' <param name="GCommit">commit</param>
    ''' <returns>True if is added, False in other case</returns>
    Public Function DeleteAllAutorisations(ByRef GCommit As Boolean) As Boolean
        ' Clears the shared collection first, so Allow refuses every service once the store no
        ' longer links any to this company.
        ResetCServices()

        ' remove all the services to a company.
        DeleteAllAutorisations = MCompany.DeleteAllAutorisations(Me, GCommit)

    End Function

    ''' <summary>
    ''' tests if the minimum data are set.
    ''' </summary>
    ''' <returns>True if enough data are available, False in other case</returns>
    Private Function Mandatory() As Boolean
        ' tests if the minimum data are set.

        Mandatory = True

        ' Tests if Code is set
        If mvarCode.Value = "" Then
            ' An empty Code stops validation here: the name check below runs only while Mandatory
            ' is still True, so each call records at most one mandatory error.
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCompany, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "Mandatory", "", "", 0, "")
            Mandatory = False
        Else
            ' Normalises the code to its integer form: "007" becomes "7", and "2.5" becomes "2"
            ' because CInt rounds half to even. A code that is non-numeric or outside the Integer
            ' range is rejected with the mandatory code error. Mandatory runs on both insert and
            ' update, so this instance's Code is rewritten in place.
            Try
                mvarCode.Value = CStr(CInt(mvarCode.Value))
            Catch ex As Exception
                GDI.Error.Init(MMessage, EGDDomain.EGDDGCompany, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "Mandatory", "", "", 0, "")
                Mandatory = False
            End Try
        End If

        ' tests if the LIBELLE is set.
        If Mandatory = True And mvarName.Value = "" Then

            ' Reached only with a valid numeric Code. Example: Code "12" with an empty Name
            ' records EMandatoryName.
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCompany, Error_Renamed.EMandatoryName, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "Mandatory", "", "", 0, "")
            Mandatory = False

        End If

    End Function

    ''' <summary>
    ''' Verification of the collapse of duplicate insert/update/delete
    ''' </summary>
    ''' <param name="PrintingFormat">printing format</param>
    ''' <returns>True if ok, False in other case</returns>
    ''' <remarks>
    ''' For example : the object with the same code
    ''' </remarks>
    Private Function ValidateLinkPrintingFormat(ByRef PrintingFormat As GPrintingFormat) As Boolean
        ' *********************************************************
        ' Verification of the collapse of duplicate insert/update/delete
        ' For example : the object with the same code
        ' *********************************************************

        ValidateLinkPrintingFormat = True

    End Function

    ''' <summary>
    ''' Validation of week calendar data
    ''' </summary>
    ''' <returns>True if ok, False in other case</returns>
    Private Function ValidateWeaCalendar() As Boolean
        ' Verification of type of the values corresponds to field.

        ValidateWeaCalendar = True

        ' An empty calendar company code means no calendar and passes. Otherwise it must equal
        ' Code exactly: with Code "7", "7" passes and "8" records EValidateWeaCalendar. Mandatory
        ' runs first and normalises Code, so "007" here fails against "7". The calendar code
        ' itself is not checked.
        If mvarWeaCalendar_CompanyCode.Value <> "" AndAlso mvarCode.Value <> mvarWeaCalendar_CompanyCode.Value Then

            GDI.Error.Init(MMessage, EGDDomain.EGDDGCompany, Error_Renamed.EValidateWeaCalendar, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "ValidateWeaCalendar", "", "", 0, "")
            ValidateWeaCalendar = False

        End If

    End Function

    ''' <summary>
    ''' Verification of type of the values corresponds to field.
    ''' </summary>
    ''' <returns>True if ok, False in other case</returns>
    Private Function ValidateDuplicateSupport() As Boolean
        ' Verification of type of the values corresponds to field.

        ValidateDuplicateSupport = True

    End Function

    ''' <summary>
    ''' Verification of type of the values corresponds to field.
    ''' </summary>
    ''' <returns>True if ok, False in other case</returns>
    Private Function ValidateReceiptSupport() As Boolean
        ' Verification of type of the values corresponds to field.

        ValidateReceiptSupport = True

    End Function

    ''' <summary>
    ''' Validation of price group data
    ''' </summary>
    ''' <returns>True if OK, False in other case</returns>
    Private Function ValidatePriceGroup() As Boolean
        ' Verification of type of the values corresponds to field.

        Dim PriceGroup As New GPriceGroup

        ' An empty PriceGroup_CompanyCode skips every check below, so a company without a price
        ' group passes.
        ValidatePriceGroup = True

        If mvarPriceGroup_CompanyCode.Value <> "" Then

            ' The group must belong to this company. With Code "7", a PriceGroup_CompanyCode of
            ' "8" records EValidatePriceGroup and stops the lookup.
            If mvarCode.Value <> mvarPriceGroup_CompanyCode.Value Then

                GDI.Error.Init(MMessage, EGDDomain.EGDDGCompany, Error_Renamed.EValidatePriceGroup, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "ValidatePriceGroup", "", "", 0, "")
                ValidatePriceGroup = False

            End If

            If ValidatePriceGroup = True Then

                ' Looks the group up by this company's Code rather than by PriceGroup_CompanyCode;
                ' the two are equal once the check above passes. A missing group returns False
                ' with no error recorded by this method.
                ValidatePriceGroup = GDI.FindPriceGroup(mvarCode, mvarPriceGroup_Code, PriceGroup)

                If ValidatePriceGroup = True Then

                    ' Only a described group that has no parent group is accepted. Example: the
                    ' STAND group Init creates has EPGDescribed and an empty Group_Code, so it
                    ' passes. The reserved group AddNew creates has EPGTNone and would record
                    ' EValidatePriceGroupDesc.
                    If PriceGroup.PGType <> EPriceGroupType.EPGDescribed Then

                        GDI.Error.Init(MMessage, EGDDomain.EGDDGCompany, Error_Renamed.EValidatePriceGroupDesc, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "ValidatePriceGroup", "", "", 0, "")
                        ValidatePriceGroup = False

                    Else

                        ' A described group that itself names a parent group through Group_Code is
                        ' refused with EValidatePriceGroupgroup.
                        If PriceGroup.Group_Code.Value <> "" Then

                            GDI.Error.Init(MMessage, EGDDomain.EGDDGCompany, Error_Renamed.EValidatePriceGroupgroup, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "ValidatePriceGroup", "", "", 0, "")
                            ValidatePriceGroup = False

                        End If
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Verification of type of the values corresponds to field.
    ''' </summary>
    ''' <returns>True if ok, False in other case</returns>
    Private Function ValidateActCalendar() As Boolean
        ' Verification of type of the values corresponds to field.

        ValidateActCalendar = True

        ' Same rule as ValidateWeaCalendar: a non-empty calendar company code must equal the
        ' normalised Code, otherwise EValidateActCalendar is recorded.
        If mvarActCalendar_CompanyCode.Value <> "" AndAlso mvarCode.Value <> mvarActCalendar_CompanyCode.Value Then

            GDI.Error.Init(MMessage, EGDDomain.EGDDGCompany, Error_Renamed.EValidateActCalendar, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "ValidateActCalendar", "", "", 0, "")
            ValidateActCalendar = False

        End If


    End Function

    ''' <summary>
    ''' Verification of type of the values corresponds to field.
    ''' </summary>
    ''' <returns>True if ok, False in other case</returns>
    Private Function ValidateDayCalendar() As Boolean
        ' Verification of type of the values corresponds to field.

        ValidateDayCalendar = True

        ' Same rule again for the day calendar, recording EValidateDayCalendar on a mismatch.
        If mvarDayCalendar_CompanyCode.Value <> "" AndAlso mvarCode.Value <> mvarDayCalendar_CompanyCode.Value Then

            GDI.Error.Init(MMessage, EGDDomain.EGDDGCompany, Error_Renamed.EValidateDayCalendar, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "ValidateDayCalendar", "", "", 0, "")
            ValidateDayCalendar = False

        End If

    End Function

    ''' <summary>
    ''' Validate this objet
    ''' </summary>
    ''' <returns>True if enough data are available, False in other case</returns>
    Private Function ValidateDelete() As Boolean

        ' The decision is made entirely in the store layer; no field is checked here.
        ValidateDelete = MCompany.ValidateDeleteCompany(Me)

    End Function

    ''' <summary>
    ''' Friend, so other types can ensure this company's exempt tax exists. Update calls it only
    ''' when UseTax is False.
    ''' </summary>
    Friend Function ValidateTax() As Boolean
        Dim Tax As New GTax
        ' The first lookup uses the literal code "EXO". Creation and the second lookup use the
        ' code from the default-data message EDDLTaxCodeEXO. A True result means one of the two
        ' lookups found a tax.
        ValidateTax = GDI.FindTax(mvarCode, New GBasic.GBString("EXO"), Tax)

        ' When the tax had to be created here, ValidateTax reports whether it now exists.
        If ValidateTax = False Then
            ' Creates the tax with rate 0.0 and a period starting today, with code and label from
            ' the default-data messages. AddNewTaxAndTaxPeriod reports nothing back.
            AddNewTaxAndTaxPeriod(mvarCode.Value, MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLTaxCodeEXO), MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLTaxLabelEXO), Date.Today, 0.0)
            ValidateTax = GDI.FindTax(mvarCode, New GBasic.GBString(MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLTaxCodeEXO)), Tax)
        End If
    End Function

    ''' <summary>
    ''' validates the data. this method carried out the verification of the coherences and the minimum set is filled correctly.
    ''' </summary>
    ''' <returns>True if enough data are available, False in other case</returns>
    Private Function ValidateUpdate() As Boolean

        ' Runs the same chain as ValidateAddNew, each step only while the result is still True,
        ' plus two update-only steps: ValidateTax and the UpdateDate stamp. Mandatory must come
        ' first because the calendar and price-group checks compare against the Code it
        ' normalises.
        ValidateUpdate = Mandatory()
        If ValidateUpdate = True Then

            ValidateUpdate = ValidateActCalendar()

        End If

        If ValidateUpdate = True Then

            ValidateUpdate = ValidateDayCalendar()

        End If

        If ValidateUpdate = True Then

            ValidateUpdate = ValidateWeaCalendar()

        End If

        If ValidateUpdate = True Then

            ValidateUpdate = ValidateDuplicateSupport()

        End If

        If ValidateUpdate = True Then

            ValidateUpdate = ValidateReceiptSupport()

        End If

        If ValidateUpdate = True Then

            ValidateUpdate = ValidatePriceGroup()

        End If

        ' Example: with UseTax False on company "7", ValidateTax can insert the exempt tax for "7"
        ' before MCompany.UpdateCompany runs, even if that update later fails.
        If ValidateUpdate = True AndAlso mvarUseTax.Value = False Then

            ValidateUpdate = ValidateTax()

        End If

        If ValidateUpdate = True Then
            ' The date is stamped only when every check passed, and before the store call, so a
            ' failed store update still leaves the new date in memory.
            UpdateDate.Value = Now
        End If

    End Function

    ''' <summary>
    ''' Validation of data for insert
    ''' </summary>
    ''' <returns>True if mandotory field are ok</returns>
    Private Function ValidateAddNew() As Boolean

        ' Unlike ValidateUpdate, this neither checks the exempt tax nor touches UpdateDate. Unless
        ' the caller set them, InsertDate and UpdateDate keep the constructor's Now.
        ValidateAddNew = Mandatory()
        ' the minimum data set is not valid.

        If ValidateAddNew = True Then

            ValidateAddNew = ValidateActCalendar()

        End If

        If ValidateAddNew = True Then

            ValidateAddNew = ValidateDayCalendar()

        End If

        If ValidateAddNew = True Then

            ValidateAddNew = ValidateWeaCalendar()

        End If

        If ValidateAddNew = True Then

            ValidateAddNew = ValidateDuplicateSupport()

        End If

        If ValidateAddNew = True Then

            ValidateAddNew = ValidateReceiptSupport()

        End If

        If ValidateAddNew = True Then

            ValidateAddNew = ValidatePriceGroup()

        End If

    End Function

    ''' <summary>
    ''' Init Company data
    ''' </summary>
    ''' <param name="GCommit">commit</param>
    ''' <returns>True if added, False in other case</returns>
    ''' <remarks>if NumberOfCompany = 0 this is the first company
    ''' AddNewpaymenttype(Code, PrincipalCurrency, DefaultCurrency, SelectCurrency, Tape, SortOrder)
    ''' PaymentType Code is fixed, but the number of Paymenttype can change
    ''' </remarks>
    Public Function Init(ByRef GCommit As Boolean) As Boolean
        ' Chain order: profile AA and its authorisations, cashier AA bound to that profile,
        ' calendar STAND, its period type, price group STAND on that calendar, an Update pointing
        ' the company at the group, then the action pad import. A False skips every later step but
        ' still reaches EndTransaction.
        Dim Cashier As New GCashier
        Dim Profile As New GSafe.GProfile
        Dim Calendar As New GCalendar
        Dim PeriodType As New GPeriodType
        Dim PriceGroup As New GPriceGroup

        ' Decided before anything is written for this company. InitFirstCompany runs before the
        ' GSA transaction begins, and its helpers' results are not checked.
        If GDI.NumberOfCompany = 0 Then
            InitFirstCompany()
        End If
        ' all to the company.
        UpgradeSupport.GSafeGSGlobal_definst.GSA.BeginTransaction()

        ' add automatically all the data Cashier, Profile PriceGoup, TypePayement....

        Profile.CompanyCode.Value = mvarCode.Value
        ' Profile and cashier both use the fixed code and label "AA". The cashier below copies the
        ' profile's company code and code, so the two stay linked.
        Profile.Code.Value = "AA"
        Profile.Label.Value = "AA"
        ' Each insert in Init receives the caller's GCommit, unlike AddNew, which passes False
        ' inside its own transaction.
        Init = Profile.AddNew(GCommit)

        If Init = True Then
            ' Refills the shared service collection, which is then handed to the profile through
            ' CServices. The default profile gets whatever services that collection holds.
            Init = BuildCollection()
            If Init = True Then
                Init = Profile.AddAllAutorisations(CServices, False)
            End If
        End If

        If Init = True Then

            Cashier.CompanyCode.Value = mvarCode.Value
            Cashier.Code.Value = "AA"
            Cashier.Name.Value = "AA"

            Cashier.Profile_CompanyCode.Value = Profile.CompanyCode.Value
            Cashier.Profile_Code.Value = Profile.Code.Value

            ' Runs only after the profile and its authorisations succeeded, so the cashier never
            ' points at a profile that failed to insert.
            Init = Cashier.AddNew(GCommit)

        End If

        If Init = True Then

            Calendar.CompanyCode.Value = mvarCode.Value
            Calendar.Code.Value = "STAND"
            Calendar.Label.Value = MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLCalendarLabel)
            Calendar.CType = ECalendarType.ECATPrice
            ' The calendar's PeriodType_Code and the period type created next both take message
            ' EDDLPeriodTypeCode, which keeps the two records matched.
            Calendar.PeriodType_Code.Value = MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLPeriodTypeCode)
            Calendar.InsertDate.Value = Now
            Calendar.UpdateDate.Value = Now

            Init = Calendar.AddNew(GCommit)
        End If
        If Init = True Then

            PeriodType.CompanyCode.Value = mvarCode.Value
            ' Points the period type at the STAND calendar with the same ECATPrice type the
            ' calendar was given above.
            PeriodType.Calendar_Code.Value = "STAND"
            PeriodType.Calendar_Type = ECalendarType.ECATPrice
            PeriodType.Code.Value = MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLPeriodTypeCode)
            PeriodType.Label.Value = MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLPeriodTypeLabel)
            Init = PeriodType.AddNew(GCommit)

        End If


        If Init = True Then

            PriceGroup.CompanyCode.Value = mvarCode.Value
            PriceGroup.Code.Value = "STAND"
            ' Built to pass ValidatePriceGroup: type EPGDescribed and an empty Group_Code, with
            ' its calendar set to the STAND price calendar created above.
            PriceGroup.PGType = EPriceGroupType.EPGDescribed
            PriceGroup.Label.Value = MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLPriceGroupLabel)
            PriceGroup.Exclusive.Value = True
            PriceGroup.InsertDate.Value = Now
            PriceGroup.UpdateDate.Value = Now
            PriceGroup.Group_CompanyCode.Value = ""
            PriceGroup.Group_Type.Value = ""
            PriceGroup.Group_Code.Value = ""
            PriceGroup.BPriceGroup_CompanyCode.Value = ""
            PriceGroup.BPriceGroup_Code.Value = ""
            PriceGroup.Calendar_CompanyCode.Value = mvarCode.Value
            PriceGroup.Calendar_Code.Value = "STAND"
            PriceGroup.Calendar_Type = ECalendarType.ECATPrice

            Init = PriceGroup.AddNew(GCommit)

        End If

        If Init = True Then
            ' This Update also carries the FreeBook and TermBookInfo fields that InitFirstCompany
            ' set only in memory. Its result is assigned to Init.
            mvarPriceGroup_CompanyCode.Value = PriceGroup.CompanyCode.Value
            mvarPriceGroup_Code.Value = PriceGroup.Code.Value
            If Init = True Then
                ' With UseTax at its constructor default of True, this Update skips ValidateTax.
                ' It still reruns Mandatory and the calendar and price-group checks.
                Init = Update(GCommit)
            End If
        End If
        If Init = True Then

            ' Import the level1 and the level2 of action pad
            Init = MActionPad.ImportFromModelForCompany(mvarCode)

        End If


        ' GDI.NumberOfCompany is read again here, after this company's records have been written.
        ' The central cash desk is added only when it still reports 0 and this company has no cash
        ' desk yet.
        If Init = True And GDI.NumberOfCompany = 0 Then
            ' Create the head office"CEN" cashdesk
            Dim CashDesk As New GCashDesk

            If Not GDI.FindFirstCashDesk(mvarCode, CashDesk) Then
                CashDesk = New GCashDesk

                ' Fixed values for the central desk: type "0-CEN", code "00", label "Central". Its
                ' lock key is passed to GB.LockKey before the insert.
                CashDesk.CashDeskType_Code.Value = "0-CEN"
                CashDesk.Code.Value = "00"
                CashDesk.CompanyCode.Value = mvarCode.Value
                CashDesk.Label.Value = "Central"

                UpgradeSupport.GBasicGBGlobal_definst.GB.LockKey(CashDesk.lockKey)

                ' Example: with CashDeskLimit 0 and WithDongle False, the limit becomes 1 and the
                ' company is saved with commit False before the desk insert. With a dongle or a
                ' non-zero limit, no update runs.
                If Me.CashDeskLimit = 0 AndAlso WithDongle.Value = False Then
                    Me.CashDeskLimit = 1
                    Init = Me.Update(False)
                End If
                If Init = True Then
                    ' The desk is marked for sale and inserted only if the limit update above,
                    ' when it ran, succeeded.
                    CashDesk.Sale.Value = True
                    Init = CashDesk.AddNew(GCommit)
                End If
            End If
        End If


        ' validate this objet.
        UpgradeSupport.GSafeGSGlobal_definst.GSA.EndTransaction(Init)

    End Function


    ''' <summary>
    ''' init for the first Company
    ''' </summary>
    Private Sub InitFirstCompany()

        ' Seven payment types with codes and labels from messages. The arguments after the label
        ' are PrincipalCurrency, the default currency pair, SelectCurrency, Tape, DisplayOrder and
        ' Cash. DisplayOrder runs 1 to 7 in call order; only EPTCDEV has PrincipalCurrency False
        ' and SelectCurrency True, and only EPTCESP and EPTCDEV have Cash True.
        AddNewPaymentType(Me.Code.Value, MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCESP), MMessage.FindMessage(MyDomainPaymentTypeLabel, EPaymentTypeLabel.EPTLEspece), True, "", "", False, 101, 1, True)
        AddNewPaymentType(Me.Code.Value, MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCCB), MMessage.FindMessage(MyDomainPaymentTypeLabel, EPaymentTypeLabel.EPTLCarteBleue), True, "", "", False, 98, 2, False)
        AddNewPaymentType(Me.Code.Value, MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCCHQ), MMessage.FindMessage(MyDomainPaymentTypeLabel, EPaymentTypeLabel.EPTLCheque), True, "", "", False, 99, 3, False)
        AddNewPaymentType(Me.Code.Value, MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCTERM), MMessage.FindMessage(MyDomainPaymentTypeLabel, EPaymentTypeLabel.EPTLTerme), True, "", "", False, 116, 4, False)
        AddNewPaymentType(Me.Code.Value, MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCDEV), MMessage.FindMessage(MyDomainPaymentTypeLabel, EPaymentTypeLabel.EPTLDevise), False, "", "", True, 100, 5, True)
        AddNewPaymentType(Me.Code.Value, MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCTRAV), MMessage.FindMessage(MyDomainPaymentTypeLabel, EPaymentTypeLabel.EPTLTraveller), True, "", "", False, 118, 6, False)
        AddNewPaymentType(Me.Code.Value, MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCCCP), MMessage.FindMessage(MyDomainPaymentTypeLabel, EPaymentTypeLabel.EPTLCcp), True, "", "", False, 112, 7, False)

        ' Four currencies, each with a numeric code, a symbol and an ISO alpha code. The "978" row
        ' is the only one with type 1, cash precision 0.01 and SymbolFirst False; the other three
        ' use type 2, 0.05 and True. GDConfig later takes "978" as its main currency.
        AddNewTCurrency(Me.Code.Value, "978", "€", MMessage.FindMessage(MyDomainCurrencyLabel, ETCurrencyLabel.ETCLEURO), "###,###,##0.00", CStr(1), 0.01, 0.01, 0.01, GBasic.GDeclaration.ERoundDoubleMode.ERDMIgnore, GBasic.GDeclaration.ERoundDoubleMode.ERDMIgnore, "EUR", True, False)
        AddNewTCurrency(Me.Code.Value, "756", "CHF", MMessage.FindMessage(MyDomainCurrencyLabel, ETCurrencyLabel.ETCLFRANCSUISSE), "###,###,##0.00", CStr(2), 0.01, 0.05, 0.01, GBasic.GDeclaration.ERoundDoubleMode.ERDMIgnore, GBasic.GDeclaration.ERoundDoubleMode.ERDMIgnore, "CHF", True, True)
        AddNewTCurrency(Me.Code.Value, "840", "$", MMessage.FindMessage(MyDomainCurrencyLabel, ETCurrencyLabel.ETCLDOLLARS), "###,###,##0.00", CStr(2), 0.01, 0.05, 0.01, GBasic.GDeclaration.ERoundDoubleMode.ERDMIgnore, GBasic.GDeclaration.ERoundDoubleMode.ERDMIgnore, "USD", True, True)
        AddNewTCurrency(Me.Code.Value, "826", "£", MMessage.FindMessage(MyDomainCurrencyLabel, ETCurrencyLabel.ETCLLIVRE), "###,###,##0.00", CStr(2), 0.01, 0.05, 0.01, GBasic.GDeclaration.ERoundDoubleMode.ERDMIgnore, GBasic.GDeclaration.ERoundDoubleMode.ERDMIgnore, "GBP", True, True)

        ' Three taxes with rates 0.0, 5.5 and 19.6, each with a period starting today. The first
        ' is the same exempt tax ValidateTax creates when it is missing.
        AddNewTaxAndTaxPeriod(mvarCode.Value, MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLTaxCodeEXO), MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLTaxLabelEXO), Date.Today, 0.0)
        AddNewTaxAndTaxPeriod(mvarCode.Value, MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLTaxCodeTVA5), MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLTaxLabelTVA5), Date.Today, 5.5)
        AddNewTaxAndTaxPeriod(mvarCode.Value, MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLTaxCodeTVA19), MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLTaxLabelTVA19), Date.Today, 19.6)

        ' Creation de listes d'infos

        AddNewInfoList("GRAT", EInfoListType.ESysSaleDiscount)
        ' The GRAT list created just before gets no items here. The first more-info record below
        ' names it as its list.
        AddNewInfoList("NAT", EInfoListType.ESysNationality)

        ' Creation des items
        AddNewInfoListItem("NAT", "F", MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILILFrench))
        ' Item codes in the NAT list are literal strings, and only the labels come from messages.
        AddNewInfoListItem("NAT", "GB", MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILILBritish))
        AddNewInfoListItem("NAT", "D", MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILILGerman))
        AddNewInfoListItem("NAT", "E", MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILILSpanish))
        AddNewInfoListItem("NAT", "I", MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILILItalian))
        AddNewInfoListItem("NAT", "CH", MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILILSwiss))

        AddNewInfoList("CCTYP", EInfoListType.ESysContractCustomerType)

        ' Creation des items
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPEHotel, EInfoListItemLabel.EILILHotel)
        ' These calls resolve to the enum overload, which turns both the code member and the label
        ' member into message lookups.
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPECar, EInfoListItemLabel.EILILCar)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPETo, EInfoListItemLabel.EILILTo)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPEInter, EInfoListItemLabel.EILILInter)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPEAssoc, EInfoListItemLabel.EILILAssoc)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPEEski, EInfoListItemLabel.EILILEski)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPECe, EInfoListItemLabel.EILILCe)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPEClub, EInfoListItemLabel.EILILClub)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPEAgenc, EInfoListItemLabel.EILILAgenc)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPEHerbe, EInfoListItemLabel.EILILHerbe)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPENoEntry, EInfoListItemLabel.EILILNoEntry)

        AddNewInfoList("CTYPE", EInfoListType.ESysClientType)

        ' The same lookups as the enum overload, written out. CTYPE gets only the no-entry item,
        ' with the same code and label as the last CCTYP item.
        AddNewInfoListItem("CTYPE", MMessage.FindMessage(MyDomainInfoListItemCode, EInfoListItemCode.EILICCTYPENoEntry), MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILILNoEntry))

        AddNewInfoList("ECHRE", EInfoListType.ESysDateOfPayment)

        ' Each item is inserted after its list and carries the list code as InfoList_Code. The
        ' ECHRE, ECHMO and FACPE items take both code and label from messages.
        AddNewInfoListItem("ECHRE", MMessage.FindMessage(MyDomainInfoListItemCode, EInfoListItemCode.EILICECHRE30J), MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILIL30J))
        AddNewInfoListItem("ECHRE", MMessage.FindMessage(MyDomainInfoListItemCode, EInfoListItemCode.EILICECHRE60J), MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILIL60J))
        AddNewInfoListItem("ECHRE", MMessage.FindMessage(MyDomainInfoListItemCode, EInfoListItemCode.EILICECHRE90J), MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILIL90J))

        AddNewInfoList("ECHMO", EInfoListType.ESysDateOfPaymentType)

        AddNewInfoListItem("ECHMO", MMessage.FindMessage(MyDomainInfoListItemCode, EInfoListItemCode.EILICECHMOFMois), MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILILFMois))
        AddNewInfoListItem("ECHMO", MMessage.FindMessage(MyDomainInfoListItemCode, EInfoListItemCode.EILICECHMOFactu), MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILILFactu))

        AddNewInfoList("FACPE", EInfoListType.ESysBillingPeriod)

        AddNewInfoListItem("FACPE", MMessage.FindMessage(MyDomainInfoListItemCode, EInfoListItemCode.EILICFACPEAv15), MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILILAv15))
        AddNewInfoListItem("FACPE", MMessage.FindMessage(MyDomainInfoListItemCode, EInfoListItemCode.EILICFACPEAp15), MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILILAp15))

        AddNewInfoList("COUNT", EInfoListType.ESysCountryCode)

        Dim key As String = String.Empty

        ' Adds one item per CountryCodeEnum member. The member name becomes the item code, and the
        ' member's value picks the EGDDCountries message for the label: a member named X with
        ' value 12 gives code "X" and message 12 as its label.
        For Each value As CountryCodeEnum In [Enum].GetValues(GetType(CountryCodeEnum))
            key = [Enum].GetName(GetType(CountryCodeEnum), value)
            AddNewInfoListItem("COUNT", key, MMessage.FindMessage(EGDDomain.EGDDCountries, value))
        Next

        ' MoreInfo: Standard file

        AddNewMoreInfo(mvarCode.Value, MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 0), "GRAT", mvarCode.Value, MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 1), 0, 128, "", EMoreInfoType.EMITList, False, False, False, False, Now, Now)

        ' Message indices come in pairs, code then label. After the label come MinLength 0,
        ' MaxLength 128, an empty format, the type, FreeEdit, MultiLine, ProcessType, InfoSys and
        ' the two dates. These two text records, indices 2 and 4, are the non-system ones.
        AddNewMoreInfo(mvarCode.Value, MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 2), "", "", MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 3), 0, 128, "", EMoreInfoType.EMITText, False, False, False, False, Now, Now)
        AddNewMoreInfo(mvarCode.Value, MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 4), "", "", MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 5), 0, 128, "", EMoreInfoType.EMITText, False, False, False, False, Now, Now)

        ' From here on InfoSys is True. Index 6 created here becomes the TermBookInfo reference
        ' below.
        AddNewMoreInfo(mvarCode.Value, MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 6), "", "", MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 7), 0, 128, "", EMoreInfoType.EMITText, False, False, False, True, Now, Now)
        AddNewMoreInfo(mvarCode.Value, MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 8), "", "", MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 9), 0, 128, "", EMoreInfoType.EMITText, False, False, False, True, Now, Now)
        AddNewMoreInfo(mvarCode.Value, MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 10), "", "", MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 11), 0, 128, "", EMoreInfoType.EMITText, False, False, False, True, Now, Now)
        AddNewMoreInfo(mvarCode.Value, MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 16), "", "", MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 17), 0, 128, "", EMoreInfoType.EMITText, False, False, False, True, Now, Now)
        AddNewMoreInfo(mvarCode.Value, MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 30), "", "", MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 31), 0, 128, "", EMoreInfoType.EMITText, False, False, False, True, Now, Now)
        AddNewMoreInfo(mvarCode.Value, MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 32), "", "", MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 33), 0, 128, "", EMoreInfoType.EMITText, False, False, False, True, Now, Now)
        AddNewMoreInfo(mvarCode.Value, MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 12), "", "", MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 13), 0, 128, "", EMoreInfoType.EMITText, False, False, False, True, Now, Now)
        AddNewMoreInfo(mvarCode.Value, MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 18), "", "", MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 19), 0, 128, "", EMoreInfoType.EMITText, False, False, False, True, Now, Now)
        AddNewMoreInfo(mvarCode.Value, MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 20), "", "", MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 21), 0, 128, "", EMoreInfoType.EMITText, False, False, False, True, Now, Now)
        AddNewMoreInfo(mvarCode.Value, MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 22), "", "", MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 23), 0, 128, "", EMoreInfoType.EMITText, False, False, False, True, Now, Now)
        AddNewMoreInfo(mvarCode.Value, MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 24), "", "", MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 25), 0, 128, "", EMoreInfoType.EMITText, False, False, False, True, Now, Now)
        AddNewMoreInfo(mvarCode.Value, MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 26), "", "", MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 27), 0, 128, "", EMoreInfoType.EMITText, False, False, False, True, Now, Now)
        AddNewMoreInfo(mvarCode.Value, MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 28), "", "", MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 29), 0, 128, "", EMoreInfoType.EMITText, False, False, False, True, Now, Now)


        ' Adds five numbered records. The code is message 14 trimmed with the number appended, and
        ' the label is message 15 untrimmed with the number appended; i = 3 gives message 14
        ' followed by "3". These are the only records with MultiLine True.
        For i As Integer = 1 To 5

            AddNewMoreInfo(mvarCode.Value, Trim$(MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 14)) & i, "", "", MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 15) & i, 0, 128, "", EMoreInfoType.EMITText, False, True, False, True, Now, Now)

        Next


        ' Each pair names a more-info record created above: index 0 is the GRAT list record, 2 and
        ' 4 are the two non-system text records, and 6 is the first system text record.
        FreeBookSaleDiscount_CompanyCode.Value = Code.Value
        FreeBookSaleDiscount_Code.Value = MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 0)

        FreeBookInfo1_CompanyCode.Value = Code.Value
        FreeBookInfo1_Code.Value = MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 2)

        FreeBookInfo2_CompanyCode.Value = Code.Value
        FreeBookInfo2_Code.Value = MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 4)

        TermBookInfo_CompanyCode.Value = Code.Value
        TermBookInfo_Code.Value = MMessage.FindMessage(EGDDomain.ECNDMoreInfo, 6)

        AddNewDataPresentation(Code, EDataType.EDTProductCategory)
        AddNewDataPresentation(Code, EDataType.EDTConsumerCategory)
        AddNewDataPresentation(Code, EDataType.EDTValidityCategory)
        AddNewDataPresentation(Code, EDataType.EDTPriceCategory)
        AddNewDataPresentation(Code, EDataType.EDTProduct)
        AddNewDataPresentation(Code, EDataType.EDTB2BCustomer)
        ' EDTPayment must follow the payment type inserts, because creating its presentation sorts
        ' _paymentTypesOrder. The other seven use representation order.
        AddNewDataPresentation(Code, EDataType.EDTPayment)
        AddNewDataPresentation(Code, EDataType.EDTSaleProfile)

        ' Points the term and cash payments at the payment types created above by reusing their
        ' message codes, and the main currency at "978". The validity period runs from now to the
        ' same moment one year later through DateAdd.
        With GDI.GDConfig
            .TermPayment_Code.Value = MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCTERM)
            .TermPayment_CompanyCode.Value = Code.Value
            .CashPayment_Code.Value = MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCESP)
            .CashPayment_CompanyCode.Value = Code.Value
            .MainCurrency_Code.Value = "978"
            .MainCurrency_CompanyCode.Value = Code.Value
            .StartDate.Value = Now
            .EndDate.Value = DateAdd(DateInterval.Year, 1, Now)
            .NewFontsCodingUnit.Value = True
            .UseControlTicketNumber.Value = True
            .SaleProfileWithInventory.Value = False
        End With
        ' The configuration is inserted with commit False, and its result is not checked, like the
        ' other seeding calls.
        GMConfig.AddNew(GDI.GDConfig, False)

        ' GDI.MainCurrency and GDI.EuroCurrency are both loaded from the same "978" row created
        ' above.
        GDI.FindCurrency(New GBasic.GBString(Code.Value), New GBasic.GBString("978"), GDI.MainCurrency)
        GDI.FindCurrency(New GBasic.GBString(Code.Value), New GBasic.GBString("978"), GDI.EuroCurrency)

    End Sub

    ''' <summary>
    ''' Builds one payment type with UseCashDrawer False and inserts it with commit False. Only a
    ''' successful insert is appended to _paymentTypesOrder, so a failed one is left out of the
    ''' later sort.
    ''' </summary>
    Private Sub AddNewPaymentType(ByVal CompanyCode As String, ByVal Code As String, ByVal Label As String, ByVal PrincipalCurrency As Boolean, ByVal DefaultCurrency_CompanyCode As String, ByVal DefaultCurrency As String, ByVal SelectCurrency As Boolean, ByVal Tape As Short, ByVal DisplayOrder As Byte, ByVal Cash As Boolean)
        Dim NewPayment As New GPaymentType

        NewPayment.CompanyCode.Value = CompanyCode
        NewPayment.Code.Value = Code
        NewPayment.Label.Value = Label
        NewPayment.PrincipalCurrency.Value = PrincipalCurrency
        NewPayment.DefaultCurrency_CompanyCode.Value = DefaultCurrency_CompanyCode
        NewPayment.DefaultCurrency.Value = DefaultCurrency
        NewPayment.SelectCurrency.Value = SelectCurrency
        NewPayment.Tape = Tape
        NewPayment.DisplayOrder = DisplayOrder
        NewPayment.Cash.Value = Cash
        NewPayment.UseCashDrawer.Value = False
        ' no cascading.
        If NewPayment.AddNew(False) Then
            _paymentTypesOrder.Add(NewPayment)
        End If
    End Sub

    Private Sub AddNewTCurrency(ByVal CompanyCode As String, ByVal Code As String, ByVal CodeAlpha As String, ByVal Label As String, ByVal Format_Renamed As String, ByVal CurrencyType As String, ByVal CurrencyPrecision As Double, ByVal CashPrecision As Double, ByVal BusinessRound As Double, ByVal BusinessRoundRule As GBasic.GDeclaration.ERoundDoubleMode, ByVal CashRoundRule As GBasic.GDeclaration.ERoundDoubleMode, ByVal CodeIso As String, ByVal WithBlank As Boolean, ByVal SymbolFirst As Boolean)
        ' Copies each argument onto a new currency and inserts it with commit False. The insert
        ' result is discarded.
        Dim NewTCurrency As New GCurrency

        NewTCurrency.CompanyCode.Value = CompanyCode
        NewTCurrency.Code.Value = Code
        NewTCurrency.CodeAlpha.Value = CodeAlpha
        NewTCurrency.Label.Value = Label
        NewTCurrency.CFormat.Value = Format_Renamed
        ' The string is converted to the enum, so it must hold a number: InitFirstCompany passes
        ' "1" or "2", and a non-numeric string would fail the conversion.
        NewTCurrency.CurrencyType = CType(CurrencyType, GDeclaration.ECurrencyType)
        NewTCurrency.CurrencyPrecision.Value = CurrencyPrecision
        NewTCurrency.CashPrecision.Value = CashPrecision
        NewTCurrency.BusinessRound.Value = BusinessRound
        NewTCurrency.BusinessRoundRule = BusinessRoundRule
        NewTCurrency.CashRoundRule = CashRoundRule
        NewTCurrency.CodeIso.Value = CodeIso
        NewTCurrency.WithBlank.Value = WithBlank
        NewTCurrency.SymbolFirst.Value = SymbolFirst
        ' no cascading.
        Call NewTCurrency.AddNew(False)

    End Sub

    Private Sub AddNewTaxAndTaxPeriod(ByVal CompanyCode As String, ByVal Code As String, ByVal Label As String, ByVal StartDate As Date, ByVal Rate_Renamed As Double)
        Dim NewTax As GTax
        Dim NewRate As New GBDouble
        Dim NewStart As New GBDate

        ' Create the tax with a rate on the case.
        NewTax = New GTax
        NewTax.CompanyCode.Value = CompanyCode
        NewTax.Code.Value = Code
        NewTax.Label.Value = Label
        NewRate.Value = Rate_Renamed
        NewStart.Value = StartDate
        ' The period with StartDate and rate is added only when the tax insert succeeds. A failed
        ' period insert is ignored, so a tax can exist without a period.
        If NewTax.AddNew(False) Then
            If NewTax.AddNewPeriod(NewStart, NewRate, False) = False Then
                ' Wizard comment : no more process, too many possibilities...
            End If
        End If

    End Sub

    ''' <summary>
    ''' Add new infolist
    ''' </summary>
    ''' <param name="Code">Code of infolist to insert</param>
    ''' <param name="Type">Type of infolist</param>
    Private Sub AddNewInfoList(ByVal Code As String, ByVal Type As EInfoListType)

        Dim MyInfoList As New GInfoList

        ' The list always belongs to this instance's Code. Its label is the ECNDInfoList message
        ' picked by the list type, and the insert result is discarded.
        MyInfoList.CompanyCode.Value = mvarCode.Value
        MyInfoList.Code.Value = Code
        MyInfoList.Label.Value = MMessage.FindMessage(EGDDomain.ECNDInfoList, Type)
        MyInfoList.Type = Type

        Call MyInfoList.AddNew(False)

    End Sub

    ''' <summary>
    ''' Add new infolistitem
    ''' </summary>
    ''' <param name="InfoList_Code">Code of infolist</param>
    ''' <param name="Code">Code of infolistitem</param>
    ''' <param name="Label">Label of infolistitem</param>
    Private Sub AddNewInfoListItem(ByVal InfoList_Code As String, ByVal Code As String, ByVal Label As String)

        Dim MyInfoListItem As New GInfoListItem

        ' Items always belong to this instance's Code. InfoList_Code ties each one to a list
        ' created by AddNewInfoList, and the insert result is discarded.
        MyInfoListItem.CompanyCode.Value = mvarCode.Value
        MyInfoListItem.InfoList_Code.Value = InfoList_Code
        MyInfoListItem.Code.Value = Code
        MyInfoListItem.Label.Value = Label

        Call MyInfoListItem.AddNew(False)

    End Sub

    ''' <summary>
    ''' Add new infolistitem
    ''' </summary>
    ''' <param name="InfoList_Code">Code of infolist</param>
    ''' <param name="MCode">Code of infolistitem</param>
    ''' <param name="MLabel">Label of infolistitem</param>
    Private Sub AddNewInfoListItem(ByVal InfoList_Code As String, ByVal MCode As EInfoListItemCode, ByVal MLabel As EInfoListItemLabel)

        ' Resolves both members through the item code and item label message domains, then calls
        ' the string overload. Example: EILICCTYPEHotel (0) and EILILHotel (6) fetch message 0
        ' from the code domain and message 6 from the label domain.
        AddNewInfoListItem(InfoList_Code, MMessage.FindMessage(MyDomainInfoListItemCode, MCode), MMessage.FindMessage(MyDomainInfoListItemLabel, MLabel))

    End Sub

    ''' <summary>
    ''' Visible is always set True. ProcessType arrives as a Boolean and is converted to
    ''' EMoreInfoProcess, where True becomes -1 and False becomes 0; every call here passes False,
    ''' which gives 0.
    ''' </summary>
    Private Sub AddNewMoreInfo(ByVal CompanyCode As String _
                                 , ByVal Code As String _
                                 , ByVal InfoListCode As String _
                                 , ByVal InfoListCompanyCode As String _
                                 , ByVal Label As String _
                                 , ByVal MinLength As Short _
                                 , ByVal MaxLength As Short _
                                 , ByVal Format_Renamed As String _
                                 , ByVal MIType As EMoreInfoType _
                                 , ByVal FreeEdit As Boolean _
                                 , ByVal MultiLine As Boolean _
                                 , ByVal ProcessType As Boolean _
                                 , ByVal InfoSys As Boolean _
                                 , ByVal InsertDate As Date _
                                 , ByVal UpdateDate As Date)

        Dim MyMoreInfo As New GMoreInfo

        MyMoreInfo.CompanyCode.Value = CompanyCode
        MyMoreInfo.Code.Value = Code
        MyMoreInfo.InfoListCode.Value = InfoListCode
        MyMoreInfo.InfoList_CompanyCode.Value = InfoListCompanyCode
        MyMoreInfo.Label.Value = Label
        MyMoreInfo.MinLength = MinLength
        MyMoreInfo.MaxLength = MaxLength
        MyMoreInfo.Format.Value = Format_Renamed
        MyMoreInfo.MIType = MIType
        MyMoreInfo.FreeEdit.Value = FreeEdit
        MyMoreInfo.MultiLine.Value = MultiLine
        MyMoreInfo.ProcessType = CType(ProcessType, EMoreInfoProcess)
        MyMoreInfo.InfoSys.Value = InfoSys
        MyMoreInfo.Visible.Value = True
        MyMoreInfo.InsertDate.Value = InsertDate
        MyMoreInfo.UpdateDate.Value = UpdateDate
        ' no cascading.
        Call MyMoreInfo.AddNew(False)

    End Sub

    ''' <summary>
    ''' Add Data Presentation after create company
    ''' </summary>
    ''' <param name="companyCode">Company code</param>
    ''' <param name="dataType">Data Presentation To create</param>
    ''' <returns>Adding in sucess</returns>
    Private Function AddNewDataPresentation(ByVal companyCode As GBasic.GBString, ByVal dataType As EDataType) As Boolean

        Dim Data As New GDataPresentation

        ' Every presentation uses ERName. Unlike the other seeding helpers, this insert is called
        ' with True.
        Data.CompanyCode = companyCode
        Data.DataType = dataType
        Data.Representation = ERepresentation.ERName

        ' Only the payment presentation gets a custom sort order, after
        ' GDI.UpdatePaymentTypeSortOrder has been given the payment types inserted earlier.
        If dataType = EDataType.EDTPayment Then
            GDI.UpdatePaymentTypeSortOrder(_paymentTypesOrder, True)
            Data.SortOrder = ESortOrder.ESOCustom
        Else
            Data.SortOrder = ESortOrder.ESORepresentation
        End If

        ' The caller, InitFirstCompany, ignores this result.
        AddNewDataPresentation = Data.AddNew(True)

    End Function

    ''' <summary>
    ''' Gives most fields a defined start: empty strings, zero counters, Status 1, Valid True, both
    ''' dates Now, calendar types ECATNone, UseTax True and B2BOrderBy EOCCCode. Fields not set
    ''' here, such as the mail server texts, SecondCurrency and the FreeBook pairs, keep the Value
    ''' of a fresh wrapper.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        mvarCode.Value = ""
        mvarName.Value = ""
        mvarAddress1.Value = ""
        mvarAddress2.Value = ""
        mvarAddress3.Value = ""
        mvarPostCode.Value = ""
        mvarTown.Value = ""
        mvarCountry.Value = ""
        mvarTelephonNumber.Value = ""
        mvarFaxNumber.Value = ""
        mvarMail.Value = ""
        mvarContactName.Value = ""
        mvarExternRef.Value = ""
        mvarActivityCode.Value = ""
        mvarLegalStatus.Value = ""
        mvarCapital.Value = ""
        mvarComment.Value = ""

        mvarAutorisation = 0
        mvarCashDeskLimit = 0

        mvarActCalendar_Code.Value = ""
        mvarActCalendar_CompanyCode.Value = ""
        mvarDayCalendar_Code.Value = ""
        mvarDayCalendar_CompanyCode.Value = ""
        mvarWeaCalendar_Code.Value = ""
        mvarWeaCalendar_CompanyCode.Value = ""

        mvarStatus = 1
        mvarValid.Value = True

        ' Both dates take the construction time. ValidateUpdate later restamps UpdateDate with
        ' Now.
        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now
        mvarDuplicateSupport_CompanyCode.Value = ""
        mvarDuplicateSupport_Code.Value = ""
        mvarReceiptSupport_CompanyCode.Value = ""
        mvarReceiptSupport_Code.Value = ""
        mvarCDuplicateSupport_CompanyCode.Value = ""
        mvarCDuplicateSupport_Code.Value = ""
        mvarPriceGroup_CompanyCode.Value = ""
        mvarPriceGroup_Code.Value = ""
        mvarActCalendar_Type.Value = GDeclaration.ECalendarType.ECATNone
        mvarWeaCalendar_Type.Value = GDeclaration.ECalendarType.ECATNone
        mvarDayCalendar_Type.Value = GDeclaration.ECalendarType.ECATNone
        mvarLogo = Nothing
        mvarTaxID.Value = ""
        mvarWithDongle.Value = False
        mvarCDKOrderLimit = 0
        mvarUseTax.Value = True
        mvarB2BOrderBy = EOrderContractCustomer.EOCCCode

        mvarMailServerPort = 0

    End Sub

    ''' <summary>
    ''' Every instance starts from these defaults before being filled, including the empty ones
    ''' GetAllCompanies and GetCompanyByCode hand to MCompany.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Class_Initialize_Renamed()

    End Sub

    Public Function DeleteAllIbanLink() As Boolean
        ' Removes every IBAN link stored for this company's code.
        Return MCompany.DeleteAllIbanLink(mvarCode)
    End Function

    Public Function AddAnIban(ByRef pAccountCode As GBasic.GBString) As Boolean
        ' Passes this company's code both as the first and as the third argument, with the account
        ' code between them.
        Return MCompany.AddAnIban(mvarCode, pAccountCode, mvarCode)
    End Function

    Public Function FindConfigDataSuppliers(ByRef SupplierCompanyCodes As GCollectionGCompanyCode) As Boolean
        ' The two finders differ only in which of the two flag arguments gets True; the other gets
        ' Nothing. Both fill the ByRef collection from this company's links.
        Return MCompany.FindAllCompanyLink(mvarCode, New GBasic.GBBoolean(True), Nothing, SupplierCompanyCodes)
    End Function


    Public Function FindExploitDataSuppliers(ByRef SupplierCompanyCodes As GCollectionGCompanyCode) As Boolean
        Return MCompany.FindAllCompanyLink(mvarCode, Nothing, New GBasic.GBBoolean(True), SupplierCompanyCodes)
    End Function

    ''' <summary>
    ''' Example: a company linked only to itself has Count 1 and returns False, and one extra
    ''' supplier makes it True. The count is current only after InitCompanySuppliers has run.
    ''' </summary>
    Public Function IsOtherConfigSuppliers() As Boolean
        Return ConfigCompanys.Count > 1
    End Function

    Public Function IsOtherExploitSuppliers() As Boolean
        Return ExploitCompanys.Count > 1
    End Function

    Public Sub InitCompanySuppliers()
        ' Fills both supplier collections in place. The results of both lookups are discarded.
        Me.FindConfigDataSuppliers(Me.ConfigCompanys)

        Me.FindExploitDataSuppliers(Me.ExploitCompanys)
    End Sub

    Public Function DeleteAllCompanySupplier(ByVal GCommit As Boolean) As Boolean
        ' Removes every company link of this code, including the self-link AddNew creates.
        Return MCompany.DeleteAllCompanyLink(mvarCode, GCommit)
    End Function

    Public Function ConfigCodeToSQLEgal(ByVal WithSuppliers As Boolean) As String
        ' With WithSuppliers True, the text comes from the collection InitCompanySuppliers fills,
        ' so that must run first. Otherwise it comes from Code alone.
        If WithSuppliers Then
            Return mvarConfigCompanys.VBToSQLEgal
        Else
            Return mvarCode.VBtoSQLEgal
        End If
    End Function

    Public Function ConfigCodeToSQLDiff(ByVal WithSuppliers As Boolean) As String
        ' Same choice as ConfigCodeToSQLEgal, producing the Diff form from the configuration
        ' suppliers or from Code.
        If WithSuppliers Then
            Return mvarConfigCompanys.VBToSQLDiff
        Else
            Return mvarCode.VBtoSQLDiff
        End If
    End Function

    Public Function ExploitCodeToSQLEgal(ByVal WithSuppliers As Boolean) As String
        ' Uses the exploitation supplier collection when WithSuppliers is True, otherwise Code
        ' alone.
        If WithSuppliers Then
            Return mvarExploitCompanys.VBToSQLEgal
        Else
            Return mvarCode.VBtoSQLEgal
        End If
    End Function

    Public Function ExploitCodeToSQLDiff(ByVal WithSuppliers As Boolean) As String
        ' Diff form of ExploitCodeToSQLEgal, with the same choice between the exploitation
        ' suppliers and Code.
        If WithSuppliers Then
            Return mvarExploitCompanys.VBToSQLDiff
        Else
            Return mvarCode.VBtoSQLDiff
        End If
    End Function

    Public Function DeleteLocalizedLabels(ByVal GCommit As Boolean) As Boolean
        ' Company labels are keyed with the company code in both key positions and 0 in the third,
        ' the same key that FindCompanyLabel and FindAllLabels use.
        Return MLocalizedLabel.DeleteAll(Me.Code, Code, 0, ELocalizationObjectType.ECompany, GCommit)
    End Function

    Public Function DeleteLocalizedLabel(ByVal Language As GDeclaration.EListLanguage, ByVal GCommit As Boolean) As Boolean
        ' Same key as DeleteLocalizedLabels, limited to one language.
        Return MLocalizedLabel.DeleteAll(Me.Code, Code, 0, ELocalizationObjectType.ECompany, Language, GCommit)
    End Function

    Public Function AddNewLocalizedLabel(ByVal LabelView As GLabelView, ByVal GCommit As Boolean) As Boolean
        ' Stores the label under the same company-code, company-code, 0 key that FindCompanyLabel
        ' reads.
        Return MLocalizedLabel.AddNew(Me.Code, Code, 0, LabelView, ELocalizationObjectType.ECompany, GCommit)
    End Function

    ''' <summary>
    ''' Fallback order: a localized label in the expected language, then one in GDI.DefaultLanguage,
    ''' then the company's Name tagged with the default language. It returns False only when no
    ''' label exists and the company is not found. Label must already be an object, because the
    ''' fallback sets its fields rather than creating one.
    ''' </summary>
    Public Shared Function FindBestLabel(ByVal CompanyCode As GBasic.GBString, ByVal ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        Dim LeCompany As New GCompany
        If GCompany.FindBestLocalizedLabel(CompanyCode, ExpectedLanguage, Label) Then
            Return True
        Else
            If GDI.FindCompany(CompanyCode, LeCompany) Then
                Label.Label = LeCompany.Name.Value
                Label.Language = GDI.DefaultLanguage
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Takes an already loaded company, so the fallback uses Company.Name with no store lookup, and
    ''' the method always returns a label object.
    ''' </summary>
    Public Shared Function FindBestLabel(ByVal Company As GCompany, ByVal ExpectedLanguage As GDeclaration.EListLanguage) As GLabelView
        Dim Label As New GLabelView

        If Not FindBestLocalizedLabel(Company.Code, ExpectedLanguage, Label) Then
            Label.Label = Company.Name.Value
            Label.Language = GDI.DefaultLanguage
        End If

        Return Label

    End Function

    Private Shared Function FindBestLocalizedLabel(ByVal CompanyCode As GBasic.GBString, ByVal ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        If FindCompanyLabel(CompanyCode, ExpectedLanguage, Label) Then
            Return True
        Else
            ' Skips the second lookup when the expected language already is the default one.
            ' Example: default French with English expected tries English and then French.
            If ExpectedLanguage <> GDI.DefaultLanguage AndAlso FindCompanyLabel(CompanyCode, GDI.DefaultLanguage, Label) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Shared Function FindCompanyLabel(ByVal CompanyCode As GBasic.GBString, ByVal Language As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        ' Reads one label under the company-code, company-code, 0 key for the given language.
        Return MLocalizedLabel.Find(CompanyCode, CompanyCode, 0, Language, ELocalizationObjectType.ECompany, Label)
    End Function

    Public Shared Function FindAllLabels(ByVal CompanyCode As GBasic.GBString) As GLabelView()
        ' Returns the labels in every language stored under that same key.
        Return MLocalizedLabel.FindAll(CompanyCode, CompanyCode, 0, ELocalizationObjectType.ECompany)
    End Function

End Class
