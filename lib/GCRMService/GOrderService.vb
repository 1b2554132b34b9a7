Option Explicit On
Option Strict On

''' <summary>
''' The orders of the CRM on DallaBex's orders (GOrder): a pending order lies in the current
''' orders, a closed one in the edited orders; the id is the one DallaBex's order views build,
''' FormatId("Order", status, company, code).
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
