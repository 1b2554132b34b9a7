Option Explicit On
Option Strict On

''' <summary>
''' The products of the cash desk are GData's tickets (id: company, code and unit), the price
''' categories its price groups that sell, the product, consumer and validity categories its product
''' types, customer types and units (ids: company and code); GData holds no catalogs, so the sales
''' screen goes without one. A line's unit price is the ticket's price in its price group on the
''' line's first validity day, in the main currency.
''' </summary>
Public Class GProductOperationService
    Inherits ProductOperationService

    Private Shared _myInstance As GProductOperationService
    Public Shared ReadOnly Property MyInstance() As GProductOperationService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GProductOperationService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function GetProduct(login As LoginView, productId As String) As ProductView
        Dim ticket As New GData.GTicket()
        If Not GGlobal.MyGData.FindTicket(GBasic.GGBasic.GetCompanyCodeFromId(productId), GBasic.GGBasic.GetCodeFromId(productId), GBasic.GGBasic.GetValidityUnitFromId(productId), ticket) Then
            Return Nothing
        End If
        Return GetProductView(ticket)
    End Function

    ''' <summary>
    ''' A ticket's categories: its product type, its unit (validity) and its customer type (consumer).
    ''' </summary>
    Private Shared Function GetProductView(ticket As GData.GTicket) As ProductView
        Return New ProductView(GBasic.GGBasic.FormatId(ticket.CompanyCode, ticket.Code, ticket.MinUnit), ticket.Label.Value,
            GBasic.GGBasic.FormatId(ticket.ProductType_CompanyCode, ticket.ProductType_Code), GBasic.GGBasic.FormatId(ticket.Unit_CompanyCode, ticket.Unit_Code),
            GBasic.GGBasic.FormatId(ticket.CustomerType_CompanyCode, ticket.CustomerType_Code), ProductTypeEnum.Ticket)
    End Function

    ''' <summary>
    ''' The products the sales screen's catalogue list offers: the tickets of the login's company.
    ''' </summary>
    Public Overrides Function GetProducts(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As ProductView()
        Dim tickets As New List(Of GData.GTicket)()
        If Not GGlobal.MyGData.FindAllTickets(New GBasic.GBString(login.CompanyId), tickets) Then
            Return Nothing
        End If
        Return tickets.ConvertAll(AddressOf GetProductView).ToArray()
    End Function

    ''' <summary>
    ''' The product categories are the company's product types, in their sort order.
    ''' </summary>
    Public Overrides Function GetProductCategories(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As ProductCategoryView()
        Dim productTypes As New List(Of GData.GProductType)()
        If Not GGlobal.MyGData.FindAllProductTypes(New GBasic.GBString(login.CompanyId), productTypes) Then
            Return Nothing
        End If
        Dim views As New List(Of ProductCategoryView)()
        For Each productType As GData.GProductType In productTypes
            views.Add(New ProductCategoryView(GBasic.GGBasic.FormatId(productType.CompanyCode, productType.Code), productType.Label.Value))
        Next
        Return views.ToArray()
    End Function

    Public Overrides Function GetProductCategory(login As LoginView, productCategoryId As String) As ProductCategoryView
        Dim productType As New GData.GProductType()
        If Not productType.Find(GBasic.GGBasic.GetCompanyCodeFromId(productCategoryId), GBasic.GGBasic.GetCodeFromId(productCategoryId)) Then
            Return Nothing
        End If
        Return New ProductCategoryView(GBasic.GGBasic.FormatId(productType.CompanyCode, productType.Code), productType.Label.Value)
    End Function

    ''' <summary>
    ''' The first product category is the one the sales screen starts with.
    ''' </summary>
    Public Overrides Function GetPreferredProductCategory(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As ProductCategoryView
        Dim views As ProductCategoryView() = GetProductCategories(login, shift, transaction, productOperation)
        If views Is Nothing OrElse views.Length = 0 Then
            Return Nothing
        End If
        Return views(0)
    End Function

    ''' <summary>
    ''' The tickets of a product category (a product type), as products.
    ''' </summary>
    Private Shared Function GetCategoryProducts(productCategoryId As String) As List(Of ProductView)
        Dim views As New List(Of ProductView)()
        Dim productType As New GData.GProductType()
        If productType.Find(GBasic.GGBasic.GetCompanyCodeFromId(productCategoryId), GBasic.GGBasic.GetCodeFromId(productCategoryId)) Then
            For Each ticket As GData.GTicket In productType.GetAllTickets()
                views.Add(GetProductView(ticket))
            Next
        End If
        Return views
    End Function

    ''' <summary>
    ''' The tickets of the line's product category, of its validity and consumer categories when
    ''' the line has them. Every ticket is a single product.
    ''' </summary>
    Public Overrides Function GetProductsFromCategories(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView, typesFilter As ProductTypeFilterEnum) As ProductView()
        Return GetCategoryProducts(productOperation.ProductCategoryId).FindAll(Function(view) _
            (String.IsNullOrEmpty(productOperation.ValidityCategoryId) OrElse view.ValidityCategoryId = productOperation.ValidityCategoryId) AndAlso
            (String.IsNullOrEmpty(productOperation.ConsumerCategoryId) OrElse view.ConsumerCategoryId = productOperation.ConsumerCategoryId)).ToArray()
    End Function

    ''' <summary>
    ''' The consumer categories are the company's customer types (ids: company and code).
    ''' </summary>
    Public Overrides Function GetConsumerCategories(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As ConsumerCategoryView()
        Dim customerTypes As New List(Of GData.GCustomerType)()
        If Not GGlobal.MyGData.FindAllCustomerTypes(New GBasic.GBString(login.CompanyId), customerTypes) Then
            Return Nothing
        End If
        Return customerTypes.ConvertAll(Function(customerType) New ConsumerCategoryView(GBasic.GGBasic.FormatId(customerType.CompanyCode, customerType.Code), customerType.Label.Value)).ToArray()
    End Function

    Public Overrides Function GetConsumerCategory(login As LoginView, consumerCategoryId As String) As ConsumerCategoryView
        Dim customerType As New GData.GCustomerType()
        If Not GGlobal.MyGData.FindCustomerType(GBasic.GGBasic.GetCompanyCodeFromId(consumerCategoryId), GBasic.GGBasic.GetCodeFromId(consumerCategoryId), customerType) Then
            Return Nothing
        End If
        Return New ConsumerCategoryView(GBasic.GGBasic.FormatId(customerType.CompanyCode, customerType.Code), customerType.Label.Value)
    End Function

    ''' <summary>
    ''' The line keeps its consumer category while a ticket of its product and validity categories
    ''' has it, else it takes the first such ticket's (the one the sales screen starts with).
    ''' </summary>
    Public Overrides Function GetPreferredConsumerCategory(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As ConsumerCategoryView
        Dim products As List(Of ProductView) = GetCategoryProducts(productOperation.ProductCategoryId).FindAll(Function(view) _
            String.IsNullOrEmpty(productOperation.ValidityCategoryId) OrElse view.ValidityCategoryId = productOperation.ValidityCategoryId)
        If products.Count = 0 Then
            Return Nothing
        End If
        Return GetConsumerCategory(login, If(products.Find(Function(view) view.ConsumerCategoryId = productOperation.ConsumerCategoryId), products(0)).ConsumerCategoryId)
    End Function

    ''' <summary>
    ''' The validity categories are the company's units (ids: company and code).
    ''' </summary>
    Public Overrides Function GetValidityCategories(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As ValidityCategoryView()
        Dim views As New List(Of ValidityCategoryView)()
        Dim unit As New GData.GUnit()
        Dim found As Boolean = GGlobal.MyGData.FindFirstUnit(New GBasic.GBString(login.CompanyId), False, unit)
        Do While found
            views.Add(GetValidityCategoryView(unit))
            unit = New GData.GUnit()
            found = GGlobal.MyGData.FindNextUnit(unit)
        Loop
        Return views.ToArray()
    End Function

    Public Overrides Function GetValidityCategory(login As LoginView, validityCategoryId As String) As ValidityCategoryView
        Dim unit As New GData.GUnit()
        If Not GGlobal.MyGData.FindUnit(GBasic.GGBasic.GetCompanyCodeFromId(validityCategoryId), GBasic.GGBasic.GetCodeFromId(validityCategoryId), unit) Then
            Return Nothing
        End If
        Return GetValidityCategoryView(unit)
    End Function

    ''' <summary>
    ''' A unit counted in hours or less is time based: its line starts at the time chosen.
    ''' </summary>
    Private Shared Function GetValidityCategoryView(unit As GData.GUnit) As ValidityCategoryView
        Dim view As New ValidityCategoryView(GBasic.GGBasic.FormatId(unit.CompanyCode, unit.Code), unit.Label.Value)
        view.IsTimeBased = unit.RefUnit = GData.GDeclaration.ERefUnit.ERUSecond OrElse unit.RefUnit = GData.GDeclaration.ERefUnit.ERUMinute OrElse unit.RefUnit = GData.GDeclaration.ERefUnit.ERUHour
        Return view
    End Function

    ''' <summary>
    ''' The line keeps its validity category while a ticket of its product category has it, else
    ''' it takes the first ticket's.
    ''' </summary>
    Public Overrides Function GetPreferredValidityCategory(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As ValidityCategoryView
        Dim products As List(Of ProductView) = GetCategoryProducts(productOperation.ProductCategoryId)
        If products.Count = 0 Then
            Return Nothing
        End If
        Return GetValidityCategory(login, If(products.Find(Function(view) view.ValidityCategoryId = productOperation.ValidityCategoryId), products(0)).ValidityCategoryId)
    End Function

    Public Overrides Function GetPriceCategories(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As PriceCategoryView()
        Dim priceGroups As New List(Of GData.GPriceGroup)()
        If Not GGlobal.MyGData.FindAllPriceGroup(New GBasic.GBString(login.CompanyId), priceGroups) Then
            Return Nothing
        End If
        Dim views As New List(Of PriceCategoryView)()
        For Each priceGroup As GData.GPriceGroup In priceGroups
            If priceGroup.Sale.Value Then
                views.Add(New PriceCategoryView(GBasic.GGBasic.FormatId(priceGroup.CompanyCode, priceGroup.Code), priceGroup.Label.Value))
            End If
        Next
        Return views.ToArray()
    End Function

    Public Overrides Function GetPriceCategory(login As LoginView, priceCategoryId As String) As PriceCategoryView
        Dim priceGroup As New GData.GPriceGroup()
        If Not GGlobal.MyGData.FindPriceGroup(GBasic.GGBasic.GetCompanyCodeFromId(priceCategoryId), GBasic.GGBasic.GetCodeFromId(priceCategoryId), priceGroup) Then
            Return Nothing
        End If
        Return New PriceCategoryView(GBasic.GGBasic.FormatId(priceGroup.CompanyCode, priceGroup.Code), priceGroup.Label.Value)
    End Function

    ''' <summary>
    ''' The sales screen starts with the price group the cash-desk preferences name ([Sale]
    ''' DefaultPriceGroup), else with the first one that sells.
    ''' </summary>
    Public Overrides Function GetPreferredPriceCategory(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As PriceCategoryView
        Dim views As PriceCategoryView() = GetPriceCategories(login, shift, transaction, productOperation)
        If views Is Nothing OrElse views.Length = 0 Then
            Return Nothing
        End If
        Dim preferred As String = GBasic.GGBasic.FormatId(login.CompanyId, GActionPadService.ReadPreference(login.GetServicesLogin(), "Sale", "DefaultPriceGroup"))
        For Each view As PriceCategoryView In views
            If view.Id = preferred Then
                Return view
            End If
        Next
        Return views(0)
    End Function

    ''' <summary>
    ''' A line's quantity is typed on the sales screen's keys: one ticket to start with, up to the
    ''' four digits the screen takes.
    ''' </summary>
    Public Overrides Function GetQuantityFilter(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As Torvozo.Services.NumericAttributeTypeView
        Dim filter As New Torvozo.Services.NumericAttributeTypeView()
        filter.NumericType = Torvozo.Services.NumericAttributeTypeEnum.PositiveInteger
        filter.AttributeValueRestrictions = Torvozo.Services.AttributeValueRestrictionsEnum.Mandatory
        filter.DefaultValue = 1
        filter.MinValue = 1
        filter.MaxValue = 9999
        Return filter
    End Function

    ''' <summary>
    ''' A ticket with no price in the price group that day gets no unit price; a price is in the
    ''' main currency.
    ''' </summary>
    Public Overrides Function SetProductUnitPrice(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As Torvozo.Services.ValidationView
        Dim ticket As New GData.GTicket()
        Dim priceGroup As New GData.GPriceGroup()
        Dim price As New GBasic.GBDouble()
        Dim usage As Short = GBasic.GGBasic.GetValidityUnitFromId(productOperation.ProductId)
        If GGlobal.MyGData.FindTicket(GBasic.GGBasic.GetCompanyCodeFromId(productOperation.ProductId), GBasic.GGBasic.GetCodeFromId(productOperation.ProductId), usage, ticket) AndAlso
                GGlobal.MyGData.FindPriceGroup(GBasic.GGBasic.GetCompanyCodeFromId(productOperation.PriceCategoryId), GBasic.GGBasic.GetCodeFromId(productOperation.PriceCategoryId), priceGroup) AndAlso
                priceGroup.FindPriceWithDate(ticket, usage, GGlobal.MyGData.MainCurrency.Code, New GBasic.GBDate(productOperation.ValidityStartDate), price, False) Then
            productOperation.UnitPrice = CDec(price.Value)
            productOperation.CurrencyId = GBasic.GGBasic.FormatId(GGlobal.MyGData.MainCurrency.CompanyCode.Value.Trim(), GGlobal.MyGData.MainCurrency.Code.Value.Trim())
            productOperation.NoUnitPrice = False
            Return New Torvozo.Services.ValidationView(True)
        End If
        productOperation.UnitPrice = 0
        productOperation.NoUnitPrice = True
        Return New Torvozo.Services.ValidationView(False, GetExceptionString())
    End Function

    ''' <summary>
    ''' The line's validity end: the ticket's in the line's price group, from the line's validity
    ''' start (GData's rule, as the kiosk computes it); a ticket without one, or a line with no product
    ''' chosen yet, is left with no end.
    ''' </summary>
    Public Overrides Function SetProductValidityEndDate(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As Torvozo.Services.ValidationView
        If String.IsNullOrEmpty(productOperation.ProductId) Then Return New Torvozo.Services.ValidationView(True)
        Dim ticket As New GData.GTicket()
        Dim priceGroup As New GData.GPriceGroup()
        Dim usage As Short = GBasic.GGBasic.GetValidityUnitFromId(productOperation.ProductId)
        Dim endDate As New GBasic.GBDate()
        If GGlobal.MyGData.FindTicketWithoutKeyInPG(GBasic.GGBasic.GetCompanyCodeFromId(productOperation.PriceCategoryId), GBasic.GGBasic.GetCodeFromId(productOperation.PriceCategoryId), GBasic.GGBasic.GetCompanyCodeFromId(productOperation.ProductId), GBasic.GGBasic.GetCodeFromId(productOperation.ProductId), usage, ticket) AndAlso
                GGlobal.MyGData.FindPriceGroup(GBasic.GGBasic.GetCompanyCodeFromId(productOperation.PriceCategoryId), GBasic.GGBasic.GetCodeFromId(productOperation.PriceCategoryId), priceGroup) AndAlso
                ticket.CalculateStopValidityDateInPG(priceGroup, New GBasic.GBDate(productOperation.ValidityStartDate), usage, endDate) Then
            If Not endDate.DateIsNull() Then
                ' A validity counted in whole days ends on its last day (a date, which the access
                ' control closes at the day change), not at the hour the line was started.
                Dim ends As Date = CDate(endDate.Value)
                If ends.TimeOfDay = productOperation.ValidityStartDate.TimeOfDay Then ends = ends.Date
                productOperation.ValidityEndDate = ends
                productOperation.NoValidityEndDate = False
            End If
            Return New Torvozo.Services.ValidationView(True)
        End If
        Return New Torvozo.Services.ValidationView(False, GetExceptionString())
    End Function
End Class
