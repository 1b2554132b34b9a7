' Makes a printer driver that prints nothing and instead books tickets as orders with a remote
' contractor web service, or cancels them there. Edit builds a main ticket from the request: price
' group, optional contract customer, the data carrier read from the request's extra info, and
' permission serial numbers from access control data. Every other ticket code of the request
' becomes a linked ticket, and all of them go into one order with a nested item tree. Cancel looks
' up a stored order item through an id in the request's extra info and cancels its first ticket
' item. Init loads the ini file, message file and printer parameter. GetStatus loads partner and
' contract and gives the service client its URL and credentials.
Imports GWSDTACommon

Public Class GGDrvDTA
    Inherits GDevice.GPrinterDriver

    ''' <summary>
    ''' Built over Config in the constructor; InitParam fills the user company code, service URL and
    ''' printer id, then loads the rest.
    ''' </summary>
    Public DriverParam As GDriverParam
    ''' <summary>
    ''' Bound to the season's or the default GDrvDTA.ini file by Init.
    ''' </summary>
    Private Config As New GBasic.GConfig

    ''' <summary>
    ''' Replaced by a fresh client whenever GetStatus reaches InitContractorService, which sets its
    ''' URL and authentication header.
    ''' </summary>
    Private ContractorService As New GWSDTACommon.ContractorService
    ''' <summary>
    ''' Loaded by GetStatus; supplies the service credentials and the DepotAllowed flag that
    ''' GetTicket checks.
    ''' </summary>
    Private PartnerContract As New GDta.GPartnerContract
    ''' <summary>
    ''' Loaded by GetStatus and passed to the order item lookups used for cancelling.
    ''' </summary>
    Private Partner As New GDta.GPartner

    ''' <summary>
    ''' Working ticket that carries the service ids for one ticket code; the main ticket holds the
    ''' request's other codes in LinkedTickets, one level deep.
    ''' </summary>
    Private Class GTmpTicket
        Inherits GData.GTicket

        Public Usage As Int16
        Public IsDepotTicket As Boolean = False
        Public ProductId As String
        Public ConsumerCategoryId As String
        Public PriceCategoryId As String
        Public DataCarrier As DataCarrierDescriptor
        Public PublishedTicket As GDta.GPublishedTicket
        Public RTicketCode As GDevice.GRTicketCode
        Public Upid As String
        Public LinkedTickets As New List(Of GTmpTicket)
    End Class

    ''' <summary>
    ''' Carries the exact request status to report; EditTicket and CancelTicket catch it and return
    ''' that status instead of ComponentError.
    ''' </summary>
    Private Class RequestExeption
        Inherits Exception
        Private _status As GDevice.GDeclaration.ERequestStatus
        Public ReadOnly Property status() As GDevice.GDeclaration.ERequestStatus
            Get
                status = _status
            End Get
        End Property
        Public Sub New(ByVal status As GDevice.GDeclaration.ERequestStatus)
            _status = status
        End Sub
    End Class

    Public Sub New(ByVal Printer As GDevice.GPrinter)
        MyBase.New(Printer)
        DriverParam = New GDriverParam(Config)
    End Sub

    ''' <summary>
    ''' StringToPrint is always empty. The request is saved as Processing before any work, so its
    ''' state is visible while the service call runs, and saved again with the final status; only
    ''' success counts one printed item.
    ''' </summary>
    Public Overrides Function Edit(ByVal Request As GDevice.GRequest, ByRef StringToPrint As String) As GDevice.GDeclaration.ERequestStatus
        StringToPrint = ""
        Request.Status = GDevice.GDeclaration.ERequestStatus.Processing
        Request.UpdateInProcess()
        Request.Status = EditTicket(Request)
        If Request.Status = GDevice.GDeclaration.ERequestStatus.ERSSuccess Then
            Request.NumberOfPrinted = 1
        End If
        Request.UpdateInProcess()
        Return Request.Status
    End Function
    ''' <summary>
    ''' Duplicate requests skip booking and report success. Otherwise one order is booked, and a
    ''' single unsuccessful flag on any plain item or on any ticket item of a ticket item turns the
    ''' result into RequestError. A RequestExeption returns its own status; any other exception
    ''' gives ComponentError.
    ''' </summary>
    Private Function EditTicket(ByVal Request As GDevice.GRequest) As GDevice.GDeclaration.ERequestStatus
        Try
            Dim success As Boolean = True
            Dim mainTicket As GTmpTicket = GetMainTicket(Request)
            If Not Request.IsDuplicate Then
                Dim orderConfirmation() As OrderConfirmation = ContractorService.BookOrders(GetOrderInfos(mainTicket).ToArray)
                ' Only the first confirmation is read, because GetOrderInfos always sends exactly
                ' one OrderInformation.
                For Each oie As AbstractOrderItemConfirmation In orderConfirmation(0).OrderItemConfirmations
                    If TypeOf oie Is OrderItemConfirmation Then
                        If Not CType(oie, OrderItemConfirmation).OrderError.SuccessfulFlag Then
                            success = False
                        End If
                    ElseIf TypeOf oie Is TicketOrderItemConfirmation Then
                        Dim toic As TicketOrderItemConfirmation = CType(oie, TicketOrderItemConfirmation)
                        For Each ticketOrderItemConfirmation As TicketItemConfirmation In toic.TicketItemConfirmations
                            If Not ticketOrderItemConfirmation.OrderError.SuccessfulFlag Then
                                success = False
                            End If
                        Next
                    End If
                Next
            End If
            If success Then
                Return GDevice.GDeclaration.ERequestStatus.ERSSuccess
            Else
                Return GDevice.GDeclaration.ERequestStatus.RequestError
            End If
        Catch ex As RequestExeption
            Return ex.status
        Catch ex As Exception
            Return GDevice.GDeclaration.ERequestStatus.ComponentError
        End Try
    End Function

    ''' <summary>
    ''' Builds one OrderInformation whose order has a new GUID, the current time, empty voucher and
    ''' payment codes and seller "-". The order holds only the main ticket's item, and the linked
    ''' tickets' items hang below it: a main ticket with two linked tickets gives order.OrderItems
    ''' of length 1, whose OrderItems has length 2.
    ''' </summary>
    Private Function GetOrderInfos(ByVal Ticket As GTmpTicket) As List(Of OrderInformation)
        Dim orderInfos As New List(Of OrderInformation)()
        Dim orderInfo1 As New OrderInformation()

        Dim order As New Order()
        Dim seller As New Seller()

        order.Date = Now()
        order.Id = Guid.NewGuid().ToString()
        order.VoucherNumber = ""
        order.PaymentTransactionCode = ""

        seller.TicketSellerID = "-"

        orderInfo1.Seller = seller
        orderInfo1.Order = order
        orderInfos.Add(orderInfo1)

        Dim seleItem As New OrderItem()
        seleItem = GetOrderItem(Ticket)
        Dim l As New List(Of OrderItem)
        For Each t As GTmpTicket In Ticket.LinkedTickets
            l.Add(GetOrderItem(t))
        Next
        ' With no linked tickets this is an empty array, not Nothing.
        seleItem.OrderItems = l.ToArray

        Dim oiList As New List(Of OrderItem)
        oiList.Add(seleItem)

        order.OrderItems = oiList.ToArray

        Return orderInfos
    End Function

    Private Function GetOrderItem(ByVal Ticket As GTmpTicket) As OrderItem
        ' Not binds tighter than And, so this reads (not printable) and (validity type 0); only
        ' then is a plain OrderItem used. Otherwise a TicketOrderItem valid from now carries one
        ' ticket item. Both parts are always evaluated.
        If Not Ticket.Printable.Value And Ticket.ValidityDateType = 0 Then
            GetOrderItem = New OrderItem
        Else
            GetOrderItem = New TicketOrderItem
            With CType(GetOrderItem, TicketOrderItem)
                .IsDepotTicket = Ticket.IsDepotTicket
                .ValidFrom = Now
                .ValidFromSpecified = True
                .TicketItems = New TicketItem() {GetTicketItem(Ticket)}
            End With

        End If
        With GetOrderItem
            ' The id is the GUID that GetMainTicket stored on the request's ticket code, so the
            ' booked item can be traced back to it.
            .Id = Ticket.RTicketCode.OrderItemId
            .ProductId = Ticket.ProductId
            .ConsumerCategoryId = Ticket.ConsumerCategoryId
            .PriceCategoryId = Ticket.PriceCategoryId
            .OrderType = OrderTypeCode.TICKET_PRODUCTION
            ' Booked at zero CHF with quantity 1; the service receives no price.
            .UnitPrice = New Money(0D, CurrencyCodeEnum.CHF)
            .Quantity = 1
        End With
    End Function
    ''' <summary>
    ''' For each non-empty ticket code that has access control data, this sets the domain number and
    ''' two ids built from company id, cash desk and control number. With chip A1, company 5, cash
    ''' desk K2 and control 17 the UPID is 5_K2_17 and the serial number is A1-5-K2-17. Codes
    ''' without data keep their values.
    ''' </summary>
    Private Sub SetPermissionSerialNumber(ByVal Request As GDevice.GRequest, ByVal DataCarrier As GWSDTACommon.DataCarrierDescriptor)
        Dim acsControlData As GSDControl.GFindControlDataSki370Answer
        For Each rtc As GDevice.GRTicketCode In Request.RTicketsCodes
            If String.IsNullOrEmpty(rtc.TicketCode) Then Continue For
            ' Cleared each pass so a failed lookup cannot reuse the previous code's data.
            acsControlData = Nothing
            If GSDControlGSDGlobal_definst.GGSDC.FindControlData(Request, rtc.TicketCode, acsControlData) Then
                rtc.DomainNumber = acsControlData.ACSkiCustomerType.SDDomainCode
                rtc.PermissionUPID = (acsControlData.ACSkiDomainEmit.SDCompanyID.ToString() & "_" & Request.CashDeskCode.Value & "_" & Request.GetControlNumber.ToString)
                rtc.PermissionSerialNumber = (DataCarrier.ChipId & "-" & acsControlData.ACSkiDomainEmit.SDCompanyID.ToString() & "-" & Request.CashDeskCode.Value & "-" & Request.GetControlNumber.ToString)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Each ticket item gets a new GUID and the shared data carrier as identification. A permission
    ''' serial number is sent only when SetPermissionSerialNumber produced one for the ticket code.
    ''' </summary>
    Private Function GetTicketItem(ByVal Ticket As GTmpTicket) As TicketItem
        GetTicketItem = New TicketItem
        With GetTicketItem
            .Id = System.Guid.NewGuid().ToString()
            .Identifications = New Identification() {Ticket.DataCarrier}
            .IsBookingWithoutDatacarrier = False
            If Not String.IsNullOrEmpty(Ticket.Upid) Then
                .PermissionSerialNumber = Ticket.Upid
            End If
        End With
    End Function

    ''' <summary>
    ''' Order matters here: CheckDataCarrier must fill ChipId before SetPermissionSerialNumber
    ''' builds serials from it, and those serials are read back as Upid below. A missing price
    ''' group, or a contract customer code that cannot be found, gives NotSaleableTicket. Without a
    ''' contract customer code an empty customer object is passed on.
    ''' </summary>
    Private Function GetMainTicket(ByVal Request As GDevice.GRequest) As GTmpTicket
        Dim gpg As GData.GPriceGroup = GData.GDataProxy.GetPriceGroup(Request.CompanyCode, Request.PriceGroupCode)
        If gpg Is Nothing Then Throw New RequestExeption(GDevice.GDeclaration.ERequestStatus.NotSaleableTicket)

        Dim gcc As New GData.GContractCustomer()
        If Request.ContractCustomerCode.Value <> "" Then
            gcc = GData.GDataProxy.GetContractCustomer(Request.CompanyCode, Request.ContractCustomerCode)
            If gcc Is Nothing Then Throw New RequestExeption(GDevice.GDeclaration.ERequestStatus.NotSaleableTicket)
        End If

        Dim dcd As New DataCarrierDescriptor
        CheckDataCarrier(Request, dcd)
        ' Stored on the request as chip id and serial number joined by "-".
        Request.SerialNumber.Value = dcd.ChipId & "-" & dcd.SerialNumber
        SetPermissionSerialNumber(Request, dcd)

        Dim Ticket As GTmpTicket = Nothing
        For Each rtc As GDevice.GRTicketCode In Request.RTicketsCodes
            Dim t As GTmpTicket = GetTicket(gpg, gcc, dcd, rtc)
            t.RTicketCode = rtc
            ' Each ticket code gets a fresh order item GUID, stored on the request's own ticket
            ' code object.
            t.RTicketCode.OrderItemId = System.Guid.NewGuid().ToString
            t.Upid = rtc.PermissionSerialNumber
            ' The code equal to the request's ticket code becomes the main ticket; every other
            ' code is appended to its LinkedTickets.
            If Request.TicketCode.Value = rtc.TicketCode Then Ticket = t Else Ticket.LinkedTickets.Add(t)
        Next
        Return Ticket
    End Function
    ''' <summary>
    ''' The ticket code is split into code and usage under the partner's company code. The ticket is
    ''' then looked up in the price group and its published ticket for the configured partner and
    ''' contract; either one missing gives NotSaleableTicket. The product, consumer and price
    ''' category ids sent to the service come from the published ticket.
    ''' </summary>
    Private Function GetTicket(ByVal pg As GData.GPriceGroup, ByVal cc As GData.GContractCustomer, ByVal dcd As GWSDTACommon.DataCarrierDescriptor, ByVal RTicketCode As GDevice.GRTicketCode) As GTmpTicket
        Dim found As Boolean = True
        GetTicket = New GTmpTicket
        GetTicket.CompanyCode.Value = DriverParam.Partner_CompanyCode.Value
        With New GBasic.GTicketCodeUsage(DriverParam.Partner_CompanyCode.Value, RTicketCode.TicketCode)
            GetTicket.Code.Value = .Code
            GetTicket.Usage = .Usage
        End With
        found = GDataGDGlobal_definst.GD.FindTicketWithoutKeyInPG(pg.CompanyCode, pg.Code, GetTicket.CompanyCode, GetTicket.Code, GetTicket.Usage, GetTicket)
        If Not found Then Throw New RequestExeption(GDevice.GDeclaration.ERequestStatus.NotSaleableTicket)

        Dim pt As New GDta.GPublishedTicket
        With DriverParam
            found = pt.Find(.Partner_CompanyCode, .Partner_CompanyCode, .Partner_Code, .Contract_CompanyCode, .Contract_Code, GetTicket.CompanyCode, GetTicket.Code, GetTicket.Usage, pg.CompanyCode, pg.Code)
        End With
        If Not found Then Throw New RequestExeption(GDevice.GDeclaration.ERequestStatus.NotSaleableTicket)

        ' The depot flag is set only for controlled tickets when access control is active. It
        ' needs an existing product that allows depot and a contract that allows it; otherwise it
        ' stays False.
        If pt.IsControlled.Value And Not GSDControl.GAccessControl.CurrentAccessControl Is Nothing Then
            Dim agpf As New GSDControl.GProductFilter
            agpf.Ticket = GetTicket
            agpf.PriceGroup = pg
            agpf.TicketUsage = GetTicket.Usage
            agpf.ContractCustomer = cc
            Dim product As GSDControl.GProductView = GSDControl.GAccessControl.CurrentAccessControl.GetAccessControlProduct(agpf)
            GetTicket.IsDepotTicket = (Not product Is Nothing AndAlso product.IsDepotAllowed AndAlso PartnerContract.DepotAllowed.Value)
        End If
        GetTicket.PriceCategoryId = pt.PriceCategoryID.Value
        GetTicket.ProductId = pt.ProductID.Value
        GetTicket.ConsumerCategoryId = pt.ConsumerCategoryID.Value

        GetTicket.DataCarrier = dcd
        GetTicket.PublishedTicket = pt
    End Function
    ''' <summary>
    ''' The raw data carrier value comes from the request extra info named by the configured company
    ''' and code; without it the ticket is not saleable. CheckSerialNumber fills ChipId,
    ''' SerialNumber and the Luhn value on the descriptor, and a rejected value gives
    ''' DataCarrierError.
    ''' </summary>
    Private Sub CheckDataCarrier(ByVal Request As GDevice.GRequest, ByRef DataCarrier As DataCarrierDescriptor)
        Dim Luhn As Integer
        Dim DataCarrierInfo As GDevice.GRMoreInfo = Request.FindMoreInfo(DriverParam.DataCarrierInfoCompanyCode.Value, DriverParam.DataCarrierInfoCode.Value)
        If DataCarrierInfo Is Nothing Then Throw New RequestExeption(GDevice.GDeclaration.ERequestStatus.NotSaleableTicket)
        If Not GSDControl.GGSDControl.CheckSerialNumber(DataCarrierInfo.Value, DataCarrier.ChipId, DataCarrier.SerialNumber, Luhn) Then Throw New RequestExeption(GDevice.GDeclaration.ERequestStatus.DataCarrierError)
        DataCarrier.LuhnNumber = Luhn
    End Sub

    Private Function FindOrderItem(ByVal OrderItemId As String, ByRef OrderItem As GDta.GOrderItem) As Boolean
        Dim order As New GDta.GOrder
        ' OrElse means the Nothing test runs only after a successful lookup; both failures return
        ' False.
        If Not Partner.GetOrderItemData(New GBasic.GBString(OrderItemId), order, OrderItem) OrElse OrderItem Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Follows the same status flow as Edit: Processing is saved first and the final status after,
    ''' and success counts one printed item.
    ''' </summary>
    Public Overrides Function Cancel(ByVal Request As GDevice.GRequest) As GDevice.GDeclaration.ERequestStatus
        Request.Status = GDevice.GDeclaration.ERequestStatus.Processing
        Request.UpdateInProcess()
        Request.Status = CancelTicket(Request)
        If Request.Status = GDevice.GDeclaration.ERequestStatus.ERSSuccess Then
            Request.NumberOfPrinted = 1
        End If
        Request.UpdateInProcess()
        Return Request.Status
    End Function
    ''' <summary>
    ''' When there is nothing to cancel, the service is not called and the result is success.
    ''' Otherwise success needs the service to return an empty, non-null error array. On failure the
    ''' first error message is copied to the request's StatusText.
    ''' </summary>
    Private Function CancelTicket(ByVal Request As GDevice.GRequest) As GDevice.GDeclaration.ERequestStatus
        Try
            Dim lTicketItemIdentifier As List(Of TicketItemIdentifier) = GetTicketItemIdentifiers(Request)
            Dim ceA() As CancelationError = Nothing
            Dim success As Boolean = True
            If lTicketItemIdentifier.Count > 0 Then
                ceA = ContractorService.CancelTicketItems(lTicketItemIdentifier.ToArray)
                ' Nothing fails, an empty array succeeds, and an array of two errors fails.
                success = Not (ceA Is Nothing OrElse ceA.Length <> 0)
            End If
            If success Then
                Return GDevice.GDeclaration.ERequestStatus.ERSSuccess
            Else
                If Not ceA Is Nothing AndAlso ceA.Length > 0 Then Request.StatusText = ceA(0).ErrorMessage
                Return GDevice.GDeclaration.ERequestStatus.RequestError
            End If
        Catch ex As RequestExeption
            Return ex.status
        Catch ex As Exception
            Return GDevice.GDeclaration.ERequestStatus.ComponentError
        End Try
    End Function
    ''' <summary>
    ''' Looks for the "OITID" extra info under the data carrier info company. If it is absent the
    ''' list stays empty; if the stored order item it names is not found, the result is
    ''' NotSaleableTicket.
    ''' </summary>
    Private Function GetTicketItemIdentifiers(ByVal Request As GDevice.GRequest) As List(Of TicketItemIdentifier)
        GetTicketItemIdentifiers = New List(Of TicketItemIdentifier)

        Dim OrderItemInfo As GDevice.GRMoreInfo = Request.FindMoreInfo(DriverParam.DataCarrierInfoCompanyCode.Value, "OITID")
        If OrderItemInfo IsNot Nothing Then
            Dim ticketItemId As TicketItemIdentifier

            Dim oi As GDta.GDTAPersist.AbstractOrderItem = GDta.GDTAPersist.AbstractOrderItem.Retrieve(Partner, OrderItemInfo.Value, GDta.GDTAPersist.PersistenceDepthEnum.AggregatesDepth)
            If oi Is Nothing Then Throw New RequestExeption(GDevice.GDeclaration.ERequestStatus.NotSaleableTicket)

            ticketItemId = GetTicketItemIdentifier(oi)
            If Not ticketItemId Is Nothing Then GetTicketItemIdentifiers.Add(ticketItemId)
        End If
    End Function

    ''' <summary>
    ''' Only ticket order items give an identifier; plain items return Nothing, so the cancel
    ''' succeeds without a service call. Only the first ticket item is used, and one already
    ''' cancelled gives CanceledTicket. The cancellation price is zero CHF.
    ''' </summary>
    Private Function GetTicketItemIdentifier(ByVal oi As GDta.GDTAPersist.AbstractOrderItem) As TicketItemIdentifier
        GetTicketItemIdentifier = Nothing
        If TypeOf oi Is GDta.GDTAPersist.TicketOrderItem Then
            Dim o As GDta.GDTAPersist.TicketOrderItem = CType(oi, GDta.GDTAPersist.TicketOrderItem)

            GetTicketItemIdentifier = New TicketItemIdentifier
            If o.TicketItems(0).IsCanceled Then Throw New RequestExeption(GDevice.GDeclaration.ERequestStatus.CanceledTicket)
            With GetTicketItemIdentifier
                .CancelationPrice = New Money(0D, CurrencyCodeEnum.CHF)
                .TicketOrderItemID = oi.Id
                .TicketItems = New TicketIdentifier() {New TicketIdentifier(o.TicketItems(0).Id, o.TicketItems(0).ReservationNumber)}
            End With
        End If
    End Function

    ''' <summary>
    ''' Each subsystem Init runs only if the previous one succeeded. Then the ini file is chosen,
    ''' its Database/Message entry names a message file under G7Path, and InitParam runs last. A
    ''' failed step logs its init message and stops the chain.
    ''' </summary>
    Public Overrides Function Init(ByVal batchMode As Boolean, ByRef errorMsg As String) As Boolean
        Dim success As Boolean = True
        Dim messageFile As String = ""
        If success Then success = GBasicGBGlobal_definst.GB.Init()
        If success Then success = GDeviceGDevGlobal_definst.GDev.Init()
        If success Then success = GSDControlGSDGlobal_definst.GGSDC.Init()
        If success Then success = GUIGUIGlobal_definst.GU.Init()
        If success Then success = GDataGDGlobal_definst.GD.Init()
        If success Then success = GDta.GGDta.Init()
        Dim FileName As String
        If success Then
            If GBasicGBGlobal_definst.GB.ActiveSeasonCode <> "" Then
                ' With an active season, LocalIni\<season> is created if needed. The default
                ' GDrvDTA.ini is copied there only when no seasonal copy exists, so an existing
                ' one is never overwritten.
                If Not System.IO.Directory.Exists(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode)) Then MkDir(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode))
                If Dir(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode), "GDrvDTA.ini")) = "" Then FileCopy(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni\GDrvDTA.ini"), GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode), "GDrvDTA.ini"))
                FileName = GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode), "GDrvDTA.ini")
            Else
                FileName = GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni\GDrvDTA.ini")
            End If
            Config.Init(FileName)
        End If
        If success Then
            success = Config.ReadString("Database", "Message", "", messageFile, False)
            If Not success Then GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMConfigError) & " " & "GDrvDTA.ini", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End If
        If success Then
            success = MMessage.Init(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.G7Path, messageFile))
            If Not success Then GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMMessageError) & " GDrvDTA", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End If
        If success Then success = InitParam()
        Return success
    End Function

    ''' <summary>
    ''' Any failed step reports Offline: invalid parameters, a partner contract or partner that
    ''' cannot be found, or GetVersion throwing. GetVersion serves as the connectivity probe after
    ''' the client has been rebuilt with current credentials.
    ''' </summary>
    Public Overrides Function GetStatus() As GDevice.GDeclaration.ERequestStatus
        Dim success As Boolean = True
        Dim e As Exception
        If success Then success = DriverParam.IsValid
        If success Then
            With DriverParam
                success = PartnerContract.Find(.Partner_CompanyCode, .Partner_Code, .Contract_CompanyCode, .Contract_Code)
                If success Then success = Partner.Find(.Partner_CompanyCode, .Partner_Code)
            End With
            If success Then Me.InitContractorService()
        End If
        If success Then
            Try
                ContractorService.GetVersion()
            Catch ex As Exception
                e = ex
                success = False
            End Try
        End If
        If success Then Return GDevice.GDeclaration.ERequestStatus.ERSSuccess Else Return GDevice.GDeclaration.ERequestStatus.Offline
    End Function
    ''' <summary>
    ''' Accepts a server certificate only when SSL validation found no policy errors.
    ''' </summary>
    Private Function getResponse(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicy As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicy = System.Net.Security.SslPolicyErrors.None
    End Function
    ''' <summary>
    ''' The printer parameter must start with the literal URL, followed by the user company code and
    ''' then the service URL, optionally preceded by a {id} printer id. A non-numeric id leaves
    ''' PrinterId at 0. The URL must be well formed, either relative or absolute, and the company
    ''' code non-empty; otherwise the raw parameter is logged and False returned.
    ''' </summary>
    Private Function InitParam() As Boolean
        Dim success As Boolean = True

        Dim pa As New GBasic.GBString()
        Dim UserCompanyCode As String = ""
        Dim URL As String = ""
        Dim PrinterId As Double = 0
        If success Then
            pa.Value = Printer.Param.Trim
            pa.Separate(",", UserCompanyCode, URL, CompareMethod.Binary)
            success = UserCompanyCode.ToUpper.Trim = "URL"
        End If
        If success Then
            pa.Value = URL.Trim
            Dim idAsString As String
            pa.Separate(",", UserCompanyCode, URL, CompareMethod.Binary)
            If URL.IndexOf("{"c) >= 0 Then
                URL = Trim(Mid(URL, URL.IndexOf("{"c) + 2))
                idAsString = Trim(Mid(URL, 1, URL.IndexOf("}"c)))
                If IsNumeric(idAsString) Then PrinterId = CType(idAsString, Double)
                URL = Trim(Mid(URL, URL.IndexOf(","c) + 2))
            End If
            success = System.Uri.IsWellFormedUriString(URL, System.UriKind.RelativeOrAbsolute) And UserCompanyCode.Length > 0
        End If
        If Not success Then
            GBasicGBGlobal_definst.GB.Error.InitWithString("Invalid driver parameters", GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Printer.Param, "", 0, "")
            Return False
        End If
        ' ServicePointManager is process-wide, so this callback applies to every HTTPS connection
        ' in the process, not only this driver's.
        System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf Me.getResponse)
        With DriverParam
            .UserCompanyCode.Value = UserCompanyCode
            .ContractorServiceURL.Value = URL
            .PrinterId = PrinterId
            .Load()
        End With
        Return True
    End Function
    ''' <summary>
    ''' Creates a new client so changed contract credentials take effect. The ContractorId sent is
    ''' the partner company code of the contract.
    ''' </summary>
    Private Sub InitContractorService()
        ContractorService = New GWSDTACommon.ContractorService
        ContractorService.Url = DriverParam.ContractorServiceURL.Value

        ContractorService.AuthenticationHeaderValue = New AuthenticationHeader()
        With ContractorService.AuthenticationHeaderValue
            .ClientId = PartnerContract.ClientID.Value
            .ContractorId = PartnerContract.Partner_CompanyCode.Value
            .UserName = PartnerContract.Login.Value
            .Password = PartnerContract.Password.Value
        End With
    End Sub

#Region "File Configuration"

    ''' <summary>
    ''' Shows the configuration form modally for this driver; the result is True whatever happens in
    ''' the form.
    ''' </summary>
    Public Overrides Function ConfigureAndTest(ByVal allowConfig As Boolean) As Boolean
        Dim frmConfigureAndTest As New frmConfigureAndTest
        With frmConfigureAndTest
            .driver = Me
            .allowConfig = allowConfig
            .ShowDialog()
        End With
        Return True
    End Function

    Public Overrides Sub DeleteConfig()
        DriverParam.Delete()
    End Sub
    Public Overrides Sub Dispose()

    End Sub
#End Region


End Class
