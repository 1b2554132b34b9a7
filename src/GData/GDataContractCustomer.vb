' Holds one contract customer record in memory and builds selection lists of contract customers
' from the ContractCustomer table. The shared MakeItemList methods assemble SQL limited to a
' company scope, take their ordering and a sort flag from GetOrderBy, and pass the query to
' GItemList.MakeListCodeAndCompany. AddNew, Update and Delete first run the private validation
' chain and only then hand the instance to GGlobal.MContractCustomer for storage. Find, FindFirst
' and FindNext ask the same manager to fill this instance. The constructor resets most fields to
' defaults through Class_Initialize_Renamed, and ToString formats the record the same way
' GetOrderBy sorts it.
Option Strict Off
Option Explicit On

Imports GBasic.GBasic.ADODB
Imports System.Globalization
Imports GBasic
Imports GBasic.GBasic
''' <summary>
''' Marked Serializable, so .NET serialization can copy the whole instance, including every private
''' field below.
''' </summary>
<Serializable()> Public Class GContractCustomer
	
	'UPGRADE_NOTE: Class_Initialize was upgraded to Class_Initialize_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
	
	Private mvarCompanyCode As New GBasic.GBString 'local copy
	''' <summary>
	''' Code together with CompanyCode is the key used by Find, AddLinkInvoiceGroup and
	''' GetInvoiceGroups, and Mandatory rejects the record when either one is empty.
	''' </summary>
	Private mvarCode As New GBasic.GBString 'local copy
	Private mvarName As New GBasic.GBString 'local copy
	Private mvarAddress1 As New GBasic.GBString 'local copy
	Private mvarAddress2 As New GBasic.GBString 'local copy
	Private mvarAddress3 As New GBasic.GBString 'local copy
	Private mvarPostCode As New GBasic.GBString 'local copy
	Private mvarTown As New GBasic.GBString 'local copy
	Private mvarCountry As New GBasic.GBString 'local copy
	Private mvarTelephonNumber As New GBasic.GBString 'local copy
	Private mvarFaxNumber As New GBasic.GBString 'local copy
	Private mvarMail As New GBasic.GBString 'local copy
	Private mvarContactName As New GBasic.GBString 'local copy
	Private mvarContactSurName As New GBasic.GBString 'local copy
	Private mvarContactJob As New GBasic.GBString 'local copy
	Private mvarExternRef As New GBasic.GBString 'local copy
	Private mvarActivityCode As New GBasic.GBString 'local copy
	Private mvarLegalStatus As New GBasic.GBString 'local copy
	Private mvarComment As New GBasic.GBString 'local copy
	''' <summary>
	''' Each referenced code in this class comes in a pair: a _CompanyCode field and a code field.
	''' MakeItemListFromCustomerType filters on both CustomerType columns together.
	''' </summary>
	Private mvarCustomerType_CompanyCode As New GBasic.GBString 'local copy
	Private mvarCustomerType As New GBasic.GBString 'local copy
	Private mvarDateOfPayment_CompanyCode As New GBasic.GBString 'local copy
	Private mvarDateOfPayment As New GBasic.GBString 'local copy
	Private mvarDateOfPaymentType_CompanyCode As New GBasic.GBString 'local copy
	Private mvarDateOfPaymentType As New GBasic.GBString 'local copy
	Private mvarBillingPeriod_CompanyCode As New GBasic.GBString 'local copy
	Private mvarBillingPeriod As New GBasic.GBString 'local copy
	Private mvarDefaultPayment_CompanyCode As New GBasic.GBString 'local copy
	Private mvarDefaultPayment As New GBasic.GBString 'local copy
	Private mvarNationality_CompanyCode As New GBasic.GBString 'local copy
	Private mvarNationality As New GBasic.GBString 'local copy
	''' <summary>
	''' The constructor sets CashDeskPayment to True, while it sets NumberOfVoucher, OrderEntry and
	''' InvoicingWithGroup to False.
	''' </summary>
	Private mvarCashDeskPayment As New GBasic.GBBoolean 'local copy
	Private mvarNumberOfVoucher As New GBasic.GBBoolean 'local copy
	Private mvarOrderEntry As New GBasic.GBBoolean 'local copy
	Private mvarInvoicingWithGroup As New GBasic.GBBoolean 'local copy
	''' <summary>
	''' A plain enum rather than a GBasic wrapper. The constructor sets it to ECCUTNone.
	''' </summary>
	Private mvarContractType As GDeclaration.EContractCUType 'local copy
	Private mvarActCalendar_Code As New GBasic.GBString 'local copy
	Private mvarActCalendar_CompanyCode As New GBasic.GBString 'local copy
	Private mvarActCalendar_Type As New GBasic.GBEnum 'local copy
	''' <summary>
	''' A plain Byte that the constructor sets to 0. No other code in this class reads it or checks
	''' its range.
	''' </summary>
	Private mvarStatus As Byte 'local copy
	''' <summary>
	''' When Valid is False, ValidateContractCustomerSale fails straight away. The constructor sets
	''' it to True.
	''' </summary>
	Private mvarValid As New GBasic.GBBoolean 'local copy
	''' <summary>
	''' The constructor stamps InsertDate and UpdateDate with Now. Only UpdateDate is stamped again,
	''' by ValidateUpdate.
	''' </summary>
	Private mvarInsertDate As New GBasic.GBDate 'local copy
	Private mvarUpdateDate As New GBasic.GBDate 'local copy
	''' <summary>
	''' The B-prefixed fields are a second address and contact set. MakeItemListWithMail treats a
	''' customer as reachable by mail if either Mail or BMail is non-null.
	''' </summary>
	Private mvarBAddress1 As New GBasic.GBString 'local copy
	Private mvarBAddress2 As New GBasic.GBString 'local copy
	Private mvarBAddress3 As New GBasic.GBString 'local copy
	Private mvarBPostCode As New GBasic.GBString 'local copy
	Private mvarBTown As New GBasic.GBString 'local copy
	Private mvarBCountry As New GBasic.GBString 'local copy
	Private mvarBTelephonNumber As New GBasic.GBString 'local copy
	Private mvarBFaxNumber As New GBasic.GBString 'local copy
	Private mvarBMail As New GBasic.GBString 'local copy
	Private mvarBContactName As New GBasic.GBString 'local copy
	Private mvarGroup_Code As New GBasic.GBString 'local copy
	Private mvarGroup_CompanyCode As New GBasic.GBString 'local copy
	Private mvarGroup_Type As New GBasic.GBString 'local copy
	''' <summary>
	''' Class_Initialize_Renamed does not reset the PaymentGroup fields, so they keep whatever value
	''' a freshly created GBString holds.
	''' </summary>
	Private mvarPaymentGroup_Code As New GBasic.GBString 'local copy
	Private mvarPaymentGroup_CompanyCode As New GBasic.GBString 'local copy
	Private mvarPaymentGroup_Type As New GBasic.GBString 'local copy
	Private mvarContract_CompanyCode As New GBasic.GBString 'local copy
	Private mvarContract_Code As New GBasic.GBString 'local copy
	''' <summary>
	''' The constructor does not reset the Account fields either.
	''' </summary>
	Private mvarAccountCompanyCode As New GBasic.GBString 'local copy
	Private mvarAccountCode As New GBasic.GBString 'local copy
	Private mvarTaxID As New GBasic.GBString 'local copy
	
	'DeliveryNote Options
	Private mvarDeliveryNoteValid As New GBasic.GBBoolean
	''' <summary>
	''' Both delivery-note layouts start at EDNPNone, and the copy count starts at 0.
	''' </summary>
	Private mvarSmallDeliveryNote As GDeclaration.EDeliveryNoteProperties
	Private mvarBigDeliveryNote As GDeclaration.EDeliveryNoteProperties
	Private mvarDeliveryNoteCopyQuantity As Integer
	
	''' <summary>
	''' This is a separate field from mvarExternRef and has its own ExternalRef property. Unlike
	''' mvarExternRef, it is not reset in Class_Initialize_Renamed.
	''' </summary>
	Private mvarExternalRef As New GBasic.GBString
	
	'sort field
	Private mvarSortOrder As Long
	
	''' <summary>
	''' The DunningDate pair is also left out of Class_Initialize_Renamed.
	''' </summary>
	Private mvarDunningDate_CompanyCode As New GBasic.GBString
	Private mvarDunningDate_Code As New GBasic.GBString
    ''' <summary>
    ''' The constructor sets the RideContract pair to String.Empty.
    ''' </summary>
    Private mvarRideContract_Code As New GBasic.GBString
    Private mvarRideContract_CompanyCode As New GBasic.GBString

    ''' <summary>
    ''' The constructor sets this to True.
    ''' </summary>
    Private mvarTermPaymentForInternet As New GBasic.GBBoolean

    ''' <summary>
    ''' Builds a list whose entries show the code. MakeItemListWithoutCode is the same list with
    ''' displayCode set to False.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return MakeItemList_(Company, WithSuppliers, True)
    End Function

    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return MakeItemList_(Company, WithSuppliers, False)
    End Function

    ''' <summary>
    ''' Translates the company's B2B customer presentation into an ORDER BY list, written to
    ''' orderByQuery. It returns True only for ERCodeName. Example: with ERNameCode, orderByQuery
    ''' becomes "Name, Code" and the result is False.
    ''' </summary>
    Private Shared Function GetOrderBy(ByVal companyCode As GBasic.GBString, ByRef orderByQuery As String) As Boolean
        Dim SortOrderMethod As Boolean = False
        Dim CompanyDP As GDataPresentation = GDataProxy.GetDataPresentation(companyCode.Value, GDeclaration.EDataType.EDTB2BCustomer)
        ' With no presentation found, orderByQuery keeps the value the caller passed in, or Name if
        ' that is empty, and the result is False.
        If Not CompanyDP Is Nothing Then
            ' The flag is computed before the Select, so it stays False for ERName and ERNameCode
            ' even though both of those still set an ordering.
            SortOrderMethod = (CompanyDP.Representation = GDeclaration.ERepresentation.ERCodeName)
            Select Case CompanyDP.Representation
                Case GDeclaration.ERepresentation.ERName
                    orderByQuery = "Name"
                Case GDeclaration.ERepresentation.ERCodeName
                    orderByQuery = "Code, Name"
                Case GDeclaration.ERepresentation.ERNameCode
                    orderByQuery = "Name, Code"
            End Select
        End If
        ' This also covers a presentation whose Representation matches none of the three cases
        ' above. orderByQuery then stays empty and falls back to Name.
        If String.IsNullOrEmpty(orderByQuery) Then
            orderByQuery = "Name"
        End If
        Return SortOrderMethod
    End Function

    ''' <summary>
    ''' The company condition is whatever ConfigCodeToSQLEgal(WithSuppliers) appends directly after
    ''' the CompanyCode column name. Example: with ERCodeName the query ends in "ORDER BY Code,
    ''' Name, CompanyCode" and the sort flag is True. CompanyCode is always the last sort key, so
    ''' identical codes or names from different companies still come out in a fixed order.
    ''' </summary>
    Public Shared Function MakeItemList_(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByVal displayCode As Boolean) As GBasic.GItemList
        Dim Query As String
        Dim OrderByQuery As String = String.Empty
        Dim SortOrderMethod As Boolean = GetOrderBy(Company.Code, OrderByQuery)
        Query = "SELECT Code, CompanyCode, Name FROM ContractCustomer WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers) & " ORDER BY " & OrderByQuery & ", CompanyCode"
        Return GItemList.MakeListCodeAndCompany(GGlobal.MDB, _
                                                SortOrderMethod, _
                                                Company.IsOtherConfigSuppliers(), _
                                                Query, "Code", "CompanyCode", "Name", displayCode)
    End Function
    ''' <summary>
    ''' Lists contract customers across all companies with no WHERE clause. The ordering still comes
    ''' from the presentation of the global GDI company. The company flag passed on is True only
    ''' when more than one company exists.
    ''' </summary>
    Public Shared Function MakeItemListAllCompanies() As GBasic.GItemList
        Dim Query As String
        Dim OrderByQuery As String = String.Empty
        Dim SortOrderMethod As Boolean = GetOrderBy(GGlobal.GDI.CompanyCode, OrderByQuery)
        Query = "SELECT Code, CompanyCode, Name FROM ContractCustomer ORDER BY " & OrderByQuery & ", CompanyCode"
        Return GItemList.MakeListCodeAndCompany(GGlobal.MDB, _
                                                SortOrderMethod, _
                                                (GGlobal.GDI.NumberOfCompany > 1), _
                                                Query, "Code", "CompanyCode", "Name")
    End Function

    Public Shared Function MakeItemListWithMail(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByVal displayCode As Boolean, ByVal e_mailable As Boolean) As GBasic.GItemList
        Dim Query As String
        Dim OrderByQuery As String = String.Empty
        Dim SortOrderMethod As Boolean = GetOrderBy(Company.Code, OrderByQuery)
        Query = "SELECT Code, CompanyCode, Name FROM ContractCustomer WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        ' Only NULL is tested. A row whose Mail or BMail holds an empty string therefore counts as
        ' mailable and is left out of the False branch.
        If e_mailable Then
            Query &= " AND (Mail IS NOT NULL OR BMail IS NOT NULL)"
        Else
            Query &= " AND Mail IS NULL AND BMail IS NULL"
        End If
        Query &= " ORDER BY " & OrderByQuery & ", CompanyCode"
        Return GItemList.MakeListCodeAndCompany(GGlobal.MDB, _
                                                SortOrderMethod, _
                                                 Company.IsOtherConfigSuppliers(), _
                                                Query, "Code", "CompanyCode", "Name", displayCode)
    End Function

    ''' <summary>
    ''' This query has no ORDER BY and passes False as the sort flag, so the row order is whatever
    ''' the database returns. VBtoSQL renders True as a literal suited to the database type of
    ''' GGlobal.MDB.
    ''' </summary>
    Public Shared Function MakeItemListWithInvoicingWithGroup(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Dim Query As String
        Query = "SELECT Code, CompanyCode, Name FROM ContractCustomer WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers) & " AND InvoicingWithGroup=" & GBasic.GBBoolean.VBtoSQL(True, GGlobal.MDB.BaseType)
        Return GItemList.MakeListCodeAndCompany(GGlobal.MDB, _
                                                False, _
                                                Company.IsOtherConfigSuppliers(), _
                                                Query, "Code", "CompanyCode", "Name")
    End Function

    Public Shared Function MakeItemListFromCustomerType(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByVal displayCode As Boolean, ByVal contractCustomerTypeCompanyCode As GBasic.GBString, ByVal contractCustomerTypeCode As GBasic.GBString) As GBasic.GItemList
        Dim Query As String
        Dim OrderByQuery As String = String.Empty
        Dim SortOrderMethod As Boolean = GetOrderBy(Company.Code, OrderByQuery)
        Query = "SELECT Code, CompanyCode, Name FROM ContractCustomer WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        ' The type filter is applied only when both parts are non-empty. If either part is empty,
        ' the query instead returns customers with no type at all. Example: a company code with an
        ' empty type code yields only the untyped customers.
        If Not String.IsNullOrEmpty(contractCustomerTypeCompanyCode.Value) AndAlso Not String.IsNullOrEmpty(contractCustomerTypeCode.Value) Then
            Query &= " AND CustomerType_CompanyCode" & contractCustomerTypeCompanyCode.VBtoSQLEgal
            Query &= " AND CustomerType" & contractCustomerTypeCode.VBtoSQLEgal
        Else
            Query &= " AND CustomerType_CompanyCode IS NULL"
            Query &= " AND CustomerType IS NULL"
        End If
        Query &= " ORDER BY " & OrderByQuery & ", CompanyCode"
        Return GItemList.MakeListCodeAndCompany(GGlobal.MDB, _
                                                SortOrderMethod, _
                                                Company.IsOtherConfigSuppliers(), _
                                                Query, "Code", "CompanyCode", "Name", displayCode)
    End Function

    ''' <summary>
    ''' When validation fails, the record is not sent to the manager, False is returned, and the
    ''' error raised by Mandatory stays in GGlobal.GDI.Error. GCommit is taken ByRef here, whereas
    ''' Update and Delete take it ByVal.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim Ret As Boolean
        Ret = ValidateAddNew()
        If Ret Then
            Ret = GGlobal.MContractCustomer.AddNewContractCustomer(Me, GCommit)
        End If
        AddNew = Ret
    End Function

    ''' <summary>
    ''' Fills this instance from the row keyed by CompanyCode and Code and returns whether the
    ''' manager found it.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBasic.GBString, _
                         ByVal Code As GBasic.GBString) As Boolean
        Return GGlobal.MContractCustomer.FindContractCustomer(CompanyCode, Code, Me)
	End Function
    ''' <summary>
    ''' A shared lookup. It matches on the ExternalRef passed in, not on this instance's fields, and
    ''' can return several customers.
    ''' </summary>
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GGenericCollection(Of GContractCustomer)
        Return GGlobal.MContractCustomer.FindContractCustomerByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' Behaves like the two-argument overload with WithSuppliers set to True.
    ''' </summary>
    <Obsolete()> _
    Public Function FindFirst(ByVal CompanyCode As GBasic.GBString) As Boolean
        Dim Company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        ' If the company code is unknown, it returns False without calling the manager, and this
        ' instance is left unchanged.
        If Company Is Nothing Then
            Return False
        End If
        Return GGlobal.MContractCustomer.FindFirstContractCustomer(Company, True, Me)
    End Function

    Public Function FindFirst(ByVal CompanyCode As GBasic.GBString, ByVal WithSuppliers As Boolean) As Boolean
        Dim Company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If Company Is Nothing Then
            Return False
        End If
        Return GGlobal.MContractCustomer.FindFirstContractCustomer(Company, WithSuppliers, Me)
    End Function

    ''' <summary>
    ''' Passes no key, only this instance, so the manager decides which row comes next.
    ''' </summary>
    Public Function FindNext() As Boolean
        Return GGlobal.MContractCustomer.FindNextContractCustomer(Me)
    End Function

    ''' <summary>
    ''' ValidateDelete always returns True, so in practice Delete passes straight through to the
    ''' manager.
    ''' </summary>
    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Dim Ret As Boolean
        Ret = ValidateDelete()
        If Ret Then
            Ret = GGlobal.MContractCustomer.DeleteContractCustomer(Me, GCommit)
        End If
        Delete = Ret
    End Function


    ''' <summary>
    ''' Running ValidateUpdate first also stamps UpdateDate, so the stored row carries the time of
    ''' this call.
    ''' </summary>
    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Dim Ret As Boolean
        Ret = ValidateUpdate()
        If Ret Then
            Ret = GGlobal.MContractCustomer.UpdateContractCustomer(Me, GCommit)
        End If
        Update = Ret
    End Function

    ''' <summary>
    ''' Hands the instance to the manager with no validation step.
    ''' </summary>
    Public Function DeleteAllInvoiceGroups(ByVal GCommit As Boolean) As Boolean
        DeleteAllInvoiceGroups = GGlobal.MContractCustomer.DeleteAllInvoiceGroups(Me, GCommit)
End Function

''' <summary>
''' The link is keyed by this instance's current CompanyCode and Code, so both must already be set,
''' for example by Find.
''' </summary>
Public Function AddLinkInvoiceGroup(ByVal Group As GGroup, ByVal GCommit As Boolean) As Boolean
    AddLinkInvoiceGroup = GGlobal.MContractCustomer.AddLinkInvoiceGroup(CompanyCode, Code, Group, GCommit)
End Function

''' <summary>
''' Getters in this class return the stored field as it is, and setters replace the stored field
''' with the value given.
''' </summary>
Public Property TermPaymentForInternet() As GBasic.GBBoolean
    Get
        Return mvarTermPaymentForInternet
    End Get
    Set(ByVal Value As GBasic.GBBoolean)
        mvarTermPaymentForInternet = Value
    End Set
End Property

''' <summary>
''' A plain Long that the constructor does not reset. None of the queries built here use it, since
''' their ordering comes from GetOrderBy.
''' </summary>
Public Property SortOrder() As Long
    Get
        SortOrder = mvarSortOrder
    End Get
    Set(ByVal Value As Long)
        mvarSortOrder = Value
    End Set
End Property

Public Property ExternalRef() As GBasic.GBString
    Get
        ExternalRef = mvarExternalRef
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarExternalRef = Value
    End Set
End Property

Public Property DeliveryNoteCopyQuantity() As Integer
    Get
        DeliveryNoteCopyQuantity = mvarDeliveryNoteCopyQuantity
    End Get
    Set(ByVal Value As Integer)
        mvarDeliveryNoteCopyQuantity = Value
    End Set
End Property

Public Property BigDeliveryNote() As GDeclaration.EDeliveryNoteProperties
    Get
        BigDeliveryNote = mvarBigDeliveryNote
    End Get
    Set(ByVal Value As GDeclaration.EDeliveryNoteProperties)
        mvarBigDeliveryNote = Value
    End Set
End Property

Public Property SmallDeliveryNote() As GDeclaration.EDeliveryNoteProperties
    Get
        SmallDeliveryNote = mvarSmallDeliveryNote
    End Get
    Set(ByVal Value As GDeclaration.EDeliveryNoteProperties)
        mvarSmallDeliveryNote = Value
    End Set
End Property

Public Property DeliveryNoteValid() As GBasic.GBBoolean
    Get
        DeliveryNoteValid = mvarDeliveryNoteValid
    End Get
    Set(ByVal Value As GBasic.GBBoolean)
        mvarDeliveryNoteValid = Value
    End Set
End Property

''' <summary>
''' ValidateUpdate assigns .Value through this getter, which works because it returns the stored
''' GBDate object itself.
''' </summary>
Public Property UpdateDate() As GBasic.GBDate
    Get
        UpdateDate = mvarUpdateDate
    End Get
    Set(ByVal Value As GBasic.GBDate)
        mvarUpdateDate = Value
    End Set
End Property
Public Property InsertDate() As GBasic.GBDate
    Get
        InsertDate = mvarInsertDate
    End Get
    Set(ByVal Value As GBasic.GBDate)
        mvarInsertDate = Value
    End Set
End Property

''' <summary>
''' Read by ValidateContractCustomerSale as the first gate.
''' </summary>
Public Property Valid() As GBasic.GBBoolean
    Get
        Valid = mvarValid
    End Get
    Set(ByVal Value As GBasic.GBBoolean)
        mvarValid = Value
    End Set
End Property

Public Property OrderEntry() As GBasic.GBBoolean
    Get
        OrderEntry = mvarOrderEntry
    End Get
    Set(ByVal Value As GBasic.GBBoolean)
        mvarOrderEntry = Value
    End Set
End Property

''' <summary>
''' The plain byte status, which is 0 after construction.
''' </summary>
Public Property Status() As Byte
    Get
        Status = mvarStatus
    End Get
    Set(ByVal Value As Byte)
        mvarStatus = Value
    End Set
End Property

Public Property ActCalendar_CompanyCode() As GBasic.GBString
    Get
        ActCalendar_CompanyCode = mvarActCalendar_CompanyCode
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarActCalendar_CompanyCode = Value
    End Set
End Property

''' <summary>
''' When this code is empty, ValidateContractCustomerSale skips the calendar check entirely.
''' </summary>
Public Property ActCalendar_Code() As GBasic.GBString
    Get
        ActCalendar_Code = mvarActCalendar_Code
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarActCalendar_Code = Value
    End Set
End Property

''' <summary>
''' ValidateContractCustomerSale passes its .Value to FindCalendar together with the company code
''' and calendar code. The constructor sets it to 0.
''' </summary>
Public Property ActCalendar_Type() As GBasic.GBEnum
    Get
        ActCalendar_Type = mvarActCalendar_Type
    End Get
    Set(ByVal Value As GBasic.GBEnum)
        mvarActCalendar_Type = Value
    End Set
End Property

Public Property Comment() As GBasic.GBString
    Get
        Comment = mvarComment
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarComment = Value
    End Set
End Property

Public Property LegalStatus() As GBasic.GBString
    Get
        LegalStatus = mvarLegalStatus
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarLegalStatus = Value
    End Set
End Property

Public Property TaxID() As GBasic.GBString
    Get
        TaxID = mvarTaxID
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarTaxID = Value
    End Set
End Property

Public Property ActivityCode() As GBasic.GBString
    Get
        ActivityCode = mvarActivityCode
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarActivityCode = Value
    End Set
End Property

Public Property Group_CompanyCode() As GBasic.GBString
    Get
        Group_CompanyCode = mvarGroup_CompanyCode
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarGroup_CompanyCode = Value
    End Set
End Property


Public Property Group_Type() As GBasic.GBString
    Get
        Group_Type = mvarGroup_Type
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarGroup_Type = Value
    End Set
End Property

Public Property Group_Code() As GBasic.GBString
    Get
        Group_Code = mvarGroup_Code
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarGroup_Code = Value
    End Set
End Property

Public Property PaymentGroup_CompanyCode() As GBasic.GBString
    Get
        PaymentGroup_CompanyCode = mvarPaymentGroup_CompanyCode
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarPaymentGroup_CompanyCode = Value
    End Set
End Property

Public Property PaymentGroup_Type() As GBasic.GBString
    Get
        PaymentGroup_Type = mvarPaymentGroup_Type
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarPaymentGroup_Type = Value
    End Set
End Property

Public Property PaymentGroup_Code() As GBasic.GBString
    Get
        PaymentGroup_Code = mvarPaymentGroup_Code
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarPaymentGroup_Code = Value
    End Set
End Property

Public Property ExternRef() As GBasic.GBString
    Get
        ExternRef = mvarExternRef
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarExternRef = Value
    End Set
End Property

Public Property ContactJob() As GBasic.GBString
    Get
        ContactJob = mvarContactJob
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarContactJob = Value
    End Set
End Property

Public Property ContactSurName() As GBasic.GBString
    Get
        ContactSurName = mvarContactSurName
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarContactSurName = Value
    End Set
End Property

Public Property ContactName() As GBasic.GBString
    Get
        ContactName = mvarContactName
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarContactName = Value
    End Set
End Property


Public Property Nationality_CompanyCode() As GBasic.GBString
    Get
        Nationality_CompanyCode = mvarNationality_CompanyCode
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarNationality_CompanyCode = Value
    End Set
End Property

Public Property Nationality() As GBasic.GBString
    Get
        Nationality = mvarNationality
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarNationality = Value
    End Set
End Property

''' <summary>
''' MakeItemListFromCustomerType filters customers on this column and CustomerType together.
''' </summary>
Public Property CustomerType_CompanyCode() As GBasic.GBString
    Get
        CustomerType_CompanyCode = mvarCustomerType_CompanyCode
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarCustomerType_CompanyCode = Value
    End Set
End Property

Public Property CustomerType() As GBasic.GBString
    Get
        CustomerType = mvarCustomerType
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarCustomerType = Value
    End Set
End Property

Public Property DateOfPayment_CompanyCode() As GBasic.GBString
    Get
        DateOfPayment_CompanyCode = mvarDateOfPayment_CompanyCode
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarDateOfPayment_CompanyCode = Value
    End Set
End Property

Public Property DateOfPayment() As GBasic.GBString
    Get
        DateOfPayment = mvarDateOfPayment
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarDateOfPayment = Value
    End Set
End Property

Public Property DateOfPaymentType_CompanyCode() As GBasic.GBString
    Get
        DateOfPaymentType_CompanyCode = mvarDateOfPaymentType_CompanyCode
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarDateOfPaymentType_CompanyCode = Value
    End Set
End Property

Public Property DateOfPaymentType() As GBasic.GBString
    Get
        DateOfPaymentType = mvarDateOfPaymentType
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarDateOfPaymentType = Value
    End Set
End Property


Public Property BillingPeriod_CompanyCode() As GBasic.GBString
    Get
        BillingPeriod_CompanyCode = mvarBillingPeriod_CompanyCode
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarBillingPeriod_CompanyCode = Value
    End Set
End Property

Public Property BillingPeriod() As GBasic.GBString
    Get
        BillingPeriod = mvarBillingPeriod
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarBillingPeriod = Value
    End Set
End Property

Public Property DefaultPayment_CompanyCode() As GBasic.GBString
    Get
        DefaultPayment_CompanyCode = mvarDefaultPayment_CompanyCode
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarDefaultPayment_CompanyCode = Value
    End Set
End Property

Public Property DefaultPayment() As GBasic.GBString
    Get
        DefaultPayment = mvarDefaultPayment
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarDefaultPayment = Value
    End Set
End Property
''' <summary>
''' MakeItemListWithMail tests this column, and BMail, only for NULL.
''' </summary>
Public Property Mail() As GBasic.GBString
    Get
        Mail = mvarMail
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarMail = Value
    End Set
End Property

Public Property FaxNumber() As GBasic.GBString
    Get
        FaxNumber = mvarFaxNumber
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarFaxNumber = Value
    End Set
End Property

Public Property TelephonNumber() As GBasic.GBString
    Get
        TelephonNumber = mvarTelephonNumber
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarTelephonNumber = Value
    End Set
End Property

Public Property Country() As GBasic.GBString
    Get
        Country = mvarCountry
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarCountry = Value
    End Set
End Property

Public Property Town() As GBasic.GBString
    Get
        Town = mvarTown
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarTown = Value
    End Set
End Property

Public Property PostCode() As GBasic.GBString
    Get
        PostCode = mvarPostCode
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarPostCode = Value
    End Set
End Property

Public Property Address3() As GBasic.GBString
    Get
        Address3 = mvarAddress3
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarAddress3 = Value
    End Set
End Property

Public Property Address2() As GBasic.GBString
    Get
        Address2 = mvarAddress2
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarAddress2 = Value
    End Set
End Property


Public Property Address1() As GBasic.GBString
    Get
        Address1 = mvarAddress1
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarAddress1 = Value
    End Set
End Property


Public Property Name() As GBasic.GBString
    Get
        Name = mvarName
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarName = Value
    End Set
End Property


''' <summary>
''' Checked by Mandatory, and used together with CompanyCode as the record key and in the text
''' produced by ToString.
''' </summary>
Public Property Code() As GBasic.GBString
    Get
        Code = mvarCode
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarCode = Value
    End Set
End Property


''' <summary>
''' ToString and GetOrderBy use this company code to look up the presentation that decides the
''' display format and sorting.
''' </summary>
Public Property CompanyCode() As GBasic.GBString
    Get
        CompanyCode = mvarCompanyCode
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarCompanyCode = Value
    End Set
End Property


''' <summary>
''' Defaults to True, unlike the other flags in this block.
''' </summary>
Public Property CashDeskPayment() As GBasic.GBBoolean
    Get
        CashDeskPayment = mvarCashDeskPayment
    End Get
    Set(ByVal Value As GBasic.GBBoolean)
        mvarCashDeskPayment = Value
    End Set
End Property


Public Property NumberOfVoucher() As GBasic.GBBoolean
    Get
        NumberOfVoucher = mvarNumberOfVoucher
    End Get
    Set(ByVal Value As GBasic.GBBoolean)
        mvarNumberOfVoucher = Value
    End Set
End Property

''' <summary>
''' MakeItemListWithInvoicingWithGroup selects only rows where this column is True.
''' </summary>
Public Property InvoicingWithGroup() As GBasic.GBBoolean
    Get
        InvoicingWithGroup = mvarInvoicingWithGroup
    End Get
    Set(ByVal Value As GBasic.GBBoolean)
        mvarInvoicingWithGroup = Value
    End Set
End Property


''' <summary>
''' Holds the enum value directly, with no wrapper and no null state.
''' </summary>
Public Property ContractType() As GDeclaration.EContractCUType
    Get
        ContractType = mvarContractType
    End Get
    Set(ByVal Value As GDeclaration.EContractCUType)
        mvarContractType = Value
    End Set
End Property

Public Property BContactName() As GBasic.GBString
    Get
        BContactName = mvarBContactName
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarBContactName = Value
    End Set
End Property

''' <summary>
''' Used as the alternative to Mail when deciding whether a customer can be mailed.
''' </summary>
Public Property BMail() As GBasic.GBString
    Get
        BMail = mvarBMail
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarBMail = Value
    End Set
End Property

Public Property BFaxNumber() As GBasic.GBString
    Get
        BFaxNumber = mvarBFaxNumber
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarBFaxNumber = Value
    End Set
End Property

Public Property BTelephonNumber() As GBasic.GBString
    Get
        BTelephonNumber = mvarBTelephonNumber
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarBTelephonNumber = Value
    End Set
End Property

Public Property BCountry() As GBasic.GBString
    Get
        BCountry = mvarBCountry
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarBCountry = Value
    End Set
End Property

Public Property BTown() As GBasic.GBString
    Get
        BTown = mvarBTown
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarBTown = Value
    End Set
End Property

Public Property BPostCode() As GBasic.GBString
    Get
        BPostCode = mvarBPostCode
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarBPostCode = Value
    End Set
End Property

Public Property BAddress3() As GBasic.GBString
    Get
        BAddress3 = mvarBAddress3
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarBAddress3 = Value
    End Set
End Property

Public Property BAddress2() As GBasic.GBString
    Get
        BAddress2 = mvarBAddress2
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarBAddress2 = Value
    End Set
End Property

Public Property BAddress1() As GBasic.GBString
    Get
        BAddress1 = mvarBAddress1
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarBAddress1 = Value
    End Set
End Property

Public Property Contract_Code() As GBasic.GBString
    Get
        Contract_Code = mvarContract_Code
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarContract_Code = Value
    End Set
End Property

Public Property Contract_CompanyCode() As GBasic.GBString
    Get
        Contract_CompanyCode = mvarContract_CompanyCode
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarContract_CompanyCode = Value
    End Set
End Property
''' <summary>
''' The constructor does not reset this pair.
''' </summary>
Public Property AccountCode() As GBasic.GBString
    Get
        AccountCode = mvarAccountCode
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarAccountCode = Value
    End Set
End Property

Public Property AccountCompanyCode() As GBasic.GBString
    Get
        AccountCompanyCode = mvarAccountCompanyCode
    End Get
    Set(ByVal Value As GBasic.GBString)
        mvarAccountCompanyCode = Value
    End Set
End Property

''' <summary>
''' The constructor does not reset this pair.
''' </summary>
Public Property DunningDate_CompanyCode() As GBasic.GBString
    Get
        Return mvarDunningDate_CompanyCode
    End Get
    Set(ByVal value As GBasic.GBString)
        mvarDunningDate_CompanyCode = value
    End Set
End Property

Public Property DunningDate_Code() As GBasic.GBString
    Get
        Return mvarDunningDate_Code
    End Get
    Set(ByVal value As GBasic.GBString)
        mvarDunningDate_Code = value
    End Set
End Property


''' <summary>
''' The constructor resets this pair to String.Empty.
''' </summary>
Public Property RideContract_Code() As GBasic.GBString
    Get
        Return mvarRideContract_Code
    End Get
    Set(ByVal value As GBasic.GBString)
        mvarRideContract_Code = value
    End Set
End Property

Public Property RideContract_CompanyCode() As GBasic.GBString
    Get
        Return mvarRideContract_CompanyCode
    End Get
    Set(ByVal value As GBasic.GBString)
        mvarRideContract_CompanyCode = value
    End Set
End Property

''' <summary>
''' Checks CompanyCode and Code independently, so both errors can be raised in a single call. Name
''' is checked only when both keys are present. Example: CompanyCode "A" with Code "" raises
''' EMandatoryCode and returns False, without checking Name.
''' </summary>
Private Function Mandatory() As Boolean
    Dim Ret As Boolean = True
    If mvarCompanyCode.Value = "" Then
        GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                MyDomain, _
                                Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.FATAL, _
                                "GContractCustomer", "Mandatory")
        Ret = False
    End If
    If mvarCode.Value = "" Then
        GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                MyDomain, _
                                Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.FATAL, _
                                "GContractCustomer", "Mandatory")
        Ret = False
    End If
    ' Because of Ret, a blank Name is reported only once the key fields are present.
    If Ret And (mvarName.Value = "") Then
        GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                MyDomain, _
                                Error_Renamed.EMandatoryName, GBasic.GDeclaration.EErrorLevel.FATAL, _
                                "GContractCustomer", "Mandatory")
        Ret = False
    End If
    Mandatory = Ret
End Function

''' <summary>
''' Returns True in every case, so it never stops AddNew or Update.
''' </summary>
Private Function ValidateActCalendar() As Boolean
    Dim Ret As Boolean = True
    If mvarActCalendar_CompanyCode.Value = "" Then
    End If
    ValidateActCalendar = Ret
End Function

''' <summary>
''' Always returns True.
''' </summary>
Private Function ValidateDelete() As Boolean
    Dim Ret As Boolean = True
    ValidateDelete = Ret
End Function

''' <summary>
''' Runs in this order: mandatory fields, then the calendar check, then the timestamp. UpdateDate
''' changes only when the checks pass, so a rejected Update leaves it unchanged.
''' </summary>
Private Function ValidateUpdate() As Boolean
    Dim Ret As Boolean = Mandatory()
    If Ret Then Ret = ValidateActCalendar()
    If Ret Then
        UpdateDate.Value = Now
    End If
    ValidateUpdate = Ret
End Function


''' <summary>
''' Unlike ValidateUpdate, this does not stamp a date. InsertDate keeps the time of construction
''' unless a caller set it.
''' </summary>
Private Function ValidateAddNew() As Boolean
    Dim Ret As Boolean = Mandatory()
    If Ret Then Ret = ValidateActCalendar()
    ValidateAddNew = Ret
End Function

''' <summary>
''' Returns False with no error raised when Valid is False. It returns True with no calendar check
''' when ActCalendar_Code is empty. Otherwise the calendar must be found and must define a period
''' type for the current moment. Example: Valid True and code "C1" with no period covering now gives
''' False and EValidateSale.
''' </summary>
Public Function ValidateContractCustomerSale() As Boolean
    Dim Ret As Boolean
    Dim IDate As New GBasic.GBDate
    Dim Calendar As New GCalendar
    Dim PeriodType As New GPeriodType
    Ret = True
    If Not mvarValid.Value Then
        Ret = False
    Else
        ' The check uses the current moment, so the same record can pass or fail depending on when
        ' it runs.
        IDate.Value = Now
        If mvarActCalendar_Code.Value <> "" Then
            Ret = GGlobal.GDI.FindCalendar(mvarActCalendar_CompanyCode, mvarActCalendar_Code, mvarActCalendar_Type.Value, Calendar)
            If Ret Then
                Ret = Calendar.FindPeriodType(IDate, PeriodType)
            End If
            ' Either failure, a missing calendar or no period type for now, raises the same
            ' EValidateSale error.
            If Not Ret Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, _
                                       MyDomain, _
                                       Error_Renamed.EValidateSale, GBasic.GDeclaration.EErrorLevel.FATAL, _
                                       "GContractCustomer", "ValidateSale")
            End If
        End If
    End If
    ValidateContractCustomerSale = Ret
End Function

''' <summary>
''' Renvoie les codes des groupes de facturation de la société qui ne sont pas associés au client contrat.
''' </summary>
Public Function GetInvoiceGroups() As String()
    Dim RecordCount As Integer
    Dim Ret As Boolean

    ' The inner query lists the invoice-type group codes already linked to this customer in
    ' ContractCustomerGroup.
    Dim query As String = "SELECT Group_Code"
    query &= " FROM ContractCustomerGroup"
    query &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
    query &= " AND ContractCustomer_Code" & Code.VBtoSQLEgal
    query &= " AND Group_Type" & GGlobal.GDI.GetGroupTypeCode(GDeclaration.EGroupTypeCode.EGTCInvoice).VBtoSQLEgal


    ' The outer query takes the company's invoice-type groups from TGroup, leaves out the linked
    ' codes found by the inner query, and has no ORDER BY.
    Dim queryOrderBy As String = "Select Code FROM TGroup WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
    queryOrderBy &= " AND GroupType_Code" & GGlobal.GDI.GetGroupTypeCode(GDeclaration.EGroupTypeCode.EGTCInvoice).VBtoSQLEgal()
    queryOrderBy &= " AND Code NOT IN (" & query & ")"

    Dim Result As GMDBResultSet = Nothing
    Dim listGroups As New List(Of String)
    Ret = GGlobal.MDB.ExecuteQueryWithResult(queryOrderBy, Result, RecordCount)
    ' A failed query returns Nothing rather than an empty array. Callers can therefore tell a
    ' failure from a customer that is already linked to every group.
    If Not Ret Then
        Return Nothing
    End If
    ' Each row is converted with ConvertFromSQL before being added, and the result set is closed
    ' once EOF is reached.
    Do Until Result.EOF
        listGroups.Add(GBasic.GBString.ConvertFromSQL(Result.rdoColumns("Code").Value))
        Result.MoveNext()
    Loop
    Result.Close()

    GetInvoiceGroups = listGroups.ToArray
End Function

''' <summary>
''' Formats the record using the same three representations as GetOrderBy. Example: with Code "C01"
''' and Name "Alpha", ERCodeName gives "C01 Alpha" and ERNameCode gives "Alpha (C01)".
''' </summary>
Public Overrides Function ToString() As String
    Dim CompanyDP As GDataPresentation
    CompanyDP = GDataProxy.GetDataPresentation(CompanyCode.Value, GDeclaration.EDataType.EDTB2BCustomer)
    If CompanyDP IsNot Nothing Then
        Select Case CompanyDP.Representation
            Case GDeclaration.ERepresentation.ERName
                Return mvarName.Value
            Case GDeclaration.ERepresentation.ERCodeName
                Return mvarCode.Value & " " & mvarName.Value
            Case GDeclaration.ERepresentation.ERNameCode
                Return mvarName.Value & " (" & mvarCode.Value & ")"
        End Select
    End If
    ' If there is no presentation, or its Representation is not one of the three above, this
    ' returns the base Object text, which is the type name.
    Return MyBase.ToString
End Function

''' <summary>
''' Called only from New. It sets defaults for most fields, but the PaymentGroup, Account,
''' ExternalRef, SortOrder and DunningDate fields are not reset here.
''' </summary>
Private Sub Class_Initialize_Renamed()
    mvarCompanyCode.Value = ""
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
    mvarContactSurName.Value = ""
    mvarContactJob.Value = ""
    mvarExternRef.Value = ""
    mvarActivityCode.Value = ""
    mvarLegalStatus.Value = ""
    mvarComment.Value = ""
    mvarCustomerType_CompanyCode.Value = ""
	mvarCustomerType.Value = ""
	mvarDateOfPayment_CompanyCode.Value = ""
	mvarDateOfPayment.Value = ""
	mvarDateOfPaymentType_CompanyCode.Value = ""
	mvarDateOfPaymentType.Value = ""
    mvarBillingPeriod_CompanyCode.Value = ""
	mvarBillingPeriod.Value = ""
    mvarDefaultPayment_CompanyCode.Value = ""
	mvarDefaultPayment.Value = ""
    mvarNationality_CompanyCode.Value = ""
	mvarNationality.Value = ""
	' Cash-desk payment starts enabled, while the other flags start disabled.
	mvarCashDeskPayment.Value = True
	mvarNumberOfVoucher.Value = False
	mvarOrderEntry.Value = False
	mvarInvoicingWithGroup.Value = False
    mvarContractType = GDeclaration.EContractCUType.ECCUTNone
	mvarActCalendar_Code.Value = ""
    mvarActCalendar_CompanyCode.Value = ""
    mvarStatus = 0
    ' Valid starts as True, so a new record passes the first gate of ValidateContractCustomerSale.
    mvarValid.Value = True
    ' Both timestamps are taken from separate calls to Now, so they can differ slightly.
    mvarInsertDate.Value = Now
    mvarUpdateDate.Value = Now
    mvarBAddress1.Value = ""
	mvarBAddress2.Value = ""
	mvarBAddress3.Value = ""
	mvarBPostCode.Value = ""
	mvarBTown.Value = ""
	mvarBCountry.Value = ""
	mvarBTelephonNumber.Value = ""
	mvarBFaxNumber.Value = ""
	mvarBMail.Value = ""
	mvarBContactName.Value = ""
	' Calendar type 0 is the value passed to FindCalendar until a caller changes it.
	mvarActCalendar_Type.Value = 0
	mvarGroup_Code.Value = ""
	mvarGroup_CompanyCode.Value = ""
	mvarGroup_Type.Value = ""
	mvarContract_Code.Value = ""
	mvarContract_CompanyCode.Value = ""
	mvarTaxID.Value = ""
	
	mvarDeliveryNoteValid.Value = False
	mvarSmallDeliveryNote = GDeclaration.EDeliveryNoteProperties.EDNPNone
	mvarBigDeliveryNote = GDeclaration.EDeliveryNoteProperties.EDNPNone
	mvarDeliveryNoteCopyQuantity = 0

    mvarRideContract_Code.Value = String.Empty
    mvarRideContract_CompanyCode.Value = String.Empty

    mvarTermPaymentForInternet.Value = True


End Sub
''' <summary>
''' Runs the base constructor and then applies the defaults above.
''' </summary>
Public Sub New()
    MyBase.New()
    Class_Initialize_Renamed()
End Sub

''' <summary>
''' Error codes passed to GGlobal.GDI.Error.Init together with MyDomain. Each failing check raises
''' one of these values.
''' </summary>
Private Enum Error_Renamed
	EMandatoryCompanyCode
	EMandatoryCode
	EMandatoryName
    EValidateActCalendar
    EValidateSale
End Enum
''' <summary>
''' The domain reported with every error this class raises.
''' </summary>
Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGContractCustomer

End Class
