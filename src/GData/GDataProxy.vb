' Caches master data for the process in shared dictionaries. This covers tickets, currencies,
' payment types, customers, cash desks, groups, info lists and more. Each entry is loaded on first
' request through GGlobal.GDI, or through the object's own Find, and later requests read it from
' the dictionary. Most getters take a string id and split it into company code and code with
' GGBasic helpers. Their overloads first format a GCodeAndCompany or a company/code pair into that
' same id, so every path for a kind ends in one cache. Most failed lookups are stored as Nothing,
' and each request that then reads Nothing registers an error through gB.Error before returning
' Nothing. Cached data is never refreshed until Reset replaces every cache or
' ResetDataPresentation replaces the presentation cache.
Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports GBasic.GDeclaration

''' <summary>
''' Holds only Shared members, so the caches form one store per process, shared by every caller.
''' </summary>
Public NotInheritable Class GDataProxy
    ''' <summary>
    ''' Private so the class cannot be instantiated; all access goes through the Shared getters.
    ''' </summary>
    Private Sub New()
    End Sub
#Region "Getter"
    ''' <summary>
    ''' The numeric value of each member is passed through CInt to MMessage.FindMessage as the
    ''' message number within the EGDDGDataProxy domain. ProductNotFound is 0, PaymentTypeNotFound
    ''' is 1 and so on. Inserting or reordering members therefore shifts which message text every
    ''' later error shows.
    ''' </summary>
    Private Enum Error_Renamed
        ProductNotFound
        PaymentTypeNotFound
        CurrencyNotFound
        ContractCustomerNotFound
        PriceGroupNotFound
        CompanyNotFound
        ProductTypeNotFound
        CustomerTypeNotFound
        UnitNotFound
        CashierNotFound
        MoreInfoNotFound
        SupportNotFound
        CashDeskModelNotFound
        CashDeskNotFound
        CalendarNotFound
        PrintingFormatNotFound
        ValidityNotFound
        GroupNotFound
        ActionPadNotFound
        DataPresentationNotFound
        InfoListNotFound
        InfoListItemsNotFound
        InfoListItemNotFound
        TaxNotFound
    End Enum

