' Exposes a single entry class for an automat caller, and nearly every member forwards to shared
' module-level state and helpers (MInit, MSale, MagCard, GDTA, GCRMOrder, GSL, GGC) rather than to
' fields of its own. A sale typically runs from reading a keycard or barcode, through fetching
' reservations and selling, to WriteTransactionEx. That method records the payment, updates or
' commits any reserved order, and then calls ResetSaleOperations to clear the per-sale state. The
' fiscal-device methods reload the transaction just written from the cash state and replay its
' ticket and payment operations to an IFiscalDevice, so they depend on that write and on an open
' cash desk. The bNoAccount flag set by SetSpecialFlags makes the accounting, counting and fiscal
' methods return neutral results, and GCardInfo carries card data as read-only properties.
Imports GBasic
Imports GData
Imports GDTAImport
Imports GSale
Imports GSDControl
Imports TorvoZo.FiscalDevices

Public Class GAut

    ''' <summary>
    ''' Forwards directly, skipping the access-control and key-detector checks that ReadKC performs
    ''' first.
    ''' </summary>
    Public Function CheckKC() As CheckKCView
        Return GReload.CheckKC()
    End Function

    Public Function ReadKC(ByVal lang As GDeclaration.ELanguageAutomat) As ReadKCView
        Return ReadKC(lang, GetCurrentDateHour())
    End Function

    ''' <summary>
    ''' Sets the shared CurrentLanguage first, so it applies to this call and stays set for later
    ''' ones. Without an access-control instance the result is InvalidOperation. The detector is
    ''' read only when a port number is configured (NumPortKd &gt; 0) or an external support view
    ''' exists; otherwise the result is KeyDetectorNotFound. Every result carries
    ''' datetimeCheckValid, so validity is judged against that moment rather than the clock.
    ''' </summary>
    Public Function ReadKC(ByVal lang As GDeclaration.ELanguageAutomat, ByVal datetimeCheckValid As Date) As ReadKCView
        CurrentLanguage = lang
        If GAccessControl.CurrentAccessControl Is Nothing Then
            Return New ReadKCView(New CheckKCView(CheckKCStatus.InvalidOperation), datetimeCheckValid)
        End If
        If NumPortKd > 0 Or ViewSupportForExternal IsNot Nothing Then
            Dim resTmp As CheckKCView = GReload.CheckKC()
            Return New ReadKCView(resTmp, datetimeCheckValid)
        End If

        Return New ReadKCView(New CheckKCView(CheckKCStatus.KeyDetectorNotFound), datetimeCheckValid)
    End Function

    Public Function ReadBarcode(ByVal barcode As String, ByVal lang As GDeclaration.ELanguageAutomat) As ReadKCView
        Return ReadBarcode(barcode, lang, GetCurrentDateHour())
    End Function

    ''' <summary>
    ''' Needs only an access-control instance and no key detector; the raw barcode goes straight
    ''' into the ReadKCView constructor together with the validity date.
    ''' </summary>
    Public Function ReadBarcode(ByVal barcode As String, ByVal lang As GDeclaration.ELanguageAutomat, ByVal datetimeCheckValid As Date) As ReadKCView
        CurrentLanguage = lang
        If GAccessControl.CurrentAccessControl Is Nothing Then
            Dim c As CheckKCView = New CheckKCView(CheckKCStatus.InvalidOperation)
            Return New ReadKCView(c, datetimeCheckValid)
        End If
        Return New ReadKCView(barcode, datetimeCheckValid)
    End Function

    ''' <summary>
    ''' Clears any earlier sale state first, so a reservation lookup always starts from an empty
    ''' sale. bDTAMode picks the source: GDTA receives the number type, while GCRMOrder gets only
    ''' the reservation number.
    ''' </summary>
    Public Function GetReservations(ByVal type As GDeclaration.EReservationNumberType, ByVal reservationNumber As String) As GDeclaration.GetReservationsStatus

        ResetSaleOperations()

        If bDTAMode Then
            Return GDTA.GetReservations(type, reservationNumber)
        Else
            Return GCRMOrder.GetReservations(reservationNumber)
        End If
    End Function

    ''' <summary>
    ''' These flags are shared state. bNoAccount also replaces SOpeTransaction with a new
    ''' GSOperation, and once it is set CreateOrder, GetCashDeskAmount, the ticket and product
    ''' counts and all fiscal-device methods return neutral values without touching accounting.
    ''' </summary>
    Sub SetSpecialFlags(ByVal CashDeskCode As String, ByVal bNoPrinting As Boolean, ByVal bNoAccounting As Boolean, ByVal _NoMoreUsed As Boolean)
        ForcedCashDeskCode = CashDeskCode
        bNoPrint = bNoPrinting
        bNoAccount = bNoAccounting
        If bNoAccount Then SOpeTransaction = New GSOperation
    End Sub

    Sub SetTrace(ByVal bOn As Boolean)
    End Sub

    ''' <summary>
    ''' bUseTPE is stored before MInit.Init is called, so it is already set while initialisation
    ''' runs; the result of MInit.Init is returned as is.
    ''' </summary>
    Public Function Init(ByVal bPhoto As Boolean, ByVal bPaymentTerminalOrCoin As Boolean, ByVal ConfigAutomat As GConfigAutomat) As Boolean
        bUseTPE = bPaymentTerminalOrCoin
        Init = MInit.Init(ConfigAutomat)
    End Function

    ''' <summary>
    ''' Fills the supplied object and reports True in every case.
    ''' </summary>
    Public Function GetConfig(ByVal ConfigAutomat As GConfigAutomat) As Boolean
        Cfg.GetConfigAutomat(ConfigAutomat)
        GetConfig = True
    End Function

    ''' <summary>
    ''' When neither card kind is requested, nothing is initialised and success is reported.
    ''' </summary>
    Public Function InitPrivilegeCards(ByVal bUseMagneticCard As Boolean, ByVal bUseKeycard As Boolean) As Boolean
        If Not bUseMagneticCard And Not bUseKeycard Then Return True
        Return MagCard.Init(bUseMagneticCard, bUseKeycard)
    End Function

    Public Function InitSale() As Boolean
        InitSale = MInit.InitSale()
    End Function

    Public Sub EndSale()
        MInit.EndSale()
    End Sub

    Public Function GetLastError() As String
        GetLastError = GGlobal.GetLastError()
    End Function


    ''' <summary>
    ''' Reads the Version value from the default user profile in the registry. sReturn starts empty,
    ''' so the result stays empty if ReadString leaves it unchanged.
    ''' </summary>
    Public Function ReadG7Version() As String
        Dim Reg As New GRegistry
        Dim sReturn As String = ""

        Reg.Init(GBasic.GDeclaration.HKEY_REGISTRY.HKEY_USERS, ".Default\Software\Ixnorel\Installation")
        Reg.ReadString("Version", sReturn)
        Return sReturn
    End Function

    Public Function FormatCurr(ByVal value As Decimal) As String
        Return GD.MainCurrency.FormatCurr(value)
    End Function

    ''' <summary>
    ''' Reports a fixed size of 210 by 240 whatever the configuration.
    ''' </summary>
    Public Sub GetSizePhoto(ByRef width As Short, ByRef height As Short)
        width = 210
        height = 240
    End Sub

    Public Function GetGPath() As String
        GetGPath = GB.GPath
    End Function

    Public Function GetCashDeskCode() As String
        GetCashDeskCode = UI.CashDesk.Code.Value
    End Function

    Public Function CheckCalendar() As Boolean
        CheckCalendar = MInit.CheckCalendar()
    End Function

    Public Function GetSeasonCode() As String
        GetSeasonCode = GB.ActiveSeasonCode
    End Function

    ''' <summary>
    ''' The feeder flags are reset first so stale caller values never leak through. Only dual-feeder
    ''' printers set flags, each according to its paper source, and reverse sources count the same
    ''' as forward ones. Flags accumulate across supports: one support on feeder 1 and another on
    ''' feeder 2 set both. The returned printer type comes from the first support only, and no
    ''' ticket supports yield EPTNone.
    ''' </summary>
    Public Function GetPrinterTypeEx(ByRef bFeeder1 As Boolean, ByRef bFeeder2 As Boolean, ByRef bFeederBoth As Boolean) As GDeclaration.EAutPrinterType
        bFeeder1 = False
        bFeeder2 = False
        bFeederBoth = False
        Dim supports As GData.GPrintSupport() = GData.GPrintSupport.GetSupports(GDevice.GDeclaration.SupportTypeEnum.Ticket)
        If supports Is Nothing OrElse supports.Length = 0 Then Return GDeclaration.EAutPrinterType.EPTNone
        For Each support As GData.GPrintSupport In supports
            If support.Printer.PrinterTypeCode = GDevice.GDeclaration.EPrinterType.EPrinterDualFeeder Then
                Select Case support.PrinterSource.Value
                    Case GDevice.GDeclaration.EPaperSource.EPSFeederBoth, GDevice.GDeclaration.EPaperSource.EPSFeederBothReverse
                        bFeederBoth = True
                    Case GDevice.GDeclaration.EPaperSource.EPSFeeder1, GDevice.GDeclaration.EPaperSource.EPSFeeder1Reverse
                        bFeeder1 = True
                    Case GDevice.GDeclaration.EPaperSource.EPSFeeder2, GDevice.GDeclaration.EPaperSource.EPSFeeder2Reverse
                        bFeeder2 = True
                End Select
            End If
        Next
        Return ConvertPrinterTypeFromGDevice(supports(0).Printer.PrinterType.Code)
    End Function

    ''' <summary>
    ''' Same lookup as GetPrinterTypeEx, with the feeder flags thrown away.
    ''' </summary>
    Public Function GetPrinterType() As GDeclaration.EAutPrinterType
        Dim bFeeder1 As Boolean
        Dim bFeeder2 As Boolean
        Dim bFeederBoth As Boolean
        GetPrinterType = GetPrinterTypeEx(bFeeder1, bFeeder2, bFeederBoth)
    End Function

    ''' <summary>
    ''' Returns an empty string when the lock cannot be taken.
    ''' </summary>
    Public Function GetCashDeskKey() As String
        Dim key As New GBString
        If Not GB.LockKey(key) Then Return ""
        Return key.Value
    End Function

    ''' <summary>
    ''' Walks every cash desk of the current company with FindFirst and FindNext, passing the same
    ''' cashDesk object to each call, and keeps the codes of those whose type code is 32.
    ''' </summary>
    Public Function FindAutomatCashDesks() As String()
        Dim bFound As Boolean
        Dim cashDesk As GData.GCashDesk
        Dim codes As New List(Of String)
        cashDesk = New GData.GCashDesk
        bFound = GD.FindFirstCashDesk(UI.CompanyCode, cashDesk)
        While bFound
            If cashDesk.TypeCodeIs(32) Then codes.Add(cashDesk.Code.Value)
            bFound = GD.FindNextCashDesk(cashDesk)
        End While
        Return codes.ToArray()
    End Function

    ''' <summary>
    ''' If TCAutomat is Nothing, mode keeps its default value and that value is returned.
    ''' </summary>
    Public Function GetConfigTransmission() As GDeclaration.ETransmissionAutomat
        Dim mode As GDeclaration.ETransmissionAutomat
        If TCAutomat IsNot Nothing Then
            mode = ConvertTransmissionModeFromGTransmission(TCAutomat.Current)
        End If
        Return mode
    End Function

    ''' <summary>
    ''' Returns True only when the transfer file exists and is not empty. Any file error jumps to L0
    ''' and leaves the default False, so a failure reads as nothing to receive.
    ''' </summary>
    Public Function IsDataToReceive() As Boolean
        On Error GoTo L0
        Dim sFile As String = GB.GPath & "\WorkTrans\#GD.g7data"
        If Dir(sFile, FileAttribute.Normal) = "" Then Exit Function
        If FileLen(sFile) = 0 Then Exit Function
        IsDataToReceive = True
        Exit Function
