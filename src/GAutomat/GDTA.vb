' Connects the kiosk's sale flow to the DTA access-control and cash-desk services when the current
' access-control type is DTA mode. Outside that mode, each public member falls back to local
' behaviour or a neutral result. Init loads the sales and notification configurations into shared
' fields, and GetNotifications later depends on the notification one. Price lookups, transaction
' closing and carrier validation build Login, Shift and Transaction views from global kiosk state
' and pass them to the DTA services. GetReservations fetches an order into the shared _order field
' and prepares each item for sale; CommitReservedOrder and UpdateBarcodeId then act on that same
' order, so they must follow it.
Imports GKDLibCS
Imports GAutomat.GGlobal
''' <summary>
''' All members are Shared, so the configurations and the reservation order below exist once per
''' process and every caller sees the same _order.
''' </summary>
Friend Class GDTA

#Region "Fields"
    ''' <summary>
    ''' Sales-service configuration loaded by Init; if none is returned, Init fails.
    ''' </summary>
    Private Shared _config As GACDTA.GCConfig
    ''' <summary>
    ''' Optional notification configuration loaded by Init; if it stays Nothing, Init still succeeds
    ''' and GetNotifications answers NotConfigured.
    ''' </summary>
    Private Shared _notifCfg As GACDTA.GNotificationConfig
    ''' <summary>
    ''' Order fetched by the latest GetReservations; CommitReservedOrder and UpdateBarcodeId pass
    ''' this field to the service, so GetReservations must run before them.
    ''' </summary>
    Private Shared _order As GACDTA.GOrder
#End Region

#Region "Public methods"
    ''' <summary>
    ''' Returns True at once outside DTA mode. In DTA mode it first sets the global bDTAMode flag,
    ''' which stays set even if the rest fails, then requires a sales configuration and a successful
    ''' GGDTAServices init; otherwise it logs an error and returns False.
    ''' </summary>
    Public Shared Function Init() As Boolean
        If GSDControl.GAccessControl.CurrentAccessControlType = GSDControl.GAccessControl.AccessControlTypeEnum.DTAMode Then
            bDTAMode = True
            _config = GACDTA.GDataProxy.GetConfig()
            If _config Is Nothing Then
            Else
                Trace(SelraLia.TraceLevel.INFO, "SC:<{0}> User:<{1} Url:<{2}>", _config.ShortName, _config.UserName, _config.SalesServiceURL)
                ' The notification configuration is only traced; whether it loads or not, control
                ' goes on to the service init.
                _notifCfg = GACDTA.GDataProxy.GetNotificationConfig()
                If _notifCfg Is Nothing Then
                Else
                    Trace(SelraLia.TraceLevel.INFO, "ConfigurationService:<{0}> User:<{1} Url:<{2}>", _notifCfg.ShortName, _notifCfg.UserName, _notifCfg.ConfigurationServiceURL)
                End If
                If GDTAServices.GGDTAServices.MyInstance.Init() Then
                    Return True
                End If
            End If
            LogGError("Error GDTA.Init")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Same validation with no ticket and no price group; both are passed as Nothing and so are
    ''' left out of the log text.
    ''' </summary>
    Public Shared Function ValidateDataCarrier(datacarrier As RFDataCarrier) As GDeclaration.DTAValidateDataCarrierStatus
        Return ValidateDataCarrierWithTicketAndPriceGroup(datacarrier, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Outside DTA mode every carrier is accepted as OK. Otherwise the DTA access control validates
    ''' the carrier for the company and the optional ticket and price group, and the service's
    ''' identification outcome is mapped to the kiosk's status.
    ''' </summary>
    Public Shared Function ValidateDataCarrierWithTicketAndPriceGroup(datacarrier As RFDataCarrier, ticket As GData.GTicket, priceGroup As GData.GPriceGroup) As GDeclaration.DTAValidateDataCarrierStatus
        If GSDControl.GAccessControl.CurrentAccessControlType <> GSDControl.GAccessControl.AccessControlTypeEnum.DTAMode Then
            Return GDeclaration.DTAValidateDataCarrierStatus.OK
        End If
        ' A missing carrier or descriptor is reported as ExceptionHasOccured before the service is
        ' called.
        If datacarrier Is Nothing OrElse datacarrier.Descriptor Is Nothing Then
            LogError("ValidateDataCarrier Error: no data carrier has been read")
            Return GDeclaration.DTAValidateDataCarrierStatus.ExceptionHasOccured
        End If
        ' DirectCast throws InvalidCastException if the current access control is not a
        ' GAccessControlDTA; the DTA-mode check above is what this cast relies on.
        Dim dtaAccessControl = DirectCast(GSDControl.GAccessControl.CurrentAccessControl, GACDTA.GAccessControlDTA)
        Dim autStatus As GACDTA.SalesService.IdentificationValidationEnum
        ' validationView tells whether the call itself succeeded, while autStatus holds the
        ' identification outcome read below.
        Dim validationView = dtaAccessControl.ValidateDataCarrier(GGlobal.MyCompany.Code.Value,
                                                                  datacarrier,
                                                                  ticket,
                                                                  priceGroup,
                                                                  True,
                                                                  autStatus)
        ' Log text is the descriptor, then the ticket code followed by its MinUnit as an integer,
        ' then the price-group code; a ticket code T1 with MinUnit 2 appends " <T12>".
        Dim datacarrierString = datacarrier.Descriptor.ToString()
        If ticket IsNot Nothing Then
            datacarrierString += " <" + ticket.Code.Value + CStr(CInt(ticket.MinUnit)) + ">"
        End If
        If priceGroup IsNot Nothing Then
            datacarrierString += " <" + priceGroup.Code.Value + ">"
        End If
        ' At most one error is logged; the call's error message takes precedence over a
        ' non-success autStatus.
        If validationView.Value = False Then
            LogError("ValidateDataCarrier failed " + datacarrierString + vbNewLine + validationView.ErrorMessage)
        ElseIf autStatus <> GACDTA.SalesService.IdentificationValidationEnum.Success Then
            LogError("ValidateDataCarrier failed " + datacarrierString + vbNewLine + autStatus.ToString())
        End If
        ' A failed call returns before the Select, so autStatus is ignored in that case.
        If validationView.Value = False Then
            Return GDeclaration.DTAValidateDataCarrierStatus.ExceptionHasOccured
        End If
        Select Case autStatus
            Case GACDTA.SalesService.IdentificationValidationEnum.Success
                Return GDeclaration.DTAValidateDataCarrierStatus.OK
            ' Three identification outcomes collapse into one kiosk status; NoAuthorizedPool, for
            ' example, gives the same result as UnknownChipId.
            Case GACDTA.SalesService.IdentificationValidationEnum.UnknownChipId,
                 GACDTA.SalesService.IdentificationValidationEnum.NoAuthorizedPool,
                 GACDTA.SalesService.IdentificationValidationEnum.ChipIdDenied
                Return GDeclaration.DTAValidateDataCarrierStatus.ChipID_not_supported_by_Contractor
            Case GACDTA.SalesService.IdentificationValidationEnum.NoServiceForProduct,
                 GACDTA.SalesService.IdentificationValidationEnum.ProductNotFound
                Return GDeclaration.DTAValidateDataCarrierStatus.ChipId_not_supported_by_Product
            Case GACDTA.SalesService.IdentificationValidationEnum.AlreadyIssuedProductOnMedia
                Return GDeclaration.DTAValidateDataCarrierStatus.Valid_Permission_on_same_Pool
            ' Any outcome not listed above maps to ExceptionHasOccured.
            Case Else
                Return GDeclaration.DTAValidateDataCarrierStatus.ExceptionHasOccured
        End Select
    End Function

    ''' <summary>
    ''' Closes the DTA transaction for a kiosk transaction code, attaching the info of the first
    ''' payment's ICARD detail when one exists. Returns True outside DTA mode. Returns False when
    ''' the transaction operation is not found or the service reports a failure. A Nothing result
    ''' from the service counts as success.
    ''' </summary>
    Public Shared Function CloseTransaction(transactionCode As Integer) As Boolean
        If GSDControl.GAccessControl.CurrentAccessControlType <> GSDControl.GAccessControl.AccessControlTypeEnum.DTAMode Then
            Return True
        End If
        Dim dtaServices = GDTAServices.GTransactionService.MyInstance
        Dim sopeTransaction = New GSale.GSOperation()
        ' The found operation supplies the id, amount and contract customer of the transaction
        ' view.
        If Not GSL.FindSOperationTransaction(transactionCode, sopeTransaction) Then
            LogGError("Transaction operation not found - transactionCode=" & transactionCode)
            Return False
        End If
        Dim info As String = Nothing
        Dim sopePayment = New GSale.GSOperation()
        ' Payment info is optional: without a payment operation or an ICARD detail, info stays
        ' Nothing and the close still goes ahead.
        If GSL.SCashState.FindFirstPaymentOperationFromTransaction(transactionCode, sopePayment) Then
            Dim sPaymentsMoreInfo = New List(Of GSale.GSPaymentMoreInfo)()
            sopePayment.FindAllSPaymentMoreInfos(sPaymentsMoreInfo, New GBasic.GBString("ICARD"))
            If sPaymentsMoreInfo IsNot Nothing And sPaymentsMoreInfo.Count > 0 Then
                ' When several ICARD details exist, only the first is sent.
                info = sPaymentsMoreInfo(0).Info.Value()
            End If
        End If
        Dim validationView = dtaServices.CloseTransactionWithAttributes(GetLogin(), GetShift(), GetTransaction(sopeTransaction), info)
        If validationView IsNot Nothing AndAlso validationView.Value = False Then
            LogError("Error GDTA.CloseTransaction " + validationView.Message)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' In DTA mode the service prices the ticket as a main product, with no main ticket and a link
    ''' quantity of 0. Otherwise the price group is read locally in the main currency for the start
    ''' date.
    ''' </summary>
    Public Shared Function FindPriceMainTicket(priceGroup As GData.GPriceGroup, ticket As GData.GTicket, usage As Short, startValidityDate As GBasic.GBDate, quantity As Short, ByRef price As Double) As Boolean
        If GSDControl.GAccessControl.CurrentAccessControlType = GSDControl.GAccessControl.AccessControlTypeEnum.DTAMode Then
            Return FindPriceDTA(priceGroup, Nothing, 0, ticket, usage, startValidityDate, quantity, 0, price)
        Else
            Dim pricelocal = New GBasic.GBDouble()
            ' The local result is copied to price even when the lookup returns False.
            Dim ret = priceGroup.FindPriceWithDate(ticket, usage, GD.MainCurrency.Code, startValidityDate, pricelocal, True)
            price = pricelocal.Value
            Return ret
        End If
    End Function

    ''' <summary>
    ''' In DTA mode the service prices the linked ticket under a product id combining main and
    ''' linked ticket. The local path uses neither the main ticket nor the quantities.
    ''' </summary>
    Public Shared Function FindPriceLinkTicket(priceGroup As GData.GPriceGroup, mainTicket As GData.GTicket, mainUsage As Short, ticket As GData.GTicket, usage As Short, startValidityDate As GBasic.GBDate, quantity As Short, linkQuantity As Short, ByRef price As Double) As Boolean
        If GSDControl.GAccessControl.CurrentAccessControlType = GSDControl.GAccessControl.AccessControlTypeEnum.DTAMode Then
            Return FindPriceDTA(priceGroup, mainTicket, mainUsage, ticket, usage, startValidityDate, quantity, linkQuantity, price)
        Else
            Return MTicket.FindPriceLinkTicket(priceGroup, ticket, usage, startValidityDate, price)
        End If
    End Function


    ''' <summary>
    ''' Asks the product-operation service to fill the unit price of an issue operation built for
    ''' the ticket within the current global transaction. Returns False when the call fails or the
    ''' service sets NoUnitPrice, and writes price only on success.
    ''' </summary>
    Private Shared Function FindPriceDTA(priceGroup As GData.GPriceGroup, mainTicket As GData.GTicket, mainUsage As Short, ticket As GData.GTicket, usage As Short, startValidityDate As GBasic.GBDate, quantity As Short, linkQuantity As Short, ByRef price As Double) As Boolean
        Dim dtaServices = GDTAServices.GProductOperationService.MyInstance
        Dim productOpeView = MakeProductOperationView(priceGroup, mainTicket, mainUsage, ticket, usage, startValidityDate, quantity, linkQuantity)
        ' Cleared before the call, so afterwards True can only come from the service's answer.
        productOpeView.NoUnitPrice = False
        Dim validation = dtaServices.SetProductUnitPrice(GetLogin(), GetShift(), GetTransaction(GGlobal.SOpeTransaction.TransactionCode), productOpeView)
        If validation Is Nothing OrElse validation.Value = False Then
            Return False
        End If
        If productOpeView.NoUnitPrice Then
            Return False
        End If
        price = Convert.ToDouble(productOpeView.UnitPrice)
        Return True
    End Function

    ''' <summary>
    ''' Login identity sent with each service call, built from the current company, cash-desk model,
    ''' cashier and language, always in CashDeskAutomaton mode; FormatId joins a company code with a
    ''' code into one id.
    ''' </summary>
    Private Shared Function GetLogin() As Torvozo.CashDeskServices.LoginView
        Dim loginView = New Torvozo.CashDeskServices.LoginView()
        With loginView
            .CompanyId = GGlobal.MyCompany.Code.Value
            .SaleProfileId = GBasic.GGBasic.FormatId(GGlobal.UI.CashDeskModel.CompanyCode, GGlobal.UI.CashDeskModel.Code)
            .UserId = GBasic.GGBasic.FormatId(GGlobal.UI.Cashier.CompanyCode, GGlobal.UI.Cashier.Code)
            .CultureId = GB.Language
            .LoginMode = Torvozo.CashDeskServices.LoginModeEnum.CashDeskAutomaton
        End With
        Return loginView
    End Function

    ''' <summary>
    ''' Describes the current cash state as the shift: its file name is both the id and the display
    ''' text, with its accounting date, and it is always marked adjustable and not adjusted.
    ''' </summary>
    Private Shared Function GetShift() As Torvozo.CashDeskServices.ShiftView
        Dim shiftView = New Torvozo.CashDeskServices.ShiftView()
        With shiftView
            .Id = GSL.SCashState.GetFileName()
            .StringRepresentation = .Id
            .AccountingDate = GSL.SCashState.AccountingDate.Value
            .IsAdjustable = True
            .IsAdjusted = False
        End With
        Return shiftView
    End Function

    ''' <summary>
    ''' Minimal view carrying only the code as id, used for pricing where no sale operation is at
    ''' hand.
    ''' </summary>
    Private Shared Function GetTransaction(transactionCode As Integer) As Torvozo.CashDeskServices.TransactionView
        Dim transactionView = New Torvozo.CashDeskServices.TransactionView()
        With transactionView
            .Id = transactionCode.ToString()
        End With
        Return transactionView
    End Function


    ''' <summary>
    ''' Full view from a sale operation; the B2B customer id is set only when a contract customer
    ''' code is present.
    ''' </summary>
    Private Shared Function GetTransaction(sope As GSale.GSOperation) As Torvozo.CashDeskServices.TransactionView
        Dim transactionView = New Torvozo.CashDeskServices.TransactionView()
        With transactionView
            .Id = sope.TransactionCode.ToString()
            If String.IsNullOrEmpty(sope.ContractCustomerCode.Value) = False Then
                .B2BCustomerId = GBasic.GGBasic.FormatId(sope.CompanyCode, sope.ContractCustomerCode)
            End If
            .Amount = sope.Amount.Value
        End With
        Return transactionView
    End Function

    ''' <summary>
    ''' Builds a new issue operation with a fresh GUID id. A main ticket turns the product id into a
    ''' combined id of main and linked product, while the product, consumer and validity category
    ''' ids always come from the ticket being priced.
    ''' </summary>
    Private Shared Function MakeProductOperationView(priceGroup As GData.GPriceGroup,
                                                     mainTicket As GData.GTicket,
                                                     mainUsage As Short,
                                                     ticket As GData.GTicket,
                                                     usage As Short,
                                                     startValidityDate As GBasic.GBDate,
                                                     quantity As Short, linkQuantity As Short) As Torvozo.CashDeskServices.ProductOperationView
        Dim prodOpe = New Torvozo.CashDeskServices.ProductOperationView()
        With prodOpe
            .Type = Torvozo.CashDeskServices.ProductOperationTypeEnum.Issue
            .Id = Guid.NewGuid().ToString()
            .StringRepresentation = "noname"
            .PriceCategoryId = GBasic.GGBasic.FormatId(priceGroup.CompanyCode, priceGroup.Code)
            If mainTicket Is Nothing Then
                .ProductId = GBasic.GGBasic.FormatId(ticket.CompanyCode, ticket.Code, usage)
            Else
                .ProductId = GBasic.GGBasic.FormatId(mainTicket.CompanyCode, mainTicket.Code, mainUsage, ticket.CompanyCode, ticket.Code, usage)
            End If
            .ProductCategoryId = GBasic.GGBasic.FormatId(ticket.ProductType_CompanyCode, ticket.ProductType_Code)
            .ConsumerCategoryId = GBasic.GGBasic.FormatId(ticket.CustomerType_CompanyCode, ticket.CustomerType_Code)
            .ValidityCategoryId = GBasic.GGBasic.FormatId(ticket.Unit_CompanyCode, ticket.Unit_Code, usage)
            .CurrencyId = GBasic.GGBasic.FormatId(GGlobal.UI.CompanyCode, GD.MainCurrency.Code)
            ' Left empty even for linked tickets; the link is carried by the combined product id
            ' and QuantityPerMainProduct.
            .MainProductOperationId = String.Empty
            .Quantity = quantity
            .QuantityPerMainProduct = linkQuantity
            .Deposit = GGlobal.UI.CashDesk.AutomatForceDeposit.Value
            .ValidityStartDate = startValidityDate.Value
            Dim validityEndDate = New GBasic.GBDate()
            ' An end date is sent only when the ticket computes one within the price group and it
            ' is not null; in every other case NoValidityEndDate is set instead.
            If ticket.CalculateStopValidityDateInPG(priceGroup, startValidityDate, usage, validityEndDate) AndAlso validityEndDate.DateIsNull() = False Then
                .ValidityEndDate = validityEndDate.Value
            Else
                .NoValidityEndDate = True
            End If
        End With
        Return prodOpe
    End Function

#Region "Reservation"


    ''' <summary>
    ''' Loads a reservation by number and prepares every order item for sale; the type decides
    ''' whether the number is sent as a web-shop number. Printable linked operations are prepared as
    ''' separate items and then returned to their parents. The first item that fails init, prepare
    ''' or validate ends the call with ErrInvalidProduct.
    ''' </summary>
    Public Shared Function GetReservations(type As GDeclaration.EReservationNumberType, reservationNumber As String) As GDeclaration.GetReservationsStatus
        If GSDControl.GAccessControl.CurrentAccessControlType <> GSDControl.GAccessControl.AccessControlTypeEnum.DTAMode Then
            LogError("GetReservation Error: Access Control is not DTA")
            Return GDeclaration.GetReservationsStatus.ErrDTANotConfigured
        Else
            Dim dtaAccessControl = DirectCast(GSDControl.GAccessControl.CurrentAccessControl, GACDTA.GAccessControlDTA)
            ' The result stays in _order for the later CommitReservedOrder and UpdateBarcodeId
            ' calls.
            _order = dtaAccessControl.GetReservation(GGlobal.MyCompany.Code.Value, reservationNumber, type = GDeclaration.EReservationNumberType.WebShopReservationNumber)
            If _order.ErrorCode <> GACDTA.GetOrderError.Success Then
                LogError("GetReservation Error: " + _order.ErrorCode.ToString())
                ' The service error code is returned directly, so its number is read as a
                ' GetReservationsStatus member.
                Return _order.ErrorCode
            Else
                Dim items = New List(Of GACDTA.GOrderItem)()
                Dim movedLinks = New List(Of KeyValuePair(Of GACDTA.GOrderItem, GACDTA.GOrderItem))()
                ' Each parent is queued before its own printable links, so a parent is always
                ' prepared before them.
                For Each orderItem As GACDTA.GOrderItem In _order.OrderItems
                    items.Add(orderItem)
                    If orderItem.LinkedOperations IsNot Nothing Then
                        ' Iterating a copy is required, because removing from the list being
                        ' enumerated would throw InvalidOperationException. Printable linked
                        ' operations leave their parent in _order while they are prepared as
                        ' top-level items.
                        For Each linkOrderItem In orderItem.LinkedOperations.ToArray()
                            If linkOrderItem.Ticket.Printable.Value Then
                                items.Add(linkOrderItem)
                                ' Each moved link remembers its parent so it can be re-added after
                                ' preparation.
                                movedLinks.Add(New KeyValuePair(Of GACDTA.GOrderItem, GACDTA.GOrderItem)(orderItem, linkOrderItem))
                                orderItem.LinkedOperations.Remove(linkOrderItem)
                            End If
                        Next
                    End If
                Next
                For Each item In items
                    Dim priceCategory = New GPriceCategory(GDeclaration.EContext.EContextReservation, Nothing, item.PriceGroup, Nothing)
                    Dim ticketInfo = New GTicketInfo(priceCategory, item.PriceGroup, item.Ticket, item.TicketUsage)
                    If ticketInfo.InitReservation(item) = False Then
                        Return GDeclaration.GetReservationsStatus.ErrInvalidProduct
                    End If
                    ' The item's client is set globally before its sale is prepared, so each
                    ' preparation sees the client of its own item.
                    GGC.Client = item.Client
                    Dim saleInfo = New GSaleInfo(ticketInfo)
                    If saleInfo.PrepareSale() = False Then
                        Return GDeclaration.GetReservationsStatus.ErrInvalidProduct
                    End If
                    If saleInfo.ValidateSale(item) = False Then
                        Return GDeclaration.GetReservationsStatus.ErrInvalidProduct
                    End If
                Next
                ' Links are appended, so a moved link ends up after any remaining non-printable
                ' links; a parent with links [A printable, B] ends as [B, A].
                For Each moved In movedLinks
                    moved.Key.LinkedOperations.Add(moved.Value)
                Next
                ' Photo files of all prepared items are removed afterwards; a failed delete is
                ' ignored and does not change the result.
                For Each item In items
                    If String.IsNullOrEmpty(item.PhotoPath) = False Then
                        Try
                            IO.File.Delete(item.PhotoPath)
                        Catch
                        End Try
                    End If
                Next
                Return GDeclaration.GetReservationsStatus.Success
            End If
        End If
    End Function

    ''' <summary>
    ''' Commits the order kept from the latest GetReservations, including any printable linked
    ''' operations, which are put back in their parents once prepared.
    ''' </summary>
    Public Shared Function CommitReservedOrder() As Boolean
        ' Outside DTA mode there is no order to commit, so success is reported.
        If GSDControl.GAccessControl.CurrentAccessControlType <> GSDControl.GAccessControl.AccessControlTypeEnum.DTAMode Then
            Return True
        End If
        Dim dtaAccessControl = DirectCast(GSDControl.GAccessControl.CurrentAccessControl, GACDTA.GAccessControlDTA)
        Dim validation = dtaAccessControl.CommitReservedOrder(_order)
        If validation.Value = False Then
            LogError("CommitReservedOrder Error : " + validation.ErrorMessage)
        End If
        Return validation.Value
    End Function

#End Region

    ''' <summary>
    ''' Sale is allowed outside DTA mode, and also when no contractor matches the child company code
    ''' taken from the price group's external reference. Otherwise the contractor's SaleEnabled flag
    ''' decides.
    ''' </summary>
    Public Shared Function IsPriceGroupSaleEnabled(pg As GData.GPriceGroup) As Boolean
        If GSDControl.GAccessControl.CurrentAccessControlType <> GSDControl.GAccessControl.AccessControlTypeEnum.DTAMode Then
            Return True
        End If
        Dim dtaAccessControl = DirectCast(GSDControl.GAccessControl.CurrentAccessControl, GACDTA.GAccessControlDTA)
        Dim childCompanyCode As GBasic.GBString = GBasic.GGBasic.GetChildCompanyCodeFromId(pg.ExternalRef.Value)
        Dim contractor = GACDTA.GContractorCatalogue.GetContractor(GGlobal.MyCompany.Code, childCompanyCode)
        If contractor Is Nothing Then
            Return True
        End If
        Return contractor.SaleEnabled.Value
    End Function

    ''' <summary>
    ''' Sends the barcode ids of the order held from GetReservations; a failure is only logged and
    ''' the caller is not told.
    ''' </summary>
    Public Shared Sub UpdateBarcodeId()
        If (GSDControl.GAccessControl.CurrentAccessControlType <> GSDControl.GAccessControl.AccessControlTypeEnum.DTAMode) Then
            Return
        End If
        Dim dtaAccessControl = DirectCast(GSDControl.GAccessControl.CurrentAccessControl, GACDTA.GAccessControlDTA)
        Dim validation = dtaAccessControl.UpdateBarcodeId(_order)
        If validation.Value = False Then
            LogError("UpdateBarcodeId Error: " + validation.ErrorMessage)
        End If
    End Sub

    ''' <summary>
    ''' Undoes an incomplete package: every non-empty permission id is revoked and every non-empty
    ''' data-carrier id is blocked, both with the reason "Incomplete Package". There is no DTA-mode
    ''' check, so the cast needs DTA access control to be current.
    ''' </summary>
    Public Shared Sub RevokePermissionAndBlockKeycard(sope As GSaleOpe)
        Dim dtaAccessControl = DirectCast(GSDControl.GAccessControl.CurrentAccessControl, GACDTA.GAccessControlDTA)
        If sope._UPIDs IsNot Nothing Then
            For Each upid As String In sope._UPIDs
                If String.IsNullOrEmpty(upid) = False Then
                    dtaAccessControl.RevokePermission(upid, "Incomplete Package")
                End If
            Next
        End If
        If sope._UTIDs IsNot Nothing Then
            For Each utid As String In sope._UTIDs
                If String.IsNullOrEmpty(utid) = False Then
                    ' The block starts at the current time and ends exactly one year later.
                    dtaAccessControl.BlockDataCarrier(GGlobal.UI.CompanyCode.Value, New GSDControl.DataCarrierIdView(utid), Now, Now.AddYears(1), "Incomplete Package")
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Answers NotConfigured when Init loaded no notification configuration. A Nothing result from
    ''' the service is an error and an empty array gives NoneFound. Otherwise each notification is
    ''' wrapped for lang and the list is sorted by GNotification's own ordering.
    ''' </summary>
    Friend Shared Function GetNotifications(timestamp As DateTime, lang As GDeclaration.ELanguageAutomat) As GetNotificationsAnswer
        If _notifCfg Is Nothing Then
            Return New GetNotificationsAnswer(GetNotificationsResult.NotConfigured)
        End If
        Dim dtaAccessControl = DirectCast(GSDControl.GAccessControl.CurrentAccessControl, GACDTA.GAccessControlDTA)
        Dim notifs = dtaAccessControl.GetNotification(timestamp)
        If notifs Is Nothing Then
            LogGError("GetNotifications Error")
            Return New GetNotificationsAnswer(GetNotificationsResult.ErrorOccured)
        End If
        If notifs.Length = 0 Then
            Return New GetNotificationsAnswer(GetNotificationsResult.NoneFound)
        Else
            Dim notifications = New List(Of GNotification)()
            For Each item As GACDTA.ConfigurationService.Notification In notifs
                Dim notif = New GNotification(item, lang)
                notifications.Add(notif)
            Next
            notifications.Sort()
            Return New GetNotificationsAnswer(notifications.ToArray())
        End If
    End Function

#End Region

End Class