#End Region

    ''' <summary>
    ''' The single cached central cash desk, used by GetCentral. It is tied to one company code at a
    ''' time and cleared only by Reset.
    ''' </summary>
    Private Shared _central As GCashDesk
    ''' <summary>
    ''' GetValidity builds its key as company code, code and usage joined by "-". For example,
    ''' company "A", code "V" and usage 2 give "A-V-2".
    ''' </summary>
    Private Shared _validities As New Dictionary(Of String, GValidity) ' key is Ticket Key
    ''' <summary>
    ''' In this and the following id-keyed caches, the key is the id string exactly as passed in. A
    ''' stored Nothing marks an id whose lookup failed, so the database is not asked again until
    ''' Reset.
    ''' </summary>
    Private Shared _currencies As New Dictionary(Of String, GCurrency)
    Private Shared _paymentTypes As New Dictionary(Of String, GPaymentType)
    Private Shared _contractCustomers As New Dictionary(Of String, GContractCustomer)
    Private Shared _priceGroups As New Dictionary(Of String, GPriceGroup)
    Private Shared _companies As New Dictionary(Of String, GCompany)
    Private Shared _productTypes As New Dictionary(Of String, GProductType)
    Private Shared _customerTypes As New Dictionary(Of String, GCustomerType)
    Private Shared _units As New Dictionary(Of String, GUnit)
    Private Shared _moreInfos As New Dictionary(Of String, GMoreInfo)
    Private Shared _supports As New Dictionary(Of String, GSupport)
    Private Shared _cashDeskModels As New Dictionary(Of String, GCashDeskModel)
    Private Shared _cashDesks As New Dictionary(Of String, GCashDesk)
    ''' <summary>
    ''' Keyed by "companyCode|code" of the starting cash desk. The value is the accounting master
    ''' reached by following the hierarchy, or Nothing.
    ''' </summary>
    Private Shared _masterAccountCashDesks As New Dictionary(Of String, GCashDesk)
    ''' <summary>
    ''' Holds each found ticket under two key forms: the product-id form from GetTicketKeyA and the
    ''' category form from GetTicketKeyB. Lookups through either family of overloads therefore share
    ''' entries.
    ''' </summary>
    Private Shared _tickets As New Dictionary(Of String, GTicket)
    Private Shared _calendars As New Dictionary(Of String, GCalendar)
    Private Shared _printingFormats As New Dictionary(Of String, GPrintingFormat)
    Private Shared _cashiers As New Dictionary(Of String, GCashier)
    Private Shared _groups As New Dictionary(Of String, GGroup)
    Private Shared _infoLists As New Dictionary(Of String, GInfoList)
    ''' <summary>
    ''' Stores whole item lists per info list id. The list instance in the cache is the one returned
    ''' to callers, so changing a returned list changes what later callers receive.
    ''' </summary>
    Private Shared _infoListItems As New Dictionary(Of String, List(Of GInfoListItem))
    Private Shared _infoItems As New Dictionary(Of String, GInfoListItem)
    Private Shared _actionPads As New Dictionary(Of String, GActionPad)
    ''' <summary>
    ''' Keyed by company code and data type rather than by an id. It can be replaced alone through
    ''' ResetDataPresentation.
    ''' </summary>
    Private Shared _dataPresentation As New Dictionary(Of String, GDataPresentation)
    Private Shared _taxes As New Dictionary(Of String, GTax)
    ''' <summary>
    ''' Resolves a ticket from a product id, optionally within a price group. A ticket specific to
    ''' that price group takes precedence over the general product ticket.
    ''' </summary>
    Public Shared Function GetTicket(ByVal priceCategoryId As String, ByVal productId As String) As GTicket
        ' An empty product id returns Nothing without registering an error.
        If String.IsNullOrEmpty(productId) Then Return Nothing

        ' The key is the product id alone when no price group is given, for example "X", or "P##X"
        ' when the price group id is "P".
        Dim key As String = GetTicketKeyA(priceCategoryId, productId)
        If Not GDataProxy._tickets.ContainsKey(key) Then
            Dim newTicket As New GTicket
            ' The price group search is skipped when priceCategoryId is empty. If the price group
            ' search fails, control falls through to the general search below. Company code, code
            ' and validity usage are all parsed from the product id.
            If String.IsNullOrEmpty(priceCategoryId) OrElse Not GGlobal.GDI.FindTicketWithoutKeyInPG(GBasic.GGBasic.GetCompanyCodeFromId(priceCategoryId), GBasic.GGBasic.GetCodeFromId(priceCategoryId), GBasic.GGBasic.GetCompanyCodeFromId(productId), GBasic.GGBasic.GetCodeFromId(productId), GBasic.GGBasic.GetValidityUnitFromId(productId), newTicket) Then
                ' A fresh instance is used because the failed price group search may have partly
                ' filled the previous one.
                newTicket = New GTicket
                ' Searches without the price group. When this also fails, Nothing is cached so
                ' repeated requests for the missing ticket do not reach the database again.
                If Not GGlobal.GDI.FindTicketWithoutKey(GBasic.GGBasic.GetCompanyCodeFromId(productId), GBasic.GGBasic.GetCodeFromId(productId), GBasic.GGBasic.GetValidityUnitFromId(productId), newTicket) Then
                    newTicket = Nothing
                End If
            End If
            ' The result is cached under the requested key even when it is Nothing.
            GDataProxy._tickets(key) = newTicket
            ' On success the same ticket is also stored under the category key that GetTicketKeyB
            ' builds from the ticket's product type, customer type and unit plus the usage parsed
            ' from productId. A later category-based request with the same priceCategoryId is then
            ' served from the cache. This runs only on success because building that key reads
            ' fields of the ticket.
            If Not newTicket Is Nothing Then GDataProxy._tickets(GetTicketKeyB(priceCategoryId, newTicket, GBasic.GGBasic.GetValidityUnitFromId(productId))) = newTicket
        End If

        ' The check reads the cache, so a missing ticket registers the error on every request, not
        ' only the first. The detail text is the price group code, a space, the product code and
        ' the usage.
        If GDataProxy._tickets(key) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.ProductNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetTicket", GBasic.GGBasic.GetCodeFromId(priceCategoryId).Value & " " & GBasic.GGBasic.GetCodeFromId(productId).Value & GBasic.GGBasic.GetValidityUnitFromId(productId).ToString, "", 0, "")
        End If

        Return GDataProxy._tickets(key)
    End Function
    ''' <summary>Liest ein Ticket aus der Datenbank.</summary>
    ''' <param name="priceCategoryId"></param>
    ''' <param name="productCategoryId"></param>
    ''' <param name="consumerCategoryId"></param>
    ''' <param name="validityCategoryId"></param>
    ''' <returns></returns>
    ''' <remarks>Erzeugt ein Fehler, falls das Ticket in der Datenbank nicht vorhanden ist.</remarks>
    Public Shared Function GetTicket(ByVal priceCategoryId As String, ByVal productCategoryId As String, ByVal consumerCategoryId As String, ByVal validityCategoryId As String) As GTicket
        ' Returns Nothing without an error when any of the three category ids is empty. An empty
        ' priceCategoryId is allowed and means the general ticket.
        If String.IsNullOrEmpty(productCategoryId) Or String.IsNullOrEmpty(consumerCategoryId) Or String.IsNullOrEmpty(validityCategoryId) Then Return Nothing
        ' For example, product "T", consumer "C" and validity "U" give "T##C##U" without a price
        ' group, and "P##T##C##U" with price group "P".
        Dim key As String = GetTicketKeyB(priceCategoryId, productCategoryId, consumerCategoryId, validityCategoryId)
        If Not GDataProxy._tickets.ContainsKey(key) Then
            Dim priceCategoryKey As GBasic.GCodeAndCompany = GetKeyFromId(priceCategoryId)
            Dim productTypeKey As GBasic.GCodeAndCompany = GetKeyFromId(productCategoryId)
            Dim consumerTypeKey As GBasic.GCodeAndCompany = GetKeyFromId(consumerCategoryId)
            Dim unitKey As GBasic.GCodeAndCompany = GetKeyFromId(validityCategoryId)
            ' The usage is carried inside the validity id. The key-based overloads put it there
            ' through GetIdFromKey(UnitKey, Usage).
            Dim usage As Short = GBasic.GGBasic.GetValidityUnitFromId(validityCategoryId)
            Dim newTicket As New GTicket
            ' Same order as the product-id overload: a price group ticket is searched first, then
            ' the general ticket.
            If String.IsNullOrEmpty(priceCategoryId) OrElse Not GGlobal.GDI.FindTicketWithoutKeyInPG(priceCategoryKey, productTypeKey, consumerTypeKey, unitKey, usage, newTicket) Then
                newTicket = New GTicket
                If Not GGlobal.GDI.FindTicketWithoutKey(productTypeKey, consumerTypeKey, unitKey, usage, newTicket) Then
                    newTicket = Nothing
                End If
            End If
            GDataProxy._tickets(key) = newTicket
            ' On success the ticket is also stored under the product-id key built from the
            ' ticket's own company code, code and this usage. GetTicket(priceCategoryId,
            ' productId) can then find it without a database call.
            If Not newTicket Is Nothing Then GDataProxy._tickets(GetTicketKeyA(priceCategoryId, newTicket, usage)) = newTicket
        End If
        If GDataProxy._tickets(key) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.ProductNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetTicket", GBasic.GGBasic.GetCodeFromId(priceCategoryId).Value & GBasic.GGBasic.GetCodeFromId(productCategoryId).Value & GBasic.GGBasic.GetCodeFromId(consumerCategoryId).Value & GBasic.GGBasic.GetCodeFromId(validityCategoryId).Value, "", 0, "")
        End If

        Return GDataProxy._tickets(key)
    End Function
    ''' <summary>
    ''' Delegates with an empty price group, so the key has no price prefix and only general tickets
    ''' are searched.
    ''' </summary>
    Public Shared Function GetTicket(ByVal productCategoryId As String, ByVal consumerCategoryId As String, ByVal validityCategoryId As String) As GTicket
        Return GetTicket("", productCategoryId, consumerCategoryId, validityCategoryId)
    End Function
    ''' <summary>
    ''' The usage is attached to the unit id only, which is where the string overload reads it back.
    ''' </summary>
    Public Shared Function GetTicket(ByVal ProductTypeKey As GBasic.GCodeAndCompany, ByVal ConsumerTypeKey As GBasic.GCodeAndCompany, ByVal UnitKey As GBasic.GCodeAndCompany, ByVal Usage As Short) As GTicket
        Return GetTicket("", GetIdFromKey(ProductTypeKey), GetIdFromKey(ConsumerTypeKey), GetIdFromKey(UnitKey, Usage))
    End Function
    ''' <summary>
    ''' Like the previous overload, but the price group id is formatted too, so a price group
    ''' specific ticket is preferred.
    ''' </summary>
    Public Shared Function GetTicket(ByVal PriceGroupKey As GBasic.GCodeAndCompany, ByVal ProductTypeKey As GBasic.GCodeAndCompany, ByVal ConsumerTypeKey As GBasic.GCodeAndCompany, ByVal UnitKey As GBasic.GCodeAndCompany, ByVal Usage As Short) As GTicket
        Return GetTicket(GetIdFromKey(PriceGroupKey), GetIdFromKey(ProductTypeKey), GetIdFromKey(ConsumerTypeKey), GetIdFromKey(UnitKey, Usage))
    End Function
    ''' <summary>
    ''' Delegates with an empty price group, so the cache key equals productId itself.
    ''' </summary>
    Public Shared Function GetTicket(ByVal productId As String) As GTicket
        Return GetTicket("", productId)
    End Function
    ''' <summary>
    ''' The three-part FormatId builds a product id that includes the usage. Different usages of the
    ''' same product are therefore separate cache entries.
    ''' </summary>
    Public Shared Function GetTicket(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Usage As Short) As GTicket
        Return GetTicket(GBasic.GGBasic.FormatId(CompanyCode, Code, Usage))
    End Function
    ''' <summary>
    ''' Converts the ticket key, including its usage, to a product id and resolves it without a
    ''' price group.
    ''' </summary>
    Public Shared Function GetTicket(ByVal TicketKey As GBasic.GTicketCodeUsage) As GTicket
        Return GetTicket(GetIdFromKey(TicketKey))
    End Function
    ''' <summary>
    ''' Resolves the ticket key within the given price group, falling back to the general ticket if
    ''' the price group has none.
    ''' </summary>
    Public Shared Function GetTicket(ByVal PriceGroupKey As GBasic.GCodeAndCompany, ByVal TicketKey As GBasic.GTicketCodeUsage) As GTicket
        Return GetTicket(GetIdFromKey(PriceGroupKey), GetIdFromKey(TicketKey))
    End Function

    ''' <summary>
    ''' Resolves a payment type from a company/code id, caching the result. Nothing is cached and an
    ''' error is registered when the lookup fails. An empty id returns Nothing silently.
    ''' </summary>
    Public Shared Function GetPaymentType(ByVal paymentTypeId As String) As GPaymentType
        If String.IsNullOrEmpty(paymentTypeId) Then Return Nothing
        ' Only a missing key triggers a database call. A cached Nothing counts as present, so
        ' failed ids are not retried.
        If Not GDataProxy._paymentTypes.ContainsKey(paymentTypeId) Then
            Dim newPaymentType As New GPaymentType
            ' The object is created before the lookup because GDI fills the passed instance and
            ' reports success through its return value.
            If Not GGlobal.GDI.FindPaymentType(GBasic.GGBasic.GetCompanyCodeFromId(paymentTypeId), GBasic.GGBasic.GetCodeFromId(paymentTypeId), newPaymentType) Then
                newPaymentType = Nothing
            End If
            GDataProxy._paymentTypes(paymentTypeId) = newPaymentType
        End If
        ' Runs on every request, so each request for an unknown id registers the error again.
        If GDataProxy._paymentTypes(paymentTypeId) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.PaymentTypeNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetPaymentType", GBasic.GGBasic.GetCodeFromId(paymentTypeId).Value, "", 0, "")
        End If
        Return GDataProxy._paymentTypes(paymentTypeId)
    End Function
    ''' <summary>
    ''' Formats the pair into the same id string the string overload caches under.
    ''' </summary>
    Public Shared Function GetPaymentType(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GPaymentType
        Return GetPaymentType(GBasic.GGBasic.FormatId(CompanyCode, Code))
    End Function
    ''' <summary>
    ''' The GCodeAndCompany fields are wrapped as GBString values and passed through the pair
    ''' overload, so all three overloads share one cache entry.
    ''' </summary>
    Public Shared Function GetPaymentType(ByVal PaymentTypeKey As GBasic.GCodeAndCompany) As GPaymentType
        Return GetPaymentType(New GBasic.GBString(PaymentTypeKey.CompanyCode), New GBasic.GBString(PaymentTypeKey.Code))
    End Function

    ''' <summary>
    ''' Unlike the other getters, an unknown currency does not yield Nothing. It falls back to the
    ''' main currency.
    ''' </summary>
    Public Shared Function GetCurrency(ByVal currencyId As String) As GCurrency
        If String.IsNullOrEmpty(currencyId) Then Return Nothing
        If Not GDataProxy._currencies.ContainsKey(currencyId) Then
            Dim newCurrency As New GCurrency
            If Not GGlobal.GDI.FindCurrency(GBasic.GGBasic.GetCompanyCodeFromId(currencyId), GBasic.GGBasic.GetCodeFromId(currencyId), newCurrency) Then
                ' The main currency is cached under the requested id, so that id keeps mapping to
                ' the main currency until Reset. The error below is raised only if MainCurrency
                ' itself is Nothing.
                newCurrency = GGlobal.GDI.MainCurrency
            End If
            GDataProxy._currencies(currencyId) = newCurrency
        End If
        If GDataProxy._currencies(currencyId) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.CurrencyNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetCurrency", GBasic.GGBasic.GetCodeFromId(currencyId).Value, "", 0, "")
        End If
        Return GDataProxy._currencies(currencyId)
    End Function
    Public Shared Function GetCurrency(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GCurrency
        Return GetCurrency(GBasic.GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetCurrency(ByVal CurrencyKey As GBasic.GCodeAndCompany) As GCurrency
        Return GetCurrency(New GBasic.GBString(CurrencyKey.CompanyCode), New GBasic.GBString(CurrencyKey.Code))
    End Function

    ''' <summary>
    ''' Same caching and error pattern as GetPaymentType, applied to contract customers.
    ''' </summary>
    Public Shared Function GetContractCustomer(ByVal b2bCustomerId As String) As GContractCustomer
        If String.IsNullOrEmpty(b2bCustomerId) Then Return Nothing
        If Not GDataProxy._contractCustomers.ContainsKey(b2bCustomerId) Then
            Dim newContractCustomer As New GContractCustomer
            If Not GGlobal.GDI.FindContractCustomer(GBasic.GGBasic.GetCompanyCodeFromId(b2bCustomerId), GBasic.GGBasic.GetCodeFromId(b2bCustomerId), newContractCustomer) Then
                newContractCustomer = Nothing
            End If
            GDataProxy._contractCustomers(b2bCustomerId) = newContractCustomer
        End If
        If GDataProxy._contractCustomers(b2bCustomerId) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.ContractCustomerNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetContractCustomer", GBasic.GGBasic.GetCodeFromId(b2bCustomerId).Value, "", 0, "")
        End If
        Return GDataProxy._contractCustomers(b2bCustomerId)
    End Function
    Public Shared Function GetContractCustomer(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GContractCustomer
        Return GetContractCustomer(GBasic.GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetContractCustomer(ByVal ContractCustomerKey As GBasic.GCodeAndCompany) As GContractCustomer
        Return GetContractCustomer(New GBasic.GBString(ContractCustomerKey.CompanyCode), New GBasic.GBString(ContractCustomerKey.Code))
    End Function

    ''' <summary>
    ''' Same caching and error pattern as GetPaymentType, applied to price groups. The ticket
    ''' getters do not use this cache; they pass price group ids directly to GDI.
    ''' </summary>
    Public Shared Function GetPriceGroup(ByVal priceCategoryId As String) As GPriceGroup
        If String.IsNullOrEmpty(priceCategoryId) Then Return Nothing
        If Not GDataProxy._priceGroups.ContainsKey(priceCategoryId) Then
            Dim newPriceGroup As New GPriceGroup
            If Not GGlobal.GDI.FindPriceGroup(GBasic.GGBasic.GetCompanyCodeFromId(priceCategoryId), GBasic.GGBasic.GetCodeFromId(priceCategoryId), newPriceGroup) Then
                newPriceGroup = Nothing
            End If
            GDataProxy._priceGroups(priceCategoryId) = newPriceGroup
        End If
        If GDataProxy._priceGroups(priceCategoryId) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.PriceGroupNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetPriceGroup", GBasic.GGBasic.GetCodeFromId(priceCategoryId).Value, "", 0, "")
        End If
        Return GDataProxy._priceGroups(priceCategoryId)
    End Function
    Public Shared Function GetPriceGroup(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GPriceGroup
        Return GetPriceGroup(GBasic.GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetPriceGroup(ByVal PriceGroupKey As GBasic.GCodeAndCompany) As GPriceGroup
        Return GetPriceGroup(New GBasic.GBString(PriceGroupKey.CompanyCode), New GBasic.GBString(PriceGroupKey.Code))
    End Function

    ''' <summary>
    ''' Only the company code part of the id is used for the lookup, but the full id string remains
    ''' the cache key.
    ''' </summary>
    Public Shared Function GetCompany(ByVal companyId As String) As GCompany
        If String.IsNullOrEmpty(companyId) Then Return Nothing
        If Not GDataProxy._companies.ContainsKey(companyId) Then
            Dim newCompany As New GCompany
            If Not GGlobal.GDI.FindCompany(GBasic.GGBasic.GetCompanyCodeFromId(companyId), newCompany) Then
                newCompany = Nothing
            End If
            GDataProxy._companies(companyId) = newCompany
        End If
        If GDataProxy._companies(companyId) Is Nothing Then
            ' The error detail uses GetCodeFromId rather than the company code used for the
            ' lookup.
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.CompanyNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetCompany", GBasic.GGBasic.GetCodeFromId(companyId).Value, "", 0, "")
        End If
        Return GDataProxy._companies(companyId)
    End Function
    ''' <summary>
    ''' Takes the GBString value directly as the id without formatting it. Its cache entry matches
    ''' only a string id with exactly that text.
    ''' </summary>
    Public Shared Function GetCompany(ByVal Code As GBasic.GBString) As GCompany
        Return GetCompany(Code.Value)
    End Function

    ''' <summary>
    ''' Same caching and error pattern as GetPaymentType, applied to product types.
    ''' </summary>
    Public Shared Function GetProductType(ByVal productCategoryId As String) As GProductType
        If String.IsNullOrEmpty(productCategoryId) Then Return Nothing
        If Not GDataProxy._productTypes.ContainsKey(productCategoryId) Then
            Dim newProductType As New GProductType
            If Not GGlobal.GDI.FindProductType(GBasic.GGBasic.GetCompanyCodeFromId(productCategoryId), GBasic.GGBasic.GetCodeFromId(productCategoryId), newProductType) Then
                newProductType = Nothing
            End If
            GDataProxy._productTypes(productCategoryId) = newProductType
        End If
        If GDataProxy._productTypes(productCategoryId) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.ProductTypeNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetProductType", GBasic.GGBasic.GetCodeFromId(productCategoryId).Value, "", 0, "")
        End If
        Return GDataProxy._productTypes(productCategoryId)
    End Function
    Public Shared Function GetProductType(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GProductType
        Return GetProductType(GBasic.GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetProductType(ByVal productTypeKey As GBasic.GCodeAndCompany) As GProductType
        Return GetProductType(New GBasic.GBString(productTypeKey.CompanyCode), New GBasic.GBString(productTypeKey.Code))
    End Function

    ''' <summary>
    ''' Same caching and error pattern as GetPaymentType, applied to customer types, looked up
    ''' through FindCustomerType.
    ''' </summary>
    Public Shared Function GetCustomerType(ByVal consumerCategoryId As String) As GCustomerType
        If String.IsNullOrEmpty(consumerCategoryId) Then Return Nothing
        If Not GDataProxy._customerTypes.ContainsKey(consumerCategoryId) Then
            Dim newCustomerType As New GCustomerType
            If Not GGlobal.GDI.FindCustomerType(GBasic.GGBasic.GetCompanyCodeFromId(consumerCategoryId), GBasic.GGBasic.GetCodeFromId(consumerCategoryId), newCustomerType) Then
                newCustomerType = Nothing
            End If
            GDataProxy._customerTypes(consumerCategoryId) = newCustomerType
        End If
        If GDataProxy._customerTypes(consumerCategoryId) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.CustomerTypeNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetCustomerType", GBasic.GGBasic.GetCodeFromId(consumerCategoryId).Value, "", 0, "")
        End If
        Return GDataProxy._customerTypes(consumerCategoryId)
    End Function
    Public Shared Function GetCustomerType(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GCustomerType
        Return GetCustomerType(GBasic.GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetCustomerType(ByVal customerTypeKey As GBasic.GCodeAndCompany) As GCustomerType
        Return GetCustomerType(New GBasic.GBString(customerTypeKey.CompanyCode), New GBasic.GBString(customerTypeKey.Code))
    End Function

    ''' <summary>
    ''' Same caching and error pattern as GetPaymentType, applied to units. Usage plays no part in
    ''' this cache key, unlike in the ticket keys.
    ''' </summary>
    Public Shared Function GetUnit(ByVal validityCategoryId As String) As GUnit
        If String.IsNullOrEmpty(validityCategoryId) Then Return Nothing
        If Not GDataProxy._units.ContainsKey(validityCategoryId) Then
            Dim newUnit As New GUnit
            If Not GGlobal.GDI.FindUnit(GBasic.GGBasic.GetCompanyCodeFromId(validityCategoryId), GBasic.GGBasic.GetCodeFromId(validityCategoryId), newUnit) Then
                newUnit = Nothing
            End If
            GDataProxy._units(validityCategoryId) = newUnit
        End If
        If GDataProxy._units(validityCategoryId) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.UnitNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetUnit", GBasic.GGBasic.GetCodeFromId(validityCategoryId).Value, "", 0, "")
        End If
        Return GDataProxy._units(validityCategoryId)
    End Function
    Public Shared Function GetUnit(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GUnit
        Return GetUnit(GBasic.GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetUnit(ByVal unitKey As GBasic.GCodeAndCompany) As GUnit
        Return GetUnit(New GBasic.GBString(unitKey.CompanyCode), New GBasic.GBString(unitKey.Code))
    End Function

    ''' <summary>
    ''' Same caching and error pattern as GetPaymentType, applied to cashiers identified by userId.
    ''' </summary>
    Public Shared Function GetCashier(ByVal userId As String) As GCashier
        If String.IsNullOrEmpty(userId) Then Return Nothing
        If Not GDataProxy._cashiers.ContainsKey(userId) Then
            Dim newCashier As New GCashier
            If Not GGlobal.GDI.FindCashier(GBasic.GGBasic.GetCompanyCodeFromId(userId), GBasic.GGBasic.GetCodeFromId(userId), newCashier) Then
                newCashier = Nothing
            End If
            GDataProxy._cashiers(userId) = newCashier
        End If
        If GDataProxy._cashiers(userId) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.CashierNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetCashier", GBasic.GGBasic.GetCodeFromId(userId).Value, "", 0, "")
        End If
        Return GDataProxy._cashiers(userId)
    End Function
    Public Shared Function GetCashier(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GCashier
        Return GetCashier(GBasic.GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetCashier(ByVal cashierKey As GBasic.GCodeAndCompany) As GCashier
        Return GetCashier(New GBasic.GBString(cashierKey.CompanyCode), New GBasic.GBString(cashierKey.Code))
    End Function

    ''' <summary>
    ''' Same caching and error pattern as GetPaymentType, applied to GMoreInfo records.
    ''' </summary>
    Public Shared Function GetMoreInfo(ByVal attributeId As String) As GMoreInfo
        If String.IsNullOrEmpty(attributeId) Then Return Nothing
        If Not GDataProxy._moreInfos.ContainsKey(attributeId) Then
            Dim newMoreInfo As New GMoreInfo
            If Not GGlobal.GDI.FindMoreInfo(GBasic.GGBasic.GetCompanyCodeFromId(attributeId), GBasic.GGBasic.GetCodeFromId(attributeId), newMoreInfo) Then
                newMoreInfo = Nothing
            End If
            GDataProxy._moreInfos(attributeId) = newMoreInfo
        End If
        If GDataProxy._moreInfos(attributeId) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.MoreInfoNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetMoreInfo", GBasic.GGBasic.GetCodeFromId(attributeId).Value, "", 0, "")
        End If
        Return GDataProxy._moreInfos(attributeId)
    End Function
    Public Shared Function GetMoreInfo(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GMoreInfo
        Return GetMoreInfo(GBasic.GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetMoreInfo(ByVal MoreInfoKey As GBasic.GCodeAndCompany) As GMoreInfo
        Return GetMoreInfo(New GBasic.GBString(MoreInfoKey.CompanyCode), New GBasic.GBString(MoreInfoKey.Code))
    End Function

    ''' <summary>
    ''' Same caching and error pattern as GetPaymentType, applied to GSupport records.
    ''' </summary>
    Public Shared Function GetSupport(ByVal mediumId As String) As GSupport
        If String.IsNullOrEmpty(mediumId) Then Return Nothing
        If Not GDataProxy._supports.ContainsKey(mediumId) Then
            Dim newSupport As New GSupport
            If Not GGlobal.GDI.FindSupport(GBasic.GGBasic.GetCompanyCodeFromId(mediumId), GBasic.GGBasic.GetCodeFromId(mediumId), newSupport) Then
                newSupport = Nothing
            End If
            GDataProxy._supports(mediumId) = newSupport
        End If
        If GDataProxy._supports(mediumId) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.SupportNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetSupport", GBasic.GGBasic.GetCodeFromId(mediumId).Value, "", 0, "")
        End If
        Return GDataProxy._supports(mediumId)
    End Function
    Public Shared Function GetSupport(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GSupport
        Return GetSupport(GBasic.GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetSupport(ByVal supportKey As GBasic.GCodeAndCompany) As GSupport
        Return GetSupport(New GBasic.GBString(supportKey.CompanyCode), New GBasic.GBString(supportKey.Code))
    End Function

    ''' <summary>
    ''' Same caching and error pattern as GetPaymentType, applied to cash desk models.
    ''' </summary>
    Public Shared Function GetCashDeskModel(ByVal saleProfileId As String) As GCashDeskModel
        If String.IsNullOrEmpty(saleProfileId) Then Return Nothing
        If Not GDataProxy._cashDeskModels.ContainsKey(saleProfileId) Then
            Dim newCashDeskModel As New GCashDeskModel
            If Not GGlobal.GDI.FindCashDeskModel(GBasic.GGBasic.GetCompanyCodeFromId(saleProfileId), GBasic.GGBasic.GetCodeFromId(saleProfileId), newCashDeskModel) Then
                newCashDeskModel = Nothing
            End If
            GDataProxy._cashDeskModels(saleProfileId) = newCashDeskModel
        End If
        If GDataProxy._cashDeskModels(saleProfileId) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.CashDeskModelNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetCashDeskModel", GBasic.GGBasic.GetCodeFromId(saleProfileId).Value, "", 0, "")
        End If
        Return GDataProxy._cashDeskModels(saleProfileId)
    End Function
    Public Shared Function GetCashDeskModel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GCashDeskModel
        Return GetCashDeskModel(GBasic.GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetCashDeskModel(ByVal CashDeskModelKey As GBasic.GCodeAndCompany) As GCashDeskModel
        Return GetCashDeskModel(New GBasic.GBString(CashDeskModelKey.CompanyCode), New GBasic.GBString(CashDeskModelKey.Code))
    End Function

    ''' <summary>
    ''' Same caching and error pattern as GetPaymentType, applied to cash desks. This cache is
    ''' separate from the central desk and from the accounting master cache.
    ''' </summary>
    Public Shared Function GetCashDesk(ByVal cashDeskId As String) As GCashDesk
        If String.IsNullOrEmpty(cashDeskId) Then Return Nothing
        If Not GDataProxy._cashDesks.ContainsKey(cashDeskId) Then
            Dim newCashDesk As New GCashDesk
            If Not GGlobal.GDI.FindCashDesk(GBasic.GGBasic.GetCompanyCodeFromId(cashDeskId), GBasic.GGBasic.GetCodeFromId(cashDeskId), newCashDesk) Then
                newCashDesk = Nothing
            End If
            GDataProxy._cashDesks(cashDeskId) = newCashDesk
        End If
        If GDataProxy._cashDesks(cashDeskId) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.CashDeskNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetCashDesk", GBasic.GGBasic.GetCodeFromId(cashDeskId).Value, "", 0, "")
        End If
        Return GDataProxy._cashDesks(cashDeskId)
    End Function
    Public Shared Function GetCashDesk(ByVal companyCode As GBasic.GBString, ByVal code As GBasic.GBString) As GCashDesk
        Return GetCashDesk(GBasic.GGBasic.FormatId(companyCode, code))
    End Function
    Public Shared Function GetCashDesk(ByVal cashDeskKey As GBasic.GCodeAndCompany) As GCashDesk
        Return GetCashDesk(New GBasic.GBString(cashDeskKey.CompanyCode), New GBasic.GBString(cashDeskKey.Code))
    End Function

    ''' <summary>
    ''' Returns the central cash desk for a company. No error is registered when it cannot be found.
    ''' </summary>
    Public Shared Function GetCentral(ByVal companyCode As String) As GCashDesk
        ' Only one central desk is kept. For example, alternating calls for companies A and B
        ' query GDI on every call because each call replaces the other's entry.
        If _central Is Nothing OrElse _central.CompanyCode.Value <> companyCode Then
            Dim central As New GCashDesk
            ' _central is overwritten only on success. On failure the previous value is returned
            ' unchanged: Nothing on first use, or another company's desk if one was cached
            ' earlier.
            If GGlobal.GDI.FindCentral(New GBasic.GBString(companyCode), central) Then
                GDataProxy._central = central
            End If
        End If
        Return _central
    End Function
    ''' <summary>Gibt die Kasse zurück, an welche die Abrechnungsdaten gesendet werden müssen.</summary>
    ''' <param name="cashDesk">Kasse für welche die Abrechnungsdaten berechnet werden sollen.</param>
    ''' <returns>Kasse für welche die Abrechnungsdaten berechnet werden sollen.</returns>
    ''' <remarks>Wird die Abrechnungskasse nicht gefunden, wird die Hauptkasse zurückgegeben.</remarks>
    Public Shared Function GetMasterAccountingDataCashDesk(ByVal cashDesk As GCashDesk) As GCashDesk
        ' Starts the hierarchy walk at depth 0.
        Return GetMasterAccountingDataCashDesk_(cashDesk, 0)
    End Function
    ''' <summary>Gibt die Kasse zurück, an welche die Abrechnungsdaten gesendet werden müssen.</summary>
    ''' <param name="cashDesk">Kasse für welche die Abrechnungsdaten berechnet werden sollen.</param>
    ''' <returns>Kasse für welche die Abrechnungsdaten berechnet werden sollen.</returns>
    ''' <remarks>Wird die Abrechnungskasse nicht gefunden, wird die Hauptkasse zurückgegeben.</remarks>
    Public Shared Function GetMasterAccountingDataCashDesk_(ByVal cashDesk As GCashDesk, ByVal level As Integer) As GCashDesk
        ' Walks up the accounting-data master chain of a cash desk until it reaches a central
        ' desk, caching the result for each desk visited. A Nothing argument returns Nothing.
        If cashDesk Is Nothing Then Return Nothing
        ' A central desk is its own accounting master. This check comes before the depth limit, so
        ' a central desk is accepted even at the level that is cut off.
        If cashDesk.IsCentral Then Return cashDesk
        ' Levels 0 to 5 may be non-central desks. A non-central desk reached at level 6 yields
        ' Nothing, and that Nothing is then cached for the desk at level 5.
        If level > 5 Then Return Nothing ' Tritt wahrscheinlich ein Defekt an der Hirarchie ein. Aus der Endlos-Schlaufe ausbrechen.

        ' The key uses "|" as a separator, so company "A" with desk "1" gives "A|1".
        Dim key As String = cashDesk.CompanyCode.Value & "|" & cashDesk.Code.Value
        If Not GDataProxy._masterAccountCashDesks.ContainsKey(key) Then
            Dim masterCashDesk As New GCashDesk
            ' FindMaster fills masterCashDesk with the next desk up for accounting data. The
            ' recursion then resolves that desk, caching its own entry along the way.
            If cashDesk.FindMaster(masterCashDesk, GDeclaration.ETransmissionDirection.ETDAccountingData) Then
                ' The cached value is the final central desk, not the immediate master. The cache
                ' ignores the level, so a desk keeps the result computed the first time it was
                ' reached, at whatever depth that was.
                masterCashDesk = GetMasterAccountingDataCashDesk_(masterCashDesk, level + 1)
            Else
                masterCashDesk = Nothing
            End If
            ' Nothing is cached when there is no master. Unlike the other getters, no error is
            ' registered here.
            GDataProxy._masterAccountCashDesks(key) = masterCashDesk
        End If
        Return GDataProxy._masterAccountCashDesks(key)
    End Function


    ''' <summary>
    ''' Calendars are cached per company, code and calendar type. There is no empty-input guard, so
    ''' any values go to GDI.
    ''' </summary>
    Public Shared Function GetCalendar(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Type As ECalendarType) As GCalendar
        ' Type.ToString gives the enum member name. For example, company "A", code "K" and a type
        ' member Holiday would give "A-K-Holiday".
        Dim key As String = CompanyCode.Value & "-" & Code.Value & "-" & Type.ToString
        If Not GDataProxy._calendars.ContainsKey(key) Then
            Dim newCalendar As New GCalendar
            If Not GGlobal.GDI.FindCalendar(CompanyCode, Code, Type, newCalendar) Then
                newCalendar = Nothing
            End If
            GDataProxy._calendars(key) = newCalendar
        End If
        If GDataProxy._calendars(key) Is Nothing Then
            ' The error detail shows only the code, not the company or the type.
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.CalendarNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetCalendar", Code.Value, "", 0, "")
        End If
        Return GDataProxy._calendars(key)
    End Function
    ''' <summary>
    ''' Cached under "company-code" with the same negative caching and repeated error as the
    ''' id-based getters.
    ''' </summary>
    Public Shared Function GetPrintingFormat(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GPrintingFormat
        Dim key As String = CompanyCode.Value & "-" & Code.Value
        If Not GDataProxy._printingFormats.ContainsKey(key) Then
            Dim newPrintingformat As New GPrintingFormat
            If Not GGlobal.GDI.FindPrintingFormat(CompanyCode, Code, newPrintingformat) Then
                newPrintingformat = Nothing
            End If
            GDataProxy._printingFormats(key) = newPrintingformat
        End If
        If GDataProxy._printingFormats(key) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.PrintingFormatNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetPrintingFormat", Code.Value, "", 0, "")
        End If
        Return GDataProxy._printingFormats(key)
    End Function
    ''' <summary>
    ''' Wraps the key fields as GBString values so both overloads share the same cache key.
    ''' </summary>
    Public Shared Function GetPrintingFormat(ByVal printingFormatKey As GBasic.GCodeAndCompany) As GPrintingFormat
        Return GetPrintingFormat(New GBasic.GBString(printingFormatKey.CompanyCode), New GBasic.GBString(printingFormatKey.Code))
    End Function
    ''' <summary>
    ''' Usage is part of the key, so the same validity code with usage 1 and usage 2 gives two
    ''' separate entries and lookups.
    ''' </summary>
    Public Shared Function GetValidity(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Usage As Integer) As GValidity
        Dim key As String = CompanyCode.Value & "-" & Code.Value & "-" & Usage
        If Not GDataProxy._validities.ContainsKey(key) Then
            Dim newValidity As New GValidity
            If Not GGlobal.GDI.FindValidity(CompanyCode, Code, Usage, newValidity) Then
                newValidity = Nothing
            End If
            GDataProxy._validities(key) = newValidity
        End If
        If GDataProxy._validities(key) Is Nothing Then
            ' The detail text joins the code and the usage with no separator, for example "V2".
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.ValidityNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetValidity", Code.Value & Usage.ToString, "", 0, "")
        End If
        Return GDataProxy._validities(key)
    End Function

    ''' <summary>
    ''' Resolves a product group from either a plain id or a parent-child id. If the direct search
    ''' fails, it falls back to scanning all product groups of the company.
    ''' </summary>
    Public Shared Function GetGroup(ByVal groupId As String) As GGroup
        If String.IsNullOrEmpty(groupId) Then Return Nothing
        If Not GDataProxy._groups.ContainsKey(groupId) Then
            ' Nothing is stored first so the key always exists. Without it, the read below would
            ' throw when neither search succeeds, because only the success branches write the
            ' entry.
            GDataProxy._groups(groupId) = Nothing

            Dim companyCode As New GBasic.GBString
            Dim groupCode As New GBasic.GBString
            Dim groupParentCode As New GBasic.GBString
            ' A parent-child id yields the company from its parent part, the group code from its
            ' child part and a parent code. A plain id leaves the parent code as an empty
            ' GBString.
            If GBasic.GGBasic.IsParentChildId(groupId) Then
                companyCode = GBasic.GGBasic.GetParentCompanyCodeFromId(groupId)
                groupCode = GBasic.GGBasic.GetChildCodeFromId(groupId)
                groupParentCode = GBasic.GGBasic.GetParentCodeFromId(groupId)
            Else
                companyCode = GBasic.GGBasic.GetCompanyCodeFromId(groupId)
                groupCode = GBasic.GGBasic.GetCodeFromId(groupId)
            End If

            Dim newGroup As New GGroup
            ' A direct hit replaces the placeholder Nothing with the found group.
            If GGlobal.GDI.FindGroup(companyCode, groupParentCode, groupCode, newGroup) Then
                GDataProxy._groups(groupId) = newGroup
            Else
                ' The fallback loads every product group of the company. This runs only on a cache
                ' miss; later requests for the id reuse whatever this pass stored.
                Dim groups As New List(Of GGroup)
                If GGlobal.GDI.FindAllProductGroups(companyCode, groups) Then
                    For Each group As GGroup In groups
                        ' The match ignores the parent code and takes the first group with the
                        ' same company and code values.
                        If group.CompanyCode.Value = companyCode.Value AndAlso group.Code.Value = groupCode.Value Then
                            GDataProxy._groups(groupId) = group
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
        ' The error detail takes the code from GetCodeFromId even when the id is in parent-child
        ' form.
        If GDataProxy._groups(groupId) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.GroupNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetGroup", GBasic.GGBasic.GetCodeFromId(groupId).Value, "", 0, "")
        End If
        Return GDataProxy._groups(groupId)
    End Function
    Public Shared Function GetGroup(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal GroupType As EGroupTypeCode) As GGroup
        ' The four-part FormatId builds a parent-child id whose parent is the group type code
        ' under the same company. GetGroup parses it back and passes that type code to FindGroup
        ' as the parent code.
        Return GetGroup(GBasic.GGBasic.FormatId(CompanyCode, GGlobal.GDI.GetGroupTypeCode(GroupType), CompanyCode, Code))
    End Function

    ''' <summary>
    ''' Same caching and error pattern as GetPaymentType, applied to info list headers. The item
    ''' lists are cached separately.
    ''' </summary>
    Public Shared Function GetInfoList(ByVal infoListId As String) As GInfoList
        If String.IsNullOrEmpty(infoListId) Then Return Nothing
        If Not GDataProxy._infoLists.ContainsKey(infoListId) Then
            Dim newInfoList As New GInfoList
            If Not GGlobal.GDI.FindInfoList(GBasic.GGBasic.GetCompanyCodeFromId(infoListId), GBasic.GGBasic.GetCodeFromId(infoListId), newInfoList) Then
                newInfoList = Nothing
            End If
            GDataProxy._infoLists(infoListId) = newInfoList
        End If
        If GDataProxy._infoLists(infoListId) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.InfoListNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetInfoList", GBasic.GGBasic.GetCodeFromId(infoListId).Value, "", 0, "")
        End If
        Return GDataProxy._infoLists(infoListId)
    End Function
    Public Shared Function GetInfoList(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GInfoList
        Return GetInfoList(GBasic.GGBasic.FormatId(CompanyCode, Code))
    End Function
    ''' <summary>
    ''' Loads all items of an info list at once and caches the list itself. When the lookup fails,
    ''' Nothing is cached and the error is registered on each request.
    ''' </summary>
    Public Shared Function GetInfoListItems(ByVal infoListId As String) As List(Of GInfoListItem)
        If String.IsNullOrEmpty(infoListId) Then Return Nothing
        If Not GDataProxy._infoListItems.ContainsKey(infoListId) Then
            Dim newList As New List(Of GInfoListItem)
            If Not GGlobal.GDI.FindInfoListItems(GBasic.GGBasic.GetCompanyCodeFromId(infoListId), GBasic.GGBasic.GetCodeFromId(infoListId), newList) Then
                newList = Nothing
            End If
            ' Storing the list instance means every caller receives that same instance until
            ' Reset.
            GDataProxy._infoListItems(infoListId) = newList
        End If
        If GDataProxy._infoListItems(infoListId) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.InfoListItemsNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetInfoListItems", GBasic.GGBasic.GetCodeFromId(infoListId).Value, "", 0, "")
        End If
        Return GDataProxy._infoListItems(infoListId)
    End Function
    Public Shared Function GetInfoListItems(ByVal InfoListCompanyCode As GBasic.GBString, ByVal InfoListCode As GBasic.GBString) As List(Of GInfoListItem)
        Return GetInfoListItems(GBasic.GGBasic.FormatId(InfoListCompanyCode, InfoListCode))
    End Function
    Public Shared Function GetInfoListItems(ByVal InfoListKey As GBasic.GCodeAndCompany) As List(Of GInfoListItem)
        Return GetInfoListItems(New GBasic.GBString(InfoListKey.CompanyCode), New GBasic.GBString(InfoListKey.Code))
    End Function
    ''' <summary>
    ''' Looks up a single info list item by a parent-child id. The parent identifies the list and
    ''' the child holds the item code.
    ''' </summary>
    Public Shared Function GetInfoListItem(ByVal infoListItemId As String) As GInfoListItem
        ' An empty id, or one that is not in parent-child form, returns Nothing without
        ' registering an error.
        If String.IsNullOrEmpty(infoListItemId) OrElse Not GBasic.GGBasic.IsParentChildId(infoListItemId) Then Return Nothing
        If Not GDataProxy._infoItems.ContainsKey(infoListItemId) Then
            Dim newInfoListItem As New GInfoListItem
            ' The lookup uses the parent company code, the list code and the child code. The child
            ' company code inside the id is not passed to GDI.
            If Not GGlobal.GDI.FindInfoListItem(GBasic.GGBasic.GetParentCompanyCodeFromId(infoListItemId), GBasic.GGBasic.GetParentCodeFromId(infoListItemId), GBasic.GGBasic.GetChildCodeFromId(infoListItemId), newInfoListItem) Then
                newInfoListItem = Nothing
            End If
            GDataProxy._infoItems(infoListItemId) = newInfoListItem
        End If
        If GDataProxy._infoItems(infoListItemId) Is Nothing Then
            ' The error detail is the item's child code.
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.InfoListItemNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetInfoListItem", GBasic.GGBasic.GetChildCodeFromId(infoListItemId).Value, "", 0, "")
        End If
        Return GDataProxy._infoItems(infoListItemId)
    End Function
    ''' <summary>
    ''' Formats the list key and the item key into one parent-child id, so this overload and the
    ''' string overload share one cache entry.
    ''' </summary>
    Public Shared Function GetInfoListItem(ByVal infoListCompanyCode As GBasic.GBString, ByVal infoListCode As GBasic.GBString, ByVal infoListItemCompanyCode As GBasic.GBString, ByVal infoListItemCode As GBasic.GBString) As GInfoListItem
        Return GetInfoListItem(GBasic.GGBasic.FormatId(infoListCompanyCode, infoListCode, infoListItemCompanyCode, infoListItemCode))
    End Function
    ''' <summary>
    ''' Same caching and error pattern as the other id getters, but the action pad loads itself
    ''' through its own Find instead of GGlobal.GDI.
    ''' </summary>
    Public Shared Function GetActionPad(ByVal actionPadId As String) As GActionPad
        If String.IsNullOrEmpty(actionPadId) Then Return Nothing
        If Not GDataProxy._actionPads.ContainsKey(actionPadId) Then
            Dim newActionPad As New GActionPad
            ' Find receives plain strings taken from the parsed GBString values.
            If Not newActionPad.Find(GBasic.GGBasic.GetCompanyCodeFromId(actionPadId).Value, GBasic.GGBasic.GetCodeFromId(actionPadId).Value) Then
                newActionPad = Nothing
            End If
            GDataProxy._actionPads(actionPadId) = newActionPad
        End If
        If GDataProxy._actionPads(actionPadId) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.ActionPadNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetActionPad", GBasic.GGBasic.GetCodeFromId(actionPadId).Value, "", 0, "")
        End If
        Return GDataProxy._actionPads(actionPadId)
    End Function
    Public Shared Function GetActionPad(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GActionPad
        Return GetActionPad(GBasic.GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetActionPad(ByVal productTypeKey As GBasic.GCodeAndCompany) As GActionPad
        Return GetActionPad(New GBasic.GBString(productTypeKey.CompanyCode), New GBasic.GBString(productTypeKey.Code))
    End Function
    ''' <summary>
    ''' Data presentations are cached per company code and data type. An empty company code is not
    ''' rejected and is looked up like any other.
    ''' </summary>
    Public Shared Function GetDataPresentation(ByVal companyCode As String, ByVal dataType As EDataType) As GDataPresentation
        ' The key joins the company code and the data type with "-". The error text below uses the
        ' enum's ToString instead.
        Dim key As String = companyCode & "-" & dataType
        If Not GDataProxy._dataPresentation.ContainsKey(key) Then
            Dim newDataPresentation As New GDataPresentation
            If Not newDataPresentation.Find(companyCode, dataType) Then
                newDataPresentation = Nothing
            End If
            GDataProxy._dataPresentation(key) = newDataPresentation
        End If
        If GDataProxy._dataPresentation(key) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.DataPresentationNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetDataPresentation", dataType.ToString, "", 0, "")
        End If
        Return GDataProxy._dataPresentation(key)
    End Function
    ''' <summary>
    ''' Discards only the presentation cache so presentations reload on next use. All other caches
    ''' keep their entries.
    ''' </summary>
    Public Shared Sub ResetDataPresentation()
        _dataPresentation = New Dictionary(Of String, GDataPresentation)
    End Sub

    ''' <summary>
    ''' Same caching and error pattern as GetPaymentType, applied to taxes.
    ''' </summary>
    Public Shared Function GetTax(ByVal id As String) As GTax
        If String.IsNullOrEmpty(id) Then Return Nothing
        If Not GDataProxy._taxes.ContainsKey(id) Then
            Dim newCurrency As New GTax
            If Not GGlobal.GDI.FindTax(GBasic.GGBasic.GetCompanyCodeFromId(id), GBasic.GGBasic.GetCodeFromId(id), newCurrency) Then
                newCurrency = Nothing
            End If
            GDataProxy._taxes(id) = newCurrency
        End If
        If GDataProxy._taxes(id) Is Nothing Then
            UpgradeSupport.GBasicGBGlobal_definst.gB.Error.InitWithString(GGlobal.MMessage.FindMessage(EGDDomain.EGDDGDataProxy, CInt(Error_Renamed.TaxNotFound)), GBasic.GDeclaration.EErrorLevel.ELError, "GDataProxy", "GetTax", GBasic.GGBasic.GetCodeFromId(id).Value, "", 0, "")
        End If
        Return GDataProxy._taxes(id)
    End Function
    Public Shared Function GetTax(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GTax
        Return GetTax(GBasic.GGBasic.FormatId(CompanyCode, Code))
    End Function
    ''' <summary>
    ''' Wraps the key fields as GBString values and delegates, so all three overloads share one
    ''' cache entry per tax.
    ''' </summary>
    Public Shared Function GetTax(ByVal key As GBasic.GCodeAndCompany) As GTax
        Return GetTax(New GBasic.GBString(key.CompanyCode), New GBasic.GBString(key.Code))
    End Function

#Region "Accessing"
    ''' <summary>
    ''' Replaces every cache with a new empty dictionary and forgets the central desk, so each later
    ''' request goes to the database again. Objects already handed to callers are not affected.
    ''' </summary>
    Public Shared Sub Reset()
        _currencies = New Dictionary(Of String, GCurrency)
        _paymentTypes = New Dictionary(Of String, GPaymentType)
        _contractCustomers = New Dictionary(Of String, GContractCustomer)
        _priceGroups = New Dictionary(Of String, GPriceGroup)
        _companies = New Dictionary(Of String, GCompany)
        _productTypes = New Dictionary(Of String, GProductType)
        _customerTypes = New Dictionary(Of String, GCustomerType)
        _units = New Dictionary(Of String, GUnit)
        _moreInfos = New Dictionary(Of String, GMoreInfo)
        _supports = New Dictionary(Of String, GSupport)
        _cashDeskModels = New Dictionary(Of String, GCashDeskModel)
        _tickets = New Dictionary(Of String, GTicket)
        _calendars = New Dictionary(Of String, GCalendar)
        _printingFormats = New Dictionary(Of String, GPrintingFormat)
        _cashiers = New Dictionary(Of String, GCashier)
        _validities = New Dictionary(Of String, GValidity)
        _groups = New Dictionary(Of String, GGroup)
        _infoLists = New Dictionary(Of String, GInfoList)
        _infoListItems = New Dictionary(Of String, List(Of GInfoListItem))
        _infoItems = New Dictionary(Of String, GInfoListItem)
        _dataPresentation = New Dictionary(Of String, GDataPresentation)
        _taxes = New Dictionary(Of String, GTax)
        _actionPads = New Dictionary(Of String, GActionPad)

        ' The cash desk cache and the accounting master cache are replaced together, so the master
        ' results cannot outlive the desks they were derived from.
        _cashDesks = New Dictionary(Of String, GCashDesk)
        _masterAccountCashDesks = New Dictionary(Of String, GCashDesk)

        ' Clearing this forces GetCentral to query again even for the same company code.
        _central = Nothing
    End Sub
#End Region

#Region "Private & Protected"
    ''' <summary>
    ''' Builds the two-part company/code id used as the cache key by most getters.
    ''' </summary>
    Private Shared Function GetIdFromKey(ByVal key As GBasic.GCodeAndCompany) As String
        Return GBasic.GGBasic.FormatId(New GBasic.GBString(key.CompanyCode), New GBasic.GBString(key.Code))
    End Function
    ''' <summary>
    ''' Builds a ticket product id that includes the usage from the key.
    ''' </summary>
    Private Shared Function GetIdFromKey(ByVal key As GBasic.GTicketCodeUsage) As String
        Return GBasic.GGBasic.FormatId(New GBasic.GBString(key.CompanyCode), New GBasic.GBString(key.Code), key.Usage)
    End Function
    ''' <summary>
    ''' Builds a unit id carrying the given usage. The ticket lookups read it back with
    ''' GetValidityUnitFromId.
    ''' </summary>
    Private Shared Function GetIdFromKey(ByVal key As GBasic.GCodeAndCompany, ByVal Usage As Short) As String
        Return GBasic.GGBasic.FormatId(New GBasic.GBString(key.CompanyCode), New GBasic.GBString(key.Code), Usage)
    End Function
    ''' <summary>
    ''' Parses an id back into a GCodeAndCompany. The constructor takes the code first and the
    ''' company code second.
    ''' </summary>
    Private Shared Function GetKeyFromId(ByVal Id As String) As GBasic.GCodeAndCompany
        Return New GBasic.GCodeAndCompany(GBasic.GGBasic.GetCodeFromId(Id).Value, GBasic.GGBasic.GetCompanyCodeFromId(Id).Value)
    End Function
    ''' <summary>
    ''' Rebuilds the category key from a loaded ticket so it can be cached under the key the
    ''' category-based GetTicket would compute. Only the unit id carries the usage, matching what
    ''' the key-based overloads produce.
    ''' </summary>
    Private Shared Function GetTicketKeyB(ByVal priceCategoryId As String, ByVal Ticket As GTicket, ByVal Usage As Short) As String
        Return GetTicketKeyB(priceCategoryId, GBasic.GGBasic.FormatId(Ticket.ProductType_CompanyCode, Ticket.ProductType_Code), GBasic.GGBasic.FormatId(Ticket.CustomerType_CompanyCode, Ticket.CustomerType_Code), GBasic.GGBasic.FormatId(Ticket.Unit_CompanyCode, Ticket.Unit_Code, Usage))
    End Function
    ''' <summary>
    ''' Joins the three category ids with "##". The price group id is prefixed only when it is not
    ''' empty.
    ''' </summary>
    Private Shared Function GetTicketKeyB(ByVal priceCategoryId As String, ByVal productCategoryId As String, ByVal consumerCategoryId As String, ByVal validityCategoryId As String) As String
        Dim key As String = productCategoryId & "##" & consumerCategoryId & "##" & validityCategoryId
        ' For example, price group "P" turns "T##C##U" into "P##T##C##U".
        If Not String.IsNullOrEmpty(priceCategoryId) Then key = priceCategoryId & "##" & key
        Return key
    End Function
    ''' <summary>
    ''' IIf returns Object, so ToString is needed under Option Strict. Both branches are evaluated,
    ''' which is harmless for string concatenation. For example, ("", "X") gives "X" and ("P", "X")
    ''' gives "P##X".
    ''' </summary>
    Private Shared Function GetTicketKeyA(ByVal priceCategoryId As String, ByVal productId As String) As String
        Return IIf(String.IsNullOrEmpty(priceCategoryId), productId, priceCategoryId & "##" & productId).ToString
    End Function
    ''' <summary>
    ''' Rebuilds the product-id key from a loaded ticket's own company code and code plus the usage.
    ''' It matches the key that GetTicket(priceCategoryId, productId) computes for the same ticket.
    ''' </summary>
    Private Shared Function GetTicketKeyA(ByVal priceCategoryId As String, ByVal Ticket As GTicket, ByVal Usage As Short) As String
        Return GetTicketKeyA(priceCategoryId, GBasic.GGBasic.FormatId(Ticket.CompanyCode, Ticket.Code, Usage))
    End Function
#End Region

End Class
