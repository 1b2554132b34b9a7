Option Explicit On
Option Strict On

''' <summary>
''' Ticket issuing: every ticket of a line is one print request of GDevice, queued in the
''' PRINT\WAIT folder of the printer of its support (else the first printer) for the print task; an issuing is done
''' when none of its requests waits any more, and tells how many were printed.
''' </summary>
Public Class GIssuingService
    Inherits IssuingService

    Private Enum LocalizationEnum As Integer
        NoPrinter
        NoReceiptPrintingFormat
        NoTicketPrintingFormat
    End Enum

    Private Const _cLocalizationDomain As Integer = 11

    Private Shared Function FindMessage(localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
    End Function

    ' The requests queued for each issuing, by issuing id.
    Private ReadOnly _requests As New Dictionary(Of String, List(Of GDevice.GRequest))()

    Private Shared _myInstance As GIssuingService
    Public Shared ReadOnly Property MyInstance() As GIssuingService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GIssuingService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The cash desk's preference [Print] AuFilDeLEau (LocalIni\&lt;season&gt;\GUISale.ini) issues
    ''' the tickets of each line at once; without it they are issued at the end of the transaction.
    ''' </summary>
    Public Overrides Function GetIssuingPreference(login As LoginView, shift As ShiftView, transaction As TransactionView) As IssuingPreferenceView
        Dim config As New GBasic.GConfig(System.IO.Path.Combine(System.IO.Path.Combine(System.IO.Path.Combine(GGlobal.MyGBasic.GLocalPath, "LocalIni"), GGlobal.MyGBasic.ActiveSeasonCode), "GUISale.ini"))
        Dim immediate As Boolean
        config.ReadBoolean("Print", "AuFilDeLEau", False, immediate)
        Return New IssuingPreferenceView(If(immediate, IssuingAutomaticModeEnum.Operation, IssuingAutomaticModeEnum.Transaction))
    End Function

    Public Overrides Function StartBatchTicketsIssuing(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperations As ProductOperationView()) As IssuingView()
        Dim issuings As New List(Of IssuingView)()
        For Each productOperation As ProductOperationView In productOperations
            issuings.Add(StartTicketsIssuing(login, shift, transaction, productOperation))
        Next
        Return issuings.ToArray()
    End Function

    ''' <summary>
    ''' One request per ticket of the line, each for one ticket of the batch of the line.
    ''' </summary>
    Public Overrides Function StartTicketsIssuing(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As IssuingView
        Dim issuing As New IssuingView()
        issuing.ProductOperationId = productOperation.Id
        Dim printers As GDevice.GPrinter() = Nothing
        If GGlobal.MyGDevice.Init() Then
            printers = GDevice.GPrinter.GetAllPrinters()
        End If
        If printers Is Nothing OrElse printers.Length = 0 Then
            issuing.Status = IssuingStatusEnum.Finish
            issuing.WarningMessage = FindMessage(LocalizationEnum.NoPrinter)
            Return issuing
        End If
        Dim state As GSale.GSCashState = GGlobal.MyGSale.SCashState
        Dim requests As New List(Of GDevice.GRequest)()
        ' The ticket's layout that GUIData links to it (in the line's price group, on the printer's
        ' support and type, else the nearest link), its fields filled as GData's printing fields read them.
        Dim data As GData.GGData = GGlobal.MyGData
        Dim ticket As New GData.GTicket()
        Dim priceGroup As New GData.GPriceGroup()
        Dim format As New GData.GPrintingFormat()
        Dim formatType As GData.GDeclaration.EPFType = GData.GDeclaration.EPFType.EPFTSale
        Dim found As Boolean = data.FindTicketWithoutKeyInPG(GBasic.GGBasic.GetCompanyCodeFromId(productOperation.PriceCategoryId), GBasic.GGBasic.GetCodeFromId(productOperation.PriceCategoryId), GBasic.GGBasic.GetCompanyCodeFromId(productOperation.ProductId), GBasic.GGBasic.GetCodeFromId(productOperation.ProductId), GBasic.GGBasic.GetValidityUnitFromId(productOperation.ProductId), ticket)
        ' Its entry in the line's price group without support takes the support of its GESKI entry.
        Dim reserved As New GData.GTicket()
        If found AndAlso ticket.Support_Code.Value = "" AndAlso data.FindTicketWithoutKey(GBasic.GGBasic.GetCompanyCodeFromId(productOperation.ProductId), GBasic.GGBasic.GetCodeFromId(productOperation.ProductId), GBasic.GGBasic.GetValidityUnitFromId(productOperation.ProductId), reserved) Then
            ticket.Support_CompanyCode.Value = reserved.Support_CompanyCode.Value
            ticket.Support_Code.Value = reserved.Support_Code.Value
        End If
        ' As the kiosk issues a ticket: on the printer and source that GDevice gives the ticket's
        ' support (a key card's on its coder), else on the first printer.
        Dim printSupport As GData.GPrintSupport = Nothing
        If found AndAlso ticket.Support_Code.Value <> "" Then printSupport = GData.GPrintSupport.FindValidPrintSupport(ticket.Support_CompanyCode.Value, ticket.Support_Code.Value, GDevice.GDeclaration.SupportTypeEnum.Print)
        Dim printer As GDevice.GPrinter = If(printSupport Is Nothing, printers(0), printSupport.Printer)
        Dim support As New GBasic.GBString(If(printSupport IsNot Nothing, printSupport.Support.Code.Value, If(printer.Papers.Count > 0, printer.Papers(1).PaperCode.Value, "")))
        Dim laidOut As Boolean = found AndAlso
            data.FindPriceGroup(GBasic.GGBasic.GetCompanyCodeFromId(productOperation.PriceCategoryId), GBasic.GGBasic.GetCodeFromId(productOperation.PriceCategoryId), priceGroup) AndAlso
            ticket.FindPrintingFormatInPG(priceGroup, New GBasic.GBString(login.CompanyId), support, printer.PrinterTypeCode, formatType, format)
        If laidOut Then
            data.CompanyToEdit.Value = login.CompanyId
            data.UserToEdit.Value = state.UserCode.Value
            data.CashDeskToEdit.Value = state.CashDeskCode.Value
            data.CashDeskModelToEdit.Value = state.CashDeskModelCode.Value
            data.AccountingDateToEdit.Value = state.AccountingDate.Value
            data.TicketToEdit = ticket
            data.PriceGroupToEdit.Value = priceGroup.Code.Value
            data.PriceToEdit = CDbl(productOperation.UnitPrice)
            data.QuantitySaleToEdit = CShort(productOperation.Quantity)
            data.StartValidityDateToEdit.Value = productOperation.ValidityStartDate
            If Not productOperation.NoValidityEndDate Then data.StopValidityDateToEdit.Value = productOperation.ValidityEndDate
        End If
        ' A ticket without its layout is not printed blank (the kiosk refuses it); a line on a key
        ' card is still coded on it by a coder, or booked on it by the DTA virtual printer.
        If Not laidOut AndAlso (String.IsNullOrEmpty(productOperation.DataCarrierId) OrElse Not (printer.PrinterType.CanCodeKeycard OrElse printer.PrinterTypeCode = GDevice.GDeclaration.EPrinterType.EPTVirtualDTA)) Then
            issuing.Status = IssuingStatusEnum.Finish
            issuing.WarningMessage = FindMessage(LocalizationEnum.NoTicketPrintingFormat)
            Return issuing
        End If
        For numOrder As Integer = 1 To productOperation.Quantity
            Dim request As GDevice.GRequest = NewPrintRequest(login.CompanyId, state, printer)
            ' The ticket's control number ends the code ("<ref>-<order>-<control>", as the kiosk's),
            ' where the access control reads the ticket's id on the desk.
            Dim control As Integer
            If Not NextControlNumber(login.CompanyId, state.CashDeskCode.Value, control) Then
                issuing.WarningMessage = GetExceptionString()
                Exit For
            End If
            request.Code.Value = request.Code.Value & "-" & numOrder & "-" & control
            If printSupport IsNot Nothing Then
                request.PaperSource = printSupport.PrinterSource.Value
            ElseIf printer.Papers.Count > 0 Then
                request.PaperSource = printer.Papers(1).PaperSourceCode
            End If
            request.TicketCode.Value = GBasic.GGBasic.GetCodeFromId(productOperation.ProductId).Value & CStr(GBasic.GGBasic.GetValidityUnitFromId(productOperation.ProductId))
            request.Description = productOperation.StringRepresentation
            request.PriceGroupCode.Value = GBasic.GGBasic.GetCodeFromId(productOperation.PriceCategoryId).Value
            request.StartValidityDate.Value = productOperation.ValidityStartDate
            If Not productOperation.NoValidityEndDate Then
                request.StopValidityDate.Value = productOperation.ValidityEndDate
            End If
            request.IsDeposit = productOperation.Deposit
            ' The ticket of the request as a coder writes it onto a key card (the access control's
            ' permission).
            Dim ticketCode As New GDevice.GRTicketCode()
            ticketCode.TicketCode = request.TicketCode.Value
            ticketCode.Price = CDbl(productOperation.UnitPrice)
            ticketCode.StartValidity = productOperation.ValidityStartDate
            If Not productOperation.NoValidityEndDate Then
                ticketCode.EndValidity = productOperation.ValidityEndDate
            End If
            request.RTicketsCodes.Add(ticketCode)
            ' The key card the line is sold on, where the layouts' key-card fields and the DTA
            ' virtual printer read it: the company's more info CTNUM (chip-serial-Luhn).
            If Not String.IsNullOrEmpty(productOperation.DataCarrierId) Then request.AddMoreInfo(login.CompanyId, "CTNUM", productOperation.DataCarrierId)
            request.Quantity = 1
            request.BatchNumOrder = numOrder
            request.BatchQuantity = productOperation.Quantity
            If laidOut Then request.PrintingFormatCode.Value = format.Code.Value
            If Not If(laidOut, format.PrepareToEdit(request), request.AddNew()) Then
                issuing.WarningMessage = GetExceptionString()
                Exit For
            End If
            requests.Add(request)
        Next
        _requests(issuing.Id) = requests
        issuing.Status = IssuingStatusEnum.IssuingInWaitingQueue
        Return issuing
    End Function

    ''' <summary>
    ''' The receipt of a written transaction: one request on the first printer, laid out by the
    ''' receipt printing format that the company links to the printer's type (GUIData's receipt
    ''' window), on the company's receipt support, its fields filled from the transaction's lines
    ''' and payments in the shift (GSale) as GData's printing fields read them.
    ''' </summary>
    Public Overrides Function StartReceiptIssuing(login As LoginView, shift As ShiftView, transaction As TransactionView) As IssuingView
        Dim issuing As New IssuingView()
        issuing.Status = IssuingStatusEnum.Finish
        Dim printers As GDevice.GPrinter() = Nothing
        If GGlobal.MyGDevice.Init() Then
            printers = GDevice.GPrinter.GetAllPrinters()
        End If
        If printers Is Nothing OrElse printers.Length = 0 Then
            issuing.WarningMessage = FindMessage(LocalizationEnum.NoPrinter)
            Return issuing
        End If
        Dim printer As GDevice.GPrinter = printers(0)
        Dim company As GData.GCompany = GGCashDeskService.MyInstance.Company
        Dim format As New GData.GPrintingFormat()
        If Not company.FindReceiptPrintingFormat(printer.PrinterTypeCode, format) Then
            issuing.WarningMessage = FindMessage(LocalizationEnum.NoReceiptPrintingFormat)
            Return issuing
        End If
        Dim rs As GBasic.GMDBResultSet = Nothing
        If shift Is Nothing OrElse Not GGlobal.MyGSale.ExecuteQueryWithResult("SELECT OperationType, Label, TicketLabel, Quantity, Amount, TaxRate, CurrencyAmount FROM SOperation WHERE SCashState_InternalRef=? AND TransactionCode=? ORDER BY InternalRef", rs, 0,
                shift.Id, CInt(transaction.TransactionNumber)) Then
            issuing.WarningMessage = GetExceptionString()
            Return issuing
        End If
        Dim data As GData.GGData = GGlobal.MyGData
        Dim state As GSale.GSCashState = GGlobal.MyGSale.SCashState
        data.CompanyToEdit.Value = company.Code.Value
        data.UserToEdit.Value = state.UserCode.Value
        data.CashDeskToEdit.Value = state.CashDeskCode.Value
        data.CashDeskModelToEdit.Value = state.CashDeskModelCode.Value
        data.AccountingDateToEdit.Value = state.AccountingDate.Value
        For Each list As GBasic.GCollectionString In New GBasic.GCollectionString() {data.PaymentTypesToEdit, data.PaymentAmountsToEdit, data.PaymentCurrencyAmountsToEdit, data.TicketWithTVAsToEdit, data.AmountWithTVAsToEdit, data.TicketWithoutTVAsToEdit, data.AmountWithoutTVAsToEdit}
            list.Clear()
        Next
        data.QuantityWithTVAsToEdit.Clear()
        data.QuantityWithoutTVAsToEdit.Clear()
        data.PriceToEdit = 0
        Do While Not rs.EOF
            Dim label As String = GBasic.GBString.ConvertFromSQL(rs.rdoColumns("Label").Value)
            Dim amount As Double = CDbl(rs.rdoColumns("Amount").Value)
            Select Case CType(CInt(rs.rdoColumns("OperationType").Value), GSale.GDeclaration.EOperation)
                Case GSale.GDeclaration.EOperation.EOpeSale
                    Dim taxed As Boolean = CDbl(rs.rdoColumns("TaxRate").Value) <> 0
                    Dim tickets As GBasic.GCollectionString = If(taxed, data.TicketWithTVAsToEdit, data.TicketWithoutTVAsToEdit)
                    Dim quantities As GBasic.GCollectionInteger = If(taxed, data.QuantityWithTVAsToEdit, data.QuantityWithoutTVAsToEdit)
                    Dim amounts As GBasic.GCollectionString = If(taxed, data.AmountWithTVAsToEdit, data.AmountWithoutTVAsToEdit)
                    tickets.Add(label)
                    quantities.Add(CInt(rs.rdoColumns("Quantity").Value))
                    amounts.Add(data.MainCurrency.FormatCurr(amount))
                Case GSale.GDeclaration.EOperation.EOpePayment
                    data.PaymentTypesToEdit.Add(GBasic.GBString.ConvertFromSQL(rs.rdoColumns("TicketLabel").Value))
                    data.PaymentAmountsToEdit.Add(data.MainCurrency.FormatCurr(amount))
                    data.PaymentCurrencyAmountsToEdit.Add(CStr(rs.rdoColumns("CurrencyAmount").Value))
                Case GSale.GDeclaration.EOperation.EOpeTransaction
                    data.PriceToEdit = amount
            End Select
            rs.MoveNext()
        Loop
        rs.Close()
        data.NumPaymentTypeToEdit = 1
        data.NumPaymentAmountToEdit = 1
        data.NumTicketWithTVAToEdit = 1
        data.NumQuantityWithTVAToEdit = 1
        data.NumAmountWithTVAToEdit = 1
        data.NumTicketWithoutTVAToEdit = 1
        data.NumQuantityWithoutTVAToEdit = 1
        data.NumAmountWithoutTVAToEdit = 1

        Dim request As GDevice.GRequest = NewPrintRequest(company.Code.Value, state, printer)
        request.PrintingFormatCode.Value = format.Code.Value
        request.Support = New GBasic.GCodeAndCompany(company.ReceiptSupport_Code.Value, company.ReceiptSupport_CompanyCode.Value)
        For Each paper As GDevice.GDevPaper In printer.Papers
            If request.PaperSource = GDevice.GDeclaration.EPaperSource.EPSNone OrElse paper.PaperCode.Value = company.ReceiptSupport_Code.Value Then
                request.PaperSource = paper.PaperSourceCode
            End If
        Next
        request.Description = transaction.TransactionNumber
        request.Quantity = 1
        If Not format.PrepareToEdit(request) Then
            issuing.WarningMessage = GetExceptionString()
            Return issuing
        End If
        _requests(issuing.Id) = New List(Of GDevice.GRequest)() From {request}
        issuing.Status = IssuingStatusEnum.IssuingInWaitingQueue
        Return issuing
    End Function

    ''' <summary>
    ''' The cash desk's next ticket control number, from its counter in GuiSale (SCashDesk, one row
    ''' per company and cash desk, made at the first ticket); False when GuiSale can't be reached.
    ''' </summary>
    Private Shared Function NextControlNumber(companyCode As String, cashDeskCode As String, ByRef control As Integer) As Boolean
        Using db As New GBasic.GMDB()
            Dim rs As GBasic.GMDBResultSet = Nothing
            Dim rows As Integer
            If Not db.Init("GuiSale", , False) OrElse Not db.ExecuteQueryWithResult("SELECT NumTicket FROM SCashDesk WHERE CompanyCode=? AND CashDeskCode=?", rs, rows, companyCode, cashDeskCode) Then
                Return False
            End If
            control = If(rows > 0, CInt(rs.rdoColumns("NumTicket").Value), 0) + 1
            rs.Close()
            If rows > 0 Then
                Return db.ExecuteQuery("UPDATE SCashDesk SET NumTicket=? WHERE CompanyCode=? AND CashDeskCode=?", control, companyCode, cashDeskCode)
            End If
            Return db.ExecuteQuery("INSERT INTO SCashDesk (CompanyCode, CashDeskCode, NumTicket) VALUES (?, ?, ?)", companyCode, cashDeskCode, control)
        End Using
    End Function

    ''' <summary>
    ''' A print request of the cash desk's shift on a printer.
    ''' </summary>
    Private Shared Function NewPrintRequest(companyCode As String, state As GSale.GSCashState, printer As GDevice.GPrinter) As GDevice.GRequest
        Dim request As New GDevice.GRequest()
        request.RequestType = GDevice.GDeclaration.ERequestType.ERTPrint
        request.Code.Value = CStr(GGlobal.MyGBasic.InternalRef())
        request.CompanyCode.Value = companyCode
        request.CashDeskCode.Value = state.CashDeskCode.Value
        request.CashDeskModelCode.Value = state.CashDeskModelCode.Value
        request.UserCode.Value = state.UserCode.Value
        request.LocalPrinterCode = printer.LocalPrinterCode
        request.DistantPrinterCode = printer.DistantPrinterCode
        Return request
    End Function

    ''' <summary>
    ''' While a request waits, or the print task has taken it without an outcome yet (a coder
    ''' writes its cards in steps), the issuing stays in the queue; then it is finished with the
    ''' number of tickets printed, and the status of a request that failed as warning.
    ''' </summary>
    Public Overrides Sub UpdateIssuing(login As LoginView, shift As ShiftView, transaction As TransactionView, issuing As IssuingView)
        Dim requests As List(Of GDevice.GRequest) = Nothing
        If Not _requests.TryGetValue(issuing.Id, requests) Then
            Return
        End If
        For Each request As GDevice.GRequest In requests
            Dim served As New GDevice.GRequest()
            If request.IsStillWaiting() OrElse (GGlobal.MyGDevice.FindRequestInProcess(request.CashDeskCode, request.Code, request.LocalPrinterCode, request.DistantPrinterCode, served) AndAlso
                    Array.IndexOf(New GDevice.GDeclaration.ERequestStatus() {GDevice.GDeclaration.ERequestStatus.ERSNone, GDevice.GDeclaration.ERequestStatus.ERSWait, GDevice.GDeclaration.ERequestStatus.EWriting, GDevice.GDeclaration.ERequestStatus.Processing}, served.Status) >= 0) Then
                issuing.Status = IssuingStatusEnum.IssuingInWaitingQueue
                Return
            End If
        Next
        Dim printed As Integer = 0
        For Each request As GDevice.GRequest In requests
            Dim result As New GDevice.GRequest()
            If GGlobal.MyGDevice.FindRequestInProcess(request.CashDeskCode, request.Code, request.LocalPrinterCode, request.DistantPrinterCode, result) Then
                If result.Status = GDevice.GDeclaration.ERequestStatus.ERSSuccess Then
                    printed += 1
                Else
                    issuing.WarningMessage = GDevice.GRequest.GetStatus(result.Status)
                End If
                result.DeleteInProcess()
            End If
        Next
        issuing.IssuingQuantity = printed
        issuing.Status = IssuingStatusEnum.Finish
        _requests.Remove(issuing.Id)
    End Sub

    ''' <summary>
    ''' The tray of a paper source: its stacks 1 to 3 (a stack of its own is stack 1), the front slot
    ''' fed by hand and the fanfold paper; any other source is no tray.
    ''' </summary>
    Private Shared Function GetFeedPosition(source As GDevice.GDeclaration.EPaperSource) As FeedPositionEnum
        Select Case source
            Case GDevice.GDeclaration.EPaperSource.EPSPaper, GDevice.GDeclaration.EPaperSource.EPSKeyCardStack, GDevice.GDeclaration.EPaperSource.EPSPaperStack1, GDevice.GDeclaration.EPaperSource.EPSKeyCardStack1
                Return FeedPositionEnum.Tray1
            Case GDevice.GDeclaration.EPaperSource.EPSPaperStack2, GDevice.GDeclaration.EPaperSource.EPSKeyCardStack2
                Return FeedPositionEnum.Tray2
            Case GDevice.GDeclaration.EPaperSource.EPSPaperStack3, GDevice.GDeclaration.EPaperSource.EPSKeycardStack3
                Return FeedPositionEnum.Tray3
            Case GDevice.GDeclaration.EPaperSource.EPSPaperStack1_2, GDevice.GDeclaration.EPaperSource.EPSKeyCardStack1_2
                Return FeedPositionEnum.Tray1 Or FeedPositionEnum.Tray2
            Case GDevice.GDeclaration.EPaperSource.EPSPaperStack1_3, GDevice.GDeclaration.EPaperSource.EPSKeyCardStack1_3
                Return FeedPositionEnum.Tray1 Or FeedPositionEnum.Tray3
            Case GDevice.GDeclaration.EPaperSource.EPSPaperStack2_3, GDevice.GDeclaration.EPaperSource.EPSKeyCardStack2_3
                Return FeedPositionEnum.Tray2 Or FeedPositionEnum.Tray3
            Case GDevice.GDeclaration.EPaperSource.EPSPaperStack1_2_3, GDevice.GDeclaration.EPaperSource.EPSKeyCardStack1_2_3
                Return FeedPositionEnum.Tray1 Or FeedPositionEnum.Tray2 Or FeedPositionEnum.Tray3
            Case GDevice.GDeclaration.EPaperSource.EPSFrontPaper, GDevice.GDeclaration.EPaperSource.EPSFrontKeyCard
                Return FeedPositionEnum.Manual
            Case GDevice.GDeclaration.EPaperSource.EPSPaper1, GDevice.GDeclaration.EPaperSource.EPSKeyTicketFanfold1
                Return FeedPositionEnum.Leporello1
            Case GDevice.GDeclaration.EPaperSource.EPSPaper2
                Return FeedPositionEnum.Leporello2
            Case Else
                Return FeedPositionEnum.Undefined
        End Select
    End Function

    ''' <summary>
    ''' The printer type of an id of GetIssuingConfigurationPrinterTypes, Nothing for none.
    ''' </summary>
    Private Shared Function FindPrinterType(printerTypeId As String) As GDevice.GPrinterType
        Dim code As Integer
        If Not Integer.TryParse(printerTypeId, code) Then
            Return Nothing
        End If
        Return GDevice.GPrinterType.GetKnownPrinterType(CType(code, GDevice.GDeclaration.EPrinterType))
    End Function

    ''' <summary>
    ''' The issuing device is GDevice's first printer: its type, its port (Param) and the media
    ''' (papers, "company-code") in its trays.
    ''' </summary>
    Public Overrides Function GetIssuingConfiguration() As IssuingConfigurationView
        Dim configuration As New IssuingConfigurationView(Torvozo.Services.SettingsLevelEnum.CashDesk)
        Dim printers As GDevice.GPrinter() = Nothing
        If GGlobal.MyGDevice.Init() Then
            printers = GDevice.GPrinter.GetAllPrinters()
        End If
        If printers Is Nothing OrElse printers.Length = 0 Then
            configuration.IssuingMediaConfigurations = New IssuingMediaConfigurationView() {}
            Return configuration
        End If
        Dim printer As GDevice.GPrinter = printers(0)
        configuration.PrinterTypeId = CStr(CInt(printer.PrinterTypeCode))
        configuration.PrinterPortId = printer.Param
        configuration.UseLocalPrinter = printer.IsLocal
        Dim media As New List(Of IssuingMediaConfigurationView)()
        For Each paper As GDevice.GDevPaper In printer.Papers
            Dim id As String = paper.CompanyCode.Value & "-" & paper.PaperCode.Value
            Dim medium As New IssuingMediaConfigurationView(id, id)
            medium.FeedPositions = GetFeedPosition(paper.PaperSourceCode)
            media.Add(medium)
        Next
        configuration.IssuingMediaConfigurations = media.ToArray()
        Return configuration
    End Function

    Public Overrides Function GetIssuingConfiguration(levelToUpdate As Torvozo.Services.SettingsLevelEnum) As IssuingConfigurationView
        Return GetIssuingConfiguration()
    End Function

    Public Overrides Function GetIssuingConfigurationPrinterTypes() As Torvozo.Services.ListItemView()
        Dim printerTypes As New List(Of Torvozo.Services.ListItemView)()
        If GGlobal.MyGDevice.Init() Then
            For Each printerType As GDevice.GPrinterType In GDevice.GPrinterType.GetAllPrinterTypes(True)
                printerTypes.Add(New Torvozo.Services.ListItemView(CStr(CInt(printerType.Code)), printerType.ToString()))
            Next
        End If
        Return printerTypes.ToArray()
    End Function

    ''' <summary>
    ''' The trays of the printer type chosen.
    ''' </summary>
    Public Overrides Function GetIssuingConfigurationFeedPositions(issuingConfiguration As IssuingConfigurationView) As Torvozo.Services.ListItemView()
        Dim feedPositions As New List(Of Torvozo.Services.ListItemView)()
        Dim printerType As GDevice.GPrinterType = FindPrinterType(issuingConfiguration.PrinterTypeId)
        If printerType IsNot Nothing Then
            For Each source As GDevice.PrinterSource In printerType.PrinterSources
                Dim feedPosition As FeedPositionEnum = GetFeedPosition(source.Value)
                If feedPosition <> FeedPositionEnum.Undefined AndAlso Not feedPositions.Exists(Function(item) item.Id = feedPosition.ToString()) Then
                    feedPositions.Add(New Torvozo.Services.ListItemView(feedPosition.ToString(), feedPosition.ToString()))
                End If
            Next
        End If
        Return feedPositions.ToArray()
    End Function

    ''' <summary>
    ''' The papers of the company logged in.
    ''' </summary>
    Public Overrides Function GetAvailableIssuingMedias(issuingConfiguration As IssuingConfigurationView) As Torvozo.Services.ListItemView()
        Dim media As New List(Of Torvozo.Services.ListItemView)()
        Dim papers As GBasic.GItemList = GData.GPaper.MakeItemList(GGCashDeskService.MyInstance.Company, False)
        If papers IsNot Nothing Then
            For Each paper As GBasic.GItem In papers
                media.Add(New Torvozo.Services.ListItemView(paper.CompanyCode & "-" & paper.Code, paper.Label))
            Next
        End If
        Return media.ToArray()
    End Function

    ''' <summary>
    ''' A printer type is needed, and each medium in a tray of that type.
    ''' </summary>
    Public Overrides Function ValidateIssuingConfiguration(issuingConfiguration As IssuingConfigurationView) As IssuingConfigurationValidationView
        If String.IsNullOrEmpty(issuingConfiguration.PrinterTypeId) Then
            Return New IssuingConfigurationValidationView(IssuingConfigurationValidationValueEnum.NoPrinterProvided)
        End If
        Dim printerType As GDevice.GPrinterType = FindPrinterType(issuingConfiguration.PrinterTypeId)
        If printerType Is Nothing Then
            Return New IssuingConfigurationValidationView(IssuingConfigurationValidationValueEnum.BadPrinterType)
        End If
        If issuingConfiguration.IssuingMediaConfigurations IsNot Nothing Then
            For Each medium As IssuingMediaConfigurationView In issuingConfiguration.IssuingMediaConfigurations
                If Array.Find(printerType.PrinterSources, Function(source) GetFeedPosition(source.Value) = medium.FeedPositions) Is Nothing Then
                    Return New IssuingConfigurationValidationView(IssuingConfigurationValidationValueEnum.BadPrinterType)
                End If
            Next
        End If
        Return New IssuingConfigurationValidationView(IssuingConfigurationValidationValueEnum.IsValid)
    End Function

    ''' <summary>
    ''' The first printer takes the type, port and media given, each medium in the first source of
    ''' the type that is its tray. The device settings are written at once.
    ''' </summary>
    Public Overrides Function SetIssuingConfiguration(issuingConfiguration As IssuingConfigurationView) As CashDeskLoadingValidationView
        Dim validation As IssuingConfigurationValidationView = ValidateIssuingConfiguration(issuingConfiguration)
        If validation.Value <> IssuingConfigurationValidationValueEnum.IsValid Then
            Return New CashDeskLoadingValidationView(OnLineConfigurationValidationValueEnum.AllIsOK, LoginValidationValueEnum.AllIsOK, validation.Value)
        End If
        Dim printers As GDevice.GPrinter() = Nothing
        If GGlobal.MyGDevice.Init() Then
            printers = GDevice.GPrinter.GetAllPrinters()
        End If
        If printers Is Nothing OrElse printers.Length = 0 Then
            Return New CashDeskLoadingValidationView(OnLineConfigurationValidationValueEnum.AllIsOK, LoginValidationValueEnum.AllIsOK, IssuingConfigurationValidationValueEnum.NoPrinterProvided, FindMessage(LocalizationEnum.NoPrinter))
        End If
        Dim printer As New GDevice.GPrinter()
        printer.Update(printers(0))
        printer.PrinterType = FindPrinterType(issuingConfiguration.PrinterTypeId)
        printer.Param = issuingConfiguration.PrinterPortId
        printer.Papers = New GDevice.GCollectionGDevPaper()
        If issuingConfiguration.IssuingMediaConfigurations IsNot Nothing Then
            For Each medium As IssuingMediaConfigurationView In issuingConfiguration.IssuingMediaConfigurations
                Dim paper As New GDevice.GDevPaper()
                Dim codes As String() = medium.Id.Split(New Char() {"-"c}, 2)
                paper.CompanyCode.Value = codes(0)
                paper.PaperCode.Value = codes(1)
                paper.PaperSourceCode = Array.Find(printer.PrinterType.PrinterSources, Function(source) GetFeedPosition(source.Value) = medium.FeedPositions).Value
                printer.Papers.Add(paper, paper.CompanyCode.Value & Trim(CStr(paper.PaperSourceCode)))
            Next
        End If
        printers(0).Update(printer)
        If Not GGlobal.MyGDevice.Save() Then
            Return New CashDeskLoadingValidationView(OnLineConfigurationValidationValueEnum.AllIsOK, LoginValidationValueEnum.AllIsOK, IssuingConfigurationValidationValueEnum.AllIsOK, GetExceptionString())
        End If
        Return New CashDeskLoadingValidationView()
    End Function

    Public Overrides Function IsIssuingConfigurationModificationAllowed(login As LoginView) As Torvozo.Services.ValidationView
        Return New Torvozo.Services.ValidationView(GGCashDeskService.MyInstance.Cashier.IsAdmin())
    End Function
End Class
