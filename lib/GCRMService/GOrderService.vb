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

    ''' <summary>
    ''' An order captured now, for today, not stored yet: its code is given when it is first saved.
    ''' </summary>
    Public Function CreateNewOrder(ByVal login As LoginView) As OrderView
        Dim view As New OrderView()
        view.Status = OrderStatusEnum.Captured
        view.OrderDate = Today
        view.RegistrationDate = Now
        view.DeliveryDateUnknown = True
        Return view
    End Function

    ''' <summary>
    ''' A payment captured now, for today, in the main currency, not stored yet: its code is given
    ''' when it is first saved.
    ''' </summary>
    Public Function CreateNewOrderPayment(ByVal login As LoginView) As OrderPaymentView
        Dim view As New OrderPaymentView()
        view.Status = OrderStatusEnum.Captured
        view.OrderPaymentDate = Today
        view.RegistrationDate = Now
        view.ValidityEndDateUnknown = True
        Dim mainCurrency As CurrencyView = GCurrencyService.MyInstance.GetMainCurrency()
        If mainCurrency IsNot Nothing Then view.CurrencyId = mainCurrency.Id
        Return view
    End Function

    ''' <summary>
    ''' The payment types of GData for the payment window, id FormatId(company, code).
    ''' </summary>
    Public Function GetListItem(ByVal login As LoginView, ByVal orderPayment As OrderPaymentView, ByVal dataList As OrderPaymentDataListEnum) As ShortView()
        If dataList <> OrderPaymentDataListEnum.PaymentType Then Return Nothing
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
    ''' The choice lists of the order window: the lists DallaBex's configuration names (countries,
    ''' sources, order statuses as rejection reasons), the cash desk models where orders are
    ''' collected and the contract customers.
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
                Return GGlobal.GetB2BCustomers(New GBasic.GBString(login.CompanyId))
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
    ''' Stores an order: one without id is added to the current orders under a new code of this
    ''' cash desk (the view then carries its id), else the stored order is changed.
    ''' </summary>
    Public Overrides Function UpdateObject(ByVal login As LoginView, ByVal baseObject As BaseView) As ValidationView
        If TypeOf baseObject Is OrderPaymentView Then Return UpdatePayment(login, DirectCast(baseObject, OrderPaymentView))
        Dim view As OrderView = TryCast(baseObject, OrderView)
        If view Is Nothing Then Return Nothing
        Dim order As New DallaBex.GOrder()
        Dim ok As Boolean
        If String.IsNullOrEmpty(view.Id) Then
            order.CompanyCode.Value = login.CompanyId
            order.Code.Value = GGlobal.NewCode(GGlobal.MyGGC.LastOrderCode)
            order.InsertDate.Value = view.RegistrationDate
            FromView(view, order)
            ok = order.AddNew(True)
            If ok Then
                GGlobal.MyGGC.LastOrderCode = GGlobal.MyGGC.LastOrderCode + 1
                view.Id = ToView(order, DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent).Id
                view.InternalReference = order.Code.Value
            End If
        Else
            ok = order.Find(WorkTableFromId(view.Id), GBasic.GGBasic.GetCompanyCodeFromId(view.Id), GBasic.GGBasic.GetCodeFromId(view.Id))
            If ok Then
                FromView(view, order)
                ok = order.Update(True)
            End If
        End If
        Return New ValidationView(ok, If(ok, String.Empty, GGlobal.GetExceptionString()))
    End Function

    ''' <summary>
    ''' Stores a payment as UpdateObject stores an order; its amount in the main currency is the
    ''' currency amount at GData's rate.
    ''' </summary>
    Private Function UpdatePayment(ByVal login As LoginView, ByVal view As OrderPaymentView) As ValidationView
        Dim payment As New DallaBex.GPaymentOrder()
        Dim ok As Boolean
        If String.IsNullOrEmpty(view.Id) Then
            payment.CompanyCode.Value = login.CompanyId
            payment.Code.Value = GGlobal.NewCode(GGlobal.MyGGC.LastPayOrderCode)
            payment.InsertDate.Value = view.RegistrationDate
            FromView(view, payment)
            ok = payment.AddNew(True)
            If ok Then
                GGlobal.MyGGC.LastPayOrderCode = GGlobal.MyGGC.LastPayOrderCode + 1
                view.Id = ToView(payment, DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent).Id
                view.InternalReference = payment.Code.Value
            End If
        Else
            ok = payment.Find(PaymentWorkTableFromId(view.Id), GBasic.GGBasic.GetCompanyCodeFromId(view.Id), GBasic.GGBasic.GetCodeFromId(view.Id))
            If ok Then
                FromView(view, payment)
                ok = payment.Update(True)
            End If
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
        view.OrderPaymentDate = payment.PaymentDate.Value
        view.RegistrationDate = payment.InsertDate.Value
        If Not payment.EncashDate.DateIsNull() Then view.EncashmentDate = payment.EncashDate.Value
        view.ValidityEndDateUnknown = payment.EndValidityDate.Value <= GGlobal.UnknownDate
        If Not view.ValidityEndDateUnknown Then view.ValidityEndDate = payment.EndValidityDate.Value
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
    ''' Prints the delivery letters, the non-conformity letters or the labels of the orders: one
    ''' Crystal report of the configured template, a row per order with the customer it goes to and
    ''' the address (the delivery address of an order sent home, else the customer's). Mails, data
    ''' exports and issuing reports are not produced here. A report that cannot be loaded or
    ''' printed gives the engine's message.
    ''' </summary>
    Public Function ProduceLettersAndLabels(ByVal login As LoginView, ByVal letterAndLabel As OrderLetterAndLabelEnum, ByVal orderIds As String(), ByVal manual As Boolean) As ValidationView
        Dim configuration As LetterConfigurationView = GLetterService.MyInstance.GetLetterConfiguration()
        Dim template As String
        Select Case letterAndLabel
            Case OrderLetterAndLabelEnum.DeliveryLetter
                template = configuration.ReservationLetterTemplate
            Case OrderLetterAndLabelEnum.NonConformityLetter
                template = configuration.NonconformityLetterTemplate
            Case OrderLetterAndLabelEnum.Label
                template = configuration.LabelTemplate
            Case Else
                Return Nothing
        End Select
        Dim letters As New System.Data.DataTable("Letter")
        For Each column As String In New String() {"OrderReference", "ExternalReference", "OrderDate", "Customer", "Address1", "Address2", "Address3", "ZipCode", "Town", "Country"}
            letters.Columns.Add(column)
        Next
        For Each orderId As String In orderIds
            Dim order As OrderView = TryCast(GetFullView(login, orderId), OrderView)
            If order Is Nothing Then Continue For
            Dim customer As B2CCustomerView = TryCast(GB2CCustomerService.MyInstance.GetFullView(login, order.B2CCustomerId), B2CCustomerView)
            Dim customerName As String = If(customer Is Nothing, "", customer.StringRepresentation)
            If order.DeliveryMode = OrderDeliveryModeEnum.DELIVERY OrElse customer Is Nothing Then
                letters.Rows.Add(order.InternalReference, order.ExternalReference, order.OrderDate.ToShortDateString(), customerName, order.Address1, order.Address2, order.Address3, order.ZipCode, order.Town, order.CountryId)
            Else
                letters.Rows.Add(order.InternalReference, order.ExternalReference, order.OrderDate.ToShortDateString(), customerName, customer.Address1, customer.Address2, customer.Address3, customer.ZipCode, customer.Town, customer.CountryId)
            End If
        Next
        Dim report As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
        Try
            report.Load(System.IO.Path.Combine(GGlobal.MyGBasic.GPath, If(template, "")))
            report.SetDataSource(letters)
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
        view.Status = If(status = DallaBex.GMOrder.StatusEnum.Closed, OrderStatusEnum.Closed, OrderStatusEnum.Pending)
        view.InternalReference = order.Code.Value.Trim()
        view.ExternalReference = order.ExternalRef.Value.Trim()
        view.SourceId = order.OrderSource_ListCode.Value.Trim()
        view.OrderDate = order.OrderDate.Value
        view.RegistrationDate = order.InsertDate.Value
        If Not order.EditionDate.DateIsNull() Then view.IssuingDate = order.EditionDate.Value
        view.RejectionReasonId = order.Status_ListCode.Value.Trim()
        view.Comment = order.Comment.Value.Trim()
        view.Voucher = order.Voucher.Value.Trim()
        view.B2CCustomerId = GBasic.GGBasic.FormatId(order.CompanyCode.Value.Trim(), order.Client_Code.Value.Trim())
        If order.ContractCustomer_Code.Value.Trim() <> "" Then
            view.B2BCustomerId = GBasic.GGBasic.FormatId(order.ContractCustomer_CompanyCode.Value.Trim(), order.ContractCustomer_Code.Value.Trim())
        End If
        view.DeliveryMode = If(order.SendToHome.Value, OrderDeliveryModeEnum.DELIVERY, OrderDeliveryModeEnum.COLLECT)
        view.DeliveryDateUnknown = order.ExpectedSaleDate.Value <= GGlobal.UnknownDate
        If Not view.DeliveryDateUnknown Then view.DeliveryDate = order.ExpectedSaleDate.Value
        view.LocationId = order.SaleCashDeskModel.Value.Trim()
        view.Address1 = order.Address1.Value.Trim()
        view.Address2 = order.Address2.Value.Trim()
        view.Address3 = order.Address3.Value.Trim()
        view.ZipCode = order.PostCode.Value.Trim()
        view.Town = order.Town.Value.Trim()
        view.CountryId = order.Country_ListCode.Value.Trim()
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
