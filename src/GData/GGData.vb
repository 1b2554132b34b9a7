' Centralises data access for the program. A partial class owns the database connection (MDB), one
' module object per data area (companies, contract customers, payments, tickets, cashiers, cash
' desks, planning, printing, price groups, groups, extra info, action pads) and a large set of
' shared fields. Most methods simply forward to those modules. Init must run before any lookup: it
' reads GData.ini, connects, counts companies, loads currencies, rebuilds printer types, creates
' the optional contract components by reflection and runs one-off migrations. FindFirstX and
' FindNextX pairs walk results through state kept inside the module objects, and overloads that
' take a company code turn it into a GCompany first, returning False for an unknown code.
Imports GBasic
Imports System.Globalization
Imports SelraLia

<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2211:NonConstantFieldsShouldNotBeVisible")>
Partial Public Class GGData
    ''' <summary>
    ''' Message domain that AddAllCashDeskTypes uses to fetch the labels of the six system cash desk
    ''' types, by index 0 to 5 in the order of their codes.
    ''' </summary>
    Private MyDomainCashDeskType As GDeclaration.EGDDomain = GDeclaration.EGDDomain.ECNCCashDeskTypeLabel
    ''' <summary>
    ''' Message catalogue created in the constructor and shared with GGlobal.MMessage. Init loads it
    ''' from the file named under Database/Message in GData.ini, so labels looked up before Init are
    ''' not yet available.
    ''' </summary>
    Public MMessage As GBasic.GMMessage
    Public [Error] As GBasic.GError
    ''' <summary>
    ''' Database source name read from GData.ini during Init. ConnectDB passes it to GMDB.Init, so
    ''' it must be set before any reconnect after DisconnectDB.
    ''' </summary>
    Public DSN As String
    ''' <summary>
    ''' Assigning to the property name inside Get sets the return value. With no connection the
    ''' enum's default value is returned instead of raising an error.
    ''' </summary>
    Public Readonly Property BaseType As GBasic.GDeclaration.EDBDriverType
        Get
            If MDB IsNot Nothing Then
                BaseType = MDB.BaseType
            End If
        End Get
    End Property
    ''' <summary>
    ''' Pairs with EndTransaction on the same connection. Both forward straight to MDB, so ConnectDB
    ''' must have created it first.
    ''' </summary>
    Public Function BeginTransaction() As Boolean
        BeginTransaction = MDB.BeginTransaction
    End Function
    ''' <summary>
    ''' The result flag is handed to MDB unchanged, and MDB decides what happens to the open
    ''' transaction. Call this once for each successful BeginTransaction.
    ''' </summary>
    Public Function EndTransaction(ByVal result As Boolean) As Boolean
        EndTransaction = MDB.EndTransaction(result)
    End Function
    ''' <summary>
    ''' Rebuilding the Date from its year-to-second parts drops fractions of a second. For example,
    ''' 10:15:30.750 is stored as 10:15:30.
    ''' </summary>
    Public Function UpdateDate(ByVal d As Date) As Boolean
        d = New Date(d.Year, d.Month, d.Day, d.Hour, d.Minute, d.Second)
        ' GDI.LastUpdateDate is changed before the SQL runs, and it keeps the new value even if
        ' ExecuteQuery fails.
        GDI.LastUpdateDate = New GBasic.GBDate(d)
        ' The UPDATE has no WHERE clause, so the date is written to every row of the table.
        ' DateTimeVBtoSQL formats it for the connection's driver type.
        Dim Query As String = "Update GESKI SET LastUpdateDate=" & GDI.LastUpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        UpdateDate = MDB.ExecuteQuery(Query)
    End Function
    ''' <summary>
    ''' Pairs a reference-info code with its value type. AddAllRefInfos builds its fixed table from
    ''' these before inserting GRefInfo rows.
    ''' </summary>
    Private Structure TRefInfo
        Public Code As GDeclaration.EInfoCode
        Public Type As GDeclaration.ERefInfoType
        Sub New(ByVal code As GDeclaration.EInfoCode, ByVal type As GDeclaration.ERefInfoType)
            Me.Code = code
            Me.Type = type
        End Sub
        ''' <summary>
        ''' One-argument form for the common case, where the type defaults to text.
        ''' </summary>
        Sub New(ByVal code As GDeclaration.EInfoCode)
            Me.Code = code
            Me.Type = GDeclaration.ERefInfoType.ERITText
        End Sub
    End Structure
    ''' <summary>
    ''' Nbr receives the row count reported by MDB. Init uses it with this wrapper, and callers can
    ''' tell an empty result from a failed query by checking both the return value and Nbr.
    ''' </summary>
    Public Function ExecuteQueryWithResult(ByVal query As String, ByRef result As GBasic.GMDBResultSet, ByRef Nbr As Integer) As Boolean
        ExecuteQueryWithResult = MDB.ExecuteQueryWithResult(query, result, Nbr)
    End Function
    Public Function ExecuteQueryWithResultNoNbr(ByVal query As String, ByRef result As GBasic.GMDBResultSet) As Boolean
        ExecuteQueryWithResultNoNbr = MDB.ExecuteQueryWithResultNoNbr(query, result)
    End Function
    ''' <summary>
    ''' Side effect: when no current company is set yet, the code looked up becomes CompanyCode,
    ''' even if the lookup then fails. For example, with CompanyCode empty, FindCompany("01") sets
    ''' it to "01" before MCompany is asked.
    ''' </summary>
    Public Function FindCompany(ByVal CompanyCode As GBasic.GBString, ByRef Comp As GData.GCompany) As Boolean
        If Me.CompanyCode.Value = "" Then
            Me.CompanyCode.Value = CompanyCode.Value
        End If
        FindCompany = MCompany.FindCompany(CompanyCode, Comp)
    End Function
    ''' <summary>
    ''' Starts a company enumeration whose position is kept in MCompany. FindNextCompany continues
    ''' it, and the action pad import loops rely on this pair.
    ''' </summary>
    Public Function FindFirstCompany(ByRef Company As GData.GCompany) As Boolean
        FindFirstCompany = MCompany.FindFirst(Company)
    End Function
    Public Function FindNextCompany(ByRef Company As GData.GCompany) As Boolean
        FindNextCompany = MCompany.FindNext(Company)
    End Function
    ''' <summary>
    ''' Gets the company's central cash desk from MCashDesk. The training set-up below relies on it
    ''' to configure the automat.
    ''' </summary>
    Public Function FindCentral(ByVal p_companyCode As GBasic.GBString, ByRef p_cashDesk As GData.GCashDesk) As Boolean
        FindCentral = MCashDesk.FindCentral(p_companyCode, p_cashDesk)
    End Function
    ''' <summary>
    ''' Accounts are read through the payment module, like currencies and taxes.
    ''' </summary>
    Public Function FindAccount(ByVal CompanyCode As GBasic.GBString, _
                                ByVal Code As GBasic.GBString, _
                                ByRef Account As GData.GAccount) As Boolean
        FindAccount = MPayment.FindAccount(CompanyCode, Code, Account)
    End Function
    ''' <summary>
    ''' Returns the collection directly rather than a success flag, so the caller checks the result
    ''' itself.
    ''' </summary>
    Public Function FindAllContractCustomerByContractAndType(type As GBasic.GBString, contract As GDeclaration.EContractCUType) As GGenericCollection(Of GData.GContractCustomer)
        Return MContractCustomer.FindAllContractCustomerByContractAndType(type, contract)
    End Function
    ''' <summary>
    ''' Fills the caller's list through MContractCustomer and returns its success flag.
    ''' </summary>
    Public Function FindAllContractCustomer(ByVal CompanyCode As GBasic.GBString, ByRef ContractCustomers As List(Of GData.GContractCustomer)) As Boolean
        Return MContractCustomer.FindAllContractCustomer(CompanyCode, ContractCustomers)
    End Function
    ''' <summary>
    ''' The label search and its matching rules are left to MContractCustomer. The result comes back
    ''' in the typed collection passed by reference.
    ''' </summary>
    Public Function FindContractCustomerListWithLabel(ByVal CompanyCode As GBasic.GBString, Label As GBasic.GBString, ByRef contractCustomerList As GCollectionGContractCustomer) As Boolean
        Return MContractCustomer.FindContractCustomerListWithLabel(CompanyCode, Label, contractCustomerList)
    End Function
    Public Function FindContractCustomer(ByVal CompanyCode As GBasic.GBString, _
                                         ByVal Code As GBasic.GBString, _
                                         ByRef ContractCustomer As GData.GContractCustomer) As Boolean
        FindContractCustomer = MContractCustomer.FindContractCustomer(CompanyCode, Code, ContractCustomer)
    End Function
    ''' <summary>
    ''' Obsolete form that always includes suppliers (WithSuppliers True). The code is first
    ''' resolved to a GCompany, and an unknown code returns False without calling the module.
    ''' </summary>
    <Obsolete()>
    Public Function FindFirstContractCustomer(ByVal CompanyCode As GBasic.GBString, _
                                              ByRef ContractCustomer As GData.GContractCustomer) As Boolean
        Dim Comp As GData.GCompany
        Comp = GData.GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then
            FindFirstContractCustomer = False
            Exit Function
        End If
        FindFirstContractCustomer = MContractCustomer.FindFirstContractCustomer(Comp, True, ContractCustomer)
    End Function
    ''' <summary>
    ''' Same code-to-company step as above, with the caller choosing whether suppliers' records are
    ''' included.
    ''' </summary>
    Public Function FindFirstContractCustomer(ByVal CompanyCode As GBasic.GBString, _
                                              ByVal WithSuppliers As Boolean, _
                                              ByRef ContractCustomer As GData.GContractCustomer) As Boolean
        Dim Comp As GData.GCompany
        Comp = GData.GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then
            FindFirstContractCustomer = False
            Exit Function
        End If
        FindFirstContractCustomer = MContractCustomer.FindFirstContractCustomer(Comp, WithSuppliers, ContractCustomer)
    End Function
    ''' <summary>
    ''' Overload for callers that already hold the GCompany, so no code lookup is done.
    ''' </summary>
    Public Function FindFirstContractCustomer(ByVal Company As GData.GCompany, ByVal WithSuppliers As Boolean, ByRef ContractCustomer As GData.GContractCustomer) As Boolean
        Return MContractCustomer.FindFirstContractCustomer(Company, WithSuppliers, ContractCustomer)
    End Function
    ''' <summary>
    ''' FindNextContractCustomer takes no key, so it continues from the position that the latest
    ''' FindFirstContractCustomer left in MContractCustomer. Call that first.
    ''' </summary>
    Public Function FindNextContractCustomer(ByRef ContractCustomer As GData.GContractCustomer) As Boolean
        FindNextContractCustomer = MContractCustomer.FindNextContractCustomer(ContractCustomer)
    End Function
    ''' <summary>
    ''' Obsolete form that resolves the code and lists contracts with suppliers included. An unknown
    ''' company returns False and List is left as passed.
    ''' </summary>
    <Obsolete()>
    Public Function FindAllContracts(ByVal CompanyCode As GBasic.GBString, _
                                     ByRef List As GCollectionGAbstractGContract) As Boolean
        Dim Comp As GData.GCompany
        Comp = GData.GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then
            FindAllContracts = False
            Exit Function
        End If
        FindAllContracts = MContractCustomer.FindAllContracts(Comp, True, List)
    End Function
    Public Function FindAllContracts(ByVal CompanyCode As GBasic.GBString, _
                                     ByVal WithSuppliers As Boolean, _
                                     ByRef List As GCollectionGAbstractGContract) As Boolean
        Dim Comp As GData.GCompany
        Comp = GData.GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then
            FindAllContracts = False
            Exit Function
        End If
        FindAllContracts = MContractCustomer.FindAllContracts(Comp, WithSuppliers, List)
    End Function
    ''' <summary>
    ''' Contracts of any kind are returned through their abstract type, and the lookup itself is
    ''' done in MContractCustomer.
    ''' </summary>
    Public Function FindContract(ByVal CompanyCode As GBasic.GBString, _
                                 ByVal Code As GBasic.GBString, _
                                 ByRef Contract As GData.GAbstractGContract) As Boolean
        FindContract = MContractCustomer.FindContract(CompanyCode, Code, Contract)
    End Function
    ''' <summary>
    ''' Picks the module by pay-later contract kind, because linear and non-linear contracts are
    ''' held by separate modules. ETPCTNone and any value not listed return False and leave Contract
    ''' untouched.
    ''' </summary>
    Public Function FindPaylaterContract(ByVal ContractType As GDeclaration.ETicketPaylaterContractType, _
                                         ByVal CompanyCode As GBasic.GBString, _
                                         ByVal Code As GBasic.GBString, _
                                         ByRef Contract As GData.GAbstractGPaylaterContract) As Boolean
        ' Default result for values that match no Case.
        FindPaylaterContract = False
        Select Case ContractType
            Case GDeclaration.ETicketPaylaterContractType.ETPCTNone
                FindPaylaterContract = False
            Case GDeclaration.ETicketPaylaterContractType.ETPCTLinear
                FindPaylaterContract = MPaylaterLinearContract.FindContract(CompanyCode, Code, Contract)
            Case GDeclaration.ETicketPaylaterContractType.ETPCTNoLinear
                FindPaylaterContract = MPaylaterNoLinearContract.FindContract(CompanyCode, Code, Contract)
        End Select
    End Function
    ''' <summary>
    ''' Both pay-later list methods use the same code-to-company step. An unknown company returns
    ''' False before the module is called.
    ''' </summary>
    Public Function FindAllPaylaterLinearContracts(ByVal CompanyCode As GBasic.GBString, _
                                                   ByVal WithSuppliers As Boolean, _
                                                   ByRef List As GCollectionGAbstractGPaylaterContract) As Boolean
        Dim Comp As GData.GCompany
        Comp = GData.GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then
            FindAllPaylaterLinearContracts = False
            Exit Function
        End If
        FindAllPaylaterLinearContracts = MPaylaterLinearContract.FindAllContracts(Comp, WithSuppliers, List)
    End Function
    Public Function FindAllPaylaterNoLinearContracts(ByVal CompanyCode As GBasic.GBString, _
                                                     ByVal WithSuppliers As Boolean, _
                                                     ByRef List As GCollectionGAbstractGPaylaterContract) As Boolean
        Dim Comp As GData.GCompany
        Comp = GData.GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then
            FindAllPaylaterNoLinearContracts = False
            Exit Function
        End If
        FindAllPaylaterNoLinearContracts = MPaylaterNoLinearContract.FindAllContracts(Comp, WithSuppliers, List)
    End Function
    ''' <summary>
    ''' Currencies are held by the payment module. The result list comes back by reference.
    ''' </summary>
    Public Function FindAllCurrencies(ByVal CompanyCode As GBasic.GBString, _
                                      ByRef Currencies As List(Of GData.GCurrency)) As Boolean
        FindAllCurrencies = MPayment.FindAllCurrencies(CompanyCode, Currencies)
    End Function
    ''' <summary>
    ''' Main lookup by company and code. Init uses it for the main, euro and second currencies.
    ''' </summary>
    Public Function FindCurrency(ByVal CompanyCode As GBasic.GBString, _
                                 ByVal Code As GBasic.GBString, _
                                 ByRef Curr As GData.GCurrency) As Boolean
        FindCurrency = MPayment.FindCurrency(CompanyCode, Code, Curr)
    End Function
    ''' <summary>
    ''' Starts a currency enumeration held in MPayment, continued by FindNextCurrency. An unknown
    ''' company code returns False at once.
    ''' </summary>
    Public Function FindFirstCurrency(ByVal CompanyCode As GBasic.GBString, ByVal WithSuppliers As Boolean, ByRef Currency As GData.GCurrency) As Boolean
        Dim Comp As GData.GCompany
        Comp = GData.GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then
            FindFirstCurrency = False
            Exit Function
        End If
        FindFirstCurrency = MPayment.FindFirstCurrency(Comp, WithSuppliers, Currency)
    End Function
    ''' <summary>
    ''' Overload for callers that already hold the GCompany.
    ''' </summary>
    Public Function FindFirstCurrency(ByVal Company As GData.GCompany, ByVal WithSuppliers As Boolean, ByRef Currency As GData.GCurrency) As Boolean
        Return MPayment.FindFirstCurrency(Company, WithSuppliers, Currency)
    End Function
    Public Function FindNextCurrency(ByRef Currency As GData.GCurrency) As Boolean
        FindNextCurrency = MPayment.FindNextCurrency(Currency)
    End Function
    ''' <summary>
    ''' Looks up by the alphabetic currency code instead of the internal code, still scoped to the
    ''' given company.
    ''' </summary>
    Public Function FindCurrencyByCodeAlpha(ByVal CompanyCode As GBasic.GBString, _
                                            ByVal CodeAlpha As GBasic.GBString, _
                                            ByRef Curr As GData.GCurrency) As Boolean
        Return MPayment.FindCurrencyByCodeAlpha(CompanyCode, CodeAlpha, Curr)
    End Function
    ''' <summary>
    ''' Obsolete: uses the current CompanyCode field instead of a caller-supplied company, so it
    ''' depends on Init or FindCompany having set that field.
    ''' </summary>
    <Obsolete()>
    Public Function FindCurrency(ByVal Code As GBasic.GBString, _
                                 ByRef Curr As GData.GCurrency) As Boolean
        FindCurrency = MPayment.FindCurrency(CompanyCode, Code, Curr)
    End Function
    ''' <summary>
    ''' Looks up by ISO code only, with no company argument, so the choice among companies is left
    ''' to MPayment.
    ''' </summary>
    Public Function FindCurrencyByCodeIso(ByVal CodeIso As GBasic.GBString, _
                                          ByRef Curr As GData.GCurrency) As Boolean
        FindCurrencyByCodeIso = MPayment.FindCurrencyByCodeIso(CodeIso, Curr)
    End Function
    ''' <summary>
    ''' GCommit is passed through unchanged, and MPayment applies it to the deletion.
    ''' </summary>
    Public Function DeleteAllExchangeRate(ByVal GCommit As Boolean) As Boolean
        DeleteAllExchangeRate = MPayment.DeleteAllExchangeRate(GCommit)
    End Function
    ''' <summary>
    ''' Tax definitions live in the payment module. See FindTaxRate for the rate of a tax on a given
    ''' date.
    ''' </summary>
    Public Function FindTax(ByVal CompanyCode As GBasic.GBString, _
                            ByVal Code As GBasic.GBString, _
                            ByRef Tax As GData.GTax) As Boolean
        FindTax = MPayment.FindTax(CompanyCode, Code, Tax)
    End Function
    ''' <summary>
    ''' The rate for the given date comes back in TaxRate. That value can be fed to ExtractTax to
    ''' split a tax-inclusive amount.
    ''' </summary>
    Public Function FindTaxRate(ByVal CompanyCode As GBasic.GBString, _
                                ByVal Code As GBasic.GBString, _
                                ByVal TDate As GBasic.GBDate, _
                                ByRef TaxRate As GBasic.GBDouble) As Boolean
        FindTaxRate = MPayment.FindTaxRate(CompanyCode, Code, TDate, TaxRate)
    End Function
    ''' <summary>
    ''' Fills a typed cash desk collection for the company through MCashDesk.
    ''' </summary>
    Public Function GetAllCashDesks(ByVal p_companyCode As GBasic.GBString, _
                                    ByRef p_cashDesks As GCollectionGCashDesk) As Boolean
        GetAllCashDesks = MCashDesk.GetAllCashDesks(p_companyCode, p_cashDesks)
    End Function
    ''' <summary>
    ''' Maps single-bit values to the six system cash desk type codes that AddAllCashDeskTypes
    ''' creates: 1 gives "0-CEN", 8 gives "3-AIC" and 32 gives "5-SMC". Any other value, including a
    ''' combination such as 3, returns a new GBString whose Value was never assigned.
    ''' </summary>
    Public Function GetCDTCodeFromEnum(ByVal p_ECDTCode As Short) As GBasic.GBString
        GetCDTCodeFromEnum = New GBasic.GBString
        Select Case p_ECDTCode
            Case 1
                GetCDTCodeFromEnum.Value = "0-CEN"
            Case 2
                GetCDTCodeFromEnum.Value = "1-AUX"
            Case 4
                GetCDTCodeFromEnum.Value = "2-INT"
            Case 8
                GetCDTCodeFromEnum.Value = "3-AIC"
            Case 16
                GetCDTCodeFromEnum.Value = "4-CDK"
            Case 32
                GetCDTCodeFromEnum.Value = "5-SMC"
        End Select
    End Function
    ''' <summary>
    ''' Returns the component field for the contract type. A field is Nothing if InitGDCComponents
    ''' cleared it because its module is not allowed. Contract types with no component also return
    ''' Nothing, so callers must test the result.
    ''' </summary>
    Public Function GetGDCComponentFromEnum(ByVal contractType As GDeclaration.EContractCUType) As GData.GAbstractGDCComponent
        Select Case contractType
            Case GDeclaration.EContractCUType.ECCUTBlockContract
                Return GDCB
            Case GDeclaration.EContractCUType.ECCUTBedDayContract
                Return GDCBedDay
            Case GDeclaration.EContractCUType.ECCUTReservationContract
                Return GDCReservation
            Case GDeclaration.EContractCUType.ECCUTCommContract
                Return GDCComm
            Case GDeclaration.EContractCUType.ECCUTRideContract
                Return GDCRide
            Case Else
                Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' Folder for data shared between machines. InitGSharedPath sets it from the shared library,
    ''' possibly overridden by the site profile of this cash desk.
    ''' </summary>
    Public GSharedPath As String
    ' The type of the cash desk of this machine, found by Connect; ConnectCashier limits the
    ' cashier's services to the profile of this type.
    Private CashDeskTypeCode As New GBasic.GBString
    ''' <summary>
    ''' Price group code used by the FindTicket family as the fallback group. A ticket is looked up
    ''' there when it is not found in the requested group.
    ''' </summary>
    Public ReservedPriceGroup As GBasic.GBString = New GBasic.GBString("GESKI")
    Public ReservedPeriodType As GBasic.GBString = New GBasic.GBString("GESKI")
    Public UndefinedSupport As GBasic.GBString = New GBasic.GBString("INDEF")
    ''' <summary>
    ''' Init fills MainCurrency from the configured main currency and EuroCurrency from code "978"
    ''' under the same company. SecondCurrency is only created when the current company names one,
    ''' so it can stay Nothing.
    ''' </summary>
    Public MainCurrency As GData.GCurrency
    Public EuroCurrency As GData.GCurrency
    Public SecondCurrency As GData.GCurrency
    ''' <summary>
    ''' Number of rows in the Company table, set by InitNumberOfCompany. CompanyCode is filled
    ''' automatically only when this is 1.
    ''' </summary>
    Public NumberOfCompany As Short
    ''' <summary>
    ''' Current company code. Many obsolete overloads read it instead of taking a company argument,
    ''' and FindCompany sets it when it is still empty.
    ''' </summary>
    Public CompanyCode As GBasic.GBString
    ''' <summary>
    ''' Read from the settings table near the end of Init. It is set to Now when that column is
    ''' null.
    ''' </summary>
    Public LastUpdateDate As GBasic.GBDate
    ''' <summary>
    ''' Filled by GMConfig.Find during Init. It supplies the main currency's company and code, and
    ''' the training set-up writes a new end date into it.
    ''' </summary>
    Public GDConfig As GData.GConfig = New GData.GConfig
    ''' <summary>
    ''' These five optional contract components are created by reflection in InitGDCComponents. Each
    ''' stays Nothing when its module is not allowed, so every use must test for Nothing, as
    ''' ConnectDB and DisconnectDB do.
    ''' </summary>
    Public GDCRide As GData.GAbstractGDCComponent
    Public GDCB As GData.GAbstractGDCComponent
    Public GDCBedDay As GData.GAbstractGDCComponent
    Public GDCReservation As GData.GAbstractGDCComponent
    Public GDCComm As GData.GAbstractGDCComponent
    ''' <summary>
    ''' Always adds all five fields in a fixed order: B, BedDay, Reservation, Ride, Comm. The
    ''' collection can therefore hold Nothing entries for components that were not allowed.
    ''' </summary>
    Public Function GetAllGDCComponents() As GData.GCollectionGAbstractGDCComponent
        GetAllGDCComponents = New GData.GCollectionGAbstractGDCComponent
        GetAllGDCComponents.Add(GDCB)
        GetAllGDCComponents.Add(GDCBedDay)
        GetAllGDCComponents.Add(GDCReservation)
        GetAllGDCComponents.Add(GDCRide)
        GetAllGDCComponents.Add(GDCComm)
    End Function
    ''' <summary>
    ''' The ...ToEdit fields below are shared working values for other parts of the program. This
    ''' class only creates them in the constructor and clears or fills the client ones in
    ''' ResetAllClientValues and SetAllClientValues.
    ''' </summary>
    Public CompanyToEdit As GBasic.GBString
    Public UserToEdit As GBasic.GBString
    Public ContractCustomerToEdit As GBasic.GBString
    Public CashDeskToEdit As GBasic.GBString
    Public CashDeskModelToEdit As GBasic.GBString
    Public TicketToEdit As GData.GTicket
    Public MainTicketToEdit As GData.GTicket
    Public UseTicketToEdit As Short
    Public QuantitySaleToEdit As Short
    Public NumTicketToEdit As Integer
    Public NumControlTicketToEdit As Integer
    Public NumMainControlTicketToEdit As Integer
    Public StartValidityDateToEdit As GBasic.GBDate
    Public StopValidityDateToEdit As GBasic.GBDate
    Public AccountingDateToEdit As GBasic.GBDate
    Public PaymentTypesToEdit As GBasic.GCollectionString = New GBasic.GCollectionString
    Public LinkTicketCodesToEdit As List(Of LinkTicketInfo) = New List(Of LinkTicketInfo)
    Public NumLinkTicketCodeToEdit As Short 'Get not Set
    Public NumLinkTicketLabelToEdit As Short 'Get not Set
    Public PriceToEdit As Double
    Public PriceEUROToEdit As String
    Public UnitPrice As Double
    Public TaxRate As Double
    Public NumPaymentTypeToEdit As Short
    Public NumPaymentAmountToEdit As Short
    Public PaymentAmountsToEdit As GBasic.GCollectionString = New GBasic.GCollectionString
    Public PaymentCurrencyAmountsToEdit As GBasic.GCollectionString = New GBasic.GCollectionString
    Public TaxAmountToEdit As String
    Public PriceGroupToEdit As GBasic.GBString
    Public VoucherToEdit As GBasic.GBString
    Public PathPhotoToEdit As String
    Public NumTicketWithTVAToEdit As Integer
    Public NumQuantityWithTVAToEdit As Integer
    Public NumAmountWithTVAToEdit As Integer
    Public NumAmountEUROWithTVAToEdit As Integer
    ''' <summary>
    ''' The WithTVA and WithoutTVA groups are built in parallel. Each has ticket, quantity, amount
    ''' and euro amount collections, and each collection has its own Num... count field.
    ''' </summary>
    Public TicketWithTVAsToEdit As GBasic.GCollectionString = New GBasic.GCollectionString
    Public QuantityWithTVAsToEdit As GBasic.GCollectionInteger = New GBasic.GCollectionInteger
    Public AmountWithTVAsToEdit As GBasic.GCollectionString = New GBasic.GCollectionString
    Public AmountEUROWithTVAsToEdit As GBasic.GCollectionString = New GBasic.GCollectionString
    Public NumTicketWithoutTVAToEdit As Integer
    Public NumQuantityWithoutTVAToEdit As Integer
    Public NumAmountWithoutTVAToEdit As Integer
    Public NumAmountEUROWithoutTVAToEdit As Integer
    Public TicketWithoutTVAsToEdit As GBasic.GCollectionString = New GBasic.GCollectionString
    Public QuantityWithoutTVAsToEdit As GBasic.GCollectionInteger = New GBasic.GCollectionInteger
    Public AmountWithoutTVAsToEdit As GBasic.GCollectionString = New GBasic.GCollectionString
    Public AmountEUROWithoutTVAsToEdit As GBasic.GCollectionString = New GBasic.GCollectionString
    Public NumTaxRateToEdit As Integer
    Public TaxRatesToEdit As GBasic.GCollectionString = New GBasic.GCollectionString
    Public NumSubTotalTaxAmountToEdit As Integer
    Public SubTotalTaxAmountsToEdit As GBasic.GCollectionString = New GBasic.GCollectionString
    Public NumSubTotalTaxAmountEUROToEdit As Integer
    Public SubTotalTaxAmountEUROsToEdit As GBasic.GCollectionString = New GBasic.GCollectionString
    ''' <summary>
    ''' The client fields are Friend, so code outside this assembly cannot set them directly;
    ''' SetAllClientValues fills them from a keyed collection.
    ''' </summary>
    Friend ClientNameToEdit As GBasic.GBString
    Friend ClientSurnameToEdit As GBasic.GBString
    Public CardNumberToEdit As GBasic.GBString
    Public CardGroupLabelToEdit As GBasic.GBString
    Friend ClientGuaranteeTypeToEdit As GBasic.GBString
    Friend ClientGuaranteeToEdit As GBasic.GBString
    Friend ClientTypeListToEdit As GBasic.GBString
    Friend ClientAddress1ToEdit As GBasic.GBString
    Friend ClientAddress2ToEdit As GBasic.GBString
    Friend ClientAddress3ToEdit As GBasic.GBString
    Friend ClientAddress4ToEdit As GBasic.GBString
    Friend ClientCityToEdit As GBasic.GBString
    Friend ClientZipCodeToEdit As GBasic.GBString
    Friend ClientBirthDateToEdit As GBasic.GBDate
    Friend ClientTitleToEdit As GBasic.GBString
    Friend ClientNationalityToEdit As GBasic.GBString
    Friend ClientCountryToEdit As GBasic.GBString
    Public LoyaltyContractCodeToEdit As GBasic.GBString
    Public LoyaltyContractLabelToEdit As GBasic.GBString
    Public LoyaltyCardCreationToEdit As GBasic.GBDate
    Public LoyaltyCardDeliveryToEdit As GBasic.GBDate
    Public LoyaltyCardExpirationToEdit As GBasic.GBDate
    Public OrderNumberToEdit As String
    Public DiscountRateToEdit As Double
    Public OperationDateToEdit As DateTime

    ''' <summary>
    ''' Only 0 is known. It gives "CashDeskType", the company code under which AddNewCashDeskType
    ''' stores one GSafe profile per cash desk type and ConnectCashier looks it up. Other values
    ''' give Nothing.
    ''' </summary>
    Public Function GetProfilCodeFromEnum(ByVal pi_enum As Short) As GBasic.GBString
        Select Case pi_enum
            Case 0
                Return New GBasic.GBString("CashDeskType")
            Case Else
                Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' The answer comes back through pb_result, separately from the returned value that MCashDesk
    ''' gives.
    ''' </summary>
    Public Function WithAtLeastOneInterCentral(ByRef pb_result As Boolean) As Boolean
        Return MCashDesk.WithAtLeastOneInterCentral(pb_result)
    End Function
    ''' <summary>
    ''' Extracts the tax contained in a tax-inclusive amount as amount - amount * 100 / (100 +
    ''' rate). For 120 at a rate of 20, this is 120 - 12000 / 120 = 120 - 100 = 20. A null amount, a
    ''' null rate or a zero rate all give 0 instead.
    ''' </summary>
    Public Function ExtractTax(ByVal Amount As GBasic.GBDouble, ByVal TaxRate As GBasic.GBDouble) As GBasic.GBDouble
        Dim Tax As New GBasic.GBDouble
        If Amount.DoubleIsNull() Then
            Tax.Value = 0
        ElseIf TaxRate.Value = 0 Or TaxRate.DoubleIsNull() Then
            Tax.Value = 0
        Else
            Tax.Value = Amount.Value - Amount.Value * 100 / (100 + TaxRate.Value)
        End If
        Return Tax
    End Function
    ''' <summary>
    ''' Product types belong to the ticket module, like customer types, units and validities.
    ''' </summary>
    Public Function FindProductType(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef ProductType As GProductType) As Boolean
        Return MTicket.FindProductType(CompanyCode, Code, ProductType)
    End Function
    ''' <summary>
    ''' Obsolete form with suppliers included. An unknown company code returns False without
    ''' touching ProductType.
    ''' </summary>
    <Obsolete()>
    Public Function FindFirstProductType(ByVal CompanyCode As GBasic.GBString, ByRef ProductType As GProductType) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then Return False
        Return MTicket.FindFirstProductType(Comp, True, ProductType)
    End Function
    ''' <summary>
    ''' Starts a product type enumeration in MTicket, continued by FindNextProductType.
    ''' </summary>
    Public Function FindFirstProductType(ByVal CompanyCode As GBasic.GBString, ByVal WithSuppliers As Boolean, ByRef ProductType As GProductType) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then Return False
        Return MTicket.FindFirstProductType(Comp, WithSuppliers, ProductType)
    End Function
    Public Function FindFirstProductType(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef ProductType As GProductType) As Boolean
        Return MTicket.FindFirstProductType(Company, WithSuppliers, ProductType)
    End Function
    Public Function FindNextProductType(ByRef ProductType As GProductType) As Boolean
        Return MTicket.FindNextProductType(ProductType)
    End Function
    ''' <summary>
    ''' Fills the list for the company through MTicket and returns its success flag.
    ''' </summary>
    Public Function FindAllProductTypes(ByVal CompanyCode As GBasic.GBString, ByRef ProductTypes As List(Of GProductType)) As Boolean
        Return MTicket.FindAllProductTypes(CompanyCode, ProductTypes)
    End Function
    Public Function FindCustomerType(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef CustomerType As GCustomerType) As Boolean
        Return MTicket.FindCustomerType(CompanyCode, Code, CustomerType)
    End Function
    ''' <summary>
    ''' Customer types for the company are listed in the caller's list by MTicket.
    ''' </summary>
    Public Function FindAllCustomerTypes(ByVal CompanyCode As GBasic.GBString, ByRef CustomerTypes As List(Of GCustomerType)) As Boolean
        Return MTicket.FindAllCustomerTypes(CompanyCode, CustomerTypes)
    End Function
    ''' <summary>
    ''' Validities give unit labels and sort orders; GetLabel and GetSortOrder read them one at a
    ''' time through FindValidity.
    ''' </summary>
    Public Function FindAllValidities(ByVal CompanyCode As GBasic.GBString, ByRef Validities As List(Of GValidity)) As Boolean
        Return MTicket.FindAllValidities(CompanyCode, Validities)
    End Function
    ''' <summary>
    ''' Obsolete form with suppliers included, resolved from the company code first.
    ''' </summary>
    <Obsolete()>
    Public Function FindFirstCustomerType(ByVal CompanyCode As GBasic.GBString, ByRef CustomerType As GCustomerType) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then Return False
        Return MTicket.FindFirstCustomerType(Comp, True, CustomerType)
    End Function
    Public Function FindFirstCustomerType(ByVal CompanyCode As GBasic.GBString, ByVal WithSuppliers As Boolean, ByRef CustomerType As GCustomerType) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        ' IsNothing gives the same test as the Is Nothing used in the other overloads.
        If IsNothing(Comp) Then Return False
        Return MTicket.FindFirstCustomerType(Comp, WithSuppliers, CustomerType)
    End Function
    Public Function FindFirstCustomerType(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef CustomerType As GCustomerType) As Boolean
        Return MTicket.FindFirstCustomerType(Company, WithSuppliers, CustomerType)
    End Function
    Public Function FindNextCustomerType(ByRef CustomerType As GCustomerType) As Boolean
        Return MTicket.FindNextCustomerType(CustomerType)
    End Function
    ''' <summary>
    ''' Adverts and their messages are held by the printing module.
    ''' </summary>
    Public Function FindAdvert(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Advert As GAdvert) As Boolean
        Return MPrinting.FindAdvert(CompanyCode, Code, Advert)
    End Function
    ''' <summary>
    ''' The message for the given date is returned in Message.
    ''' </summary>
    Public Function FindAdvertMessage(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal TDate As GBasic.GBDate, ByRef Message As GBasic.GBString) As Boolean
        Return MPrinting.FindAdvertMessage(CompanyCode, Code, TDate, Message)
    End Function
    ''' <summary>
    ''' Without a group type argument, the choice of groups is left to MTicketGroup. The second
    ''' overload narrows the list by type code.
    ''' </summary>
    Public Function FindAllProductGroups(ByVal companyCode As GBasic.GBString, ByRef productGroups As List(Of GGroup)) As Boolean
        Return MTicketGroup.FindAllProductGroups(companyCode, productGroups)
    End Function
    Public Function FindAllProductGroups(ByVal companyCode As GBasic.GBString, ByVal groupType As GBasic.GBString, ByRef productGroups As List(Of GGroup)) As Boolean
        Return MTicketGroup.FindAllProductGroups(companyCode, groupType, productGroups)
    End Function
    ''' <summary>
    ''' Obsolete: uses the current CompanyCode field instead of a caller-supplied company.
    ''' </summary>
    <Obsolete()>
    Public Function FindPaymentType(ByVal Code As GBasic.GBString, ByRef PaymentType As GPaymentType) As Boolean
        Return MPayment.FindPaymentType(CompanyCode, Code, PaymentType)
    End Function
    ''' <summary>
    ''' Payment types of the company, returned in the caller's list.
    ''' </summary>
    Public Function FindAllPaymentTypes(ByVal CompanyCode As GBasic.GBString, ByRef PaymentTypes As List(Of GPaymentType)) As Boolean
        Return MPayment.FindAllPaymentTypes(CompanyCode, PaymentTypes)
    End Function
    Public Function FindPaymentType(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef PaymentType As GPaymentType) As Boolean
        Return MPayment.FindPaymentType(CompanyCode, Code, PaymentType)
    End Function
    ''' <summary>
    ''' Obsolete: enumerates the current company's payment types with suppliers included. An unset
    ''' or unknown CompanyCode returns False.
    ''' </summary>
    <Obsolete()>
    Public Function FindFirstPaymentType(ByRef PaymentType As GPaymentType) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then Return False
        Return MPayment.FindFirstPaymentType(Comp, True, PaymentType)
    End Function
    ''' <summary>
    ''' Starts a payment type enumeration in MPayment after resolving the company code.
    ''' FindNextPaymentType continues it.
    ''' </summary>
    Public Function FindFirstPaymentType(ByVal CompanyCode As GBasic.GBString, ByVal WithSuppliers As Boolean, ByRef PaymentType As GPaymentType) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then Return False
        Return MPayment.FindFirstPaymentType(Comp, WithSuppliers, PaymentType)
    End Function
    Public Function FindFirstPaymentType(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef PaymentType As GPaymentType) As Boolean
        Return MPayment.FindFirstPaymentType(Company, WithSuppliers, PaymentType)
    End Function
    Public Function FindNextPaymentType(ByRef PaymentType As GPaymentType) As Boolean
        Return MPayment.FindNextPaymentType(PaymentType)
    End Function
    ''' <summary>
    ''' Starts the enumeration of payment types usable in a sale, continued by
    ''' FindNextPaymentTypeToSale. WithoutContractCustomer is passed to MPayment unchanged.
    ''' </summary>
    Public Function FindFirstPaymentTypeToSale(ByVal Company As GBasic.GBString, ByVal WithSuppliers As Boolean, ByVal WithoutContractCustomer As Boolean, ByRef PaymentType As GPaymentType) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(Company.Value)
        If Comp Is Nothing Then Return False
        Return MPayment.FindFirstPaymentTypeToSale(Comp, WithSuppliers, WithoutContractCustomer, PaymentType)
    End Function
    Public Function FindFirstPaymentTypeToSale(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByVal WithoutContractCustomer As Boolean, ByRef PaymentType As GPaymentType) As Boolean
        Return MPayment.FindFirstPaymentTypeToSale(Company, WithSuppliers, WithoutContractCustomer, PaymentType)
    End Function
    Public Function FindNextPaymentTypeToSale(ByRef PaymentType As GPaymentType) As Boolean
        Return MPayment.FindNextPaymentTypeToSale(PaymentType)
    End Function
    ''' <summary>
    ''' No company argument is taken, so the scope of the label search is left to MPayment.
    ''' </summary>
    Public Function FindPaymentTypeListWithLabel(ByVal label As GBasic.GBString, ByRef paymentTypeList As GCollectionGPaymentType) As Boolean
        Return MPayment.FindPaymentTypeListWithLabel(label, paymentTypeList)
    End Function
    ''' <summary>
    ''' This takes the calendar code before the calendar type, while FindFirstPeriodType takes them
    ''' the other way round. Keep each call site matched to its own order.
    ''' </summary>
    Public Function FindPeriodType(ByVal CompanyCode As GBasic.GBString, ByVal Calendar_Code As GBasic.GBString, ByVal Calendar_Type As GDeclaration.ECalendarType, ByVal Code As GBasic.GBString, ByRef PeriodType As GPeriodType) As Boolean
        Return MPlanning.FindPeriodType(CompanyCode, Calendar_Code, Calendar_Type, Code, PeriodType)
    End Function
    ''' <summary>
    ''' Starts a period type enumeration in MPlanning for one calendar, continued by
    ''' FindNextPeriodType.
    ''' </summary>
    Public Function FindFirstPeriodType(ByVal CompanyCode As GBasic.GBString, ByVal Calendar_Type As GDeclaration.ECalendarType, ByVal Calendar_Code As GBasic.GBString, ByRef PeriodType As GPeriodType) As Boolean
        Return MPlanning.FindFirstPeriodType(CompanyCode, Calendar_Type, Calendar_Code, PeriodType)
    End Function
    Public Function FindNextPeriodType(ByRef PeriodType As GPeriodType) As Boolean
        Return MPlanning.FindNextPeriodType(PeriodType)
    End Function
    ''' <summary>
    ''' Returns a list of the period types for the date range. FindBestPeriodType takes the same
    ''' range and returns a single one.
    ''' </summary>
    Public Function FindPeriodTypeList(ByVal CompanyCode As GBasic.GBString, ByVal Calendar_Code As GBasic.GBString, ByVal startDate As GBasic.GBDate, ByVal endDate As GBasic.GBDate, ByRef PeriodTypeList As List(Of GPeriodType)) As Boolean
        Return MPlanning.FindPeriodTypeList(CompanyCode, Calendar_Code, startDate, endDate, PeriodTypeList)
    End Function
    ''' <summary>
    ''' MPlanning chooses one period type for the range and returns it in PeriodType.
    ''' </summary>
    Public Function FindBestPeriodType(ByVal CompanyCode As GBasic.GBString, ByVal Calendar_Code As GBasic.GBString, ByVal startDate As GBasic.GBDate, ByVal endDate As GBasic.GBDate, ByRef PeriodType As GPeriodType) As Boolean
        Return MPlanning.FindBestPeriodType(CompanyCode, Calendar_Code, startDate, endDate, PeriodType)
    End Function
    Private Function FindPrinterType(ByVal Code As Byte, ByRef PrinterType As GPrinterType) As Boolean
        Return MPrinting.FindPrinterType(Code, PrinterType)
    End Function
    ''' <summary>
    ''' Obsolete form with suppliers included. It uses IsNothing for the company test, which is the
    ''' same check as Is Nothing.
    ''' </summary>
    <Obsolete()>
    Public Function FindFirstPaper(ByVal CompanyCode As GBasic.GBString, ByRef Paper As GPaper) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If IsNothing(Comp) Then Return False
        Return MPrinting.FindFirstPaper(Comp, True, Paper)
    End Function
    ''' <summary>
    ''' Starts a paper enumeration in MPrinting, continued by FindNextPaper.
    ''' </summary>
    Public Function FindFirstPaper(ByVal CompanyCode As GBasic.GBString, ByVal WithSuppliers As Boolean, ByRef Paper As GPaper) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If IsNothing(Comp) Then Return False
        Return MPrinting.FindFirstPaper(Comp, WithSuppliers, Paper)
    End Function
    Public Function FindFirstPaper(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef Paper As GPaper) As Boolean
        Return MPrinting.FindFirstPaper(Company, WithSuppliers, Paper)
    End Function
    Public Function FindNextPaper(ByRef Paper As GPaper) As Boolean
        Return MPrinting.FindNextPaper(Paper)
    End Function
    Public Function FindPaper(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Paper As GPaper) As Boolean
        Return MPrinting.FindPaper(CompanyCode, Code, Paper)
    End Function
    Public Function FindPrintingFormat(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef PrintingFormat As GPrintingFormat) As Boolean
        Return MPrinting.FindPrintingFormat(CompanyCode, Code, PrintingFormat)
    End Function
    ''' <summary>
    ''' Collects the printing formats of a ticket for OPOS devices in one price group, for either a
    ''' sale or a cancellation as chosen by SaleOrCancel.
    ''' </summary>
    Public Function FindPrintingFormatForOPOS(ByVal PGCompanyCode As GBasic.GBString, ByVal PGCode As GBasic.GBString, ByVal Ticket As GTicket, ByVal SaleOrCancel As GDeclaration.EPFType, ByRef PrintingFormats As GBasic.GGenericCollection(Of GPrintingFormat)) As Boolean
        Return MPrinting.FindPrintingFormatForOPOS(PGCompanyCode, PGCode, Ticket, SaleOrCancel, PrintingFormats)
    End Function
    ''' <summary>
    ''' The three counts come back through the ByRef arguments, and the returned value is
    ''' MPrinting's success flag.
    ''' </summary>
    Public Function CountOPOSFormat(ByRef OPOSBarCodeNumber As Integer, ByRef OPOSKeyCardNumber As Integer, ByRef OPOSPaperNumber As Integer) As Boolean
        Return MPrinting.CountOPOSFormat(OPOSBarCodeNumber, OPOSKeyCardNumber, OPOSPaperNumber)
    End Function
    ''' <summary>
    ''' Supports are printing-module records, looked up by company and code.
    ''' </summary>
    Public Function FindSupport(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Support As GSupport) As Boolean
        Return MPrinting.FindSupport(CompanyCode, Code, Support)
    End Function
    ''' <summary>
    ''' Supports are enumerated straight from the company code, without the GCompany resolution used
    ''' for papers and units.
    ''' </summary>
    Public Function FindFirstSupport(ByVal CompanyCode As GBasic.GBString, ByRef Support As GSupport) As Boolean
        Return MPrinting.FindFirstSupport(CompanyCode, Support)
    End Function
    Public Function FindNextSupport(ByRef Support As GSupport) As Boolean
        Return MPrinting.FindNextSupport(Support)
    End Function
    ''' <summary>
    ''' Units and validities are ticket-module data. Validities are also keyed by a usage number.
    ''' </summary>
    Public Function FindUnit(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Unit As GUnit) As Boolean
        Return MTicket.FindUnit(CompanyCode, Code, Unit)
    End Function
    Public Function FindValidity(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Usage As Integer, ByRef Validity As GValidity) As Boolean
        Return MTicket.FindValidity(CompanyCode, Code, Usage, Validity)
    End Function
    ''' <summary>
    ''' Obsolete form with suppliers included.
    ''' </summary>
    <Obsolete()>
    Public Function FindFirstUnit(ByVal CompanyCode As GBasic.GBString, ByRef Unit As GUnit) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then Return False
        Return MTicket.FindFirstUnit(Comp, True, Unit)
    End Function
    Public Function FindFirstUnit(ByVal CompanyCode As GBasic.GBString, ByVal WithSuppliers As Boolean, ByRef Unit As GUnit) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then Return False
        Return MTicket.FindFirstUnit(Comp, WithSuppliers, Unit)
    End Function
    Public Function FindFirstUnit(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef Unit As GUnit) As Boolean
        Return MTicket.FindFirstUnit(Company, WithSuppliers, Unit)
    End Function
    Public Function FindNextUnit(ByRef Unit As GUnit) As Boolean
        Return MTicket.FindNextUnit(Unit)
    End Function
    ''' <summary>
    ''' Extra info records come from MMoreInfo, which also holds info lists and their items.
    ''' </summary>
    Public Function FindMoreInfo(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef MoreInfo As GMoreInfo) As Boolean
        Return MMoreInfo.FindMoreInfo(CompanyCode, Code, MoreInfo)
    End Function
    ''' <summary>
    ''' Obsolete form with suppliers included. An unknown company returns False.
    ''' </summary>
    <Obsolete()>
    Public Function FindFirstMoreInfo(ByVal CompanyCode As GBasic.GBString, ByRef MoreInfo As GMoreInfo) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then Return False
        Return MMoreInfo.FindFirst(Comp, True, MoreInfo)
    End Function
    Public Function FindFirstMoreInfo(ByVal CompanyCode As GBasic.GBString, ByVal WithSuppliers As Boolean, ByRef MoreInfo As GMoreInfo) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then Return False
        Return MMoreInfo.FindFirst(Comp, WithSuppliers, MoreInfo)
    End Function
    Public Function FindFirstMoreInfo(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef MoreInfo As GMoreInfo) As Boolean
        Return MMoreInfo.FindFirst(Company, WithSuppliers, MoreInfo)
    End Function
    Public Function FindNextMoreInfo(ByRef MoreInfo As GMoreInfo) As Boolean
        Return MMoreInfo.FindNext(MoreInfo)
    End Function
    ''' <summary>
    ''' Looks the ticket up in the reserved price group, using the given company code for both the
    ''' price group and the ticket.
    ''' </summary>
    Public Function FindTicket(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal MinUnit As Short, ByRef Ticket As GTicket) As Boolean
        Return MTicket.FindTicket(CompanyCode, ReservedPriceGroup, CompanyCode, Code, MinUnit, Ticket)
    End Function
    <Obsolete()>
    Public Function FindFirstTicket(ByVal CompanyCode As GBasic.GBString, ByRef Ticket As GTicket) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then Return False
        Return MTicket.FindFirstTicket(Comp, True, Ticket)
    End Function
    ''' <summary>
    ''' Enumerates tickets without any company filter, through MTicket.
    ''' </summary>
    Public Function FindFirstTicketAllCompanies(ByRef Ticket As GTicket) As Boolean
        Return MTicket.FindFirstTicketAllCompanies(Ticket)
    End Function
    ''' <summary>
    ''' Starts a ticket enumeration after resolving the company, continued by FindNextTicket.
    ''' </summary>
    Public Function FindFirstTicket(ByVal CompanyCode As GBasic.GBString, ByVal WithSuppliers As Boolean, ByRef Ticket As GTicket) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then Return False
        Return MTicket.FindFirstTicket(Comp, WithSuppliers, Ticket)
    End Function
    Public Function FindFirstTicket(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef Ticket As GTicket) As Boolean
        Return MTicket.FindFirstTicket(Company, WithSuppliers, Ticket)
    End Function
    ''' <summary>
    ''' Searches in the reserved price group read through GDI rather than this instance's own field.
    ''' </summary>
    Public Function FindTicketListWithLabel(ByVal CompanyCode As GBasic.GBString, ByVal Label As GBasic.GBString, ByRef ticketList As GCollectionGTicket) As Boolean
        Return MTicket.FindTicketListWithLabel(CompanyCode, GDI.ReservedPriceGroup, Label, ticketList)
    End Function
    Public Function FindNextTicket(ByRef Ticket As GTicket) As Boolean
        Return MTicket.FindNextTicket(Ticket)
    End Function
    ''' <summary>
    ''' Enumerates only tickets that carry an external reference; FindNextTicketWithExternalRef
    ''' continues it.
    ''' </summary>
    Public Function FindFirstTicketWithExternalRef(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef Ticket As GTicket) As Boolean
        Return MTicket.FindFirstTicketWithExternalRef(Company, WithSuppliers, Ticket)
    End Function
    Public Function FindNextTicketWithExternalRef(ByRef Ticket As GTicket) As Boolean
        Return MTicket.FindNextTicketWithExternalRef(Ticket)
    End Function
    ''' <summary>
    ''' Full filter form in which every criterion is a company-and-code pair plus a usage number.
    ''' The result list comes back by reference.
    ''' </summary>
    Public Function FindAllTickets(ByVal CompanyCode As GBasic.GBString, ByVal ProductType_CompanyCode As GBasic.GBString, ByVal ProductType_Code As GBasic.GBString, ByVal CustomerType_CompanyCode As GBasic.GBString, ByVal CustomerType_Code As GBasic.GBString, ByVal Unit_CompanyCode As GBasic.GBString, ByVal Unit_Code As GBasic.GBString, ByVal Usage As Short, ByRef Tickets As List(Of GTicket)) As Boolean
        Return MTicket.FindAllTickets(CompanyCode, ProductType_CompanyCode, ProductType_Code, CustomerType_CompanyCode, CustomerType_Code, Unit_CompanyCode, Unit_Code, Usage, Tickets)
    End Function
    ''' <summary>
    ''' Convenience form that passes Nothing for every product type, customer type and unit filter,
    ''' and -1 for usage. MTicket decides how those values are treated.
    ''' </summary>
    Public Function FindAllTickets(ByVal CompanyCode As GBasic.GBString, ByRef Tickets As List(Of GTicket)) As Boolean
        Return FindAllTickets(CompanyCode, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, -1, Tickets)
    End Function
    ''' <summary>
    ''' Obsolete form. The first try uses the current CompanyCode field as the price group's
    ''' company. When that fails, the reserved group of the ticket's company is tried, and the
    ''' returned OK then reflects only that second try.
    ''' </summary>
    <Obsolete()>
    Public Function FindTicketInPG(ByVal PriceGroupCode As GBasic.GBString, ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal MinUnit As Short, ByRef Ticket As GTicket) As Boolean
        Dim OK As Boolean = True
        If Not MTicket.FindTicket(Me.CompanyCode, PriceGroupCode, CompanyCode, Code, MinUnit, Ticket) Then
            OK = MTicket.FindTicket(CompanyCode, ReservedPriceGroup, CompanyCode, Code, MinUnit, Ticket)
        End If
        Return OK
    End Function
    ''' <summary>
    ''' Despite its name, this also returns the ticket found. Unlike FindTicketInPG it does not fall
    ''' back to the reserved group.
    ''' </summary>
    Public Function IsExistTicketInPG(ByVal PriceGroup_CompanyCode As GBasic.GBString, ByVal PriceGroupCode As GBasic.GBString, ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal MinUnit As Short, ByRef Ticket As GTicket) As Boolean
        Return MTicket.FindTicket(PriceGroup_CompanyCode, PriceGroupCode, CompanyCode, Code, MinUnit, Ticket)
    End Function
    ''' <summary>
    ''' Two-step lookup: first the requested price group, then the reserved group of the ticket's
    ''' company. For example, a ticket missing from group "P1" but present in the reserved group is
    ''' still found, and OK is True.
    ''' </summary>
    Public Function FindTicketInPG(ByVal PriceGroup_CompanyCode As GBasic.GBString, ByVal PriceGroupCode As GBasic.GBString, ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal MinUnit As Short, ByRef Ticket As GTicket) As Boolean
        Dim OK As Boolean = True
        If Not MTicket.FindTicket(PriceGroup_CompanyCode, PriceGroupCode, CompanyCode, Code, MinUnit, Ticket) Then
            OK = MTicket.FindTicket(CompanyCode, ReservedPriceGroup, CompanyCode, Code, MinUnit, Ticket)
        End If
        Return OK
    End Function
    ''' <summary>
    ''' Searches only the reserved price group, owned by the given company.
    ''' </summary>
    Public Function FindTicketWithoutKey(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean
        Return MTicket.FindTicketWithoutKey(CompanyCode, GDI.ReservedPriceGroup, CompanyCode, Code, Usage, Ticket)
    End Function
    ''' <summary>
    ''' The reserved price group is taken under the product type's company, and the other keys are
    ''' passed through.
    ''' </summary>
    Public Function FindTicketWithoutKey(ByVal ProductTypeKey As GBasic.GCodeAndCompany, ByVal ConsumerTypeKey As GBasic.GCodeAndCompany, ByVal UnitKey As GBasic.GCodeAndCompany, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean
        Return MTicket.FindTicketWithoutKey(New GBasic.GCodeAndCompany(GDI.ReservedPriceGroup.Value, ProductTypeKey.CompanyCode), ProductTypeKey, ConsumerTypeKey, UnitKey, Usage, Ticket)
    End Function
    ''' <summary>
    ''' Obsolete: the same two-step lookup as FindTicketInPG, but by ticket description instead of
    ''' key, with the group under the ticket's company.
    ''' </summary>
    <Obsolete()>
    Public Function FindTicketWithoutKeyInPG(ByVal PriceGroupCode As GBasic.GBString, ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean
        Dim OK As Boolean = True
        If Not MTicket.FindTicketWithoutKey(CompanyCode, PriceGroupCode, CompanyCode, Code, Usage, Ticket) Then
            OK = MTicket.FindTicketWithoutKey(CompanyCode, GDI.ReservedPriceGroup, CompanyCode, Code, Usage, Ticket)
        End If
        Return OK
    End Function
    ''' <summary>
    ''' Description-based two-step lookup: the requested group first, then the reserved group under
    ''' the ticket's company.
    ''' </summary>
    Public Function FindTicketWithoutKeyInPG(ByVal PriceGroup_CompanyCode As GBasic.GBString, ByVal PriceGroupCode As GBasic.GBString, ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean
        Dim OK As Boolean = True
        If Not MTicket.FindTicketWithoutKey(PriceGroup_CompanyCode, PriceGroupCode, CompanyCode, Code, Usage, Ticket) Then
            OK = MTicket.FindTicketWithoutKey(CompanyCode, GDI.ReservedPriceGroup, CompanyCode, Code, Usage, Ticket)
        End If
        Return OK
    End Function
    ''' <summary>
    ''' Key-based form of the two-step lookup. The fallback uses the reserved group under the
    ''' requested group's company.
    ''' </summary>
    Public Function FindTicketWithoutKeyInPG(ByVal PriceGroupKey As GBasic.GCodeAndCompany, ByVal ProductTypeKey As GBasic.GCodeAndCompany, ByVal ConsumerTypeKey As GBasic.GCodeAndCompany, ByVal UnitKey As GBasic.GCodeAndCompany, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean
        Dim OK As Boolean = True
        If Not MTicket.FindTicketWithoutKey(PriceGroupKey, ProductTypeKey, ConsumerTypeKey, UnitKey, Usage, Ticket) Then
            OK = MTicket.FindTicketWithoutKey(New GBasic.GCodeAndCompany(GDI.ReservedPriceGroup.Value, PriceGroupKey.CompanyCode), ProductTypeKey, ConsumerTypeKey, UnitKey, Usage, Ticket)
        End If
        Return OK
    End Function
    ''' <summary>
    ''' All keys are plain strings. CompanyCode, TicketCode, MinUnit and MaxUnit are outputs that
    ''' MTicket fills when a matching ticket exists.
    ''' </summary>
    Public Function IsExistTicket(ByVal ProductType_CompanyCode As String, ByVal ProductType_Code As String, ByVal CustomerType_CompanyCode As String, ByVal CustomerType_Code As String, ByVal Unit_CompanyCode As String, ByVal Unit_Code As String, ByVal Usage As Short, ByRef CompanyCode As String, ByRef TicketCode As String, Optional ByRef MinUnit As Short = 0, Optional ByRef MaxUnit As Short = 0) As Boolean
        Return MTicket.IsExistTicket(ProductType_CompanyCode, ProductType_Code, CustomerType_CompanyCode, CustomerType_Code, Unit_CompanyCode, Unit_Code, Usage, CompanyCode, TicketCode, MinUnit, MaxUnit)
    End Function
    ''' <summary>
    ''' The True argument goes to MCashier. ConnectCashier calls the same module method with False
    ''' after cutting down the cashier's services.
    ''' </summary>
    Public Function FindCashier(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Cashier As GCashier) As Boolean
        Return MCashier.FindCashier(CompanyCode, Code, True, Cashier)
    End Function
    ''' <summary>
    ''' Cashiers of the company, returned in the caller's list.
    ''' </summary>
    Public Function FindAllCashier(ByVal CompanyCode As GBasic.GBString, ByRef Cashiers As List(Of GCashier)) As Boolean
        Return MCashier.FindAllCashier(CompanyCode, Cashiers)
    End Function
    ''' <summary>
    ''' MCashier decides whether the profile can be deleted.
    ''' </summary>
    Public Function ValidateDeleteProfile(ByVal profile_CompanyCode As GBasic.GBString, ByVal profile_Code As GBasic.GBString) As Boolean
        Return MCashier.ValidateDeleteProfile(profile_CompanyCode, profile_Code)
    End Function
    ''' <summary>
    ''' Logs a cashier in on this machine. The machine's lock key selects its cash desk, and that
    ''' cash desk's type is what ConnectCashier uses. When CDeskIdIsNecessary is False, login goes
    ''' ahead even without a lock key or a matching cash desk. CashDeskTypeCode is then empty, or
    ''' keeps its earlier value if no lock key was read at all.
    ''' </summary>
    Public Function Connect(ByVal CompanyCode As GBasic.GBString, ByVal CashierCode As GBasic.GBString, ByVal Password As GBasic.GBString, ByVal CDeskIdIsNecessary As Boolean, ByVal Cashier As GCashier, ByVal CashDesk As GCashDesk) As Boolean
        Dim OK As Boolean
        Dim LockKey As New GBasic.GBString
        OK = GB.LockKey(LockKey)
        If OK Then
            OK = MCashDesk.FindCashDeskWithLockKey(LockKey.Value, CashDesk)
            If OK Then
                CashDeskTypeCode.Value = CashDesk.CashDeskType_Code.Value
            Else
                CashDeskTypeCode.Value = ""
            End If
        End If
        ' This override is what lets a machine with no registered cash desk still reach the
        ' cashier check.
        If Not CDeskIdIsNecessary Then
            OK = True
        End If
        If OK Then
            OK = ConnectCashier(CompanyCode, CashierCode, Password, Cashier)
        End If
        Return OK
    End Function
    ''' <summary>
    ''' Looks up a cashier by company, code and password through MCashier.
    ''' </summary>
    Public Function FindCashierAndAdministrator(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Password As GBasic.GBString, ByRef Cashier As GCashier) As Boolean
        Return MCashier.FindCashierAndAdministrator(CompanyCode, Code, Password, Cashier)
    End Function
    ''' <summary>
    ''' The order matters. Credentials are copied into Cashier before IsAdmin is asked. A non-admin
    ''' is then loaded and its validity dates and password are checked, while an admin skips every
    ''' later step. For other users, the services are cut down to those the cash desk type profile
    ''' allows, the cashier is reloaded, and its activity is validated.
    ''' </summary>
    Public Function ConnectCashier(ByVal CompanyCode As GBasic.GBString, ByVal CashierCode As GBasic.GBString, ByVal Password As GBasic.GBString, ByRef Cashier As GCashier) As Boolean
        Dim OK As Boolean = True
        Cashier.CompanyCode.Value = CompanyCode.Value
        Cashier.Code.Value = CashierCode.Value
        Cashier.Password.Value = Password.Value
        If Not Cashier.IsAdmin() Then
            ' AndAlso stops at the first failure, so the password is only checked for a cashier
            ' who was found and whose dates are valid.
            OK = GDI.FindCashier(CompanyCode, CashierCode, Cashier) AndAlso Cashier.ValidateDate() AndAlso Cashier.ValidatePassword(Password)
        End If
        If Not OK Then
            Return False
        End If
        If Cashier.IsAdmin() Then
            Return True
        End If
        Dim Profile As New GSafe.GProfile
        Dim Service As GSafe.GService
        Dim Services As Collection
        ' The profile under company "CashDeskType" with the machine's type code is the one
        ' AddNewCashDeskType creates. If it is missing, including when CashDeskTypeCode was left
        ' empty or stale by Connect, the login is refused.
        If Not GSafe.GSA.FindProfile(New GBasic.GBString("CashDeskType"), CashDeskTypeCode, Profile) Then
            Return False
        End If
        Service = New GSafe.GService
        Services = New Collection
        ' VB Collection items are numbered from 1. Adding an item with the service code as key
        ' raises an error if two services share a code.
        For i As Integer = 1 To Cashier.Profile.CServices.Count
            Service = Cashier.Profile.CServices(i)
            If Profile.Allow(Service.Code.Value) Then
                Services.Add(Service, Service.Code.Value)
            End If
        Next
        ' The filtered collection replaces the profile's services before the second FindCashier
        ' call. That call passes False where FindCashier passes True.
        Cashier.Profile.CServices = Services
        If Not MCashier.FindCashier(CompanyCode, CashierCode, False, Cashier) Then
            Return False
        End If
        If Not Cashier.ValidateActivity() Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Services are security-layer objects looked up by code in GSafe.
    ''' </summary>
    Public Function FindService(ByVal Code As GBasic.GBString, ByRef Service As GSafe.GService) As Boolean
        Return GSafe.GSA.FindService(Code, Service)
    End Function
    ''' <summary>
    ''' Cash desks are looked up by company and code, or by lock key through the methods below.
    ''' </summary>
    Public Function FindCashDesk(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef CashDesk As GCashDesk) As Boolean
        Return MCashDesk.FindCashDesk(CompanyCode, Code, CashDesk)
    End Function
    ''' <summary>
    ''' Starts a cash desk enumeration in MCashDesk, continued by FindNextCashDesk.
    ''' </summary>
    Public Function FindFirstCashDesk(ByVal CompanyCode As GBasic.GBString, ByRef CashDesk As GCashDesk) As Boolean
        Return MCashDesk.FindFirstCashDesk(CompanyCode, CashDesk)
    End Function
    Public Function FindNextCashDesk(ByRef CashDesk As GCashDesk) As Boolean
        Return MCashDesk.FindNextCashDesk(CashDesk)
    End Function
    ''' <summary>
    ''' Cash desk types are looked up by code alone, with no company argument.
    ''' </summary>
    Public Function FindCashDeskType(ByVal Code As GBasic.GBString, ByRef CashDeskType As GCashDeskType) As Boolean
        Return MCashDesk.FindCashDeskType(Code, CashDeskType)
    End Function
    ''' <summary>
    ''' CompanyCode is not passed on, so the lock key alone selects the cash desk.
    ''' </summary>
    Public Function FindCashDeskWithLockKey(ByVal CompanyCode As GBasic.GBString, ByVal lockKey As GBasic.GBString, ByRef CashDesk As GCashDesk) As Boolean
        Return MCashDesk.FindCashDeskWithLockKey(lockKey.Value, CashDesk)
    End Function
    ''' <summary>
    ''' Reads this machine's lock key through GB and finds the cash desk registered with it. The
    ''' result is False when either step fails.
    ''' </summary>
    Public Function FindMyLocalCashDesk(ByVal CompanyCode As GBasic.GBString, ByRef CashDesk As GCashDesk) As Boolean
        Dim OK As Boolean
        Dim LockKey As New GBasic.GBString
        OK = GB.LockKey(LockKey)
        If OK Then
            OK = FindCashDeskWithLockKey(CompanyCode, LockKey, CashDesk)
        End If
        Return OK
    End Function
    ''' <summary>
    ''' Gets the cash desk code for a lock key through MCashDesk, returning it in CashdeskCode.
    ''' </summary>
    Public Function GetCashdeskCode(ByVal CompanyCode As GBasic.GBString, ByVal lockKey As GBasic.GBString, ByRef CashdeskCode As GBasic.GBString) As Boolean
        Return MCashDesk.GetCashdeskCode(CompanyCode, lockKey, CashdeskCode)
    End Function
    ''' <summary>
    ''' Starts a cash desk model enumeration in MCashDesk, continued by FindNextCashDeskModel.
    ''' </summary>
    Public Function FindFirstCashDeskModel(ByVal CompanyCode As GBasic.GBString, ByRef CashDeskModel As GCashDeskModel) As Boolean
        Return MCashDesk.FindFirstCashDeskModel(CompanyCode, CashDeskModel)
    End Function
    Public Function FindNextCashDeskModel(ByRef CashDeskModel As GCashDeskModel) As Boolean
        Return MCashDesk.FindNextCashDeskModel(CashDeskModel)
    End Function
    Public Function FindAllCashDeskModel(ByVal CompanyCode As GBasic.GBString, ByRef CashDeskModels As List(Of GCashDeskModel)) As Boolean
        Return MCashDesk.FindAllCashDeskModel(CompanyCode, CashDeskModels)
    End Function
    Public Function FindCashDeskModel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef CashDeskModel As GCashDeskModel) As Boolean
        Return MCashDesk.FindCashDeskModel(CompanyCode, Code, CashDeskModel)
    End Function
    ''' <summary>
    ''' CType_Renamed is the calendar type, passed to MPlanning unchanged.
    ''' </summary>
    Public Function FindCalendar(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal CType_Renamed As GDeclaration.ECalendarType, ByRef Calendar As GCalendar) As Boolean
        Return MPlanning.FindCalendar(CompanyCode, Code, CType_Renamed, Calendar)
    End Function
    ''' <summary>
    ''' Takes no company argument and returns the collection directly.
    ''' </summary>
    Public Function FindAllCalendar(ByVal CalType As GDeclaration.ECalendarType) As GBasic.GGenericCollection(Of GCalendar)
        Return MPlanning.FindAllCalendar(CalType)
    End Function
    ''' <summary>
    ''' Periods are identified by an internal reference number rather than a code.
    ''' </summary>
    Public Function FindPeriod(ByVal CompanyCode As GBasic.GBString, ByVal InternalRef As Double, ByRef Period As GPeriod) As Boolean
        Return MPlanning.FindPeriod(CompanyCode, InternalRef, Period)
    End Function
    ''' <summary>
    ''' A price is keyed by price group, ticket with its minimum unit count, period type within a
    ''' calendar, and currency, each with its own company code.
    ''' </summary>
    Public Function FindPrice(ByVal PriceGroup_CompanyCode As GBasic.GBString, ByVal PriceGroup_Code As GBasic.GBString, ByVal Ticket_CompanyCode As GBasic.GBString, ByVal Ticket_Code As GBasic.GBString, ByVal Ticket_MinUnit As Short, ByVal PeriodType_CompanyCode As GBasic.GBString, ByVal PeriodType_cal As GBasic.GBString, ByVal PeriodType_CalType As GDeclaration.ECalendarType, ByVal PeriodType_Code As GBasic.GBString, ByVal TCurrency_CompanyCode As GBasic.GBString, ByVal TCurrency_Code As GBasic.GBString, ByRef Price As GPrice) As Boolean
        Return MPriceGroup.FindPrice(PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, PeriodType_CompanyCode, PeriodType_cal, PeriodType_CalType, PeriodType_Code, TCurrency_CompanyCode, TCurrency_Code, Price)
    End Function
    ''' <summary>
    ''' Obsolete form that uses one company code for the price group, ticket, period type and
    ''' currency alike.
    ''' </summary>
    <Obsolete()>
    Public Function FindPrice(ByVal CompanyCode As GBasic.GBString, ByVal PriceGroup_Code As GBasic.GBString, ByVal Ticket_Code As GBasic.GBString, ByVal Ticket_MinUnit As Short, ByVal PeriodType_cal As GBasic.GBString, ByVal PeriodType_CalType As GDeclaration.ECalendarType, ByVal PeriodType_Code As GBasic.GBString, ByVal TCurrency_Code As GBasic.GBString, ByRef Price As GPrice) As Boolean
        Return MPriceGroup.FindPrice(CompanyCode, PriceGroup_Code, CompanyCode, Ticket_Code, Ticket_MinUnit, CompanyCode, PeriodType_cal, PeriodType_CalType, PeriodType_Code, CompanyCode, TCurrency_Code, Price)
    End Function
    Public Function FindPriceGroupListWithLabel(ByVal CompanyCode As GBasic.GBString, ByVal Label As GBasic.GBString, ByRef priceGroupList As GCollectionGPriceGroup) As Boolean
        Return MPriceGroup.FindPriceGroupListWithLabel(CompanyCode, Label, priceGroupList)
    End Function
    ''' <summary>
    ''' Price groups live in MPriceGroup, which also handles sort order and the search pad.
    ''' </summary>
    Public Function FindPriceGroup(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef PriceGroup As GPriceGroup) As Boolean
        Return MPriceGroup.FindPriceGroup(CompanyCode, Code, PriceGroup)
    End Function
    Public Function FindAllPriceGroup(ByVal CompanyCode As GBasic.GBString, ByRef PriceGroups As List(Of GPriceGroup)) As Boolean
        Return MPriceGroup.FindAllPriceGroup(CompanyCode, PriceGroups)
    End Function
    ''' <summary>
    ''' Obsolete form with suppliers included. An unknown company returns False.
    ''' </summary>
    <Obsolete()>
    Public Function FindFirstPriceGroup(ByVal CompanyCode As GBasic.GBString, ByRef PriceGroup As GPriceGroup) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then Return False
        Return MPriceGroup.FindFirst(Comp, True, PriceGroup)
    End Function
    Public Function FindFirstPriceGroup(ByVal CompanyCode As GBasic.GBString, ByVal WithSuppliers As Boolean, ByRef PriceGroup As GPriceGroup) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then Return False
        Return MPriceGroup.FindFirst(Comp, WithSuppliers, PriceGroup)
    End Function
    Public Function FindFirstPriceGroup(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef PriceGroup As GPriceGroup) As Boolean
        Return MPriceGroup.FindFirst(Company, WithSuppliers, PriceGroup)
    End Function
    Public Function FindNextPriceGroup(ByRef PriceGroup As GPriceGroup) As Boolean
        Return MPriceGroup.FindNext(PriceGroup)
    End Function
    ''' <summary>
    ''' MPriceGroup decides which price group of the company is the default.
    ''' </summary>
    Public Function FindDefaultPriceGroup(ByVal CompanyCode As GBasic.GBString, ByRef PriceGroup As GPriceGroup) As Boolean
        Return MPriceGroup.FindDefaultPriceGroup(CompanyCode, PriceGroup)
    End Function
    ''' <summary>
    ''' Groups are keyed by company, group type code and code, where the type code is one of the
    ''' strings from GetGroupTypeCode.
    ''' </summary>
    Public Function FindGroup(ByVal CompanyCode As GBasic.GBString, ByVal GroupType As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Group As GGroup) As Boolean
        Return MTicketGroup.FindGroup(CompanyCode, GroupType, Code, Group)
    End Function
    Public Function FindGroupType(ByVal Code As GBasic.GBString, ByRef GroupType As GGroupType) As Boolean
        Return MTicketGroup.FindGroupType(Code, GroupType)
    End Function
    ''' <summary>
    ''' Info lists and their items are held by MMoreInfo.
    ''' </summary>
    Public Function FindInfoList(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef InfoList As GInfoList) As Boolean
        Return MMoreInfo.FindInfoList(CompanyCode, Code, InfoList)
    End Function
    Public Function FindInfoListItems(ByVal CompanyCode As GBasic.GBString, ByVal infoListCode As GBasic.GBString, ByRef InfoListItems As List(Of GInfoListItem)) As Boolean
        Return MMoreInfo.FindInfoListItems(CompanyCode, infoListCode, InfoListItems)
    End Function
    ''' <summary>
    ''' Walks the items of one info list. FindNextInfoListItem continues from the position kept in
    ''' MMoreInfo.
    ''' </summary>
    Public Function FindFirstInfoListItem(ByVal InfoList As GInfoList, ByRef InfoListItem As GInfoListItem) As Boolean
        Return MMoreInfo.FindFirstInfoListItem(InfoList, InfoListItem)
    End Function
    Public Function FindNextInfoListItem(ByRef InfoListItem As GInfoListItem) As Boolean
        Return MMoreInfo.FindNextInfoListItem(InfoListItem)
    End Function
    Public Function FindInfoListItem(ByVal CompanyCode As GBasic.GBString, ByVal InfoListCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef InfoListItem As GInfoListItem) As Boolean
        Return MMoreInfo.FindInfoListItem(CompanyCode, InfoListCode, Code, InfoListItem)
    End Function
    ''' <summary>
    ''' Backgrounds and loaded pictures are stored per printer type code as well as per company and
    ''' code.
    ''' </summary>
    Public Function FindBackground(ByVal CompanyCode As GBasic.GBString, ByVal PrinterType_Code As Byte, ByVal Code As GBasic.GBString, ByRef Background As GBackground) As Boolean
        Return MPrinting.FindBackground(CompanyCode, PrinterType_Code, Code, Background)
    End Function
    Public Function FindPictureLoaded(ByVal CompanyCode As GBasic.GBString, ByVal PrinterType_Code As Byte, ByVal Code As GBasic.GBString, ByRef PictureLoaded As GPictureLoaded) As Boolean
        Return MPrinting.FindPictureLoaded(CompanyCode, PrinterType_Code, Code, PictureLoaded)
    End Function
    ''' <summary>
    ''' Obsolete form that puts the price group and the ticket under the same company.
    ''' </summary>
    <Obsolete()>
    Public Function FindParamTicket(ByVal CompanyCode As GBasic.GBString, ByVal PriceGroupCode As GBasic.GBString, ByVal TicketCode As GBasic.GBString, ByVal MinUnit As Short, ByRef ParamTicket As GParamTicket) As Boolean
        Return MTicket.FindParamTicket(CompanyCode, PriceGroupCode, CompanyCode, TicketCode, MinUnit, ParamTicket)
    End Function
    ''' <summary>
    ''' Ticket parameters are keyed by price group, ticket and minimum unit count, each with its own
    ''' company.
    ''' </summary>
    Public Function FindParamTicket(ByVal PGCompanyCode As GBasic.GBString, ByVal PriceGroupCode As GBasic.GBString, ByVal TCompanyCode As GBasic.GBString, ByVal TicketCode As GBasic.GBString, ByVal MinUnit As Short, ByRef ParamTicket As GParamTicket) As Boolean
        Return MTicket.FindParamTicket(PGCompanyCode, PriceGroupCode, TCompanyCode, TicketCode, MinUnit, ParamTicket)
    End Function
    ''' <summary>
    ''' Obsolete form with suppliers included.
    ''' </summary>
    <Obsolete()>
    Public Function ExtractAllTicket(ByVal CompanyCode As GBasic.GBString) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then Return False
        Return MTicket.ExtractAllTicket(Comp, True)
    End Function
    ''' <summary>
    ''' Resolves the company and passes the suppliers flag to MTicket.
    ''' </summary>
    Public Function ExtractAllTicket(ByVal CompanyCode As GBasic.GBString, ByVal WithSuppliers As Boolean) As Boolean
        Dim Comp As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If Comp Is Nothing Then Return False
        Return MTicket.ExtractAllTicket(Comp, WithSuppliers)
    End Function
    ''' <summary>
    ''' Reverse lookup from a numeric rate to the tax code that has it.
    ''' </summary>
    Public Function FindTaxCode(ByVal CompanyCode As GBasic.GBString, ByVal RateTax As Double, ByRef TaxCode As GBasic.GBString) As Boolean
        Return MPayment.FindTaxCode(CompanyCode, RateTax, TaxCode)
    End Function
    ''' <summary>
    ''' Converts a reference unit into the interval strings used by VB's DateAdd and DateDiff: "s"
    ''' for seconds, "n" for minutes, "h" for hours, "d" for days, "ww" for weeks, "m" for months
    ''' and "yyyy" for years. ERUNone returns False, and any value not listed returns True with
    ''' Interval left as passed.
    ''' </summary>
    Public Function UnitRefInterval(ByVal RefUnit As GDeclaration.ERefUnit, ByRef Interval As String) As Boolean
        Dim OK As Boolean = True
        Select Case RefUnit
            Case GDeclaration.ERefUnit.ERUNone
                OK = False
            Case GDeclaration.ERefUnit.ERUSecond
                Interval = "s"
            Case GDeclaration.ERefUnit.ERUMinute
                Interval = "n"
            Case GDeclaration.ERefUnit.ERUHour
                Interval = "h"
            Case GDeclaration.ERefUnit.ERUDay
                Interval = "d"
            Case GDeclaration.ERefUnit.ERUWeek
                Interval = "ww"
            Case GDeclaration.ERefUnit.ERUMonth
                Interval = "m"
            Case GDeclaration.ERefUnit.ERUYear
                Interval = "yyyy"
        End Select
        Return OK
    End Function
    ''' <summary>
    ''' Runs the start-up sequence: base library, security and device layers, then GData.ini for the
    ''' message file and DSN, the database connection, the company count, currencies, printer types,
    ''' contract components, the last update date, migrations, marker-file tasks and the shared
    ''' path. Each step runs only if every earlier step succeeded. A failure reports a message
    ''' through GB.ErrorInitMessage and skips the rest.
    ''' </summary>
    Public Function Init() As Boolean
        Dim OK As Boolean
        Dim Query As String
        Dim rdo As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim DsnInfo As New GBasic.GDsn
        Dim MessageFile As String = ""
        Dim Config As New GBasic.GConfig
        OK = True
        ' InitOK is set at the end whatever OK is, so the steps run at most once. Later calls skip
        ' them and return True, because OK starts True.
        If Not InitOK Then
            OK = GB.Init(True)
            ' Takes the base library's error object, so errors raised there are visible through
            ' this instance.
            [Error] = GB.Error
            If OK Then
                OK = GSafe.GSA.Init()
            End If
            If OK Then
                OK = GDevice.GDev.Init()
            End If
            If OK Then
                Config.Init(GB.ConcatDirectoryFile(GB.GPath, "Ini\GData.ini"))
            End If
            If OK Then
                ' A False result means the Message key could not be read. The file it names is
                ' then opened relative to GB.G7Path.
                OK = Config.ReadString("Database", "Message", "", MessageFile, False)
                If Not OK Then
                    GB.ErrorInitMessage(GGBasic.MessageForInit(1) & " GData.ini", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
                End If
                If OK Then
                    OK = MMessage.Init(GB.G7Path & "\" & MessageFile)
                    If Not OK Then
                        GB.ErrorInitMessage(GGBasic.MessageForInit(3) & " GData", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
                    End If
                End If
            End If
            If OK Then
                OK = Config.ReadString("Database", "GData", "", DSN, False)
                If OK Then
                    ' When the DSN is not registered yet, a new Access entry pointing at
                    ' DB\GData.MDB under the program path is added before connecting.
                    OK = DsnInfo.Find(DSN, 0)
                    If Not OK Then
                        DsnInfo.InitAccess(DSN, GB.ConcatDirectoryFile(GB.GPath, "DB\GData.MDB"))
                        OK = DsnInfo.AddNew(False)
                    End If
                    If OK Then
                        ' On the first Init the contract component fields have not been created
                        ' yet. ConnectDB therefore skips them and connects only the main, security
                        ' and device layers.
                        OK = ConnectDB()
                    End If
                    If Not OK Then
                        GB.ErrorInitMessage(GGBasic.MessageForInit(1) & " GData.mdb", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
                    End If
                End If
            End If
            If OK Then
                ' This must follow ConnectDB. It may set CompanyCode, which the company block
                ' below reads.
                OK = InitNumberOfCompany()
                If Not OK Then
                    GB.ErrorInitMessage(GGBasic.MessageForInit(1) & " GData.mdb", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
                End If
            End If
            If OK Then
                ' The results of these lookups are not checked, so a missing currency does not
                ' stop Init.
                GMConfig.Find(GDConfig)
                FindCurrency(GDConfig.MainCurrency_CompanyCode, GDConfig.MainCurrency_Code, MainCurrency)
                FindCurrency(GDConfig.MainCurrency_CompanyCode, New GBasic.GBString("978"), EuroCurrency)
                Dim Company As New GCompany
                ' IsLongProductCode and SecondCurrency are only set when the current company is
                ' found. With several companies and none chosen yet, they keep their defaults.
                If FindCompany(CompanyCode, Company) Then
                    ' IsLongProductCode is decided once here, from whether the current company
                    ' allows the SDTAControl service. InitQualarixDTA links that same service to
                    ' its company.
                    _IsLongProductCode = Company.Allow("SDTAControl")
                    ' SecondCurrency stays Nothing unless the company names a second currency.
                    If Company.SecondCurrency_Code.Value <> "" Then
                        SecondCurrency = New GCurrency
                        FindCurrency(Company.SecondCurrency_CompanyCode, Company.SecondCurrency_Code, SecondCurrency)
                    End If
                End If
            End If
            If OK Then
                ' The printer type table is rebuilt from the device layer on every start; see
                ' InitPrinterType.
                OK = InitPrinterType()
                If Not OK Then
                    GB.ErrorInitMessage("Impossible d'initialiser les Printer type ", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
                End If
            End If
            If OK Then
                OK = InitGDCComponents()
            End If
            If OK Then
                ' Only the first row of the result is read.
                Query = "SELECT LastUpdateDate FROM Geski"
                OK = ExecuteQueryWithResult(Query, rdo, Nbr)
                If OK Then
                    If Not IsDBNull(rdo.rdoColumns("LastUpdateDate").Value) Then
                        LastUpdateDate.Value = CDate(rdo.rdoColumns("LastUpdateDate").Value)
                    Else
                        LastUpdateDate.Value = Now
                    End If
                End If
            End If
            If OK Then
                ' Runs on every start. The keys it renames are deleted, so later runs find nothing
                ' left to move.
                ApplyMigration_ReceiptFooter()
            End If
            ' A flag raised in the device layer triggers one refresh of the cancel supports. The
            ' flag is then cleared, so the refresh is not repeated.
            If OK And GDevice.GDSupport.CancelSupportsNeedToBeUpdated Then
                GPrintSupport.UpdateCancelSupports()
                GDevice.GDSupport.CancelSupportsNeedToBeUpdated = False
            End If
            If OK Then
                ' Marker files in the program folder request one-off work. Each file is deleted
                ' before its work runs, so a failure during that work does not repeat it at the
                ' next start.
                Dim UpdateSLFile As String = System.IO.Path.Combine(GB.GPath, "UpdateSL")
                If System.IO.File.Exists(UpdateSLFile) Then
                    System.IO.File.Delete(UpdateSLFile)
                    UpdateSystemLabelsWhenLanguageHasChanged()
                End If
                Dim UpdateAPFile As String = System.IO.Path.Combine(GB.GPath, "UpdateAP")
                If System.IO.File.Exists(UpdateAPFile) Then
                    System.IO.File.Delete(UpdateAPFile)
                    ImportActionPadsFromModelForAllCompanies()
                End If
            End If
            If OK Then
                InitGSharedPath()
            End If
            InitOK = True
        End If
        Return OK
    End Function
    ''' <summary>
    ''' GSharedPath starts from the value stored by the shared library. A site profile for this cash
    ''' desk overrides it with its SharedDataPath, or with the program path when that is empty. Only
    ''' a real change is stored back and the service pack folder created, and any error while
    ''' creating the folder is ignored. Without a site profile nothing changes.
    ''' </summary>
    Public Sub InitGSharedPath()
        GSharedPath = SelraLia.GG7.GetGSharedPath()
        Dim SiteProfile As GSiteProfile = GSiteProfile.FindProfileOfCurrentCashDesk()
        If SiteProfile IsNot Nothing Then
            Dim SharedPath As String
            If Not String.IsNullOrEmpty(SiteProfile.SharedDataPath) Then
                SharedPath = SiteProfile.SharedDataPath
            Else
                SharedPath = GB.GPath
            End If
            If SharedPath <> GSharedPath Then
                SelraLia.GG7.SetGSharedPath(SharedPath)
                GSharedPath = SharedPath
                Try
                    System.IO.Directory.CreateDirectory(SelraLia.GG7.GetServicePackFolder())
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Upgrades old receipt footer keys in the Invoice section of GSeason.ini. Footer2nd is
    ''' appended to Footer after the two characters backslash and n, since VB strings have no escape
    ''' sequences. Footer2ndLang becomes MultiLang and FooterLang becomes SecondLang. Each old key
    ''' is deleted once moved, so the migration cannot run twice on the same file.
    ''' </summary>
    Private Sub ApplyMigration_ReceiptFooter()
        Dim Config As New GBasic.GConfig
        Config.Init(GB.GPath & "\Ini\GSeason.ini")
        Dim Count As Short
        Dim Keys() As String = Nothing
        Dim Values() As String = Nothing
        Config.ReadSection("Invoice", Count, Keys, Values)
        Dim MultiLang As Boolean
        Dim Footer As String = String.Empty
        Dim SecondLang As String = String.Empty
        Dim Footer2nd As String = String.Empty
        ' Keys holds the key names read from the section, so Array.IndexOf tells whether an old
        ' key is still there.
        If Keys IsNot Nothing AndAlso Array.IndexOf(Keys, "Footer2nd") > 0 Then
            If Config.ReadString("Invoice", "Footer", String.Empty, Footer, False) Then
                ' An empty Footer2nd is neither merged nor deleted.
                If Config.ReadString("Invoice", "Footer2nd", String.Empty, Footer2nd, False) AndAlso Not String.IsNullOrEmpty(Footer2nd) Then
                    Config.WriteString("Invoice", "Footer", Footer & "\n" & Footer2nd)
                    Config.DeleteKey("Invoice", "Footer2nd")
                End If
            End If
        End If
        If Keys IsNot Nothing AndAlso Array.IndexOf(Keys, "Footer2ndLang") > 0 AndAlso Config.ReadBoolean("Invoice", "Footer2ndLang", False, MultiLang) Then
            Config.WriteBoolean("Invoice", "MultiLang", MultiLang)
            Config.DeleteKey("Invoice", "Footer2ndLang")
        End If
        If Keys IsNot Nothing AndAlso Array.IndexOf(Keys, "FooterLang") > 0 Then
            If Config.ReadString("Invoice", "FooterLang", String.Empty, SecondLang, False) Then
                Config.WriteString("Invoice", "SecondLang", SecondLang)
                Config.DeleteKey("Invoice", "FooterLang")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates the five optional contract components by reflection from assemblies named after
    ''' them. Each one whose IsAllowed is True keeps running its own Init, and the others are set to
    ''' Nothing. The first failing Init stops the sequence, so the components after it are never
    ''' created.
    ''' </summary>
    Private Function InitGDCComponents() As Boolean
        Dim OK As Boolean = True
        If OK Then
            GDCB = CreateInstanceObject("GDCBlock", "GGDCBlock")
        End If
        If GDCB.IsAllowed() Then
            OK = GDCB.Init()
        Else
            GDCB = Nothing
        End If
        If OK Then
            GDCRide = CreateInstanceObject("GDCRide", "GGDCRide")
            If GDCRide.IsAllowed() Then
                OK = GDCRide.Init()
            Else
                GDCRide = Nothing
            End If
        End If
        If OK Then
            GDCBedDay = CreateInstanceObject("GDCBedDay", "GGDCBedDay")
            If GDCBedDay.IsAllowed() Then
                OK = GDCBedDay.Init()
            Else
                GDCBedDay = Nothing
            End If
        End If
        If OK Then
            GDCReservation = CreateInstanceObject("GDCReservation", "GGDCReservation")
            If GDCReservation.IsAllowed() Then
                OK = GDCReservation.Init()
            Else
                GDCReservation = Nothing
            End If
        End If
        If OK Then
            GDCComm = CreateInstanceObject("GDCComm", "GGDCComm")
            If GDCComm.IsAllowed() Then
                OK = GDCComm.Init()
            Else
                GDCComm = Nothing
            End If
        End If
        Return OK
    End Function
    ''' <summary>
    ''' Loads the assembly by name and creates the type "assembly.class", ignoring case. A load
    ''' failure shows a message box and returns Nothing, and CreateInstance returns Nothing when the
    ''' type is missing. For example, ("GDCRide", "GGDCRide") creates GDCRide.GGDCRide.
    ''' </summary>
    Friend Shared Function CreateInstanceObject(ByVal assemblyString As String, ByVal classeName As String) As Object
        Dim LoadedAssembly As System.Reflection.Assembly
        Try
            LoadedAssembly = System.Reflection.Assembly.Load(assemblyString)
        Catch ex As Exception
            MsgBox("Erreur LoadAssembly " & assemblyString, MsgBoxStyle.OkOnly)
            Return Nothing
        End Try
        Return LoadedAssembly.CreateInstance(assemblyString & "." & classeName, True)
    End Function
    ''' <summary>
    ''' Counts companies from the rows of a code query. With exactly one company, its trimmed code
    ''' becomes the current CompanyCode. With none or several, CompanyCode is left unchanged.
    ''' </summary>
    Private Function InitNumberOfCompany() As Boolean
        Dim Query As String
        Dim rdo As GBasic.GMDBResultSet = Nothing
        Query = "SELECT ltrim(rtrim(Code)) as ECode FROM Company "
        Dim Nbr As Integer
        Dim OK As Boolean = MDB.ExecuteQueryWithResult(Query, rdo, Nbr)
        If OK Then
            ' CShort limits the stored count to 32767 companies.
            NumberOfCompany = CShort(Nbr)
            If Nbr = 1 Then
                CompanyCode.Value = CStr(rdo.rdoColumns("ECode").Value)
            End If
        End If
        ' The result set is closed whether or not the query succeeded, as long as one was
        ' returned.
        If rdo IsNot Nothing Then rdo.Close()
        Return OK
    End Function
    ''' <summary>
    ''' Rebuilds the PrinterType table from the device layer's list. All rows are deleted first,
    ''' then each device printer type is added. The first failed insert stops the loop and returns
    ''' False, leaving the table partly filled.
    ''' </summary>
    Private Function InitPrinterType() As Boolean
        Dim Query As String = "DELETE  FROM PrinterType "
        If Not MDB.ExecuteQuery(Query) Then
            Return False
        End If
        For Each DevicePrinterType As GDevice.GPrinterType In GDevice.GPrinterType.GetAllPrinterTypes(False)
            Dim PrinterType As New GPrinterType(DevicePrinterType)
            If Not PrinterType.AddNew(True) Then
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' The system info list for a type is resolved by GMMoreInfo and returned as a code-and-company
    ''' pair.
    ''' </summary>
    Public Function GetSystemInfoList(ByVal Type As GDeclaration.EInfoListType) As GBasic.GCodeAndCompany
        Return GMMoreInfo.GetSystemInfoList(Type)
    End Function
    ''' <summary>
    ''' Maps each group type to its stored code of at most five letters. These are the codes
    ''' AddNewGroupType writes and FindGroup expects. Values not listed give Nothing.
    ''' </summary>
    Public Function GetGroupTypeCode(ByVal Type As GDeclaration.EGroupTypeCode) As GBasic.GBString
        Select Case Type
            Case GDeclaration.EGroupTypeCode.EGTCBED
                Return New GBasic.GBString("BED")
            Case GDeclaration.EGroupTypeCode.EGTCBlock
                Return New GBasic.GBString("BLOCK")
            Case GDeclaration.EGroupTypeCode.EGTCCommission
                Return New GBasic.GBString("COMM")
            Case GDeclaration.EGroupTypeCode.EGTCCOMPT
                Return New GBasic.GBString("COMPT")
            Case GDeclaration.EGroupTypeCode.EGTCInvoice
                Return New GBasic.GBString("FACTU")
            Case GDeclaration.EGroupTypeCode.EGTCGEO
                Return New GBasic.GBString("GEO")
            Case GDeclaration.EGroupTypeCode.EGTCReloading
                Return New GBasic.GBString("RELOA")
            Case GDeclaration.EGroupTypeCode.EGTCSector
                Return New GBasic.GBString("SECTO")
            Case GDeclaration.EGroupTypeCode.EGTCSTAT
                Return New GBasic.GBString("STAT")
            Case GDeclaration.EGroupTypeCode.EGTCTARIF
                Return New GBasic.GBString("TARIF")
            Case GDeclaration.EGroupTypeCode.EGTCTYPE
                Return New GBasic.GBString("TYPE")
            Case GDeclaration.EGroupTypeCode.EGTCReservation
                Return New GBasic.GBString("RESER")
            Case GDeclaration.EGroupTypeCode.EGTCPayLater
                Return New GBasic.GBString("PAYLT")
            Case GDeclaration.EGroupTypeCode.EGTCLoyalMileDeb
                Return New GBasic.GBString("LOMID")
            Case GDeclaration.EGroupTypeCode.EGTCContingent
                Return New GBasic.GBString("CNTGT")
            Case GDeclaration.EGroupTypeCode.ProductInfo
                Return New GBasic.GBString("PINFO")
            Case Else
                Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' Always creates a fresh GMDB from DSN. It then reconnects each contract component that
    ''' exists, the security layer and the device layer, stopping at the first failure. Components
    ''' still Nothing are skipped.
    ''' </summary>
    Public Function ConnectDB() As Boolean
        Dim OK As Boolean = True
        MDB = New GBasic.GMDB
        OK = MDB.Init(DSN)
        If OK And GDI.GDCB IsNot Nothing Then
            OK = GDI.GDCB.ConnectDB()
        End If
        If OK And GDI.GDCRide IsNot Nothing Then
            OK = GDI.GDCRide.ConnectDB()
        End If
        If OK And GDI.GDCBedDay IsNot Nothing Then
            OK = GDI.GDCBedDay.ConnectDB()
        End If
        If OK And GDI.GDCReservation IsNot Nothing Then
            OK = GDI.GDCReservation.ConnectDB()
        End If
        If OK And GDI.GDCComm IsNot Nothing Then
            OK = GDI.GDCComm.ConnectDB()
        End If
        If OK Then
            OK = GSafe.GSA.ConnectDB()
        End If
        If OK Then
            OK = GDevice.GDev.ConnectDB()
        End If
        Return OK
    End Function
    ''' <summary>
    ''' Clears the proxy and support caches first. It then disposes MDB and sets it to Nothing,
    ''' disconnects each component that exists, and finally disconnects the security and device
    ''' layers. After this, every forwarding method that touches MDB needs ConnectDB again.
    ''' </summary>
    Public Sub DisconnectDB()
        GDataProxy.Reset()
        GPrintSupport.ResetCache()
        GViewSupport.ResetCache()
        If MDB IsNot Nothing Then
            MDB.Dispose()
        End If
        MDB = Nothing
        If GDI.GDCB IsNot Nothing Then
            GDI.GDCB.DisconnectDB()
        End If
        If GDI.GDCRide IsNot Nothing Then
            GDI.GDCRide.DisconnectDB()
        End If
        If GDI.GDCBedDay IsNot Nothing Then
            GDI.GDCBedDay.DisconnectDB()
        End If
        If GDI.GDCReservation IsNot Nothing Then
            GDI.GDCReservation.DisconnectDB()
        End If
        If GDI.GDCComm IsNot Nothing Then
            GDI.GDCComm.DisconnectDB()
        End If
        GSafe.GSA.DisconnectDB()
        GDevice.GDev.DisconnectDB()
    End Sub
    ''' <summary>
    ''' Creates the shared message catalogue and one module object per data area, so the forwarding
    ''' methods work from construction on. Database access still needs Init. It also pre-creates the
    ''' GBString and GBDate fields, so code such as Init and the reset methods can set .Value on
    ''' them directly.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        ' GGlobal holds the same instance, so messages loaded by Init are seen through both
        ' references.
        GGlobal.MMessage = New GBasic.GMMessage
        MMessage = GGlobal.MMessage
        MCompany = New GMCompany
        MContractCustomer = New GMContractCustomer
        MPayment = New GMPayment
        MTicket = New GMTicket
        MCashier = New GMCashier
        MPrinting = New GMPrinting
        MCashDesk = New GMCashDesk
        MPlanning = New GMPlanning
        MPriceGroup = New GMPriceGroup
        MTicketGroup = New GMTicketGroup
        MMoreInfo = New GMMoreInfo
        MActionPad = New GMActionPad
        MDataPresentation = New GMDataPresentation
        MPaylaterLinearContract = New GMPaylaterLinearContract
        MPaylaterNoLinearContract = New GMPaylaterNoLinearContract
        MainCurrency = New GCurrency
        EuroCurrency = New GCurrency
        CompanyCode = New GBasic.GBString
        CompanyToEdit = New GBasic.GBString
        UserToEdit = New GBasic.GBString
        CashDeskToEdit = New GBasic.GBString
        CashDeskModelToEdit = New GBasic.GBString
        TicketToEdit = New GTicket
        MainTicketToEdit = New GTicket
        StartValidityDateToEdit = New GBasic.GBDate
        StopValidityDateToEdit = New GBasic.GBDate
        AccountingDateToEdit = New GBasic.GBDate
        ContractCustomerToEdit = New GBasic.GBString
        PriceGroupToEdit = New GBasic.GBString
        VoucherToEdit = New GBasic.GBString
        LastUpdateDate = New GBasic.GBDate
        ClientNameToEdit = New GBasic.GBString
        ClientSurnameToEdit = New GBasic.GBString
        CardNumberToEdit = New GBasic.GBString
        CardGroupLabelToEdit = New GBasic.GBString
        ClientGuaranteeTypeToEdit = New GBasic.GBString
        ClientGuaranteeToEdit = New GBasic.GBString
        ClientTypeListToEdit = New GBasic.GBString
        ClientAddress1ToEdit = New GBasic.GBString
        ClientAddress2ToEdit = New GBasic.GBString
        ClientAddress3ToEdit = New GBasic.GBString
        ClientAddress4ToEdit = New GBasic.GBString
        ClientCityToEdit = New GBasic.GBString
        ClientZipCodeToEdit = New GBasic.GBString
        ClientBirthDateToEdit = New GBasic.GBDate
        ClientTitleToEdit = New GBasic.GBString
        ClientNationalityToEdit = New GBasic.GBString
        ClientCountryToEdit = New GBasic.GBString
        LoyaltyCardCreationToEdit = New GBasic.GBDate
        LoyaltyCardDeliveryToEdit = New GBasic.GBDate
        LoyaltyCardExpirationToEdit = New GBasic.GBDate
        LoyaltyContractCodeToEdit = New GBasic.GBString
        LoyaltyContractLabelToEdit = New GBasic.GBString
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Seeds reference data in AddNew mode: reference infos, group types, cash desk types with
    ''' their security profiles, and services. The result of each call is ignored.
    ''' </summary>
    Public Sub InitCompanies()

        Call AddAllRefInfos()
        Call AddAllGroupTypes(CreateDataModeEnum.AddNew)
        Call AddAllCashDeskTypes(CreateDataModeEnum.AddNew)
        Call GServiceDef.AddAllServices(GServiceDef.CreateServiceModeEnum.AddNew)

    End Sub
    ''' <summary>
    ''' Refreshes stored labels after a language change. RefInfo rows are deleted and re-added with
    ''' the current messages, while group types, cash desk types and services only get their labels
    ''' updated. Returns False only when the delete fails.
    ''' </summary>
    Public Function UpdateSystemLabelsWhenLanguageHasChanged() As Boolean
        Dim Query As String = "DELETE FROM RefInfo"
        If Not GGlobal.MDB.ExecuteQuery(Query) Then Return False

        Call AddAllRefInfos()
        Call AddAllGroupTypes(CreateDataModeEnum.UpdateLabelOnly)
        Call AddAllCashDeskTypes(CreateDataModeEnum.UpdateLabelOnly)
        Call GServiceDef.AddAllServices(GServiceDef.CreateServiceModeEnum.UpdateLabelOnly)

        Return True

    End Function

    ''' <summary>
    ''' Service repair is done entirely by GServiceDef, and its result is returned as is.
    ''' </summary>
    Public Function RepairServices() As Boolean

        RepairServices = GServiceDef.Repair()

    End Function

    ''' <summary>
    ''' Exclusive is True for COMPT, TYPE, SECTO and CNTGT, and False for the other eleven types.
    ''' </summary>
    Private Sub AddAllGroupTypes(ByVal mode As CreateDataModeEnum)
        Call AddNewGroupType(mode, GDeclaration.EGroupTypeCode.EGTCCOMPT, True)
        Call AddNewGroupType(mode, GDeclaration.EGroupTypeCode.EGTCGEO, False)
        Call AddNewGroupType(mode, GDeclaration.EGroupTypeCode.EGTCSTAT, False)
        Call AddNewGroupType(mode, GDeclaration.EGroupTypeCode.EGTCTYPE, True)
        Call AddNewGroupType(mode, GDeclaration.EGroupTypeCode.EGTCTARIF, False)
        Call AddNewGroupType(mode, GDeclaration.EGroupTypeCode.EGTCBED, False)
        Call AddNewGroupType(mode, GDeclaration.EGroupTypeCode.EGTCInvoice, False)
        Call AddNewGroupType(mode, GDeclaration.EGroupTypeCode.EGTCSector, True)
        Call AddNewGroupType(mode, GDeclaration.EGroupTypeCode.EGTCBlock, False)
        Call AddNewGroupType(mode, GDeclaration.EGroupTypeCode.EGTCReservation, False)
        Call AddNewGroupType(mode, GDeclaration.EGroupTypeCode.EGTCCommission, False)
        Call AddNewGroupType(mode, GDeclaration.EGroupTypeCode.EGTCReloading, False)
        Call AddNewGroupType(mode, GDeclaration.EGroupTypeCode.EGTCPayLater, False)
        Call AddNewGroupType(mode, GDeclaration.EGroupTypeCode.EGTCLoyalMileDeb, False)
        Call AddNewGroupType(mode, GDeclaration.EGroupTypeCode.EGTCContingent, True)

    End Sub
    ''' <summary>
    ''' The codes match those returned by GetCDTCodeFromEnum, and the message index 0 to 5 equals
    ''' each code's leading digit.
    ''' </summary>
    Private Sub AddAllCashDeskTypes(ByVal mode As CreateDataModeEnum)
        Call AddNewCashDeskType(mode, "0-CEN", MMessage.FindMessage(MyDomainCashDeskType, 0))
        Call AddNewCashDeskType(mode, "1-AUX", MMessage.FindMessage(MyDomainCashDeskType, 1))
        Call AddNewCashDeskType(mode, "2-INT", MMessage.FindMessage(MyDomainCashDeskType, 2))
        Call AddNewCashDeskType(mode, "3-AIC", MMessage.FindMessage(MyDomainCashDeskType, 3))
        Call AddNewCashDeskType(mode, "4-CDK", MMessage.FindMessage(MyDomainCashDeskType, 4))
        Call AddNewCashDeskType(mode, "5-SMC", MMessage.FindMessage(MyDomainCashDeskType, 5))

    End Sub

    ''' <summary>
    ''' Builds a collection of service codes grouped by area: adjustment, transmission, accounting,
    ''' devices, sale and reports, general data, cash desk inventory, and site profile. Each code is
    ''' added with itself as both value and key, so items can be found by code.
    ''' </summary>
    Friend Function SetBasicServices() As GBasic.GCollectionString

        SetBasicServices = New GBasic.GCollectionString

        Call SetBasicServices.Add("SAdjustment", "SAdjustment")
        Call SetBasicServices.Add("SAdjSubstractSale", "SAdjSubstractSale")
        Call SetBasicServices.Add("SAdjSubstractCancel", "SAdjSubstractCancel")
        Call SetBasicServices.Add("SAdjUpdateDate", "SAdjUpdateDate")

        Call SetBasicServices.Add("STransmission", "STransmission")
        Call SetBasicServices.Add("STConfiguration", "STConfiguration")
        Call SetBasicServices.Add("STConfigurationUpd", "STConfigurationUpd")
        Call SetBasicServices.Add("STSendGD", "STSendGD")
        Call SetBasicServices.Add("STSendAD", "STSendAD")
        Call SetBasicServices.Add("STSendSale", "STSendSale")
        Call SetBasicServices.Add("STSendDevice", "STSendDevice")
        Call SetBasicServices.Add("STReceptGD", "STReceptGD")
        Call SetBasicServices.Add("STReceptAD", "STReceptAD")
        Call SetBasicServices.Add("STReceptSale", "STReceptSale")
        Call SetBasicServices.Add("STReceptDevice", "STReceptDevice")
        Call SetBasicServices.Add("STScrub", "STScrub")
        Call SetBasicServices.Add("STPlanning", "STPlanning")
        Call SetBasicServices.Add("STUseUserModels", "STUseUserModels")
        Call SetBasicServices.Add("STSendSupervFiles", "STSendSupervFiles")

        Call SetBasicServices.Add("SAccount", "SAccount")
        Call SetBasicServices.Add("SAValidateDay", "SAValidateDay")
        Call SetBasicServices.Add("SALoadUnLoad", "SALoadUnLoad")
        Call SetBasicServices.Add("SAReportAcc", "SAReportAcc")
        Call SetBasicServices.Add("SAReportStat", "SAReportStat")
        Call SetBasicServices.Add("SAUpdateMoreInfo", "SAUpdateMoreInfo")

        Call SetBasicServices.Add("SDeviceConfiguration", "SDeviceConfiguration")
        Call SetBasicServices.Add("SDeviceConfigurationUpd", "SDeviceConfigurationUpd")

        Call SetBasicServices.Add("SSale", "SSale")
        Call SetBasicServices.Add("SSSaleConfiguration", "SSSaleConfiguration")
        Call SetBasicServices.Add("SSCashDeskModelConfigurationUpd", "SSCashDeskModelConfigurationUpd")
        Call SetBasicServices.Add("SSUserConfigurationUpd", "SSUserConfigurationUpd")
        Call SetBasicServices.Add("SSCashDeskConfigurationUpd", "SSCashDeskConfigurationUpd")
        Call SetBasicServices.Add("SSCancel", "SSCancel")
        Call SetBasicServices.Add("SSValidityDate", "SSValidityDate")
        Call SetBasicServices.Add("SSPriceGroup", "SSPriceGroup")
        Call SetBasicServices.Add("SSSaleToContractCustomer", "SSSaleToContractCustomer")
        Call SetBasicServices.Add("SSAdjustPayment", "SSAdjustPayment")
        Call SetBasicServices.Add("SSAdjustContractCustomer", "SSAdjustContractCustomer")
        Call SetBasicServices.Add("SSReport", "SSReport")
        Call SetBasicServices.Add("SSRCashState", "SSRCashState")
        Call SetBasicServices.Add("SSRSaleBook", "SSRSaleBook")
        Call SetBasicServices.Add("SSRTermBook", "SSRTermBook")
        Call SetBasicServices.Add("SSRCancelBook", "SSRCancelBook")
        Call SetBasicServices.Add("SSRFreeBook", "SSRFreeBook")
        Call SetBasicServices.Add("SSRHistoryBook", "SSRHistoryBook")
        Call SetBasicServices.Add("SSRPaymentList", "SSRPaymentList")
        Call SetBasicServices.Add("SSRRecycledDataCarriers", "SSRRecycledDataCarriers")
        Call SetBasicServices.Add("SSRTermList", "SSRTermList")
        Call SetBasicServices.Add("SSRDefects", "SSRDefects")
        Call SetBasicServices.Add("SSRBalance", "SSRBalance")
        Call SetBasicServices.Add("SSRAttribute", "SSRAttribute")
        Call SetBasicServices.Add("SSNegativeTariff", "SSNegativeTariff")
        Call SetBasicServices.Add("SSLinkTicketQuantity", "SSLinkTicketQuantity")
        Call SetBasicServices.Add("SSLinkTicketManualPrice", "SSLinkTicketManualPrice")
        Call SetBasicServices.Add("SSEraseRecycle", "SSEraseRecycle")
        Call SetBasicServices.Add("SSDeposit", "SSDeposit")
        Call SetBasicServices.Add("SSAutoPrint", "SSAutoPrint")
        Call SetBasicServices.Add("SSValidityDateOutOfSeason", "SSValidityDateOutOfSeason")
        Call SetBasicServices.Add("SSChangeAccountDate", "SSChangeAccountDate")
        Call SetBasicServices.Add("SSRefund", "SSRefund")
        Call SetBasicServices.Add("SSRefundPartial", "SSRefundPartial")
        Call SetBasicServices.Add("SSCancelByCard", "SSCancelByCard")
        Call SetBasicServices.Add("SSDuplicateOnDemand", "SSDuplicateOnDemand")
        Call SetBasicServices.Add("SNewCashDesk", "SNewCashDesk")

        Call SetBasicServices.Add("SGeneralData", "SGeneralData")
        Call SetBasicServices.Add("SGDCompany", "SGDCompany")
        Call SetBasicServices.Add("SGDCompanyUpd", "SGDCompanyUpd")
        Call SetBasicServices.Add("SGDProfile", "SGDProfile")
        Call SetBasicServices.Add("SGDProfileUpd", "SGDProfileUpd")
        Call SetBasicServices.Add("SGDUser", "SGDUser")
        Call SetBasicServices.Add("SGDUserUpd", "SGDUserUpd")
        Call SetBasicServices.Add("SGDPriceCalendar", "SGDPriceCalendar")
        Call SetBasicServices.Add("SGDPriceCalendarUpd", "SGDPriceCalendarUpd")
        Call SetBasicServices.Add("SGDSaleCalendar", "SGDSaleCalendar")
        Call SetBasicServices.Add("SGDSaleCalendarUpd", "SGDSaleCalendarUpd")
        Call SetBasicServices.Add("SGDActivityCalendar", "SGDActivityCalendar")
        Call SetBasicServices.Add("SGDActivityCalendarUpd", "SGDActivityCalendarUpd")
        Call SetBasicServices.Add("SGDDayCodeCalendar", "SGDDayCodeCalendar")
        Call SetBasicServices.Add("SGDDayCodeCalendarUpd", "SGDDayCodeCalendarUpd")
        Call SetBasicServices.Add("SGDTax", "SGDTax")
        Call SetBasicServices.Add("SGDTaxUpd", "SGDTaxUpd")
        Call SetBasicServices.Add("SGDCurrency", "SGDCurrency")
        Call SetBasicServices.Add("SGDCurrencyUpd", "SGDCurrencyUpd")
        Call SetBasicServices.Add("SGDRate", "SGDRate")
        Call SetBasicServices.Add("SGDRateUpd", "SGDRateUpd")
        Call SetBasicServices.Add("SGDPaymentType", "SGDPaymentType")
        Call SetBasicServices.Add("SGDPaymentTypeUpd", "SGDPaymentTypeUpd")
        Call SetBasicServices.Add("SGDConfiguration", "SGDConfiguration")
        Call SetBasicServices.Add("SGDConfigurationUpd", "SGDConfigurationUpd")
        Call SetBasicServices.Add("SGDCashDesk", "SGDCashDesk")
        Call SetBasicServices.Add("SGDCashDeskUpd", "SGDCashDeskUpd")
        Call SetBasicServices.Add("SGDCashDeskModel", "SGDCashDeskModel")
        Call SetBasicServices.Add("SGDCashDeskModelUpd", "SGDCashDeskModelUpd")
        Call SetBasicServices.Add("SGDProductType", "SGDProductType")
        Call SetBasicServices.Add("SGDProductTypeUpd", "SGDProductTypeUpd")
        Call SetBasicServices.Add("SGDCustomerType", "SGDCustomerType")
        Call SetBasicServices.Add("SGDCustomerTypeUpd", "SGDCustomerTypeUpd")
        Call SetBasicServices.Add("SGDUnit", "SGDUnit")
        Call SetBasicServices.Add("SGDUnitUpd", "SGDUnitUpd")
        Call SetBasicServices.Add("SGDInfoList", "SGDInfoList")
        Call SetBasicServices.Add("SGDInfoListUpd", "SGDInfoListUpd")
        Call SetBasicServices.Add("SGDMoreInfo", "SGDMoreInfo")
        Call SetBasicServices.Add("SGDMoreInfoUpd", "SGDMoreInfoUpd")
        Call SetBasicServices.Add("SGDTicket", "SGDTicket")
        Call SetBasicServices.Add("SGDTicketUpd", "SGDTicketUpd")
        Call SetBasicServices.Add("SGDTicketGroup", "SGDTicketGroup")
        Call SetBasicServices.Add("SGDTicketGroupUpd", "SGDTicketGroupUpd")
        Call SetBasicServices.Add("SGDPriceGroup", "SGDPriceGroup")
        Call SetBasicServices.Add("SGDPriceGroupUpd", "SGDPriceGroupUpd")
        Call SetBasicServices.Add("SGDParamTicket", "SGDParamTicket")
        Call SetBasicServices.Add("SGDParamTicketUpd", "SGDParamTicketUpd")
        Call SetBasicServices.Add("SGDSupport", "SGDSupport")
        Call SetBasicServices.Add("SGDSupportUpd", "SGDSupportUpd")
        Call SetBasicServices.Add("SGDBackground", "SGDBackground")
        Call SetBasicServices.Add("SGDBackgroundUpd", "SGDBackgroundUpd")
        Call SetBasicServices.Add("SGDPrintingFormat", "SGDPrintingFormat")
        Call SetBasicServices.Add("SGDPrintingFormatUpd", "SGDPrintingFormatUpd")
        Call SetBasicServices.Add("SGDReceipt", "SGDReceipt")
        Call SetBasicServices.Add("SGDReceiptUpd", "SGDReceiptUpd")
        Call SetBasicServices.Add("SGDDuplicata", "SGDDuplicata")
        Call SetBasicServices.Add("SGDDuplicataUpd", "SGDDuplicataUpd")
        Call SetBasicServices.Add("SGDContractCustomer", "SGDContractCustomer")
        Call SetBasicServices.Add("SGDContractCustomerUpd", "SGDContractCustomerUpd")
        Call SetBasicServices.Add("SGDStandardContract", "SGDStandardContract")
        Call SetBasicServices.Add("SGDStandardContractUpd", "SGDStandardContractUpd")
        Call SetBasicServices.Add("SGDAdvert", "SGDAdvert")
        Call SetBasicServices.Add("SGDAdvertUpd", "SGDAdvertUpd")
        Call SetBasicServices.Add("SGDPictureLoaded", "SGDPictureLoaded")
        Call SetBasicServices.Add("SGDPictureLoadedUpd", "SGDPictureLoadedUpd")
        Call SetBasicServices.Add("SGDShowCalendar", "SGDShowCalendar")
        Call SetBasicServices.Add("SGDShowCalendarUpd", "SGDShowCalendarUpd")
        Call SetBasicServices.Add("SGDIban", "SGDIban")
        Call SetBasicServices.Add("SGDIbanUpd", "SGDIbanUpd")
        Call SetBasicServices.Add("SGDSupportType", "SGDSupportType")
        Call SetBasicServices.Add("SGDSupportTypeUpd", "SGDSupportTypeUpd")

        Call SetBasicServices.Add("SCashDeskInventory", "SCashDeskInventory")
        Call SetBasicServices.Add("SCDIDataPresentation", "SCDIDataPresentation")
        Call SetBasicServices.Add("SCDIDataPresentationUpdate", "SCDIDataPresentationUpdate")
        Call SetBasicServices.Add("SCDIActionPad", "SCDIActionPad")
        Call SetBasicServices.Add("SCDIActionPadUpdate", "SCDIActionPadUpdate")
        Call SetBasicServices.Add("SCDIPreference", "SCDIPreference")
        Call SetBasicServices.Add("SCDIPreferenceUpdate", "SCDIPreferenceUpdate")
        Call SetBasicServices.Add("SCDICashDeskCustomize", "SCDICashDeskCustomize")

        Call SetBasicServices.Add("SSRecyclePermission", "SSRecyclePermission")
        Call SetBasicServices.Add("SSManualCashDrawer", "SSManualCashDrawer")
        Call SetBasicServices.Add("SSBlockUnblock", "SSBlockUnblock")
        Call SetBasicServices.Add("SSUnblock", "SSUnblock")

        Call SetBasicServices.Add("SGDSiteProfile", "SGDSiteProfile")
        Call SetBasicServices.Add("SGDSiteProfileUpd", "SGDSiteProfileUpd")

    End Function
    ''' <summary>
    ''' Recreates every reference info from a fixed table. The type defaults to text unless one is
    ''' given, and the label is taken from the RefInfo message domain by the info code. AddNew
    ''' results are ignored, so a failed insert is not reported;
    ''' UpdateSystemLabelsWhenLanguageHasChanged empties the table first.
    ''' </summary>
    Private Sub AddAllRefInfos()
        Dim RefInfos As TRefInfo() = New TRefInfo() { _
            New TRefInfo(GDeclaration.EInfoCode.EICCompanyCode), _
            New TRefInfo(GDeclaration.EInfoCode.EICCompanyName), _
            New TRefInfo(GDeclaration.EInfoCode.EICUserCode), _
            New TRefInfo(GDeclaration.EInfoCode.EICUserName), _
            New TRefInfo(GDeclaration.EInfoCode.EICCashDeskCode), _
            New TRefInfo(GDeclaration.EInfoCode.EICCashDeskLabel), _
            New TRefInfo(GDeclaration.EInfoCode.EICCashDeskModelCode), _
            New TRefInfo(GDeclaration.EInfoCode.EICCashDeskModelLabel), _
            New TRefInfo(GDeclaration.EInfoCode.EICTicketCode), _
            New TRefInfo(GDeclaration.EInfoCode.EICTicketLabel), _
            New TRefInfo(GDeclaration.EInfoCode.EICCustomerType), _
            New TRefInfo(GDeclaration.EInfoCode.EICCustomerTypeLabel), _
            New TRefInfo(GDeclaration.EInfoCode.EICTicketType), _
            New TRefInfo(GDeclaration.EInfoCode.EICUnitTicket), _
            New TRefInfo(GDeclaration.EInfoCode.EICUseTicket, GDeclaration.ERefInfoType.ERITNumber), _
            New TRefInfo(GDeclaration.EInfoCode.EICSaleQuantity, GDeclaration.ERefInfoType.ERITNumber), _
            New TRefInfo(GDeclaration.EInfoCode.EICNumTicket), _
            New TRefInfo(GDeclaration.EInfoCode.EICAmount, GDeclaration.ERefInfoType.ERITReal), _
            New TRefInfo(GDeclaration.EInfoCode.EICStartValidityDate, GDeclaration.ERefInfoType.ERITDate), _
            New TRefInfo(GDeclaration.EInfoCode.EICStopValidityDate, GDeclaration.ERefInfoType.ERITDate), _
            New TRefInfo(GDeclaration.EInfoCode.EICAccountingDate, GDeclaration.ERefInfoType.ERITDate), _
            New TRefInfo(GDeclaration.EInfoCode.EICCurrentDate, GDeclaration.ERefInfoType.ERITDate), _
            New TRefInfo(GDeclaration.EInfoCode.EICCurrentHour, GDeclaration.ERefInfoType.ERITDate), _
            New TRefInfo(GDeclaration.EInfoCode.EICDayCode), _
            New TRefInfo(GDeclaration.EInfoCode.EICTransactionAmount, GDeclaration.ERefInfoType.ERITReal), _
            New TRefInfo(GDeclaration.EInfoCode.EICPaymentType), _
            New TRefInfo(GDeclaration.EInfoCode.EICTransactionAmountEURO, GDeclaration.ERefInfoType.ERITReal), _
            New TRefInfo(GDeclaration.EInfoCode.EICPaymentAmount, GDeclaration.ERefInfoType.ERITReal), _
            New TRefInfo(GDeclaration.EInfoCode.EICTax, GDeclaration.ERefInfoType.ERITReal), _
            New TRefInfo(GDeclaration.EInfoCode.EICEuroTicketPrice, GDeclaration.ERefInfoType.ERITReal), _
            New TRefInfo(GDeclaration.EInfoCode.EICContractCusTomerCode), _
            New TRefInfo(GDeclaration.EInfoCode.EICStartSeasonDate, GDeclaration.ERefInfoType.ERITDate), _
            New TRefInfo(GDeclaration.EInfoCode.EICEndSeasonDate, GDeclaration.ERefInfoType.ERITDate), _
            New TRefInfo(GDeclaration.EInfoCode.EICContractCustomerName), _
            New TRefInfo(GDeclaration.EInfoCode.EICUnitLabel), _
            New TRefInfo(GDeclaration.EInfoCode.EICProductTypeLabel), _
            New TRefInfo(GDeclaration.EInfoCode.EICPrintingDate, GDeclaration.ERefInfoType.ERITDate), _
            New TRefInfo(GDeclaration.EInfoCode.EICCurPaymentAmount, GDeclaration.ERefInfoType.ERITReal), _
            New TRefInfo(GDeclaration.EInfoCode.EICPriceGroupCode), _
            New TRefInfo(GDeclaration.EInfoCode.EICPriceGroupLabel), _
            New TRefInfo(GDeclaration.EInfoCode.EICNumControlTicket), _
            New TRefInfo(GDeclaration.EInfoCode.EICVoucher), _
            New TRefInfo(GDeclaration.EInfoCode.EICBarCodeTemposki, GDeclaration.ERefInfoType.ERITBarCode), _
            New TRefInfo(GDeclaration.EInfoCode.EICTicketWithTVA), _
            New TRefInfo(GDeclaration.EInfoCode.EICQuantityWithTVA, GDeclaration.ERefInfoType.ERITNumber), _
            New TRefInfo(GDeclaration.EInfoCode.EICAmountWithTVA), _
            New TRefInfo(GDeclaration.EInfoCode.EICAmountEUROWithTVA), _
            New TRefInfo(GDeclaration.EInfoCode.EICTicketWithoutTVA), _
            New TRefInfo(GDeclaration.EInfoCode.EICQuantityWithoutTVA, GDeclaration.ERefInfoType.ERITNumber), _
            New TRefInfo(GDeclaration.EInfoCode.EICAmountWithoutTVA), _
            New TRefInfo(GDeclaration.EInfoCode.EICAmountEUROWithoutTVA), _
            New TRefInfo(GDeclaration.EInfoCode.EICTaxRate, GDeclaration.ERefInfoType.ERITReal), _
            New TRefInfo(GDeclaration.EInfoCode.EICSubTotalTaxAmount), _
            New TRefInfo(GDeclaration.EInfoCode.EICSubTotalTaxAmountEURO), _
            New TRefInfo(GDeclaration.EInfoCode.EICSiretCode), _
            New TRefInfo(GDeclaration.EInfoCode.EICPhotoClient, GDeclaration.ERefInfoType.ERITPhoto), _
            New TRefInfo(GDeclaration.EInfoCode.EICClientCode), _
            New TRefInfo(GDeclaration.EInfoCode.EICClientName), _
            New TRefInfo(GDeclaration.EInfoCode.EICClientSurname), _
            New TRefInfo(GDeclaration.EInfoCode.EICMainTicket), _
            New TRefInfo(GDeclaration.EInfoCode.EICNumCard, GDeclaration.ERefInfoType.ERITBarCode), _
            New TRefInfo(GDeclaration.EInfoCode.EICCardGroupLabel), _
            New TRefInfo(GDeclaration.EInfoCode.EICLoyaltyContractCode), _
            New TRefInfo(GDeclaration.EInfoCode.EICLoyaltyContractLabel), _
            New TRefInfo(GDeclaration.EInfoCode.EICLoyaltyCardCreation), _
            New TRefInfo(GDeclaration.EInfoCode.EICLoyaltyCardDelivery), _
            New TRefInfo(GDeclaration.EInfoCode.EICLoyaltyCardExpiration), _
            New TRefInfo(GDeclaration.EInfoCode.EICClientGuaranteeTypeToEdit), _
            New TRefInfo(GDeclaration.EInfoCode.EICClientGuaranteeToEdit), _
            New TRefInfo(GDeclaration.EInfoCode.EICClientTypeListToEdit), _
            New TRefInfo(GDeclaration.EInfoCode.EICNumMainControlTicket), _
            New TRefInfo(GDeclaration.EInfoCode.EICTicketTaxRate), _
            New TRefInfo(GDeclaration.EInfoCode.EICProductUnitPriceTaxIncluded), _
            New TRefInfo(GDeclaration.EInfoCode.EICProductUnitPriceTaxAmount), _
            New TRefInfo(GDeclaration.EInfoCode.EICProductUnitPriceTaxFree), _
            New TRefInfo(GDeclaration.EInfoCode.EICValidity), _
            New TRefInfo(GDeclaration.EInfoCode.EICValidityLabel), _
            New TRefInfo(GDeclaration.EInfoCode.EICB2BAddress1), _
            New TRefInfo(GDeclaration.EInfoCode.EICB2BAddress2), _
            New TRefInfo(GDeclaration.EInfoCode.EICB2BAddress3), _
            New TRefInfo(GDeclaration.EInfoCode.EICB2BCity), _
            New TRefInfo(GDeclaration.EInfoCode.EICB2BZipCode), _
            New TRefInfo(GDeclaration.EInfoCode.EICB2BCountry), _
            New TRefInfo(GDeclaration.EInfoCode.EICB2CAddress1), _
            New TRefInfo(GDeclaration.EInfoCode.EICB2CAddress2), _
            New TRefInfo(GDeclaration.EInfoCode.EICB2CAddress3), _
            New TRefInfo(GDeclaration.EInfoCode.EICB2CAddress4), _
            New TRefInfo(GDeclaration.EInfoCode.EICB2CBirthDate), _
            New TRefInfo(GDeclaration.EInfoCode.EICB2CCity), _
            New TRefInfo(GDeclaration.EInfoCode.EICB2CZipCode), _
            New TRefInfo(GDeclaration.EInfoCode.EICB2CTitle), _
            New TRefInfo(GDeclaration.EInfoCode.EICB2CNationality), _
            New TRefInfo(GDeclaration.EInfoCode.EICB2CCountry), _
            New TRefInfo(GDeclaration.EInfoCode.EICUpid), _
            New TRefInfo(GDeclaration.EInfoCode.EICTicketNumberCashierCashDeskModel), _
             New TRefInfo(GDeclaration.EInfoCode.EICOrderNumber), _
             New TRefInfo(GDeclaration.EInfoCode.EICDiscountRate, GDeclaration.ERefInfoType.ERITReal), _
             New TRefInfo(GDeclaration.EInfoCode.EICOperationDate, GDeclaration.ERefInfoType.ERITDate), _
             New TRefInfo(GDeclaration.EInfoCode.EICAmountWithoutSymbol), _
             New TRefInfo(GDeclaration.EInfoCode.EICProductUnitPriceWithoutSymbol), _
             New TRefInfo(GDeclaration.EInfoCode.EICAdditionalControlBarCode, GDeclaration.ERefInfoType.ERITBarCode)}
        ' Rows are inserted in the order of the table above, one GRefInfo per entry.
        For Each Info As TRefInfo In RefInfos
            Dim ri As GData.GRefInfo = New GData.GRefInfo
            ri.Code = Info.Code
            ri.Type = Info.Type
            ri.Label = MMessage.FindMessage(GDeclaration.EGDDomain.ECNCRefInfoLabel, ri.Code)
            Call ri.AddNew(True)
        Next
    End Sub
    ''' <summary>
    ''' Builds a group type from its code, its message label and its exclusive flag. In AddNew mode
    ''' it is inserted; in any other mode it is only updated.
    ''' </summary>
    Private Function AddNewGroupType(ByVal mode As CreateDataModeEnum, ByVal GroupTypeCode As GDeclaration.EGroupTypeCode, ByVal Exclusive As Boolean) As Boolean
        Dim Gt As GData.GGroupType = New GData.GGroupType
        Gt.Code.Value = GGlobal.GDI.GetGroupTypeCode(GroupTypeCode).Value
        Gt.Label.Value = MMessage.FindMessage(GDeclaration.EGDDomain.ECNCGroupTypeLabel, GroupTypeCode)
        Gt.Exclusive.Value = Exclusive
        If mode = CreateDataModeEnum.AddNew Then
            Return Gt.AddNew(True)
        Else
            Return Gt.Update(True)
        End If
    End Function
    ''' <summary>
    ''' In UpdateLabelOnly mode the type is only updated. In AddNew mode it is inserted, followed by
    ''' a GSafe profile with company "CashDeskType" and the type code as both code and label;
    ''' ConnectCashier later uses that profile to limit services. If the type insert fails, no
    ''' profile is created.
    ''' </summary>
    Private Function AddNewCashDeskType(ByVal mode As CreateDataModeEnum, ByVal ps_code As String, ByVal ps_label As String) As Boolean
        Dim CDT As New GData.GCashDeskType
        CDT.Code.Value = ps_code
        CDT.Label.Value = ps_label
        CDT.IsSystem.Value = True
        CDT.CDTCodeModel.Value = ""
        If mode = CreateDataModeEnum.UpdateLabelOnly Then
            AddNewCashDeskType = CDT.Update(True)
        Else
            If Not CDT.AddNew(True) Then
                AddNewCashDeskType = False
                Exit Function
            End If
            Dim p As GSafe.GProfile
            p = New GSafe.GProfile
            p.CompanyCode.Value = "CashDeskType"
            p.Code.Value = CDT.Code.Value
            p.Label.Value = CDT.Code.Value
            p.InsertDate.Value = New GBasic.GBDate(Now).Value
            p.UpdateDate.Value = New GBasic.GBDate(Now).Value
            AddNewCashDeskType = p.AddNew(True)
        End If
    End Function
    ''' <summary>
    ''' AddNew is 0, so a mode left at its default means AddNew.
    ''' </summary>
    Private Enum CreateDataModeEnum
        AddNew = 0
        UpdateLabelOnly
    End Enum
    ''' <summary>
    ''' Six members in the same order as the cash desk type codes 0-CEN to 5-SMC.
    ''' </summary>
    Private Enum ECNCCashDeskType
        ECNCCDTCentral
        ECNCCDTAuxCentral
        ECNCCDTInterCentral
        ECNCCDTAuxInterCentral
        ECNCCDTCashDesk
        ECNCCDTSlotMachine
    End Enum
    Private Enum EInfoListType
        EStandard = 0
        ESysNationality = 1
        ESYsSaleDiscount = 2
        ESysContractCustomerType = 3
        ESysDateOfPayment = 4
        ESysDateOfPaymentType = 5
        ESysBillingPeriod = 6
        ESysClientType = 7
    End Enum
    ''' <summary>
    ''' Checks the paper stock for cash desk models. For sequential paper, each number range
    ''' assigned in CashDeskModelPaper (for one model, or for all when All is True) must be covered
    ''' by Stock. For other paper, the total stock quantity must reach the total assigned quantity.
    ''' Returns True only when the queries ran and the check passed.
    ''' </summary>
    Public Function TestCashDeskModelPaper(ByVal CompanyCode As GBasic.GBString, ByVal Paper As GData.GPaper, ByVal CashDeskModel As GData.GCashDeskModel, ByVal All As Boolean) As Boolean
        Dim OK As Boolean
        Dim OK1 As Boolean = True
        Dim StartNum As Integer
        Dim EndNum As Integer
        Dim StartNumLoose As Integer
        Dim Check As Boolean
        Dim Query As String
        Dim Nbr As Integer
        If Paper.SequentialPaper.Value Then
            Query = "SELECT StartNum,EndNum FROM CashDeskModelPaper "
            Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            Query = Query & " AND Paper_CompanyCode" & Paper.CompanyCode.VBtoSQLEgal
            Query = Query & " AND Paper_Code" & Paper.Code.VBtoSQLEgal
            If Not All Then
                Query = Query & " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
            End If
            Dim rdo As GBasic.GMDBResultSet = Nothing
            OK = MDB.ExecuteQueryWithResult(Query, rdo, Nbr)
            If OK Then
                ' The check stops at the first range that is not covered.
                While OK1 AndAlso Not rdo.EOF()
                    StartNum = CInt(rdo.rdoColumns("StartNum").Value)
                    EndNum = CInt(rdo.rdoColumns("endnum").Value)

                    ' First test: a single stock row whose range contains the whole assigned
                    ' range.
                    Query = "SELECT EndNum FROM Stock "
                    Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                    Query = Query & " AND Paper_Code" & Paper.Code.VBtoSQLEgal
                    Query = Query & " AND StartNum <=" & StartNum
                    Query = Query & " AND EndNum >=" & EndNum
                    Dim rdo3 As GBasic.GMDBResultSet = Nothing
                    OK = MDB.ExecuteQueryWithResult(Query, rdo3, Nbr)
                    If Not rdo3 Is Nothing Then rdo3.Close()
                    If OK Then
                        If Nbr > 0 Then
                            OK1 = True
                        Else

                            ' Otherwise the code follows chained stock rows: a row starting at or
                            ' before the range start, then rows starting right after the previous
                            ' end. For range 100-300 with stock 50-199 and 200-400, it reads
                            ' 50-199, moves to 200 because 300 > 199, finds the row starting at
                            ' 200, and stops as covered since 300 <= 400.
                            Check = True
                            StartNumLoose = StartNum
                            Query = "SELECT EndNum FROM Stock "
                            Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                            Query = Query & " AND Paper_Code" & Paper.Code.VBtoSQLEgal
                            Query = Query & " AND StartNum <=" & StartNumLoose
                            While Check
                                Dim rdo2 As GBasic.GMDBResultSet = Nothing
                                OK = MDB.ExecuteQueryWithResult(Query, rdo2, Nbr)
                                If OK Then
                                    If Nbr > 0 Then
                                        ' Only the first row returned is used at each step of the
                                        ' chain.
                                        StartNumLoose = CInt(rdo2.rdoColumns("EndNum").Value + 1)
                                        If EndNum <= CInt(rdo2.rdoColumns("EndNum").Value) Then
                                            OK1 = True
                                            Check = False
                                        End If
                                    Else
                                        ' No row at the next start means a gap, so the range
                                        ' counts as not covered.
                                        OK1 = False
                                        Check = False
                                    End If
                                    If Not rdo2 Is Nothing Then rdo2.Close()
                                Else
                                    OK1 = False
                                    Check = False
                                End If
                                Query = "SELECT EndNum FROM Stock "
                                Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                                Query = Query & " AND Paper_Code" & Paper.Code.VBtoSQLEgal
                                Query = Query & " AND StartNum =" & StartNumLoose
                            End While
                        End If
                    Else
                        OK1 = False
                    End If
                    rdo.MoveNext()
                End While
                rdo.Close()
            End If
        Else
            ' The quantity check compares the company's whole stock of this paper with the
            ' assignments of all models. All and CashDeskModel are not used here. For example, 500
            ' in stock and 450 assigned gives True, and no assignments at all (a null sum) also
            ' gives True.
            Dim Qty As Integer
            Query = "SELECT SUM(Quantity) AS Qty "
            Query = Query & " FROM Stock "
            Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            Query = Query & " AND Paper_Code" & Paper.Code.VBtoSQLEgal
            Dim rdo As GBasic.GMDBResultSet = Nothing
            OK = MDB.ExecuteQueryWithResult(Query, rdo, Nbr)
            If OK Then
                ' A null stock sum leaves Qty at 0.
                If Not IsDBNull(rdo.rdoColumns("Qty").Value) Then Qty = CInt(rdo.rdoColumns("Qty").Value)
                rdo.Close()

                Query = "SELECT SUM(Quantity) AS Qty"
                Query = Query & " FROM CashDeskModelPaper"
                Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                Query = Query & " AND Paper_CompanyCode" & Paper.CompanyCode.VBtoSQLEgal
                Query = Query & " AND Paper_Code" & Paper.Code.VBtoSQLEgal
                Dim rdo2 As GBasic.GMDBResultSet = Nothing
                OK = MDB.ExecuteQueryWithResult(Query, rdo2, Nbr)
                If OK Then
                    If Not IsDBNull(rdo2.rdoColumns("Qty").Value) Then
                        If Qty >= CInt(rdo2.rdoColumns("Qty").Value) Then
                            OK1 = True
                        Else
                            OK1 = False
                        End If
                    Else
                        OK1 = True
                    End If
                    If Not rdo2 Is Nothing Then rdo2.Close()
                Else
                    OK1 = False
                End If
            Else
                OK1 = False
            End If
        End If
        TestCashDeskModelPaper = OK And OK1
    End Function
    Public Function ResetTmpCashDeskOpen() As Boolean
        Return MCashDesk.ResetTmpCashDeskOpen
    End Function
    ''' <summary>
    ''' Accepts P only if exactly one row of the settings table has that resetting password and the
    ''' value read back equals P. Any other outcome records EFalseResettingPassword in GDI.Error and
    ''' returns False.
    ''' </summary>
    Public Function ControlResettingPassword(ByVal P As GBasic.GBString) As Boolean

        Dim Query As String
        Dim OK As Boolean
        Dim Nbr As Integer

        Dim rdo As GBasic.GMDBResultSet = Nothing
        Query = "SELECT * FROM Geski "
        Query = Query & "WHERE ResettingPassword" & P.VBtoSQLEgal()
        OK = MDB.ExecuteQueryWithResult(Query, rdo, Nbr)
        ' Two matching rows fail just as no row does.
        OK = OK And (Nbr = 1)
        If OK Then
            ' The value is compared again in VB, on the stored column.
            OK = (P.Value = rdo.rdoColumns("ResettingPassword").Value)
        End If

        If Not OK Then
            GDI.Error.Init(MMessage,
                           0,
                           ELabel.EFalseResettingPassword,
                           GBasic.GDeclaration.EErrorLevel.ELError,
                           "GGData",
                           "ControlResettingPassword",
                           , , 0)
        End If

        If Not rdo Is Nothing Then rdo.Close()
        ControlResettingPassword = OK

    End Function

    ''' <summary>
    ''' The new password is written only after the old one passes ControlResettingPassword, and the
    ''' UPDATE again filters on the old value. If either step fails, EFalseUpdatePassword is
    ''' recorded in GDI.Error.
    ''' </summary>
    Public Function UpdateResettingPassword(ByVal OldP As GBasic.GBString, ByVal P As GBasic.GBString) As Boolean

        Dim Query As String
        Dim OK As Boolean

        If ControlResettingPassword(OldP) Then
            Query = "UPDATE Geski SET ResettingPassword=" & P.VBtoSQL()
            Query = Query & "WHERE ResettingPassword" & OldP.VBtoSQLEgal()
            OK = MDB.ExecuteQuery(Query)
        Else
            OK = False
        End If

        If Not OK Then
            GDI.Error.Init(MMessage,
                           0,
                           ELabel.EFalseUpdatePassword,
                           GBasic.GDeclaration.EErrorLevel.ELError,
                           "GGData",
                           "UpdateResettingPassword",
                           , , 0)
        End If

        UpdateResettingPassword = OK

    End Function

    Private Enum ELabel
        EFalseResettingPassword
        EFalseUpdatePassword
    End Enum

    ''' <summary>
    ''' Gives the English name of each of the eight languages. These names are exactly the strings
    ''' GetLanguageFromString accepts, so the two methods convert back and forth. GB.Language stores
    ''' these names. Other values return the initial Result unchanged.
    ''' </summary>
    Public Function GetLanguageString(Language As GDeclaration.EListLanguage) As String
        Dim Result As String = ""
        Select Case Language
            Case GDeclaration.EListLanguage.de
                Result = "German"
            Case GDeclaration.EListLanguage.it
                Result = "Italian"
            Case GDeclaration.EListLanguage.es
                Result = "Spanish"
            Case GDeclaration.EListLanguage.en
                Result = "English"
            Case GDeclaration.EListLanguage.fr
                Result = "French"
            Case GDeclaration.EListLanguage.pt
                Result = "Portuguese"
            Case GDeclaration.EListLanguage.da
                Result = "Danish"
            Case GDeclaration.EListLanguage.tr
                Result = "Turkish"
        End Select
        Return Result
    End Function

    ''' <summary>
    ''' Reverse of GetLanguageString. Any string not listed makes the function return the enum's
    ''' default value, because no Return is reached.
    ''' </summary>
    Public Function GetLanguageFromString(Language As String) As GDeclaration.EListLanguage

        Select Case Language
            Case "French"
                Return GDeclaration.EListLanguage.fr
            Case "Italian"
                Return GDeclaration.EListLanguage.it
            Case "Spanish"
                Return GDeclaration.EListLanguage.es
            Case "English"
                Return GDeclaration.EListLanguage.en
            Case "German"
                Return GDeclaration.EListLanguage.de
            Case "Portuguese"
                Return GDeclaration.EListLanguage.pt
            Case "Danish"
                Return GDeclaration.EListLanguage.da
            Case "Turkish"
                Return GDeclaration.EListLanguage.tr
        End Select

    End Function

    ''' <summary>
    ''' Keeps the current UI culture when it already belongs to the language, so a regional variant
    ''' such as fr-CH is kept. Otherwise a fixed culture for that language is returned. Italian,
    ''' Turkish and English all fall to the Else branch, which gives en-GB unless the current
    ''' culture is already English. For example, Italian on a de-DE system gives en-GB.
    ''' </summary>
    Public Function GetCultureInfoFromLanguage(Language As GDeclaration.EListLanguage) As CultureInfo
        Dim result As CultureInfo = CultureInfo.CurrentUICulture
        Select Case Language
            Case GDeclaration.EListLanguage.de
                If Not result.IetfLanguageTag.StartsWith("de") Then
                    result = CultureInfo.GetCultureInfoByIetfLanguageTag("de-DE")
                End If
            Case GDeclaration.EListLanguage.es
                If Not result.IetfLanguageTag.StartsWith("es") Then
                    result = CultureInfo.GetCultureInfoByIetfLanguageTag("es-ES")
                End If
            Case GDeclaration.EListLanguage.fr
                If Not result.IetfLanguageTag.StartsWith("fr") Then
                    result = CultureInfo.GetCultureInfoByIetfLanguageTag("fr-FR")
                End If
            Case GDeclaration.EListLanguage.pt
                If Not result.IetfLanguageTag.StartsWith("pt") Then
                    result = CultureInfo.GetCultureInfoByIetfLanguageTag("pt-PT")
                End If
            Case GDeclaration.EListLanguage.da
                If Not result.IetfLanguageTag.StartsWith("da") Then
                    result = CultureInfo.GetCultureInfoByIetfLanguageTag("da-DK")
                End If
            Case Else
                If Not result.IetfLanguageTag.StartsWith("en") Then
                    result = CultureInfo.GetCultureInfoByIetfLanguageTag("en-GB")
                End If
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Reverse check by tag prefix. Italian, Turkish and any other prefix give DefaultLanguage.
    ''' </summary>
    Public Function GetLanguageFromCultureInfo(ByVal cultureInfo As CultureInfo) As GDeclaration.EListLanguage
        Dim Result As GDeclaration.EListLanguage = Me.DefaultLanguage
        If cultureInfo.IetfLanguageTag.StartsWith("de") Then
            Result = GDeclaration.EListLanguage.de
        ElseIf cultureInfo.IetfLanguageTag.StartsWith("es") Then
            Result = GDeclaration.EListLanguage.es
        ElseIf cultureInfo.IetfLanguageTag.StartsWith("fr") Then
            Result = GDeclaration.EListLanguage.fr
        ElseIf cultureInfo.IetfLanguageTag.StartsWith("pt") Then
            Result = GDeclaration.EListLanguage.pt
        ElseIf cultureInfo.IetfLanguageTag.StartsWith("da") Then
            Result = GDeclaration.EListLanguage.da
        ElseIf cultureInfo.IetfLanguageTag.StartsWith("en") Then
            Result = GDeclaration.EListLanguage.en
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Derived from the language name stored in GB.Language, which InitQualarixDTA sets with
    ''' GetLanguageString.
    ''' </summary>
    Public ReadOnly Property DefaultLanguage As GDeclaration.EListLanguage
        Get
            ' GB.Language is read on every call, so the result follows changes made after
            ' start-up, such as the one in the training set-up.
            Return GetLanguageFromString(GB.Language)
        End Get
    End Property

    ''' <summary>
    ''' Cache of InfoListItemIsEmpty answers keyed only by info list code. Two companies with the
    ''' same list code therefore share one answer.
    ''' </summary>
    Private isListItemEmpty As Dictionary(Of String, Boolean)
    ''' <summary>
    ''' Set in Init from the current company and read through IsLongProductCode.
    ''' </summary>
    Private _IsLongProductCode As Boolean
    ''' <summary>
    ''' Answers from the cache when possible; otherwise counts the list's items. A failed query
    ''' caches False (not empty), and a count of 0 caches True. The answer stays until
    ''' ResetInfoListItemIsEmpty is called, even if items are added in the meantime.
    ''' </summary>
    Public Function InfoListItemIsEmpty(ByVal Code As GBasic.GBString) As Boolean
        If isListItemEmpty Is Nothing Then
            isListItemEmpty = New Dictionary(Of String, Boolean)
        End If
        If Not isListItemEmpty.ContainsKey(Code.Value) Then
            Dim Result As GBasic.GMDBResultSet = Nothing
            Dim Query As String = "SELECT COUNT(*) AS NBR FROM InfoListItem"
            Query = Query & " WHERE InfoList_Code" & Code.VBtoSQLEgal
            Dim Nbr As Integer
            Dim OK As Boolean = MDB.ExecuteQueryWithResult(Query, Result, Nbr)
            If OK Then
                ' If Nbr is 0, no row came back, so OK stays True and the list counts as empty.
                If Nbr > 0 Then
                    OK = (Result.rdoColumns("NBR").Value = 0)
                End If
            End If
            If Not Result Is Nothing Then Result.Close()
            isListItemEmpty(Code.Value) = OK
        End If
        Return isListItemEmpty(Code.Value)

    End Function
    ''' <summary>
    ''' Drops the whole cache. It is recreated on the next call.
    ''' </summary>
    Public Sub ResetInfoListItemIsEmpty()
        isListItemEmpty = Nothing
    End Sub

    ''' <summary>
    ''' Builds and returns, without running it, the SQL that lists the price groups a contract
    ''' customer may use. The SQL depends on the customer's contract type. Query keeps its initial
    ''' value when the customer is not found exactly once, the contract type has no case here, or
    ''' the module of its contract is not installed or has no such contract.
    ''' </summary>
    Public Function MakeReqPriceGroupOfContractCustomer(ByVal CompanyCode As GBasic.GBString, ByVal ContractCustomerCode As GBasic.GBString) As String

        Dim Query As String = ""
        Dim ContractQuery As String
        Dim Nbr As Integer
        Dim rdo As GBasic.GMDBResultSet = Nothing
        Dim Contract As GData.GAbstractGContract = Nothing
        Dim CustomerCode As GBasic.GBString = New GBasic.GBString
        Dim GDC As GData.GAbstractGDCComponent = Nothing
        Dim SubQuery As String = ""
        Dim PriceGroupCode As New GBasic.GBString
        Dim cashdeskModelCode As New GBasic.GBString
        Dim ContractCode As New GBasic.GBString

        ContractQuery = "SELECT contracttype,Contract_Code FROM contractcustomer "
        ContractQuery = ContractQuery & " WHERE CompanyCode " & CompanyCode.VBtoSQLEgal
        ContractQuery = ContractQuery & " AND  Code" & ContractCustomerCode.VBtoSQLEgal
        ' And evaluates both sides, so Nbr is tested even when the query failed. Exactly one
        ' contract customer must match for any query to be built.
        If MDB.ExecuteQueryWithResult(ContractQuery, rdo, Nbr) And Nbr = 1 Then
            CustomerCode.Value = ContractCustomerCode.Value
            If Not IsDBNull(rdo.rdoColumns("Contract_Code").Value) Then
                ContractCode.Value = CStr(rdo.rdoColumns("Contract_Code").Value)
            End If
            Select Case rdo.rdoColumns("contracttype").Value
                ' No contract: every price group of the company whose type is 1 or 2.
                Case GDeclaration.EContractCUType.ECCUTNone
                    Query = " SELECT ltrim(rtrim(Code)) AS CCode,Code+' '+Label AS CodeLabel"
                    Query = Query & " FROM PriceGroup "
                    Query = Query & " WHERE CompanyCode " & CompanyCode.VBtoSQLEgal
                    Query = Query & " AND ( type= " & 1
                    Query = Query & " OR type= " & 2
                    Query = Query & ") ORDER BY Code,Label "
                ' Plain contract: the price groups linked to the customer's contract in
                ' ContractPriceGroup, joined on both company and code.
                Case GDeclaration.EContractCUType.ECCUTContract
                    Query = " SELECT ltrim(rtrim(PriceGroup.Code)) AS CCode,ltrim(rtrim(PriceGroup.Code))+' '+PriceGroup.Label AS CodeLabel"
                    Query = Query & " FROM ContractPriceGroup,PriceGroup"
                    Query = Query & " WHERE ContractPriceGroup.CompanyCode " & CompanyCode.VBtoSQLEgal
                    Query = Query & " AND ContractPriceGroup.Contract_Code " & ContractCode.VBtoSQLEgal
                    Query = Query & " AND PriceGroup.CompanyCode = ContractPriceGroup.PriceGroup_CompanyCode"
                    Query = Query & " AND PriceGroup.Code = ContractPriceGroup.PriceGroup_Code"
                    Query = Query & " ORDER BY PriceGroup.Code"
                Case GDeclaration.EContractCUType.ECCUTBlockContract, GDeclaration.EContractCUType.ECCUTCommContract, _
                     GDeclaration.EContractCUType.ECCUTBedDayContract, GDeclaration.EContractCUType.ECCUTReservationContract
                    Select Case rdo.rdoColumns("contracttype").Value
                        Case GDeclaration.EContractCUType.ECCUTBlockContract
                            GDC = GDI.GDCB
                        Case GDeclaration.EContractCUType.ECCUTCommContract
                            GDC = GDI.GDCComm
                        Case GDeclaration.EContractCUType.ECCUTBedDayContract
                            GDC = GDI.GDCBedDay
                        Case GDeclaration.EContractCUType.ECCUTReservationContract
                            GDC = GDI.GDCReservation
                    End Select
                    ' Block, commission, bed-day and reservation contracts are read through their
                    ' own module, selected just above; without the module or the contract, Query
                    ' keeps its initial value.
                    If GDC Is Nothing OrElse Not GDC.FindContract(CompanyCode, ContractCode, Contract) Then Exit Select
                    ' Block and commission contracts can list several price groups, read through
                    ' the component's own connection. Bed-day and reservation contracts carry one
                    ' price group on the contract itself.
                    If rdo.rdoColumns("contracttype").Value <> GDeclaration.EContractCUType.ECCUTBedDayContract And _
                    rdo.rdoColumns("contracttype").Value <> GDeclaration.EContractCUType.ECCUTReservationContract Then
                        Query = "SELECT PriceGroup_CompanyCode,PriceGroup_Code FROM ContractPriceGroup"
                        Query = Query & " WHERE CompanyCode " & Contract.CompanyCode.VBtoSQLEgal
                        Query = Query & " AND Contract_Code " & Contract.Code.VBtoSQLEgal
                        Query = Query & " ORDER BY PriceGroup_CompanyCode"
                        Dim rdo1 As GBasic.GMDBResultSet = Nothing
                        ' With no row, SubQuery stays empty, and the final query lists every type
                        ' 1 or 2 price group with no company condition.
                        If GDC.ExecuteQueryWithResult(Query, rdo1, Nbr) And Nbr <> 0 Then
                            Dim CPGList As New GBasic.GCollectionGCodeAndCompany
                            While Not rdo1.EOF
                                Dim CPG As New GBasic.GCodeAndCompany
                                ' cashdeskModelCode and PriceGroupCode only serve as conversion
                                ' buffers here: the first takes the price group code, the second
                                ' the price group's company code.
                                cashdeskModelCode.SQLToVB(rdo1.rdoColumns("PriceGroup_Code"))
                                CPG.Code = cashdeskModelCode.Value
                                PriceGroupCode.SQLToVB(rdo1.rdoColumns("PriceGroup_CompanyCode"))
                                CPG.CompanyCode = PriceGroupCode.Value
                                rdo1.MoveNext()
                                Call CPGList.Add(CPG)
                            End While
                            ' MakeSQLLimitEgal turns the collected pairs into a condition fragment
                            ' on Code and CompanyCode, which is appended after the type filter
                            ' below.
                            SubQuery = CPGList.MakeSQLLimitEgal("Code", "CompanyCode", False)
                            rdo1.Close()
                        End If
                    Else
                        SubQuery = " AND Code = " & Contract.PriceGroup_Code.VBtoSQL()
                        SubQuery = SubQuery & " AND CompanyCode =" & Contract.PriceGroup_CompanyCode.VBtoSQL
                    End If
                    Query = " SELECT ltrim(rtrim(Code)) AS CCode,Code+' '+ Label AS CodeLabel"
                    Query = Query & " FROM PriceGroup"
                    Query = Query & " WHERE  ( type= " & 1
                    Query = Query & " OR type= " & 2 & ") " & SubQuery
                    Query = Query & " ORDER BY Code,Label "
            End Select
        End If

        ' The first result set is closed on every path, including when no query was built.
        If Not rdo Is Nothing Then rdo.Close()
        MakeReqPriceGroupOfContractCustomer = Query
    End Function

    ''' <summary>
    ''' Tax reset for the company is done entirely by MTicket.
    ''' </summary>
    Public Function RAZTax(ByVal CompanyCode As GBasic.GBString) As Boolean
        Return MTicket.RazTax(CompanyCode)
    End Function

    ''' <summary>
    ''' Walks the dated rates of one tax. Each step returns a start date and a rate, and
    ''' FindNextTaxPeriod continues from the position kept in MPayment.
    ''' </summary>
    Public Function FindFirstTaxPeriod(ByVal TaxCompanyCode As GBasic.GBString, ByVal TaxCode As GBasic.GBString, ByRef StartDate As GBasic.GBDate, ByRef TaxRate As GBasic.GBDouble) As Boolean
        Return MPayment.FindFirstTaxPeriod(TaxCompanyCode, TaxCode, StartDate, TaxRate)
    End Function

    Public Function FindNextTaxPeriod(ByRef StartDate As GBasic.GBDate, ByRef TaxRate As GBasic.GBDouble) As Boolean
        Return MPayment.FindNextTaxPeriod(StartDate, TaxRate)
    End Function

    ''' <summary>
    ''' Fills a GItemList with code-and-company entries from the caller's query on the shared MDB.
    ''' The sort and company display flags are passed on, with True and 5 as fixed final arguments.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal IsSortedByCodeAndCompanyCode As Boolean, _
                                        ByVal bDisplayCompanyCode As Boolean, _
                                        ByVal query As String, _
                                        ByVal CodeField As String, _
                                        ByVal CompanyCodeField As String, _
                                        ByVal LabelField As String) As GBasic.GItemList
        Return GItemList.MakeListCodeAndCompany(MDB, _
                                                            IsSortedByCodeAndCompanyCode, _
                                                            bDisplayCompanyCode, _
                                                            query, _
                                                            CodeField, _
                                                            CompanyCodeField, _
                                                            LabelField, _
                                                            True, _
                                                            5)

    End Function

    ''' <summary>
    ''' Uses a code length of 5.
    ''' </summary>
    Public Shared Function MakeDefaultItemList(ByVal TableName As String, _
                                      ByVal Company As GData.GCompany, _
                                      ByVal WithSuppliers As Boolean) As GBasic.GItemList

        Return GGData.MakeDefaultItemList(TableName, Company, WithSuppliers, 5)

    End Function

    ''' <summary>
    ''' The company filter comes from Company.ConfigCodeToSQLEgal, which uses WithSuppliers to
    ''' choose the matching company codes. IsOtherConfigSuppliers is passed as the list's first
    ''' flag. The only difference from the WithoutCode form is True versus False in the fifth
    ''' argument.
    ''' </summary>
    Public Shared Function MakeDefaultItemList(ByVal TableName As String, _
                                     ByVal Company As GData.GCompany, _
                                     ByVal WithSuppliers As Boolean, _
                                     ByVal CodeLength As Integer) As GBasic.GItemList

        Return GBasic.GItemList.MakeDefaultListCodeAndCompany(MDB, _
                                                               Company.IsOtherConfigSuppliers(), _
                                                               TableName, _
                                                               "WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers), _
                                                               True, _
                                                               CodeLength)

    End Function

    ''' <summary>
    ''' Uses a code length of 5, like MakeDefaultItemList.
    ''' </summary>
    Public Shared Function MakeDefaultItemListWithoutCode(ByVal TableName As String, _
                                   ByVal Company As GData.GCompany, _
                                   ByVal WithSuppliers As Boolean) As GBasic.GItemList

        Return GGData.MakeDefaultItemListWithoutCode(TableName, Company, WithSuppliers, 5)

    End Function

    Public Shared Function MakeDefaultItemListWithoutCode(ByVal TableName As String, _
                                   ByVal Company As GData.GCompany, _
                                   ByVal WithSuppliers As Boolean, _
                                   ByVal CodeLength As Integer) As GBasic.GItemList

        Return GBasic.GItemList.MakeDefaultListCodeAndCompany(MDB, _
                                                               Company.IsOtherConfigSuppliers(), _
                                                               TableName, _
                                                               "WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers), _
                                                               False, _
                                                               CodeLength)

    End Function

    ''' <summary>
    ''' Wraps the plain string in a GBString for MActionPad.
    ''' </summary>
    Public Function FindAllActionPads(ByVal CompanyCode As String, ByRef ActionPads As List(Of GActionPad)) As Boolean
        Return MActionPad.FindAll(New GBasic.GBString(CompanyCode), ActionPads)
    End Function


    ''' <summary>
    ''' All extra info records of the company, returned in the caller's list.
    ''' </summary>
    Public Function FindAllMoreInfo(ByVal CompanyCode As GBasic.GBString, _
                                ByRef MoreInfos As List(Of GData.GMoreInfo)) As Boolean
        Return MMoreInfo.FindAllMoreInfo(CompanyCode, MoreInfos)
    End Function

    ''' <summary>
    ''' MMoreInfo selects the extra info codes that hold personal data.
    ''' </summary>
    Public Function FindAllMoreInfoCodesForPersonalData() As List(Of GBasic.GCodeAndCompany)
        Return MMoreInfo.GetAllMoreInfoCodeForPersonalData()
    End Function

    Public Function FindAllInfoListItem(ByVal CompanyCode As GBasic.GBString, _
                             ByRef InfoListItems As List(Of GInfoListItem)) As Boolean
        Return MMoreInfo.FindAllInfoListItem(CompanyCode, InfoListItems)
    End Function
    ''' <summary>
    ''' Passes the ticket collection and commit flag to MTicket, which rebuilds each ticket's label
    ''' from its categories.
    ''' </summary>
    Public Function RebuildAllTicketLabelFromCategories(ByVal Tickets As GCollectionGTicket, ByVal GCommit As Boolean) As Boolean
        Return MTicket.RebuildAllTicketsLabels(Tickets, GCommit)
    End Function

#Region "GSite and GBT interface functions"
    ''' <summary>
    ''' Builds the photo file name for the first ticket code of a request, reading item 1. Each of
    ''' three missing pieces (no ticket codes, no permission UPID, no ticket for the code) records
    ''' an error in GB.Error and returns an empty string.
    ''' </summary>
    Public Function PhotoFileName(ByVal Request As GDevice.GRequest, ByVal endValidityDate As Date) As String
        Dim permissionUPID As String
        Dim ticketCode As GDevice.GRTicketCode
        Dim ticketCodeUsage As GBasic.GTicketCodeUsage
        Dim ticket As GData.GTicket
        If Request.RTicketsCodes Is Nothing OrElse Request.RTicketsCodes.Count = 0 Then
            GB.Error.InitWithString("RTicketsCodes is null or empty", GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Request.BuildFileName)
            Return ""
        End If
        ticketCode = Request.RTicketsCodes(1)
        permissionUPID = ticketCode.PermissionUPID
        If String.IsNullOrEmpty(permissionUPID) Then
            GB.Error.InitWithString("PermissionUPID is null or empty", GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Request.BuildFileName)
            Return ""
        End If
        ' The ticket comes from the proxy cache by company and ticket code, and the usage passed
        ' on comes from the same key object.
        ticketCodeUsage = New GBasic.GTicketCodeUsage(Request.CompanyCode.Value, ticketCode.TicketCode)
        ticket = GDataProxy.GetTicket(ticketCodeUsage)
        If ticket Is Nothing Then
            GB.Error.InitWithString("Ticket not found", GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Request.BuildFileName & " TicketCode=" & ticketCode.TicketCode)
            Return ""
        End If
        Return PhotoFileName(ticketCode.PermissionUPID, Request.SerialNumber.Value, ticket, ticketCodeUsage.Usage, endValidityDate, ticketCode.DomainNumber)
    End Function

    ''' <summary>
    ''' The permission UPID must split on "_" into exactly three parts. The name joins, with "_",
    ''' the domain, the unit code plus a two-digit usage, the first two UPID parts, the serial
    ''' number, the third part and the end date as yyyyMMdd, then adds ".jpg". For example, UPID
    ''' "12_3_ab", serial "S1", unit "J", usage 2 and domain 7 start "7_J02_12_3_S1_ab_". Without a
    ''' ticket, the unit part is "#00".
    ''' </summary>
    Public Function PhotoFileName(ByVal permissionUPID As String, ByVal serialNumber As String, ByVal ticket As GData.GTicket, ByVal usage As Short, ByVal endValidityDate As Date, ByVal domainNumber As Integer) As String
        Dim parts() As String = permissionUPID.Split(New Char() {"_"c})
        If parts.Length <> 3 Then
            GB.Error.InitWithString("Invalid PermissionUPID", GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, permissionUPID)
            Return ""
        End If
        Dim idVentes As String = parts(0)
        Dim idLignes As String = parts(1)
        Dim randomHash As String = parts(2)
        Dim unitCodeLengthProduct As String
        If ticket IsNot Nothing Then
            unitCodeLengthProduct = ticket.Unit_Code.Value & usage.ToString("00")
        Else
            unitCodeLengthProduct = "#00"
        End If
        Return domainNumber.ToString & "_" & unitCodeLengthProduct & "_" & idVentes & "_" & idLignes & "_" & serialNumber & "_" & randomHash & "_" & endValidityDate.ToString("yyyyMMdd") & ".jpg"
    End Function
#End Region

    ''' <summary>
    ''' Returns the value computed once in Init. It does not change when the company's services
    ''' change later.
    ''' </summary>
    Public ReadOnly Property IsLongProductCode As Boolean
        Get
            Return _IsLongProductCode
        End Get
    End Property

    ''' <summary>
    ''' Clears the client identity and address fields and nulls the birth date. The card number,
    ''' card group and loyalty fields are not touched.
    ''' </summary>
    Public Sub ResetAllClientValues()
        ClientNameToEdit.Value = ""
        ClientSurnameToEdit.Value = ""
        ClientGuaranteeTypeToEdit.Value = ""
        ClientGuaranteeToEdit.Value = ""
        ClientTypeListToEdit.Value = ""
        ClientAddress1ToEdit.Value = ""
        ClientAddress2ToEdit.Value = ""
        ClientAddress3ToEdit.Value = ""
        ClientAddress4ToEdit.Value = ""
        ClientCityToEdit.Value = ""
        ClientZipCodeToEdit.Value = ""
        ClientBirthDateToEdit.SetDateTimeNull()
        ClientTitleToEdit.Value = ""
        ClientNationalityToEdit.Value = ""
        ClientCountryToEdit.Value = ""
    End Sub

    ''' <summary>
    ''' Only keys that are present are copied, so absent keys keep their earlier values; call
    ''' ResetAllClientValues first for a clean set. The first five keys carry the ToEdit suffix and
    ''' the others do not, so for example "ClientCity" fills ClientCityToEdit. The birth date is
    ''' parsed from ISO 8601 text.
    ''' </summary>
    Public Sub SetAllClientValues(ByVal ClientValues As GBasic.GGenericCollection(Of String))
        If ClientValues.ExistItem("ClientNameToEdit") Then
            ClientNameToEdit.Value = ClientValues.FindItem("ClientNameToEdit")
        End If
        If ClientValues.ExistItem("ClientSurnameToEdit") Then
            ClientSurnameToEdit.Value = ClientValues.FindItem("ClientSurnameToEdit")
        End If
        If ClientValues.ExistItem("ClientGuaranteeTypeToEdit") Then
            ClientGuaranteeTypeToEdit.Value = ClientValues.FindItem("ClientGuaranteeTypeToEdit")
        End If
        If ClientValues.ExistItem("ClientGuaranteeToEdit") Then
            ClientGuaranteeToEdit.Value = ClientValues.FindItem("ClientGuaranteeToEdit")
        End If
        If ClientValues.ExistItem("ClientTypeListToEdit") Then
            ClientTypeListToEdit.Value = ClientValues.FindItem("ClientTypeListToEdit")
        End If
        If ClientValues.ExistItem("ClientAddress1") Then
            ClientAddress1ToEdit.Value = ClientValues.FindItem("ClientAddress1")
        End If
        If ClientValues.ExistItem("ClientAddress2") Then
            ClientAddress2ToEdit.Value = ClientValues.FindItem("ClientAddress2")
        End If
        If ClientValues.ExistItem("ClientAddress3") Then
            ClientAddress3ToEdit.Value = ClientValues.FindItem("ClientAddress3")
        End If
        If ClientValues.ExistItem("ClientAddress4") Then
            ClientAddress4ToEdit.Value = ClientValues.FindItem("ClientAddress4")
        End If
        If ClientValues.ExistItem("ClientCity") Then
            ClientCityToEdit.Value = ClientValues.FindItem("ClientCity")
        End If
        If ClientValues.ExistItem("ClientZipCode") Then
            ClientZipCodeToEdit.Value = ClientValues.FindItem("ClientZipCode")
        End If
        If ClientValues.ExistItem("ClientBirthDate") Then
            ClientBirthDateToEdit.ConvertFromISO8601DateTime(ClientValues.FindItem("ClientBirthDate"))
        End If
        If ClientValues.ExistItem("ClientTitle") Then
            ClientTitleToEdit.Value = ClientValues.FindItem("ClientTitle")
        End If
        If ClientValues.ExistItem("ClientNationality") Then
            ClientNationalityToEdit.Value = ClientValues.FindItem("ClientNationality")
        End If
        If ClientValues.ExistItem("ClientCountry") Then
            ClientCountryToEdit.Value = ClientValues.FindItem("ClientCountry")
        End If
    End Sub

    ''' <summary>
    ''' Same as the two-argument form with no parameters. Units, tickets and payment types then get
    ''' their plain label from GGBasic, while customers and groups keep their own format.
    ''' </summary>
    Public Function GetLabel(ByVal o As Object) As String
        Return GetLabel(o, Nothing)
    End Function

    ''' <summary>
    ''' Builds a display label, adding extras for some types from params. Each recursive call passes
    ''' Nothing, so only the base label is added to the extra.
    ''' </summary>
    Public Function GetLabel(ByVal o As Object, ByVal params() As Object) As String
        If TypeOf o Is GUnit Then
            Dim Unit As GUnit = DirectCast(o, GUnit)
            ' params may hold a GTicket and a Short usage in any order, and the last value of each
            ' kind wins.
            If params IsNot Nothing AndAlso params.Length > 0 Then
                Dim Ticket As GTicket = Nothing
                Dim Usage As Nullable(Of Short) = Nothing
                For Each param As Object In params
                    If TypeOf param Is GTicket Then
                        Ticket = DirectCast(param, GTicket)
                    ElseIf TypeOf param Is Short Then
                        Usage = CShort(param)
                    End If
                Next
                ' A validity defined for this unit and usage supplies the label. Otherwise a
                ' manual-unit ticket with a fixed unit count gets "? " before the unit label.
                ' Anything else shows the usage, so unit "Day" with usage 3 gives "Day (03)".
                If Usage.HasValue Then
                    Dim Validity As New GValidity
                    If GDI.FindValidity(Unit.CompanyCode, Unit.Code, Usage.Value, Validity) Then
                        Return Validity.Label.Value
                    End If
                    If Ticket IsNot Nothing AndAlso Ticket.PriceMode = GDeclaration.ETicketPriceMode.ETPMManualUnit AndAlso Ticket.MinUnit = Ticket.MaxUnit Then
                        Return "? " & GetLabel(o, Nothing)
                    End If
                    Return GetLabel(o, Nothing) & " (" & Usage.Value.ToString("00") & ")"
                End If
            End If
        ElseIf TypeOf o Is GTicket Then
            Dim Ticket As GTicket = DirectCast(o, GTicket)
            ' Only tickets with a range of units and exactly one Short parameter show the usage.
            If Ticket.MinUnit <> Ticket.MaxUnit AndAlso params IsNot Nothing AndAlso params.Length = 1 AndAlso TypeOf params(0) Is Short Then
                Return GetLabel(o, Nothing) & " (" & CShort(params(0)).ToString("00") & ")"
            End If
        ElseIf TypeOf o Is GPaymentType Then
            ' Payment types that let the user pick a currency show it after " - ", using the
            ' currency's own label.
            If DirectCast(o, GPaymentType).SelectCurrency.Value AndAlso params IsNot Nothing AndAlso params.Length = 1 AndAlso TypeOf params(0) Is GCurrency Then
                Return GetLabel(o, Nothing) & " - " & GetLabel(params(0), Nothing)
            End If
        ElseIf TypeOf o Is GContractCustomer Then
            Dim Customer As GContractCustomer = DirectCast(o, GContractCustomer)
            Dim Company As GCompany = GDataProxy.GetCompany(GDI.CompanyCode)
            ' On the new cash desk, the company's B2B customer presentation picks the format. With
            ' no presentation or another representation, the label falls through to
            ' GGBasic.GetLabel. Otherwise the company's B2BOrderBy selects code first, and the
            ' default is name with the code in brackets.
            If GGBasic.IsNewCashDesk Then
                Dim DataPresentation As GDataPresentation = GDataProxy.GetDataPresentation(CompanyCode.Value, GDeclaration.EDataType.EDTB2BCustomer)
                If DataPresentation IsNot Nothing Then
                    Select Case DataPresentation.Representation
                        Case GDeclaration.ERepresentation.ERName
                            Return Customer.Name.Value
                        Case GDeclaration.ERepresentation.ERCodeName
                            Return Customer.Code.Value & " " & Customer.Name.Value
                        Case GDeclaration.ERepresentation.ERNameCode
                            Return Customer.Name.Value & " (" & Customer.Code.Value & ")"
                    End Select
                End If
            Else
                If Company IsNot Nothing AndAlso Company.B2BOrderBy = GDeclaration.EOrderContractCustomer.EOCCCode Then
                    Return Customer.Code.Value & " " & Customer.Name.Value
                End If
                Return Customer.Name.Value & " (" & Customer.Code.Value & ")"
            End If
        ElseIf TypeOf o Is GGroup Then
            Dim Group As GGroup = DirectCast(o, GGroup)
            Dim GroupType As New GGroupType
            ' Adds the group type's label before the group, or its raw code when the type is not
            ' found.
            If FindGroupType(Group.GroupType_Code, GroupType) Then
                Return GroupType.Label.Value & " - " & GGBasic.GetLabel(Group)
            End If
            Return Group.GroupType_Code.Value & " - " & GGBasic.GetLabel(Group)
        End If
        Return GGBasic.GetLabel(o)
    End Function

    ''' <summary>
    ''' Only a unit with a Short usage parameter has an order: the matching validity's SortOrder, or
    ''' 0 if there is none. Every other case returns 0.
    ''' </summary>
    Public Function GetSortOrder(ByVal o As Object, ByVal params() As Object) As Long
        If TypeOf o Is GUnit Then
            Dim Unit As GUnit = DirectCast(o, GUnit)
            If params IsNot Nothing AndAlso params.Length > 0 Then
                Dim Usage As Nullable(Of Short) = Nothing
                For Each param As Object In params
                    If TypeOf param Is Short Then
                        Usage = CShort(param)
                    End If
                Next
                If Usage.HasValue Then
                    Dim Validity As New GValidity
                    If GDI.FindValidity(Unit.CompanyCode, Unit.Code, Usage.Value, Validity) Then
                        Return Validity.SortOrder
                    End If
                    Return 0
                End If
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Walks all companies with the FindFirst and FindNext pair. Using And rather than AndAlso runs
    ''' the import for every company even after one fails, and the result is False if any import
    ''' failed.
    ''' </summary>
    Public Function ImportActionPadsFromModelForAllCompanies() As Boolean
        Dim OK As Boolean = True
        Dim Company As New GCompany
        Dim Found As Boolean = GDI.FindFirstCompany(Company)
        While Found
            OK = OK And MActionPad.ImportFromModelForCompany(Company.Code)
            Found = GDI.FindNextCompany(Company)
        End While
        Return OK
    End Function

    ''' <summary>
    ''' Same walk as above, importing each company's action pads from the given folder.
    ''' </summary>
    Public Function ImportActionPadsFromFolderForAllCompanies(ByVal folderPath As String) As Boolean
        Dim OK As Boolean = True
        Dim Company As New GCompany
        Dim Found As Boolean = GDI.FindFirstCompany(Company)
        While Found
            OK = OK And MActionPad.ImportFromFolderForCompany(folderPath, Company.Code)
            Found = GDI.FindNextCompany(Company)
        End While
        Return OK
    End Function

#Region "Training DTA functions"
    ''' <summary>
    ''' Builds a training data set from scratch. It sets and saves English as the language, resets
    ''' the code generator and proxy cache, and seeds reference data. It then creates company "99",
    ''' links cashier "AA" and the company to SDTAControl, adds a cash desk model, sets the
    ''' central's automat with payment type "CC", adds a reloading support type and support, and
    ''' updates the configuration. The first failing step returns False; steps already done are not
    ''' undone here.
    ''' </summary>
    Public Function InitQualarixDTA() As Boolean

        GB.Language = GetLanguageString(GData.GDeclaration.EListLanguage.en)
        GB.SaveLanguageInConfig()

        Dim OK As Boolean
        Dim C As GData.GCompany
        Dim User As GData.GCashier
        Dim S As GSafe.GService
        Dim CashDeskModel As GData.GCashDeskModel
        Dim PaymentType As GData.GPaymentType
        Dim Central As GData.GCashDesk
        Dim SupportType As GData.GSupportType

        ' Reset before seeding, then set back to 1 together with CompanyCode once the company
        ' exists.
        GDI.NumberOfCompany = 0

        GData.GCodeGenerator.Reset()
        GDataProxy.Reset()

        Call GDI.InitCompanies()

        C = New GData.GCompany
        With C
            .Code.Value = "99"
            .Name.Value = "QUALARIX"
            If Not .AddNew(True) Then
                InitQualarixDTA = False
                Exit Function
            End If
            ' The lookups of cashier "AA", service SDTAControl and payment type "CC" below each
            ' end the whole set-up with False if the record is absent.
            If Not .Init(True) Then
                InitQualarixDTA = False
                Exit Function
            End If
        End With

        GDI.NumberOfCompany = 1
        GDI.CompanyCode.Value = C.Code.Value

        User = New GData.GCashier

        OK = GDI.FindCashier(C.Code, New GBasic.GBString("AA"), User)
        If Not OK Then
            InitQualarixDTA = False
            Exit Function
        End If

        S = New GSafe.GService
        OK = GSafe.GSA.FindService(New GBasic.GBString("SDTAControl"), S)
        If Not OK Then
            InitQualarixDTA = False
            Exit Function
        End If

        OK = C.LinkAutorisation(S, True)
        If Not OK Then
            InitQualarixDTA = False
            Exit Function
        End If

        OK = User.Profile.LinkAutorisation(S, True)
        If Not OK Then
            InitQualarixDTA = False
            Exit Function
        End If

        ' Il faut un modèle de caisse

        CashDeskModel = New GData.GCashDeskModel
        With CashDeskModel
            .Code.Value = "99999"
            .CompanyCode.Value = C.Code.Value
            .Label.Value = "Dummy Cash Desk"
            If Not .AddNew(True) Then
                InitQualarixDTA = False
                Exit Function
            End If
        End With

        ' Lien avec le payment Type CC

        PaymentType = New GData.GPaymentType
        OK = GDI.FindPaymentType(C.Code, New GBasic.GBString("CC"), PaymentType)
        If Not OK Then
            InitQualarixDTA = False
            Exit Function
        End If

        Central = New GData.GCashDesk
        OK = GDI.FindCentral(C.Code, Central)
        If Not OK Then
            InitQualarixDTA = False
            Exit Function
        End If
        ' The central cash desk's automat uses the new model, the cashier and the CC payment type.
        ' Reloading is on; extension, pay-later and forced deposit are off. It shows three screens
        ' and changes validity at the last second of the day.
        With Central
            .AutomatCaskDeskModelCode.Value = CashDeskModel.Code.Value
            .AutomatUserCode.Value = User.Code.Value
            .APaymentType_CompanyCode.Value = PaymentType.CompanyCode.Value
            .AutomatPaymentType.Value = PaymentType.Code.Value
            .AutomatType.Value = 1 ' Force Eliminate By Reload
            .AReloadEnabled.Value = True
            .AExtensionEnabled.Value = False
            .APayLaterEnabled.Value = False
            .AutomatForceDeposit.Value = False
            .AutomatDisplayMode = GDeclaration.EAutomatDisplayMode.ThreeScreen
            .AutomatChangeValidityHour.Value = #11:59:59 PM#
            If Not .Update(True) Then
                InitQualarixDTA = False
                Exit Function
            End If
        End With

        ' Modèle rechargement

        SupportType = New GData.GSupportType
        ' The support type and the support share the code "RLOAD" and the company, and the support
        ' points back at the type.
        With SupportType
            .Code = "RLOAD"
            .CompanyCode = C.Code.Value
            .Label = "Qualarix Reloading"
            .Kind = GDevice.MediaKind.SwatchGlove
            If Not .AddNew(Nothing, True) Then
                InitQualarixDTA = False
                Exit Function
            End If

        End With
        Dim Support As GSupport = New GSupport
        With Support
            .Code.Value = "RLOAD"
            .CompanyCode.Value = C.Code.Value
            .Label.Value = "Qualarix Reloading"
            .SupportType_Code.Value = SupportType.Code
            .SupportType_CompanyCode.Value = SupportType.CompanyCode
            If Not .AddNew(True) Then
                InitQualarixDTA = False
                Exit Function
            End If
        End With


        ' A fixed end date is written into the configuration and saved.
        GDConfig.EndDate.Value = #12/31/2025#
        If Not GDConfig.Update(True) Then
            InitQualarixDTA = False
            Exit Function
        End If

        InitQualarixDTA = True

    End Function
#End Region

#Region "Tax Operations"
    ''' <summary>
    ''' Each Update/Reset pair below forwards to the module that owns the data, passing GCommit
    ''' through.
    ''' </summary>
    Public Function UpdateProductTypeSortOrder(ByVal ProductTypes As List(Of GProductType), ByVal GCommit As Boolean) As Boolean
        Return MTicket.UpdateProductTypeSortOrder(ProductTypes, GCommit)
    End Function
    Public Function ResetProductTypeSortOrder(ByVal GCommit As Boolean) As Boolean
        Return MTicket.ResetProductTypeSortOrder(GCommit)
    End Function

    Public Function UpdateCustomerTypeSortOrder(ByVal CustomerTypes As List(Of GCustomerType), ByVal GCommit As Boolean) As Boolean
        Return MTicket.UpdateCustomerTypeSortOrder(CustomerTypes, GCommit)
    End Function
    Public Function ResetCustomerTypeSortOrder(ByVal GCommit As Boolean) As Boolean
        Return MTicket.ResetCustomerTypeSortOrder(GCommit)
    End Function

    Public Function UpdateValiditySortOrder(ByVal Validities As List(Of GValidity), ByVal GCommit As Boolean) As Boolean
        Return MTicket.UpdateValiditySortOrder(Validities, GCommit)
    End Function
    Public Function ResetValiditySortOrder(ByVal GCommit As Boolean) As Boolean
        Return MTicket.ResetValiditySortOrder(GCommit)
    End Function

    Public Function UpdatePriceGroupSortOrder(ByVal PriceGroups As List(Of GPriceGroup), ByVal GCommit As Boolean) As Boolean
        Return MPriceGroup.UpdatePriceGroupSortOrder(PriceGroups, GCommit)
    End Function
    Public Function ResetPriceGroupSortOrder(ByVal GCommit As Boolean) As Boolean
        Return MPriceGroup.ResetPriceGroupSortOrder(GCommit)
    End Function

    Public Function UpdateTicketSortOrder(ByVal Tickets As List(Of GTicket), ByVal GCommit As Boolean) As Boolean
        Return MTicket.UpdateTicketSortOrder(Tickets, GCommit)
    End Function
    Public Function ResetTicketSortOrder(ByVal GCommit As Boolean) As Boolean
        Return MTicket.ResetTicketSortOrder(GCommit)
    End Function

    Public Function UpdateContractCustomerSortOrder(ByVal ContractCustomers As List(Of GContractCustomer), ByVal GCommit As Boolean) As Boolean
        Return MContractCustomer.UpdateContractCustomerSortOrder(ContractCustomers, GCommit)
    End Function
    Public Function ResetContractCustomerSortOrder(ByVal GCommit As Boolean) As Boolean
        Return MContractCustomer.ResetContractCustomerSortOrder(GCommit)
    End Function

    Public Function UpdatePaymentTypeSortOrder(ByVal PaymentTypes As List(Of GPaymentType), ByVal GCommit As Boolean) As Boolean
        Return MPayment.UpdatePaymentTypeSortOrder(PaymentTypes, GCommit)
    End Function
    Public Function ResetPaymentTypeSortOrder(ByVal GCommit As Boolean) As Boolean
        Return MPayment.ResetPaymentTypeSortOrder(GCommit)
    End Function
#End Region
    ''' <summary>
    ''' Cash desk model ordering is held by MCashDesk.
    ''' </summary>
    Public Function UpdateCashDeskModelSortOrder(ByVal CashDeskModels As List(Of GCashDeskModel), ByVal GCommit As Boolean) As Boolean
        Return MCashDesk.UpdateCashDeskModelSortOrder(CashDeskModels, GCommit)
    End Function
    Public Function ResetCashDeskModelSortOrder(ByVal GCommit As Boolean) As Boolean
        Return MCashDesk.ResetCashDeskModelSortOrder(GCommit)
    End Function

    ''' <summary>
    ''' Builds an ORDER BY for a data type. The old cash desk always sorts by code, then label. On
    ''' the new cash desk, the company's presentation decides: by representation, by custom
    ''' SortOrder then code and label, or by label then code when there is no presentation. Products
    ''' add MinUnit after Code, and B2B customers sort on Name instead of Label.
    ''' </summary>
    Public Function OrderByClause(ByVal companyCode As GBasic.GBString, dataType As GDeclaration.EDataType, Optional aliasTable As String = "") As String
        Dim Result As String
        Dim complement As String = String.Empty
        ' The alias gets its dot here, so field names can be prefixed directly; for example, "t"
        ' gives "t.Code".
        If Not String.IsNullOrEmpty(aliasTable) Then
            aliasTable = aliasTable & "."
        End If
        Dim dataPresentation As GDataPresentation = GDataProxy.GetDataPresentation(companyCode.Value, dataType)
        Dim LabelField As String = IIf(dataType = GDeclaration.EDataType.EDTB2BCustomer, aliasTable & "Name", aliasTable & "Label")
        Dim CodeField As String = IIf(dataType = GDeclaration.EDataType.EDTProduct, aliasTable & "Code," & aliasTable & "MinUnit", aliasTable & "Code")
        If Not IsNewCashDesk Then
            Result = " ORDER BY " & CodeField & "," & LabelField
        Else
            ' A presentation with another sort order, or with a representation not listed, leaves
            ' complement empty, so no ORDER BY is returned. For example, alias "t", a product and
            ' the code-name representation give " ORDER BY t.Code,t.MinUnit,t.Label".
            If dataPresentation IsNot Nothing Then
                If dataPresentation.SortOrder = GDeclaration.ESortOrder.ESORepresentation Then
                    Select Case dataPresentation.Representation
                        Case GDeclaration.ERepresentation.ERName
                            complement = " ORDER BY " & LabelField
                        Case GDeclaration.ERepresentation.ERNameCode
                            complement = " ORDER BY " & LabelField & "," & CodeField
                        Case GDeclaration.ERepresentation.ERCodeName
                            complement = " ORDER BY " & CodeField & "," & LabelField
                    End Select
                ElseIf dataPresentation.SortOrder = GDeclaration.ESortOrder.ESOCustom Then
                    complement = " ORDER BY " & aliasTable & "SortOrder," & CodeField & "," & LabelField
                End If
            Else
                complement = " ORDER BY " & LabelField & "," & CodeField
            End If
            Result = complement
        End If
        Return Result
    End Function

#Region "LocalizedLabel"
    ''' <summary>
    ''' Copies localized labels for the language into the main labels through MLocalizedLabel.
    ''' </summary>
    Public Function UpdateMainLabelsFromLocalized(ByVal language As GDeclaration.EListLanguage) As Boolean
        Return MLocalizedLabel.UpdateMainLabelsFromLocalized(language)
    End Function
    Public Function GetLanguagesInUse() As GDeclaration.EListLanguage()
        Return MLocalizedLabel.GetLanguagesInUse
    End Function
#End Region

    ''' <summary>
    ''' Lists the groups of the given type that contain the ticket, through MTicketGroup.
    ''' </summary>
    Public Function GetGroupFromTicket(ByVal ticket As GBasic.GTicketCodeUsage, ByVal GroupType As GDeclaration.EGroupTypeCode) As List(Of GGroup)
        Return MTicketGroup.GetGroupFromTicket(ticket, GroupType)
    End Function

    ''' <summary>
    ''' Finds the period of the given period type that contains the date, through MPlanning.
    ''' </summary>
    Public Function FindPeriodWithDate(ByVal ValidityDate As GBasic.GBDate, ByVal periodType As GPeriodType, ByRef period As GPeriod) As Boolean
        Return MPlanning.FindPeriodWithDate(ValidityDate, periodType, period)
    End Function

    ''' <summary>
    ''' Descriptor texts come from the message catalogue, so they need Init to have loaded it.
    ''' </summary>
    Public Function FindMsgDatabaseDescriptor(ByVal type As GDeclaration.EDatabaseDescriptor) As String
        Return MMessage.FindMessage(GDeclaration.EGDDomain.EGDDDatabaseDescriptor, type)
    End Function

    ''' <summary>
    ''' Links an invoice group to a contract customer through MContractCustomer, committing
    ''' according to GCommit.
    ''' </summary>
    Public Function AddLinkInvoiceGroup(ByVal ContractCustomer_CompanyCode As GBasic.GBString, ByVal ContractCustomer_Code As GBasic.GBString, ByVal Group As GData.GGroup, ByVal GCommit As Boolean) As Boolean
        Return MContractCustomer.AddLinkInvoiceGroup(ContractCustomer_CompanyCode, ContractCustomer_Code, Group, GCommit)
    End Function

    ''' <summary>
    ''' Recreates a temporary copy of one price group's lists. The temp table is dropped first, and
    ''' a failed drop, as when the table does not exist yet, is ignored. It is then rebuilt with
    ''' SELECT INTO filtered by PG_Code, and the result returned is that of the SELECT INTO.
    ''' </summary>
    Public Function PrepareDataPriceGroupPeriodList(ByVal PG_Code As GBasic.GBString, ByVal WithGroup As Boolean) As Boolean

        PrepareDataPriceGroupPeriodList = False

        Dim Query As String

        If WithGroup Then
            Query = "DROP TABLE TmpPGroupTicketList"
            Call MDB.ExecuteQuery(Query)
            Query = "SELECT PGroupTicketList.* INTO TmpPGroupTicketList FROM PGroupTicketList WHERE PGroupTicketList.PriceGroup_Code" & PG_Code.VBtoSQLEgal
            PrepareDataPriceGroupPeriodList = MDB.ExecuteQuery(Query)
            Query = "SELECT PriceGroup_Code FROM TmpPGroupTicketList"
        Else
            Query = "DROP TABLE TmpPriceGroupList"
            Call MDB.ExecuteQuery(Query)
            Query = "SELECT PriceGroupList.* INTO TmpPriceGroupList FROM PriceGroupList WHERE PriceGroupList.PriceGroup_Code" & PG_Code.VBtoSQLEgal
            PrepareDataPriceGroupPeriodList = MDB.ExecuteQuery(Query)
            Query = "SELECT PriceGroup_Code FROM TmpPriceGroupList"
        End If

        Dim rd As GBasic.GMDBResultSet = Nothing
        Dim Nb As Integer = 0
        Call MDB.ExecuteQueryWithResult(Query, rd, Nb)

    End Function

    ''' <summary>
    ''' The five GetCashiersWith... wrappers differ only in the category string passed to
    ''' GetCashiersPerMailAlert.
    ''' </summary>
    Public Function GetCashiersWithExportMailAlert(ByVal CompanyCode As GBasic.GBString, ByVal AlertType As GData.GCashier.EMailAdvertType) As List(Of GData.GCashier)
        Return MCashier.GetCashiersPerMailAlert(CompanyCode, "EXPORT", AlertType)
    End Function

    Public Function GetCashiersWithDTAMailAlert(ByVal CompanyCode As GBasic.GBString, ByVal AlertType As GData.GCashier.EMailAdvertType) As List(Of GData.GCashier)
        Return MCashier.GetCashiersPerMailAlert(CompanyCode, "DTA", AlertType)
    End Function

    Public Function GetCashiersWithComptaMailAlert(ByVal CompanyCode As GBasic.GBString, ByVal AlertType As GData.GCashier.EMailAdvertType) As List(Of GData.GCashier)
        Return MCashier.GetCashiersPerMailAlert(CompanyCode, "COMPTA", AlertType)
    End Function

    Public Function GetCashiersWithRideMailAlert(ByVal CompanyCode As GBasic.GBString, ByVal AlertType As GData.GCashier.EMailAdvertType) As List(Of GData.GCashier)
        Return MCashier.GetCashiersPerMailAlert(CompanyCode, "RIDE", AlertType)
    End Function

    Public Function GetCashiersWithInvoiceMailAlert(ByVal CompanyCode As GBasic.GBString, ByVal AlertType As GData.GCashier.EMailAdvertType) As List(Of GData.GCashier)
        Return MCashier.GetCashiersPerMailAlert(CompanyCode, "INVOICE", AlertType)
    End Function

    ''' <summary>
    ''' Checks that every item label of the list parses as a date in the current culture. Returns
    ''' False with valWrong set to the first failing item's code; an empty or missing list passes.
    ''' </summary>
    Public Function ChecKIfInfoListItemAreAllDate(companyCode As GBasic.GBString, InfoListCode As GBasic.GBString, ByRef valWrong As String) As Boolean
        valWrong = String.Empty
        Dim lst As List(Of GInfoListItem) = MMoreInfo.GetItemsOfInfoList(companyCode, InfoListCode)
        If lst Is Nothing OrElse lst.Count = 0 Then Return True
        For Each info As GInfoListItem In lst
            Dim dt As Date
            If Not Date.TryParse(info.Label.Value, dt) Then
                valWrong = info.Code.Value
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' MTicket decides whether the company's tickets use validity lists.
    ''' </summary>
    Public Function CheckIfTicketHaveValidityByList(ByVal companyCode As GBasic.GBString) As Boolean
        Return MTicket.CheckIfTicketHaveValidityByList(companyCode)
    End Function

#Region "[Pad] Search boxes"
    ''' <summary>
    ''' Fills one page of the contract customer search pad and the filtered count through the
    ''' module, passing limitedIds on unchanged.
    ''' </summary>
    Public Function UpdateContractCustomerPadTable(ByVal companyCode As GBasic.GBString, _
                                                   ByVal cashDeskCode As GBasic.GBString, _
                                                   ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                                   ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                                                   ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                                   ByVal currentPageNumber As Integer, _
                                                   ByRef table As DataTable, _
                                                   ByRef filteredObjectsNumber As Integer, _
                                                   ByVal limitedIds As GBasic.GCollectionGBString) As Boolean
        Return MContractCustomer.UpdateObjectsPadTable(companyCode, cashDeskCode, filtersFromString, filtersFromInfoList, sortDirections, currentPageNumber, table, filteredObjectsNumber, limitedIds)
    End Function

    ''' <summary>
    ''' Total count for the company, before any filter.
    ''' </summary>
    Public Function GetTotalContractCustomersNumber(ByVal companyCode As GBasic.GBString) As Integer
        Return MContractCustomer.GetTotalObjectsNumber(companyCode)
    End Function

    ''' <summary>
    ''' Returns the module's page number for the given id, using the same filters and sort arguments
    ''' as the table method.
    ''' </summary>
    Public Function GetContractCustomersPadPage(ByVal companyCode As GBasic.GBString, _
                                                     ByVal cashDeskCode As GBasic.GBString, _
                                                     ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                                     ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                                                     ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                                     ByVal id As String, _
                                                      ByVal limitedIds As GBasic.GCollectionGBString) As Integer
        Return MContractCustomer.GetObjectsPadPage(companyCode, cashDeskCode, filtersFromString, filtersFromInfoList, sortDirections, id, limitedIds)
    End Function

    ''' <summary>
    ''' Price group pad: the same pattern as the customer pad but without info list filters.
    ''' </summary>
    Public Function UpdatePriceGroupPadTable(ByVal companyCode As GBasic.GBString, _
                                                        ByVal cashDeskCode As GBasic.GBString, _
                                                        ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                                           ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                                        ByVal currentPageNumber As Integer, _
                                                        ByRef table As DataTable, _
                                                        ByRef filteredObjectsNumber As Integer, _
                                                        ByVal limitedIds As GBasic.GCollectionGBString) As Boolean
        Return MPriceGroup.UpdateObjectsPadTable(companyCode, cashDeskCode, filtersFromString, sortDirections, currentPageNumber, table, filteredObjectsNumber, limitedIds)
    End Function

    ''' <summary>
    ''' Total price group count for the company, before any filter.
    ''' </summary>
    Public Function GetTotalPriceGroupsNumber(ByVal companyCode As GBasic.GBString) As Integer
        Return MPriceGroup.GetTotalObjectsNumber(companyCode)
    End Function

    ''' <summary>
    ''' Price group pad page lookup, with the same arguments as the table method minus the page
    ''' number.
    ''' </summary>
    Public Function GetPriceGroupsPadPage(ByVal companyCode As GBasic.GBString, _
                                                     ByVal cashDeskCode As GBasic.GBString, _
                                                     ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                                        ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                                     ByVal id As String, _
                                                      ByVal limitedIds As GBasic.GCollectionGBString) As Integer
        Return MPriceGroup.GetObjectsPadPage(companyCode, cashDeskCode, filtersFromString, sortDirections, id, limitedIds)
    End Function

    ''' <summary>
    ''' Ticket pad: adds start and end numeric filters to the string and info list filters.
    ''' </summary>
    Public Function UpdateTicketPadTable(ByVal companyCode As GBasic.GBString, _
                                                        ByVal cashDeskCode As GBasic.GBString, _
                                                        ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                                        ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                                                        ByVal filtersFromStartDouble As Dictionary(Of String, GBasic.GBDouble), _
                                                        ByVal filtersFromEndDouble As Dictionary(Of String, GBasic.GBDouble), _
                                                        ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                                        ByVal currentPageNumber As Integer, _
                                                        ByRef table As DataTable, _
                                                        ByRef filteredObjectsNumber As Integer, _
                                                        ByVal limitedIds As GBasic.GCollectionGBString) As Boolean
        Return MTicket.UpdateObjectsPadTable(companyCode, cashDeskCode, filtersFromString, filtersFromInfoList, filtersFromStartDouble, filtersFromEndDouble, sortDirections, currentPageNumber, table, filteredObjectsNumber, limitedIds)
    End Function

    ''' <summary>
    ''' Total ticket count for the company, before any filter.
    ''' </summary>
    Public Function GetTotalTicketsNumber(ByVal companyCode As GBasic.GBString) As Integer
        Return MTicket.GetTotalObjectsNumber(companyCode)
    End Function

    ''' <summary>
    ''' Ticket pad page lookup, with the same filter set as UpdateTicketPadTable.
    ''' </summary>
    Public Function GetTicketsPadPage(ByVal companyCode As GBasic.GBString, _
                                                     ByVal cashDeskCode As GBasic.GBString, _
                                                     ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                                     ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                                                        ByVal filtersFromStartDouble As Dictionary(Of String, GBasic.GBDouble), _
                                                        ByVal filtersFromEndDouble As Dictionary(Of String, GBasic.GBDouble), _
                                                        ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                                     ByVal id As String, _
                                                      ByVal limitedIds As GBasic.GCollectionGBString) As Integer
        Return MTicket.GetObjectsPadPage(companyCode, cashDeskCode, filtersFromString, filtersFromInfoList, filtersFromStartDouble, filtersFromEndDouble, sortDirections, id, limitedIds)
    End Function
#End Region

End Class