L0:
    End Function

    Public Function CheckMagCard(ByVal lang As GDeclaration.ELanguageAutomat, ByVal strTrack As String, ByVal CardInfo As GCardInfo, ByVal DateVal As Date, ByRef strError As String) As GDeclaration.ECheckMagCard
        Return MagCard.CheckMagCard(lang, strTrack, CardInfo, DateVal, strError)
    End Function

    Public Function UpdateMagCard(ByRef strTrack As String, ByVal bTicketSold As Boolean, ByRef bSwallowCard As Boolean) As Boolean
        Return MagCard.UpdateMagCard(strTrack, bTicketSold, bSwallowCard)
    End Function

    Public Function WriteKeyCard() As Boolean
        Return MagCard.WriteKeyCard()
    End Function

    ''' <summary>
    ''' The CB context returns an array copied from the list, or Nothing if the list is absent. The
    ''' Magn context builds a new one-element array on each call from MagPriceGroup and
    ''' ListMagTickets. Reload returns ReloadPriceCategories directly, and any other context returns
    ''' Nothing.
    ''' </summary>
    Public Function GetPriceCategoriesFromContext(ByVal context As GDeclaration.EContext) As GPriceCategory()
        Select Case context
            Case GDeclaration.EContext.EContextCB
                If CBPriceCategories Is Nothing Then Return Nothing
                Return CBPriceCategories.ToArray()
            Case GDeclaration.EContext.EContextMagn
                Dim pc(0) As GPriceCategory
                pc(0) = New GPriceCategory(GDeclaration.EContext.EContextMagn, Nothing, MagPriceGroup, ListMagTickets)
                Return pc
            Case GDeclaration.EContext.EContextReload
                Return ReloadPriceCategories
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' MSale reports its totals as Double; each is rounded to the main currency precision and
    ''' returned as Decimal.
    ''' </summary>
    Public Sub GetInfoTransaction(ByVal bSold As Boolean, ByRef NbTickets As Short, ByRef CashAmount As Decimal, ByRef CustomerAmount As Decimal)
        Dim ca As Double
        Dim ba As Double
        MSale.GetInfoTransaction(bSold, False, NbTickets, ca, ba, 0, 0)
        CashAmount = GD.MainCurrency.RoundCurrencyPrecision_Decimal(ca)
        CustomerAmount = GD.MainCurrency.RoundCurrencyPrecision_Decimal(ba)
    End Sub

    ''' <summary>
    ''' A bCustomer of True returns the vatB2B output and False returns vatC, each rounded to the
    ''' main currency precision.
    ''' </summary>
    Public Function GetVATAmount(ByVal bSold As Boolean, ByVal bCustomer As Boolean) As Decimal
        Dim vat As Double
        Dim vatC As Double
        Dim vatB2B As Double
        MSale.GetInfoTransaction(bSold, False, 0, 0, 0, vatC, vatB2B)
        If bCustomer Then
            vat = vatB2B
        Else
            vat = vatC
        End If
        Return GD.MainCurrency.RoundCurrencyPrecision_Decimal(vat)
    End Function

    ''' <summary>
    ''' Convenience overload; the resulting transaction code is discarded.
    ''' </summary>
    Public Function WriteTransactionEx(ByVal mode As GDeclaration.EWriteTransactionMode, ByVal receipt As String) As Boolean
        Return WriteTransactionEx(mode, receipt, 0)
    End Function

    ''' <summary>
    ''' Passes Nothing as the card issuer.
    ''' </summary>
    Public Function WriteTransactionEx(ByVal mode As GDeclaration.EWriteTransactionMode, ByVal receipt As String, ByRef transactionCode As Integer) As Boolean
        Return WriteTransactionEx(mode, receipt, Nothing, transactionCode)
    End Function

    ''' <summary>
    ''' An empty sale returns True without writing anything and leaves transactionCode untouched. A
    ''' reservation pays with CBPaymentType in DTA mode or with the CRM payment type otherwise,
    ''' whatever the mode. Other sales use cash only for EWTM_Cash and CBPaymentType for every other
    ''' mode. If the write fails, False is returned and the sale state is kept, because
    ''' ResetSaleOperations is not reached.
    ''' </summary>
    Public Function WriteTransactionEx(ByVal mode As GDeclaration.EWriteTransactionMode, ByVal receipt As String, ByVal cardIssuer As String, ByRef transactionCode As Integer) As Boolean
        Dim ptype As GData.GPaymentType
        Dim doneWithoutErrors As Boolean

        If SaleInfos.Count = 0 Then Return True
        Dim bReservation As Boolean = IsReservation()

        ' The issuing status is captured from the sale operations before the write. It later
        ' decides whether a DTA reservation is committed.
        doneWithoutErrors = CheckIssuingDoneWithoutErrors()

        If bReservation Then
            If bDTAMode Then
                ptype = CBPaymentType
            Else
                ptype = GCRMOrder.CRMPaymentType
            End If
        ElseIf mode = GDeclaration.EWriteTransactionMode.EWTM_Cash Then
            ptype = CashPaymentType
        Else
            ptype = CBPaymentType
        End If
        If Not MSale.WriteTransaction(ptype, receipt, cardIssuer) Then
            Return False
        End If
        ' The code reported is one less than SOpeTransaction.TransactionCode after the write; for
        ' example, a counter of 124 yields 123. FiscalDeviceWriteReceipt uses the same offset to
        ' find the transaction.
        transactionCode = SOpeTransaction.TransactionCode - 1
        ' for reservations, we need to update reserved order here
        If bReservation Then
            ' In DTA mode the barcode ids are always updated, but the order is committed only when
            ' every ticket was issued cleanly. After a printing failure the transaction stays
            ' recorded, the order stays uncommitted, and True is still returned. The CRM path
            ' updates the order whatever the issuing status.
            If bDTAMode Then
                GDTA.UpdateBarcodeId()
                If doneWithoutErrors Then
                    If Not GDTA.CommitReservedOrder() Then Return False
                End If
            Else
                If Not GCRMOrder.UpdateReservedOrder() Then Return False
            End If
        End If
        ResetSaleOperations()
        Return True
    End Function

    ''' <summary>
    ''' True when every sale operation is either not printed or printed OK. An empty sale also gives
    ''' True.
    ''' </summary>
    Private Function CheckIssuingDoneWithoutErrors() As Boolean
        For Each si In GetSaleOperations()
            Select Case si.IssuingStatus
                Case GDeclaration.EStatePrintTicket.EprintingNone, GDeclaration.EStatePrintTicket.EPrintingOK
                    'ok
                Case Else
                    Return False
            End Select
        Next
        Return True
    End Function

    ''' <summary>
    ''' In no-accounting mode nothing is closed and success is reported.
    ''' </summary>
    Public Function CreateOrder(ByVal transactionCode As Integer) As Boolean
        If bNoAccount Then Return True
        Return GDTA.CloseTransaction(transactionCode)
    End Function

    ''' <summary>
    ''' Returns an array copy, so later changes to SaleInfos do not affect what the caller holds.
    ''' </summary>
    Public Function GetSaleOperations() As GSaleInfo()
        Return SaleInfos.ToArray()
    End Function

    Public Function GetB2BCode() As String
        If ContractCustomer Is Nothing Then Return String.Empty
        Return ContractCustomer.Code.Value
    End Function

    ''' <summary>
    ''' Assigns a new list rather than clearing the old one. It also drops the voucher number, the
    ''' contract customer, the CRM client and the CRM order, which GetB2BCode, WriteTransactionEx
    ''' and GetReservations all read.
    ''' </summary>
    Public Sub ResetSaleOperations()
        SaleInfos = New List(Of GSaleInfo)
        NumVoucher.Value = ""
        ContractCustomer = Nothing
        GGC.Client = Nothing
        GCRMOrder.CRMOrder = Nothing
    End Sub

    ''' <summary>
    ''' A missing access-control instance or an unsupported feature counts as success. Only an
    ''' explicit failed validation is logged and returns False.
    ''' </summary>
    Public Function CheckOnlineServer() As Boolean
        If GAccessControl.CurrentAccessControl Is Nothing OrElse Not GAccessControl.CurrentAccessControl.IsAccessControlFeatureSupported(GAccessControl.AccessControlFeaturesEnum.CheckOnlineServer) Then Return True
        Dim resTmp As ValidationView = GAccessControl.CurrentAccessControl.CheckOnlineServer(MyCompany.Code.Value)
        If Not resTmp.Value Then
            LogError("CheckOnlineServer: " & resTmp.ErrorMessage)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Checks in two stages: first the cached connected flag, then an active test followed by a
    ''' second look at the flag. The status is traced before and after the test.
    ''' </summary>
    Public Function CheckConnectionRemoteDB() As Boolean
        TraceRemoteDBConnectionStatus()
        If Not GSL.IsConnected Then
            LogError("CheckConnectionRemoteDB: not connected")
            Return False
        End If
        GSL.TestConnection(True)
        TraceRemoteDBConnectionStatus()
        If Not GSL.IsConnected Then
            LogGError("CheckConnectionRemoteDB")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The result of Reconnect is traced and returned unchanged.
    ''' </summary>
    Public Function ReconnectRemoteDB() As Boolean
        Dim res As Boolean = GSL.Reconnect()
        Trace(SelraLia.TraceLevel.Info, "ReconnectRemoteDB: " & res)
        TraceRemoteDBConnectionStatus()
        Return res
    End Function

    Public Function CheckConnectionCRM() As Boolean
        If Not GGC.IsConnected Then
            LogError("CheckConnectionCRM: not connected")
            Return False
        End If
        If Not GGC.TestConnection(True) Then
            LogGError("CheckConnectionCRM")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reloads the company configuration only when connected. It returns the connection state after
    ''' the attempt rather than the value Reconnect returned.
    ''' </summary>
    Public Function ReconnectCRM() As Boolean
        Dim res As Boolean = GGC.Reconnect()
        If GGC.IsConnected Then GGC.CConfig.Find(UI.CompanyCode)
        Return GGC.IsConnected
    End Function

    Public Function OpenCashDesk() As Boolean
        Return MSale.OpenCashDesk()
    End Function

    Public Function IsCashDeskNotClosed() As Boolean
        Return MSale.IsCashDeskNotClosed()
    End Function

    Public Function StopCashDesk() As Boolean
        Return MSale.StopCashDesk()
    End Function

    ''' <summary>
    ''' In no-accounting mode both amounts are zero. Otherwise the Double totals are rounded to the
    ''' main currency precision.
    ''' </summary>
    Public Sub GetCashDeskAmount(ByRef TurnOver As Decimal, ByRef B2BAmount As Decimal)
        If bNoAccount Then
            TurnOver = 0
            B2BAmount = 0
            Return
        End If
        Dim b As Double
        Dim t As Double
        MSale.GetCashDeskAmount(t, b)
        TurnOver = GD.MainCurrency.RoundCurrencyPrecision_Decimal(t)
        B2BAmount = GD.MainCurrency.RoundCurrencyPrecision_Decimal(b)
    End Sub

    ''' <summary>
    ''' Counts the tickets from the first and last numbers of the current cash state; for example,
    ''' 100 and 104 give 5. Anything other than exactly one returned row gives 0.
    ''' </summary>
    Public Function GetNumberOfPrintedTickets() As Integer
        If bNoAccount Then Return 0
        Dim rst As DAO.Recordset
        Dim nb As Integer
        Dim sqlStr As String = "SELECT NumFirstTicket, NumLastTicket FROM SCashState WHERE InternalRef = ?"
        rst = Nothing
        If (GSL.ExecuteQueryWithResult(sqlStr, rst, nb, GSL.SCashState.InternalRef.Value) AndAlso (nb = 1)) Then
            Dim first As Integer = rst.Fields("NumFirstTicket").Value
            Dim last As Integer = rst.Fields("NumLastTicket").Value
            Return last - first + 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Sums Quantity over the four listed operation types in the current cash state.
    ''' </summary>
    Public Function GetNumberOfProducts() As Integer
        If bNoAccount Then Return 0
        Dim rst As DAO.Recordset
        Dim nb As Integer
        Dim sqlStr As String = "SELECT Sum(Quantity) as Qty FROM SOperation WHERE OperationType IN (" & _
                                0 & "," & _
                                7 & "," & _
                                4 & "," & _
                                10 & ") AND SCashState_InternalRef = ?"

        rst = Nothing
        If (GSL.ExecuteQueryWithResult(sqlStr, rst, nb, GSL.SCashState.InternalRef.Value) AndAlso (nb = 1)) Then
            ' SUM yields NULL when no row matches, which is reported as 0 rather than raising a
            ' conversion error.
            If IsDBNull(rst.Fields("Qty").Value) Then Return 0
            Return rst.Fields("Qty").Value
        Else
            Return 0
        End If
    End Function


    ''' <summary>
    ''' Does nothing and reports success without accounting or a device. It targets the transaction
    ''' just written, found with the same minus-one offset as WriteTransactionEx, and loads its
    ''' ticket and payment operations. The device is then called in a fixed order: OpenTransaction,
    ''' AddItem for each ticket, AddPayment for each payment, and CloseTransaction. A failed step
    ''' logs and returns False at once with no further device calls, and an exception is logged and
    ''' also gives False.
    ''' </summary>
    Public Function FiscalDeviceWriteReceipt(fiscalDevice As IFiscalDevice, isDuplicate As Boolean) As Boolean
        Try
            If bNoAccount Or fiscalDevice Is Nothing Then Return True

            Dim transactionCode As Integer = SOpeTransaction.TransactionCode - 1
            Dim soperations As List(Of GSOperation) = New List(Of GSOperation)
            GSL.SCashState.FindAllSOperationsFromTransactionEx(transactionCode, GSale.GDeclaration.FindFirstSOperationFromTransactionModeEnum.Ticket, soperations)

            Dim spayments As List(Of GSOperation) = New List(Of GSOperation)
            GSL.SCashState.FindAllPaymentOperationsFromTransaction(transactionCode, spayments)

            Dim fiscalContact As Contact = Nothing

            ' The first operation of the transaction supplies the date, voucher and reference. A
            ' contact is built only when it names a contract customer.
            Dim firstSO As GSOperation = New GSOperation()
            GSL.FindSOperationTransaction(transactionCode, firstSO)
            If Not String.IsNullOrEmpty(firstSO.ContractCustomerCode.Value) Then
                Dim cc = GData.GDataProxy.GetContractCustomer(firstSO.CompanyCode, firstSO.ContractCustomerCode)
                fiscalContact = New Contact(cc.Name.Value, cc.Address1.Value, cc.Address2.Value, cc.Town.Value, cc.PostCode.Value, cc.Country.Value, "")
            End If

            If Not fiscalDevice.OpenTransaction(New TransactionData(firstSO.OperationDate.Value, firstSO.Voucher.Value, fiscalContact, isDuplicate, firstSO.InternalRef.ToString())).MethodSuccessful Then
                LogError("FiscalDeviceError: OpenTransaction failed")
                Return False
            End If

            Dim currentAmount As Decimal

            ' The label comes from the ticket master data when the ticket is found, and from the
            ' operation otherwise. A tax fiscal id is set only when the ticket has a tax code and
            ' that tax is found.
            For Each op In soperations
                Dim taxFiscalId As String = ""
                Dim label As String = op.Label.Value
                Dim ticket As GTicket = GData.GDataProxy.GetTicket(New GCodeAndCompany(op.PriceGroupCode.Value, op.CompanyCode.Value), New GTicketCodeUsage(op.CompanyCode.Value, op.TicketCode.Value, op.Usage))
                If ticket IsNot Nothing Then
                    label = ticket.Label.Value
                    Dim tax As New GTax
                    If Not String.IsNullOrEmpty(ticket.TaxCode.Value) AndAlso GD.FindTax(ticket.Tax_CompanyCode, ticket.TaxCode, tax) Then
                        taxFiscalId = tax.FiscalId.Value
                    End If
                End If
                Dim qty As Integer = op.Quantity
                currentAmount = op.Amount.Value
                ' Cancel operations are sent negated; for example, a quantity of 3 and an amount
                ' of 45 become -3 and -45.
                If GSL.IsCancelOperation(op.OperationType) Then
                    qty = -qty
                    currentAmount = -currentAmount
                End If
                Dim itemDiscount As New Discount(0, "")
                ' One slot per unit of absolute quantity: 3 gives indices 0 to 2, and 0 gives an
                ' empty array.
                Dim customInformation(Math.Abs(qty) - 1) As String
                For i As Integer = 0 To customInformation.Length - 1
                    customInformation(i) = ""
                Next

                Dim infos As List(Of GSSaleMoreInfo) = Nothing
                ' CTNUM entries are placed by their 1-based NumOrder, so NumOrder 2 fills index 1.
                ' Entries outside the array are ignored.
                op.FindAllSSaleMoreInfos(infos, False, New GBString("CTNUM"), 0)
                If infos IsNot Nothing Then
                    For Each info In infos
                        Dim index As Integer = info.NumOrder - 1
                        If index >= 0 And index < customInformation.Length Then
                            customInformation(index) = info.Info.Value
                        End If
                    Next
                End If

                ' The item code joins the ticket code and the usage.
                Dim fiscalItem As New SkiItem(op.InternalRef.ToString(), op.TicketCode.Value & op.Usage, label, "", op.TicketPrice.Value, currentAmount, taxFiscalId, ItemType.Ticket, itemDiscount, customInformation)

                If Not fiscalDevice.AddItem(fiscalItem).MethodSuccessful Then
                    LogError("FiscalDeviceError: AddItem failed")
                    Return False
                End If
            Next

            For Each op In spayments
                Dim paymentTypeLabel As String = op.Amountlabel.Value
                Dim paymentTypeData As GData.GPaymentType = GData.GDataProxy.GetPaymentType(op.CompanyCode, op.PaymentTypeCode)
                If paymentTypeData IsNot Nothing Then
                    paymentTypeLabel = paymentTypeData.Label.Value
                End If

                ' Codes are compared in this order, so if two configured codes are equal the first
                ' match wins. Any code that matches none of them is sent as Other.
                Dim cardType As TorvoZo.FiscalDevices.PaymentType
                If op.PaymentTypeCode.Value = CashPaymentType.Code.Value Then
                    cardType = TorvoZo.FiscalDevices.PaymentType.Cash
                ElseIf op.PaymentTypeCode.Value = GD.GDConfig.TermPayment_Code.Value Then
                    cardType = TorvoZo.FiscalDevices.PaymentType.CreditCard
                ElseIf op.PaymentTypeCode.Value = CBPaymentType.Code.Value Then
                    cardType = TorvoZo.FiscalDevices.PaymentType.PaymentCard
                Else
                    cardType = TorvoZo.FiscalDevices.PaymentType.Other
                End If

                Dim foreignAmount As ForeignCurrencyAmount = Nothing

                Dim currency As New GData.GCurrency()
                ' A foreign amount is attached only when the currency differs from the main one,
                ' is found, and has an ISO code.
                If op.CurrencyCode.Value <> op.MainCurrencyCode.Value AndAlso GD.FindCurrency(op.CompanyCode, op.CurrencyCode, currency) AndAlso currency.CodeIso.Value <> "" Then
                    foreignAmount = New ForeignCurrencyAmount(op.CurrencyAmount.Value, currency.CodeIso.Value)
                End If

                ' The amount sent includes the operation's Difference.
                Dim fiscalPayment As New Payment(op.Amount.Value + op.Difference.Value, cardType, op.PaymentTypeCode.Value, paymentTypeLabel, foreignAmount, 0)

                If Not fiscalDevice.AddPayment(fiscalPayment).MethodSuccessful Then
                    LogError("FiscalDeviceError: AddPayment failed")
                    Return False
                End If

            Next

            If Not fiscalDevice.CloseTransaction().MethodSuccessful Then
                LogError("FiscalDeviceError: CloseTransaction failed")
                Return False
            End If

        Catch e As Exception
            LogError("FiscalDeviceError: " & e.ToString())
            Return False
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Apart from the no-accounting and no-device bypass, an open cash state is required. A device
    ''' that does not implement IShift succeeds without being called. The cashier carries the
    ''' current cash state reference.
    ''' </summary>
    Public Function FiscalDeviceOpenShift(fiscalDevice As IFiscalDevice) As Boolean
        If bNoAccount Or fiscalDevice Is Nothing Then Return True

        If Not GSL.IsSCashStateConnected() Then
            LogError("FiscalDeviceError: Cash Desk is not opened: please call OpenCashDesk")
            Return False
        End If

        Dim fiscalDeviceWithShift As IShift = TryCast(fiscalDevice, IShift)
        If fiscalDeviceWithShift Is Nothing Then Return True

        Dim fiscalCashier As Cashier = New Cashier(UI.Cashier.Name.Value, UI.Cashier.Code.Value, GSL.SCashState.InternalRef.Value)
        If Not fiscalDeviceWithShift.OpenShift(fiscalCashier).MethodSuccessful Then
            LogError("FiscalDeviceError: OpenShift failed!")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Unlike opening, closing does not check the cash state. Devices without IShift succeed
    ''' without being called.
    ''' </summary>
    Public Function FiscalDeviceCloseShift(fiscalDevice As IFiscalDevice) As Boolean
        If bNoAccount Or fiscalDevice Is Nothing Then Return True

        Dim fiscalDeviceWithShift As IShift = TryCast(fiscalDevice, IShift)
        If fiscalDeviceWithShift Is Nothing Then Return True

        If Not fiscalDeviceWithShift.CloseShift().MethodSuccessful Then
            LogError("FiscalDeviceError: CloseShift failed!")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Called on any device; IShift is not needed.
    ''' </summary>
    Public Function FiscalDeviceEndOfDay(fiscalDevice As IFiscalDevice) As Boolean
        If bNoAccount Or fiscalDevice Is Nothing Then Return True

        If Not fiscalDevice.EndOfDay().MethodSuccessful Then
            LogError("FiscalDeviceError: EndOfDay failed!")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns Nothing when no fiscal device is configured, and otherwise its adapter.
    ''' </summary>
    Public Function GetFiscalDeviceFromG7Config() As IFiscalDevice
        If GDev.FiscalDevice Is Nothing Then Return Nothing
        Return GDev.FiscalDevice.Adapter
    End Function

    ''' <summary>Retrieve the notifications details for a given timestamp</summary>
    ''' <param name="timestamp">See notifications#List/GetList for more informations</param>
    Function GetNotifications(timestamp As DateTime, lang As GDeclaration.ELanguageAutomat) As GetNotificationsAnswer
        ' Always forwarded to GDTA, whatever bDTAMode says.
        Return GDTA.GetNotifications(timestamp, lang)
    End Function

End Class


''' <summary>
''' Every property is read-only over a Friend field, so only code in the same assembly can fill it.
''' An instance passed to CheckMagCard is a reference and can be filled in place. Text fields start
''' as empty strings, so unset text reads as "" rather than Nothing.
''' </summary>
Public Class GCardInfo
    Friend mvarMinQuantity As Short
    Friend mvarMaxQuantity As Short
    Friend mvarCardType As GDeclaration.EAutCardType
    Friend mvarCardNumber As String = ""
    Friend mvarOwnerCompanyCode As String = ""
    Friend mvarContractCustomerCode As String = ""
    Friend mvarClientCode As String = ""
    Friend mvarClientSurname As String = ""
    Friend mvarClientName As String = ""
    Friend mvarCardEndValidity As Date
    Friend mvarCardTotQuantity As Short
    Friend mvarCardDayQuantity As Short
    Friend mvarBddMaxQuantity As Short
    Friend mvarBddMaxPerDay As Short

    Public ReadOnly Property MinQuantity() As Short
        Get
            MinQuantity = mvarMinQuantity
        End Get
    End Property
    Public ReadOnly Property MaxQuantity() As Short
        Get
            MaxQuantity = mvarMaxQuantity
        End Get
    End Property
    Public ReadOnly Property CardType() As GDeclaration.EAutCardType
        Get
            CardType = mvarCardType
        End Get
    End Property
    Public ReadOnly Property CardNumber() As String
        Get
            CardNumber = mvarCardNumber
        End Get
    End Property
    Public ReadOnly Property OwnerCompanyCode() As String
        Get
            OwnerCompanyCode = mvarOwnerCompanyCode
        End Get
    End Property
    Public ReadOnly Property ContractCustomerCode() As String
        Get
            ContractCustomerCode = mvarContractCustomerCode
        End Get
    End Property
    Public ReadOnly Property ClientCode() As String
        Get
            ClientCode = mvarClientCode
        End Get
    End Property
    Public ReadOnly Property ClientSurname() As String
        Get
            ClientSurname = mvarClientSurname
        End Get
    End Property
    Public ReadOnly Property ClientName() As String
        Get
            ClientName = mvarClientName
        End Get
    End Property
    Public ReadOnly Property CardEndValidity() As Date
        Get
            CardEndValidity = mvarCardEndValidity
        End Get
    End Property
    Public ReadOnly Property CardTotQuantity() As Short
        Get
            CardTotQuantity = mvarCardTotQuantity
        End Get
    End Property
    Public ReadOnly Property CardDayQuantity() As Short
        Get
            CardDayQuantity = mvarCardDayQuantity
        End Get
    End Property
    Public ReadOnly Property BddMaxQuantity() As Short
        Get
            BddMaxQuantity = mvarBddMaxQuantity
        End Get
    End Property
    Public ReadOnly Property BddMaxPerDay() As Short
        Get
            BddMaxPerDay = mvarBddMaxPerDay
        End Get
    End Property

End Class
