Option Explicit On
Option Strict On

''' <summary>
''' The orders of the CRM on DallaBex's orders (GOrder): a pending order lies in the current
''' orders, a closed one in the edited orders; the id is the one DallaBex's order views build,
''' FormatId("Order", status, company, code). A payment of a customer's orders is a DallaBex
''' payment order (GPaymentOrder): pending in the current payments, closed once encashed, its id
''' FormatId("OrderPayment", status, company, code).
''' </summary>
Public Class GOrderService
    Inherits Torvozo.Services.ObjectPadService

    Private Shared _myInstance As GOrderService
    Public Shared ReadOnly Property MyInstance() As GOrderService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GOrderService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    Private Enum LocalizationEnum As Integer
        CustomerIsMandatory
        PaymentCustomerIsMandatory
        PaymentTypeIsMandatory
        NewOrderStringRepresentation
        NewOrderPaymentStringRepresentation
    End Enum

    Private Const _cLocalizationDomain As Integer = 4

    Private Shared Function FindMessage(localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
    End Function

    ''' <summary>
    ''' An order captured now, for today, not stored yet: its code is given when it is first saved.
    ''' </summary>
    Public Function CreateNewOrder(ByVal login As LoginView) As OrderView
        Dim view As New OrderView()
        view.Id = GGlobal.NewId(DallaBex.GMOrder.TypeEnum.Order.ToString(), OrderStatusEnum.Captured.ToString(), login.CompanyId)
        view.Status = OrderStatusEnum.Captured
        view.OrderDate = Today
        view.RegistrationDate = Now
        view.DeliveryDateUnknown = True
        view.DeliveryDate = GGlobal.UnknownDate
        view.StringRepresentation = FindMessage(LocalizationEnum.NewOrderStringRepresentation)
        Return view
    End Function

    ''' <summary>
    ''' A payment captured now, for today, in the main currency, not stored yet: its code is given
    ''' when it is first saved.
    ''' </summary>
    Public Function CreateNewOrderPayment(ByVal login As LoginView) As OrderPaymentView
        Dim view As New OrderPaymentView()
        view.Id = GGlobal.NewId(DallaBex.GMOrder.TypeEnum.OrderPayment.ToString(), OrderStatusEnum.Captured.ToString(), login.CompanyId)
        view.Status = OrderStatusEnum.Captured
        view.OrderPaymentDate = Today
        view.RegistrationDate = Now
        view.ValidityEndDateUnknown = True
        view.ValidityEndDate = GGlobal.UnknownDate
        Dim mainCurrency As CurrencyView = GCurrencyService.MyInstance.GetMainCurrency()
        If mainCurrency IsNot Nothing Then view.CurrencyId = mainCurrency.Id
        view.StringRepresentation = FindMessage(LocalizationEnum.NewOrderPaymentStringRepresentation)
        Return view
    End Function

    ' The services of a cashier's profile (GData's GServiceDef) that the order functions need.
    Private Const _cOrderManagementService As String = "SCRMOrderManagement"
    Private Const _cOrderUpdateService As String = "SCRMOMCreateUpdateTicket"
    Private Const _cOrderDeleteService As String = "SCRMOMDeleteOrder"
    Private Const _cPaymentUpdateService As String = "SCRMOMCreateUpdatePayment"
    Private Const _cMassOrderService As String = "SCRMOMMassOrder"

    ''' <summary>
    ''' Opening the pad needs the order management, adding or changing an order or payment its
    ''' creation, deleting its deletion.
    ''' </summary>
    Public Overrides Function GetObjectPadRight(ByVal login As LoginView, ByVal [function] As Torvozo.Services.ObjectPadFunctionEnum) As ValidationView
        Return GGlobal.ObjectPadRight(login, [function], _cOrderManagementService, _cOrderUpdateService, _cOrderDeleteService)
    End Function

    ''' <summary>
    ''' A payment is changed with the payment service, an order with the order creation.
    ''' </summary>
    Public Overrides Function GetObjectRight(ByVal login As LoginView, ByVal shortObject As ShortView, ByVal [function] As Torvozo.Services.ObjectFunctionEnum) As ValidationView
        Dim isPayment As Boolean = shortObject IsNot Nothing AndAlso shortObject.Id IsNot Nothing AndAlso shortObject.Id.StartsWith(GBasic.GGBasic.FormatId(DallaBex.GMOrder.TypeEnum.OrderPayment.ToString(), ""))
        Return GGlobal.ObjectRight(login, [function], _cOrderManagementService, If(isPayment, _cPaymentUpdateService, _cOrderUpdateService), _cOrderDeleteService)
    End Function

    ''' <summary>
    ''' Mass orders need their own service; the order report the management; changing an order's
    ''' operations, features, conformity or checking its creation.
    ''' </summary>
    Public Function GetOrderRight(ByVal login As LoginView, ByVal order As OrderView, ByVal [function] As OrderFunctionEnum) As ValidationView
        Select Case [function]
            Case OrderFunctionEnum.EditMassOrder
                Return GGlobal.Allow(login, _cMassOrderService)
            Case OrderFunctionEnum.OrdersReport
                Return GGlobal.Allow(login, _cOrderManagementService)
            Case Else
                Return GGlobal.Allow(login, _cOrderUpdateService)
        End Select
    End Function

    ''' <summary>
    ''' The customer of a payment is changed with the payment service.
    ''' </summary>
    Public Function GetOrderPaymentRight(ByVal login As LoginView, ByVal orderPayment As OrderPaymentView, ByVal [function] As OrderPaymentFunctionEnum) As ValidationView
        Return GGlobal.Allow(login, _cPaymentUpdateService)
    End Function

    ' The limitation and the text filters each cashier's pad is set to.
    Private ReadOnly _limitations As New Dictionary(Of String, OrderLimitationView)
    Private ReadOnly _textFilters As New Dictionary(Of String, Dictionary(Of String, GBasic.GBString))
    ' The pad table last read, whose columns DallaBex has captioned.
    Private _table As System.Data.DataTable

    ''' <summary>
    ''' Limits the pad to the orders of a customer, the pending orders (those to deliver before the
    ''' deadline), or the produced ones; none lifts it.
    ''' </summary>
    Public Overrides Function SetLimitation(ByVal login As LoginView, ByVal limitation As Torvozo.Services.ObjectPadLimitationView) As ValidationView
        _limitations(login.UserId) = TryCast(limitation, OrderLimitationView)
        Return New ValidationView(True)
    End Function

    Public Overrides Function SetFilters(ByVal login As LoginView, ByVal filters As Torvozo.Services.FilterView()) As ValidationView
        _textFilters(login.UserId) = GGlobal.TextFilters(filters)
        Return New ValidationView(True)
    End Function

    ''' <summary>
    ''' The columns of DallaBex's order pad, captioned as its table; the id is the key.
    ''' </summary>
    Public Overrides Function GetColumnsToDisplay() As Torvozo.Services.ColumnToDisplayView()
        Return GGlobal.Captioned(New Torvozo.Services.ColumnToDisplayView() { _
            New Torvozo.Services.ColumnToDisplayView("Id", "Id", GetType(String), Nothing, True), _
            New Torvozo.Services.ColumnToDisplayView("OrderCode", "OrderCode", GetType(String), Nothing, False), _
            New Torvozo.Services.ColumnToDisplayView("StatusLabel", "StatusLabel", GetType(String), Nothing, False), _
            New Torvozo.Services.ColumnToDisplayView("TypeLabel", "TypeLabel", GetType(String), Nothing, False), _
            New Torvozo.Services.ColumnToDisplayView("ClientName", "ClientName", GetType(String), Nothing, False), _
            New Torvozo.Services.ColumnToDisplayView("OrderDate", "OrderDate", GetType(Date), Nothing, False), _
            New Torvozo.Services.ColumnToDisplayView("ExternalReference", "ExternalReference", GetType(String), Nothing, False), _
            New Torvozo.Services.ColumnToDisplayView("Amount", "Amount", GetType(String), Nothing, False)}, _table)
    End Function

    ''' <summary>
    ''' All the orders and payments of the company, or those the filters and limitation let through.
    ''' </summary>
    Public Overrides Function GetObjectsQuantity(ByVal login As LoginView, ByVal filtered As Boolean) As Integer
        If Not filtered Then Return GGlobal.MyGGC.GetTotalOrdersNumber(New GBasic.GBString(login.CompanyId))
        Dim count As Integer
        Query(login, 1, count)
        Return count
    End Function

    Public Overrides Function GetPagesQuantity(ByVal login As LoginView) As Integer
        Return GGlobal.PagesOf(GetObjectsQuantity(login, True))
    End Function

    Public Overrides Function GetPageFromObject(ByVal login As LoginView, ByVal objectId As String) As Integer
        Dim textFilters As Dictionary(Of String, GBasic.GBString) = Nothing
        Dim infoFilters As Dictionary(Of String, GBasic.GBString) = Nothing
        Dim periods As Dictionary(Of String, GBasic.GBTimePeriod) = Nothing
        Criteria(login, textFilters, infoFilters, periods)
        Return GGlobal.MyGGC.GetOrdersPadPage(New GBasic.GBString(login.CompanyId), textFilters, infoFilters, periods, New Dictionary(Of String, GBasic.GDeclaration.ESortDirection), objectId)
    End Function

    Public Overrides Function GetDataTable(ByVal login As LoginView, ByVal currentPageNumber As Integer) As System.Data.DataTable
        Dim count As Integer
        Return Query(login, currentPageNumber, count)
    End Function

    ''' <summary>
    ''' DallaBex's order pad criteria of the cashier's filters and limitation: the customer's code,
    ''' the status label of the pending or the closed (produced) orders, the delivery deadline.
    ''' </summary>
    Private Sub Criteria(ByVal login As LoginView, ByRef textFilters As Dictionary(Of String, GBasic.GBString), ByRef infoFilters As Dictionary(Of String, GBasic.GBString), ByRef periods As Dictionary(Of String, GBasic.GBTimePeriod))
        Dim typed As Dictionary(Of String, GBasic.GBString) = Nothing
        textFilters = New Dictionary(Of String, GBasic.GBString)
        If _textFilters.TryGetValue(login.UserId, typed) Then
            ' DallaBex's pad adds its joker to the amount typed: each query gets a text of its own.
            For Each filter As KeyValuePair(Of String, GBasic.GBString) In typed
                textFilters(filter.Key) = New GBasic.GBString(filter.Value.Value)
            Next
        End If
        infoFilters = New Dictionary(Of String, GBasic.GBString)
        periods = New Dictionary(Of String, GBasic.GBTimePeriod)
        Dim limitation As OrderLimitationView = Nothing
        If Not _limitations.TryGetValue(login.UserId, limitation) OrElse limitation Is Nothing Then Return
        Select Case limitation.LimitationType
            Case OrderLimitationEnum.B2CCustomer
                If limitation.LimitationIds IsNot Nothing Then textFilters("ClientCode") = GBasic.GGBasic.GetCodeFromId(limitation.LimitationIds(0))
            Case OrderLimitationEnum.PurchaseOrderProductComplete
                infoFilters("StatusLabel") = New GBasic.GBString(DallaBex.GMOrder.GetStatusLabel(DallaBex.GMOrder.StatusEnum.Pending))
            Case OrderLimitationEnum.PurchaseOrderProductCompleteValidationDeadlineReached
                infoFilters("StatusLabel") = New GBasic.GBString(DallaBex.GMOrder.GetStatusLabel(DallaBex.GMOrder.StatusEnum.Pending))
                periods("DeliveryDate") = New GBasic.GBTimePeriod(New GBasic.GBDate(GGlobal.UnknownDate.AddDays(1)), New GBasic.GBDate(Now.Add(limitation.Deadline)))
            Case OrderLimitationEnum.SaleOrderProductCompleteSubmitted
                infoFilters("StatusLabel") = New GBasic.GBString(DallaBex.GMOrder.GetStatusLabel(DallaBex.GMOrder.StatusEnum.Closed))
        End Select
    End Sub

    ''' <summary>
    ''' A page of DallaBex's order pad (without filter nor limitation it lists none), and the number
    ''' of orders and payments let through.
    ''' </summary>
    Private Function Query(ByVal login As LoginView, ByVal page As Integer, ByRef filteredObjectsNumber As Integer) As System.Data.DataTable
        Dim textFilters As Dictionary(Of String, GBasic.GBString) = Nothing
        Dim infoFilters As Dictionary(Of String, GBasic.GBString) = Nothing
        Dim periods As Dictionary(Of String, GBasic.GBTimePeriod) = Nothing
        Criteria(login, textFilters, infoFilters, periods)
        Dim table As System.Data.DataTable = Nothing
        If Not GGlobal.MyGGC.UpdateOrdersPadTable(New GBasic.GBString(login.CompanyId), textFilters, infoFilters, periods, _
                New Dictionary(Of String, GBasic.GDeclaration.ESortDirection), page, table, filteredObjectsNumber) Then
            Return Nothing
        End If
        _table = GGlobal.AsDisplayed(table, GetColumnsToDisplay())
        Return _table
    End Function

    Public Overrides Function GetShortView(ByVal login As LoginView, ByVal id As String) As ShortView
        Dim view As BaseView = GetFullView(login, id)
        If view Is Nothing Then Return Nothing
        Return New ShortView(view.Id, view.StringRepresentation, view.StringRepresentation)
    End Function

    ''' <summary>
    ''' The choice lists of the payment window: the payment types of GData, id FormatId(company,
    ''' code); the company of the payment's customer; the currencies of its payment type, as GData
    ''' describes it (its one currency, or every currency of the company for a type whose currency
    ''' is selected).
    ''' </summary>
    Public Function GetListItem(ByVal login As LoginView, ByVal orderPayment As OrderPaymentView, ByVal dataList As OrderPaymentDataListEnum) As ShortView()
        Select Case dataList
            Case OrderPaymentDataListEnum.B2BCustomerFromB2CCustomerId
                Return CompanyOf(login, If(orderPayment Is Nothing, Nothing, orderPayment.B2CCustomerId))
            Case OrderPaymentDataListEnum.CurrencyId
                Dim paymentType As New GData.GPaymentType()
                Dim currencies As New List(Of GData.GCurrency)
                If orderPayment Is Nothing OrElse String.IsNullOrEmpty(orderPayment.PaymentTypeId) OrElse Not GGlobal.MyGData.FindPaymentType(GBasic.GGBasic.GetCompanyCodeFromId(orderPayment.PaymentTypeId), GBasic.GGBasic.GetCodeFromId(orderPayment.PaymentTypeId), paymentType) Then
                    Return Nothing
                End If
                If paymentType.SelectCurrency.Value Then
                    GGlobal.MyGData.FindAllCurrencies(paymentType.CompanyCode, currencies)
                Else
                    Dim currency As New GData.GCurrency()
                    If GGlobal.MyGData.FindCurrency(GCashDeskService.GPaymentOperationService.CurrencyCompanyCode(paymentType), GCashDeskService.GPaymentOperationService.CurrencyCode(paymentType), currency) Then currencies.Add(currency)
                End If
                Return currencies.ConvertAll(Function(currency) New ShortView(GBasic.GGBasic.FormatId(currency.CompanyCode.Value.Trim(), currency.Code.Value.Trim()), currency.Code.Value.Trim(), currency.Label.Value.Trim())).ToArray()
        End Select
        Dim paymentTypes As New List(Of GData.GPaymentType)
        Dim result As New List(Of ShortView)
        If GGlobal.MyGData.FindAllPaymentTypes(New GBasic.GBString(login.CompanyId), paymentTypes) Then
            For Each paymentType As GData.GPaymentType In paymentTypes
                result.Add(New ShortView(GBasic.GGBasic.FormatId(paymentType.CompanyCode.Value.Trim(), paymentType.Code.Value.Trim()), paymentType.Code.Value.Trim(), paymentType.Label.Value.Trim()))
            Next
        End If
        Return result.ToArray()
    End Function

    ''' <summary>
    ''' The company of the customer only (its contract customer), none for a person without one.
    ''' </summary>
    Private Shared Function CompanyOf(ByVal login As LoginView, ByVal b2cCustomerId As String) As ShortView()
        Dim customer As B2CCustomerView = TryCast(GB2CCustomerService.MyInstance.GetFullView(login, b2cCustomerId), B2CCustomerView)
        Dim companyId As String = If(customer Is Nothing, Nothing, customer.B2BCustomerId)
        Return Array.FindAll(GGlobal.GetB2BCustomers(New GBasic.GBString(login.CompanyId)), Function(company) company.Id = companyId)
    End Function

    ''' <summary>
    ''' The choice lists of the order window: the lists DallaBex's configuration names (countries,
    ''' sources, order statuses as rejection reasons), the cash desk models where orders are
    ''' collected and the contract customer of the order's customer.
    ''' </summary>
    Public Function GetListItem(ByVal login As LoginView, ByVal order As OrderView, ByVal dataList As OrderDataListEnum) As ShortView()
        Dim config As DallaBex.GCConfig = GGlobal.MyGGC.CConfig
        Select Case dataList
            Case OrderDataListEnum.Country
                Return GGlobal.GetInfoListItems(config.ILCountry_CompanyCode, config.InfoListCountry)
            Case OrderDataListEnum.Source
                Return GGlobal.GetInfoListItems(config.OSource_CompanyCode, config.OrderSourceList)
            Case OrderDataListEnum.RejectionReason
                Return GGlobal.GetInfoListItems(config.OStatus_CompanyCode, config.OrderStatusList)
            Case OrderDataListEnum.B2BCUSTOMER_LIST
                Return CompanyOf(login, If(order Is Nothing, Nothing, order.B2CCustomerId))
            Case Else
                Return Nothing
        End Select
    End Function

    Public Overrides Function GetFullView(ByVal login As LoginView, ByVal id As String) As BaseView
        If Not String.IsNullOrEmpty(id) AndAlso id.StartsWith(GBasic.GGBasic.FormatId(DallaBex.GMOrder.TypeEnum.OrderPayment.ToString(), "")) Then
            Dim payment As New DallaBex.GPaymentOrder()
            If Not payment.Find(PaymentWorkTableFromId(id), GBasic.GGBasic.GetCompanyCodeFromId(id), GBasic.GGBasic.GetCodeFromId(id)) Then Return Nothing
            Return ToView(payment, PaymentWorkTableFromId(id))
        End If
        Dim order As New DallaBex.GOrder()
        If String.IsNullOrEmpty(id) OrElse Not order.Find(WorkTableFromId(id), GBasic.GGBasic.GetCompanyCodeFromId(id), GBasic.GGBasic.GetCodeFromId(id)) Then
            Return Nothing
        End If
        Return ToView(order, WorkTableFromId(id))
    End Function

    ''' <summary>
    ''' Stores an order: one not stored yet is added to the current orders under a new code of this
    ''' cash desk (the view then carries its id), else the stored order is changed. An order is
    ''' stored with its customer (the order sheet's mandatory field), else refused.
    ''' </summary>
    Public Overrides Function UpdateObject(ByVal login As LoginView, ByVal baseObject As BaseView) As ValidationView
        If TypeOf baseObject Is OrderPaymentView Then Return UpdatePayment(login, DirectCast(baseObject, OrderPaymentView))
        Dim view As OrderView = TryCast(baseObject, OrderView)
        If view Is Nothing Then Return Nothing
        If String.IsNullOrEmpty(view.B2CCustomerId) OrElse GBasic.GGBasic.GetCodeFromId(view.B2CCustomerId).Value = "" Then
            Return New ValidationView(False, FindMessage(LocalizationEnum.CustomerIsMandatory))
        End If
        Dim order As New DallaBex.GOrder()
        Dim ok As Boolean
        If String.IsNullOrEmpty(view.Id) OrElse Not order.Find(WorkTableFromId(view.Id), GBasic.GGBasic.GetCompanyCodeFromId(view.Id), GBasic.GGBasic.GetCodeFromId(view.Id)) Then
            order = New DallaBex.GOrder()
            order.CompanyCode.Value = login.CompanyId
            order.Code.Value = GGlobal.NewCode(GGlobal.MyGGC.LastOrderCode)
            order.InsertDate.Value = view.RegistrationDate
            FromView(view, order)
            ok = order.AddNew(True)
            If ok Then
                GGlobal.MyGGC.LastOrderCode = GGlobal.MyGGC.LastOrderCode + 1
                view.Id = ToView(order, DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent).Id
                view.InternalReference = order.Code.Value
                view.StringRepresentation = ToView(order, DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent).StringRepresentation
            End If
        Else
            FromView(view, order)
            ok = order.Update(True)
        End If
        Return New ValidationView(ok, If(ok, String.Empty, GGlobal.GetExceptionString()))
    End Function

    ''' <summary>
    ''' Stores a payment as UpdateObject stores an order; its amount in the main currency is the
    ''' currency amount at GData's rate. A payment is stored with its customer and its payment type
    ''' (the payment sheet's mandatory fields), else refused.
    ''' </summary>
    Private Function UpdatePayment(ByVal login As LoginView, ByVal view As OrderPaymentView) As ValidationView
        If String.IsNullOrEmpty(view.B2CCustomerId) OrElse GBasic.GGBasic.GetCodeFromId(view.B2CCustomerId).Value = "" Then
            Return New ValidationView(False, FindMessage(LocalizationEnum.PaymentCustomerIsMandatory))
        End If
        If String.IsNullOrEmpty(view.PaymentTypeId) OrElse GBasic.GGBasic.GetCodeFromId(view.PaymentTypeId).Value = "" Then
            Return New ValidationView(False, FindMessage(LocalizationEnum.PaymentTypeIsMandatory))
        End If
        Dim payment As New DallaBex.GPaymentOrder()
        Dim ok As Boolean
        If String.IsNullOrEmpty(view.Id) OrElse Not payment.Find(PaymentWorkTableFromId(view.Id), GBasic.GGBasic.GetCompanyCodeFromId(view.Id), GBasic.GGBasic.GetCodeFromId(view.Id)) Then
            payment = New DallaBex.GPaymentOrder()
            payment.CompanyCode.Value = login.CompanyId
            payment.Code.Value = GGlobal.NewCode(GGlobal.MyGGC.LastPayOrderCode)
            payment.InsertDate.Value = view.RegistrationDate
            FromView(view, payment)
            ok = payment.AddNew(True)
            If ok Then
                GGlobal.MyGGC.LastPayOrderCode = GGlobal.MyGGC.LastPayOrderCode + 1
                view.Id = ToView(payment, DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent).Id
                view.InternalReference = payment.Code.Value
                view.StringRepresentation = ToView(payment, DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent).StringRepresentation
            End If
        Else
            FromView(view, payment)
            ok = payment.Update(True)
        End If
        Return New ValidationView(ok, If(ok, String.Empty, GGlobal.GetExceptionString()))
    End Function

    Private Shared Function PaymentWorkTableFromId(ByVal id As String) As DallaBex.GDeclaration.EPaymentOrderWorkTable
        If id.StartsWith(GBasic.GGBasic.FormatId(DallaBex.GMOrder.TypeEnum.OrderPayment.ToString(), DallaBex.GMOrder.StatusEnum.Closed.ToString())) Then
            Return DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTEncash
        End If
        Return DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent
    End Function

    Private Shared Function ToView(ByVal payment As DallaBex.GPaymentOrder, ByVal workTable As DallaBex.GDeclaration.EPaymentOrderWorkTable) As OrderPaymentView
        Dim view As New OrderPaymentView()
        Dim status As DallaBex.GMOrder.StatusEnum = If(workTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTEncash, DallaBex.GMOrder.StatusEnum.Closed, DallaBex.GMOrder.StatusEnum.Pending)
        view.Id = GBasic.GGBasic.FormatId(DallaBex.GMOrder.TypeEnum.OrderPayment.ToString(), status.ToString(), payment.CompanyCode.Value.Trim(), payment.Code.Value.Trim())
        view.Status = If(status = DallaBex.GMOrder.StatusEnum.Closed, OrderStatusEnum.Closed, OrderStatusEnum.Pending)
        view.InternalReference = payment.Code.Value.Trim()
        view.ExternalReference = payment.ExternalRef.Value.Trim()
        view.B2CCustomerId = GBasic.GGBasic.FormatId(payment.CompanyCode.Value.Trim(), payment.Client_Code.Value.Trim())
        If payment.ContractCustomer_Code.Value.Trim() <> "" Then
            view.B2BCustomerId = GBasic.GGBasic.FormatId(payment.ContractCustomer_CompanyCode.Value.Trim(), payment.ContractCustomer_Code.Value.Trim())
        End If
        If payment.PaymentTypeCode.Value.Trim() <> "" Then
            view.PaymentTypeId = GBasic.GGBasic.FormatId(payment.Payment_CompanyCode.Value.Trim(), payment.PaymentTypeCode.Value.Trim())
        End If
        If payment.CurrencyCode.Value.Trim() <> "" Then
            view.CurrencyId = GBasic.GGBasic.FormatId(payment.Currency_CompanyCode.Value.Trim(), payment.CurrencyCode.Value.Trim())
        End If
        view.CurrencyAmount = CDec(payment.CurrencyAmount.Value)
        view.OrderPaymentDate = CDate(payment.PaymentDate.Value)
        view.RegistrationDate = CDate(payment.InsertDate.Value)
        If Not payment.EncashDate.DateIsNull() Then view.EncashmentDate = CDate(payment.EncashDate.Value)
        view.ValidityEndDateUnknown = CDate(payment.EndValidityDate.Value) <= GGlobal.UnknownDate
        view.ValidityEndDate = If(view.ValidityEndDateUnknown, GGlobal.UnknownDate, CDate(payment.EndValidityDate.Value))
        view.Comment = payment.Comment.Value.Trim()
        view.StringRepresentation = view.InternalReference
        Return view
    End Function

    Private Shared Sub FromView(ByVal view As OrderPaymentView, ByVal payment As DallaBex.GPaymentOrder)
        Dim mainCurrency As CurrencyView = GCurrencyService.MyInstance.GetMainCurrency()
        payment.ExternalRef.Value = If(view.ExternalReference, "")
        payment.Client_Code.Value = If(String.IsNullOrEmpty(view.B2CCustomerId), "", GBasic.GGBasic.GetCodeFromId(view.B2CCustomerId).Value)
        payment.ContractCustomer_CompanyCode.Value = If(String.IsNullOrEmpty(view.B2BCustomerId), "", GBasic.GGBasic.GetCompanyCodeFromId(view.B2BCustomerId).Value)
        payment.ContractCustomer_Code.Value = If(String.IsNullOrEmpty(view.B2BCustomerId), "", GBasic.GGBasic.GetCodeFromId(view.B2BCustomerId).Value)
        payment.Payment_CompanyCode.Value = If(String.IsNullOrEmpty(view.PaymentTypeId), "", GBasic.GGBasic.GetCompanyCodeFromId(view.PaymentTypeId).Value)
        payment.PaymentTypeCode.Value = If(String.IsNullOrEmpty(view.PaymentTypeId), "", GBasic.GGBasic.GetCodeFromId(view.PaymentTypeId).Value)
        payment.Currency_CompanyCode.Value = If(String.IsNullOrEmpty(view.CurrencyId), "", GBasic.GGBasic.GetCompanyCodeFromId(view.CurrencyId).Value)
        payment.CurrencyCode.Value = If(String.IsNullOrEmpty(view.CurrencyId), "", GBasic.GGBasic.GetCodeFromId(view.CurrencyId).Value)
        payment.CurrencyAmount.Value = CDbl(view.CurrencyAmount)
        If mainCurrency IsNot Nothing Then
            payment.MainCurrency_CompanyCode.Value = GBasic.GGBasic.GetCompanyCodeFromId(mainCurrency.Id).Value
            payment.MainCurrencyCode.Value = GBasic.GGBasic.GetCodeFromId(mainCurrency.Id).Value
        End If
        payment.Amount.Value = CDbl(GCurrencyService.MyInstance.Convert(view.CurrencyAmount, GCurrencyService.MyInstance.GetCurrency(view.CurrencyId), mainCurrency))
        payment.PaymentDate.Value = view.OrderPaymentDate
        If view.ValidityEndDateUnknown Then
            payment.EndValidityDate.Value = GGlobal.UnknownDate
        Else
            payment.EndValidityDate.Value = view.ValidityEndDate
        End If
        payment.Comment.Value = If(view.Comment, "")
    End Sub

    ''' <summary>
    ''' Produces for the orders what the letter configuration says: the delivery letters, the
    ''' non-conformity letters or the labels (its Crystal template filled with a row per order and
    ''' printed), the delivery or non-conformity mails (its template, where each «column» of the
    ''' order's row is replaced, sent to each customer through the cash desk's mail service), the
    ''' data export (the rows appended to the day's file, or the day and batch's, in the export
    ''' folder, which must exist) or the issuing report (the rows printed). A row goes to the order's delivery address
    ''' when it is sent home, else to the customer's. The engine's, the mail server's or the file
    ''' system's refusal gives its message.
    ''' </summary>
    Public Function ProduceLettersAndLabels(ByVal login As LoginView, ByVal letterAndLabel As OrderLetterAndLabelEnum, ByVal orderIds As String(), ByVal manual As Boolean) As ValidationView
        Dim configuration As LetterConfigurationView = GLetterService.MyInstance.GetLetterConfiguration()
        Dim letters As System.Data.DataTable = LetterTable(login, orderIds)
        Select Case letterAndLabel
            Case OrderLetterAndLabelEnum.DeliveryLetter
                Return Print(If(configuration.ReservationLetterTemplate, ""), letters)
            Case OrderLetterAndLabelEnum.NonConformityLetter
                Return Print(If(configuration.NonconformityLetterTemplate, ""), letters)
            Case OrderLetterAndLabelEnum.Label
                Return Print(If(configuration.LabelTemplate, ""), letters)
            Case OrderLetterAndLabelEnum.DeliveryMail
                Return Mail(configuration.ReservationMailTemplate, configuration.ReservationMailSubject, letters)
            Case OrderLetterAndLabelEnum.NonConformityMail
                Return Mail(configuration.NonConformityMailTemplate, configuration.NonConformityMailSubject, letters)
            Case OrderLetterAndLabelEnum.DataExport
                Return Export(configuration, letters)
            Case Else
                letters.TableName = letterAndLabel.ToString()
                Return Print(Nothing, letters)
        End Select
    End Function

    ''' <summary>
    ''' A row per order found: its references, date and amount, its customer with the address and
    ''' the e-mail it is sent to.
    ''' </summary>
    Private Function LetterTable(ByVal login As LoginView, ByVal orderIds As String()) As System.Data.DataTable
        Dim letters As System.Data.DataTable = GGlobal.ReportTable("Letter", "OrderReference", "ExternalReference", "OrderDate", "Customer", "Address1", "Address2", "Address3", "ZipCode", "Town", "Country", "EMail", "Amount")
        If orderIds Is Nothing Then Return letters
        For Each orderId As String In orderIds
            Dim order As OrderView = TryCast(GetFullView(login, orderId), OrderView)
            If order Is Nothing Then Continue For
            Dim customer As B2CCustomerView = TryCast(GB2CCustomerService.MyInstance.GetFullView(login, order.B2CCustomerId), B2CCustomerView)
            Dim customerName As String = If(customer Is Nothing, "", customer.StringRepresentation)
            Dim eMail As String = If(customer Is Nothing, "", customer.EMail)
            Dim amount As String = GGlobal.MyGData.MainCurrency.FormatCurr(CDbl(order.TotalAmount))
            If order.DeliveryMode = OrderDeliveryModeEnum.DELIVERY OrElse customer Is Nothing Then
                letters.Rows.Add(order.InternalReference, order.ExternalReference, order.OrderDate.ToShortDateString(), customerName, order.Address1, order.Address2, order.Address3, order.ZipCode, order.Town, order.CountryId, eMail, amount)
            Else
                letters.Rows.Add(order.InternalReference, order.ExternalReference, order.OrderDate.ToShortDateString(), customerName, customer.Address1, customer.Address2, customer.Address3, customer.ZipCode, customer.Town, customer.CountryId, eMail, amount)
            End If
        Next
        Return letters
    End Function

    ''' <summary>
    ''' Prints the rows through the template's Crystal report, or as a report of their own when no
    ''' template is given (Nothing).
    ''' </summary>
    Private Shared Function Print(ByVal template As String, ByVal letters As System.Data.DataTable) As ValidationView
        Dim report As CrystalDecisions.CrystalReports.Engine.ReportDocument = GGlobal.Report(Nothing, letters)
        Try
            If template IsNot Nothing Then
                report.Load(System.IO.Path.Combine(GGlobal.MyGBasic.GPath, template))
                report.SetDataSource(letters)
            End If
            report.PrintToPrinter(1, False, 0, 0)
        Catch ex As CrystalDecisions.CrystalReports.Engine.LoadSaveReportException
            Return New ValidationView(False, ex.Message)
        Catch ex As System.Drawing.Printing.InvalidPrinterException
            Return New ValidationView(False, ex.Message)
        Finally
            report.Close()
        End Try
        Return New ValidationView(True)
    End Function

    ''' <summary>
    ''' Sends each order's mail: the template's text with the «columns» of its row, to the customer's
    ''' address. An order whose customer has no address is named in the answer.
    ''' </summary>
    Private Shared Function Mail(ByVal template As String, ByVal subject As String, ByVal letters As System.Data.DataTable) As ValidationView
        Dim text As String
        Try
            text = System.IO.File.ReadAllText(System.IO.Path.Combine(GGlobal.MyGBasic.GPath, If(template, "")))
        Catch ex As Exception When TypeOf ex Is System.IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
            Return New ValidationView(False, ex.Message)
        End Try
        Dim configuration As EMailConfigurationView = EMailServiceManager.MyInstance.GetEMailConfiguration()
        Dim unsent As New List(Of String)
        For Each row As System.Data.DataRow In letters.Rows
            If row("EMail").ToString() = "" Then
                unsent.Add(row("OrderReference").ToString() & " " & row("Customer").ToString())
                Continue For
            End If
            Dim body As String = text
            For Each column As System.Data.DataColumn In letters.Columns
                body = body.Replace(ChrW(171) & column.ColumnName & ChrW(187), row(column).ToString())
            Next
            Dim eMail As New EMailView()
            eMail.AddressTo = row("EMail").ToString()
            eMail.Subject = subject
            eMail.Body = body
            Try
                Dim sent As ValidationView = EMailServiceManager.MyInstance.SendEMail(configuration, eMail)
                If sent IsNot Nothing AndAlso Not sent.Value Then Return sent
            Catch ex As Exception When TypeOf ex Is System.Net.Mail.SmtpException OrElse TypeOf ex Is FormatException
                Return New ValidationView(False, ex.Message)
            End Try
        Next
        Return New ValidationView(unsent.Count = 0, String.Join(Environment.NewLine, unsent.ToArray()))
    End Function

    ''' <summary>
    ''' Appends the rows, separated by semicolons, to the export file of the day (or of the day and
    ''' batch) in the export folder; a new file begins with the column names.
    ''' </summary>
    Private Shared Function Export(ByVal configuration As LetterConfigurationView, ByVal letters As System.Data.DataTable) As ValidationView
        Dim name As String = "Orders" & Today.ToString("yyyyMMdd")
        If configuration.DataExportProductionMode = AutomaticDataExportProductionModeEnum.OneFilePerDayAndBatch Then name &= "_" & Now.ToString("HHmmss")
        If Not System.IO.Directory.Exists(If(configuration.FilePathDataExport, "")) Then Return New ValidationView(False, configuration.FilePathDataExport)
        Dim file As String = System.IO.Path.Combine(configuration.FilePathDataExport, name & ".txt")
        Dim lines As New List(Of String)
        If Not System.IO.File.Exists(file) Then
            Dim columns As New List(Of String)
            For Each column As System.Data.DataColumn In letters.Columns
                columns.Add(column.ColumnName)
            Next
            lines.Add(String.Join(";", columns.ToArray()))
        End If
        For Each row As System.Data.DataRow In letters.Rows
            lines.Add(String.Join(";", Array.ConvertAll(row.ItemArray, Function(value As Object) value.ToString())))
        Next
        Try
            System.IO.File.AppendAllLines(file, lines)
        Catch ex As Exception When TypeOf ex Is System.IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is ArgumentException
            Return New ValidationView(False, ex.Message)
        End Try
        Return New ValidationView(True)
    End Function

    Private Shared Function WorkTableFromId(ByVal id As String) As DallaBex.GDeclaration.EOrderWorkTable
        If id.StartsWith(GBasic.GGBasic.FormatId(DallaBex.GMOrder.TypeEnum.Order.ToString(), DallaBex.GMOrder.StatusEnum.Closed.ToString())) Then
            Return DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit
        End If
        Return DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent
    End Function

    Private Shared Function ToView(ByVal order As DallaBex.GOrder, ByVal workTable As DallaBex.GDeclaration.EOrderWorkTable) As OrderView
        Dim view As New OrderView()
        Dim status As DallaBex.GMOrder.StatusEnum = If(workTable = DallaBex.GDeclaration.EOrderWorkTable.EOWTEdit, DallaBex.GMOrder.StatusEnum.Closed, DallaBex.GMOrder.StatusEnum.Pending)
        view.Id = GBasic.GGBasic.FormatId(DallaBex.GMOrder.TypeEnum.Order.ToString(), status.ToString(), order.CompanyCode.Value.Trim(), order.Code.Value.Trim())
        view.Status = If(status = DallaBex.GMOrder.StatusEnum.Closed, OrderStatusEnum.Produced, OrderStatusEnum.ConfirmedOrder)
        view.InternalReference = order.Code.Value.Trim()
        view.ExternalReference = order.ExternalRef.Value.Trim()
        view.SourceId = GGlobal.ListCode(order.OrderSource_ListCode)
        view.OrderDate = CDate(order.OrderDate.Value)
        view.RegistrationDate = CDate(order.InsertDate.Value)
        If Not order.EditionDate.DateIsNull() Then view.IssuingDate = CDate(order.EditionDate.Value)
        view.RejectionReasonId = GGlobal.ListCode(order.Status_ListCode)
        view.ConformityStatus = If(view.RejectionReasonId = "", OrderConformityStatusEnum.CHECKED, OrderConformityStatusEnum.INVALID)
        view.Comment = order.Comment.Value.Trim()
        view.Voucher = order.Voucher.Value.Trim()
        view.B2CCustomerId = GBasic.GGBasic.FormatId(order.CompanyCode.Value.Trim(), order.Client_Code.Value.Trim())
        If order.ContractCustomer_Code.Value.Trim() <> "" Then
            view.B2BCustomerId = GBasic.GGBasic.FormatId(order.ContractCustomer_CompanyCode.Value.Trim(), order.ContractCustomer_Code.Value.Trim())
        End If
        view.DeliveryMode = If(order.SendToHome.Value, OrderDeliveryModeEnum.DELIVERY, OrderDeliveryModeEnum.COLLECT)
        view.DeliveryDateUnknown = CDate(order.ExpectedSaleDate.Value) <= GGlobal.UnknownDate
        view.DeliveryDate = If(view.DeliveryDateUnknown, GGlobal.UnknownDate, CDate(order.ExpectedSaleDate.Value))
        view.LocationId = GGlobal.ListCode(order.SaleCashDeskModel)
        view.Address1 = order.Address1.Value.Trim()
        view.Address2 = order.Address2.Value.Trim()
        view.Address3 = order.Address3.Value.Trim()
        view.ZipCode = order.PostCode.Value.Trim()
        view.Town = order.Town.Value.Trim()
        view.CountryId = GGlobal.ListCode(order.Country_ListCode)
        view.TotalAmount = CDec(order.TotalAmount.Value)
        view.StringRepresentation = view.InternalReference
        Return view
    End Function

    Private Shared Sub FromView(ByVal view As OrderView, ByVal order As DallaBex.GOrder)
        order.ExternalRef.Value = If(view.ExternalReference, "")
        order.OrderSource_ListCode.Value = If(view.SourceId, "")
        order.OrderDate.Value = view.OrderDate
        order.Status_ListCode.Value = If(view.RejectionReasonId, "")
        order.Comment.Value = If(view.Comment, "")
        order.Voucher.Value = If(view.Voucher, "")
        order.Client_Code.Value = If(String.IsNullOrEmpty(view.B2CCustomerId), "", GBasic.GGBasic.GetCodeFromId(view.B2CCustomerId).Value)
        order.ContractCustomer_CompanyCode.Value = If(String.IsNullOrEmpty(view.B2BCustomerId), "", GBasic.GGBasic.GetCompanyCodeFromId(view.B2BCustomerId).Value)
        order.ContractCustomer_Code.Value = If(String.IsNullOrEmpty(view.B2BCustomerId), "", GBasic.GGBasic.GetCodeFromId(view.B2BCustomerId).Value)
        order.SendToHome.Value = (view.DeliveryMode = OrderDeliveryModeEnum.DELIVERY)
        If view.DeliveryDateUnknown Then
            order.ExpectedSaleDate.Value = GGlobal.UnknownDate
        Else
            order.ExpectedSaleDate.Value = view.DeliveryDate
        End If
        order.SaleCashDeskModel.Value = If(view.LocationId, "")
        order.Address1.Value = If(view.Address1, "")
        order.Address2.Value = If(view.Address2, "")
        order.Address3.Value = If(view.Address3, "")
        order.PostCode.Value = If(view.ZipCode, "")
        order.Town.Value = If(view.Town, "")
        order.Country_ListCode.Value = If(view.CountryId, "")
    End Sub

End Class
