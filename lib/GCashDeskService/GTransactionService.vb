Option Explicit On
Option Strict On

''' <summary>
''' The sale of the cash desk: the basket (product operations) and its payments are kept with
''' the open transaction; closing it writes them into the cashier's cash state of GSale as 029's
''' kiosk does (one sale operation per line, one payment operation per payment, then the
''' transaction operation), in one database transaction, under the shift's next transaction code.
''' </summary>
Public Class GTransactionService
    Inherits TransactionService

    Private Enum LocalizationEnum As Integer
        NoProductOperation
        PaymentIsShort
        ShiftIsNotOpen
    End Enum

    Private Const _cLocalizationDomain As Integer = 9

    Private Shared Function FindMessage(localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
    End Function

    ''' <summary>
    ''' An open transaction: its view, its lines and its payments in the order they were added.
    ''' </summary>
    Private Class OpenTransaction
        Public View As TransactionView
        Public ReadOnly ProductOperations As New List(Of ProductOperationView)()
        Public ReadOnly PaymentOperations As New List(Of PaymentOperationView)()
    End Class

    Private ReadOnly _transactions As New Dictionary(Of String, OpenTransaction)()
    ' The transaction last written into the shift, whose end the sales screen shows.
    Private _written As OpenTransaction

    Private Shared _myInstance As GTransactionService
    Public Shared ReadOnly Property MyInstance() As GTransactionService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GTransactionService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    Private Function Find(transaction As TransactionView) As OpenTransaction
        Dim open As OpenTransaction = Nothing
        If transaction IsNot Nothing Then
            _transactions.TryGetValue(transaction.Id, open)
        End If
        Return open
    End Function

    ''' <summary>
    ''' An open transaction, or the one last written: its lines and payments stay readable.
    ''' </summary>
    Private Function FindShown(transaction As TransactionView) As OpenTransaction
        Dim open As OpenTransaction = Find(transaction)
        If open Is Nothing AndAlso _written IsNot Nothing AndAlso transaction IsNot Nothing AndAlso transaction.Id = _written.View.Id Then
            open = _written
        End If
        Return open
    End Function

    ''' <summary>
    ''' The amount of the basket and what is left to pay, in the main currency.
    ''' </summary>
    Private Shared Sub UpdateAmounts(open As OpenTransaction)
        Dim amount As Decimal = 0
        For Each productOperation As ProductOperationView In open.ProductOperations
            amount += productOperation.Amount
        Next
        Dim paid As Decimal = 0
        For Each paymentOperation As PaymentOperationView In open.PaymentOperations
            paid += paymentOperation.AmountInMainCurrency + paymentOperation.AmountDifferenceInMainCurrency
        Next
        open.View.Amount = amount
        open.View.RemainingAmount = amount - paid
    End Sub

    Public Overrides Function CreateTransaction(login As LoginView, shift As ShiftView) As TransactionView
        Dim open As New OpenTransaction()
        open.View = New TransactionView()
        open.View.UserId = login.UserId
        open.View.SaleProfileId = login.SaleProfileId
        open.View.CashDeskId = GBasic.GGBasic.FormatId(GGCashDeskService.MyInstance.CashDesk.CompanyCode, GGCashDeskService.MyInstance.CashDesk.Code)
        _transactions(open.View.Id) = open
        Return open.View
    End Function

    Public Overrides Function GetTransaction(login As LoginView, transactionId As String) As TransactionView
        Dim open As OpenTransaction = Nothing
        If transactionId IsNot Nothing AndAlso _transactions.TryGetValue(transactionId, open) Then
            Return open.View
        End If
        ' The one last written stays readable (the end of the sale shows its amount).
        If _written IsNot Nothing AndAlso _written.View.Id = transactionId Then
            Return _written.View
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' A line of the basket: its amount is its unit price times its quantity; adding a line that
    ''' is already in the basket takes its new values.
    ''' </summary>
    Public Overrides Function AddProductOperation(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As Torvozo.Services.ValidationView
        Dim open As OpenTransaction = Find(transaction)
        If open Is Nothing Then
            Return Nothing
        End If
        productOperation.Amount = productOperation.UnitPrice * productOperation.Quantity
        open.ProductOperations.RemoveAll(Function(p) p.Id = productOperation.Id)
        open.ProductOperations.Add(productOperation)
        UpdateAmounts(open)
        Return New Torvozo.Services.ValidationView(True)
    End Function

    Public Overrides Function RemoveProductOperation(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As Torvozo.Services.ValidationView
        Dim open As OpenTransaction = Find(transaction)
        If open Is Nothing Then
            Return Nothing
        End If
        open.ProductOperations.RemoveAll(Function(p) p.Id = productOperation.Id)
        UpdateAmounts(open)
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' A line of the open basket is taken out; the others are not this transaction's to delete.
    ''' </summary>
    Public Overrides Function GetProductOperationDeletionMode(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As ProductOperationDeletionModeEnum?
        Dim open As OpenTransaction = Find(transaction)
        If open IsNot Nothing AndAlso open.ProductOperations.Exists(Function(p) p.Id = productOperation.Id) Then
            Return ProductOperationDeletionModeEnum.Remove
        End If
        Return Nothing
    End Function

    Public Overrides Function GetProductOperations(login As LoginView, shift As ShiftView, transaction As TransactionView) As ProductOperationView()
        Dim open As OpenTransaction = FindShown(transaction)
        If open Is Nothing Then
            Return Nothing
        End If
        Return open.ProductOperations.ToArray()
    End Function

    ''' <summary>
    ''' A line can be priced and sold once it names a ticket and a price group of GData.
    ''' </summary>
    Public Overrides Function ValidateProductOperation(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As Torvozo.Services.ValidationView
        Dim ticket As New GData.GTicket()
        Dim priceGroup As New GData.GPriceGroup()
        If productOperation Is Nothing OrElse
                Not GGlobal.MyGData.FindTicket(GBasic.GGBasic.GetCompanyCodeFromId(productOperation.ProductId), GBasic.GGBasic.GetCodeFromId(productOperation.ProductId), GBasic.GGBasic.GetValidityUnitFromId(productOperation.ProductId), ticket) OrElse
                Not GGlobal.MyGData.FindPriceGroup(GBasic.GGBasic.GetCompanyCodeFromId(productOperation.PriceCategoryId), GBasic.GGBasic.GetCodeFromId(productOperation.PriceCategoryId), priceGroup) Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' A payment; one given in the payment type's currency only is taken at that amount in the
    ''' main currency. The transaction keeps a copy, as a service across the wire would: the
    ''' payments window goes on working on the view it passed.
    ''' </summary>
    Public Overrides Function AddPaymentOperation(login As LoginView, shift As ShiftView, transaction As TransactionView, paymentOperation As PaymentOperationView) As Torvozo.Services.ValidationView
        Dim open As OpenTransaction = Find(transaction)
        If open Is Nothing Then
            Return Nothing
        End If
        Using stream As New System.IO.MemoryStream()
            Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            formatter.Serialize(stream, paymentOperation)
            stream.Position = 0
            paymentOperation = DirectCast(formatter.Deserialize(stream), PaymentOperationView)
        End Using
        If paymentOperation.AmountInMainCurrency = 0 Then
            paymentOperation.AmountInMainCurrency = paymentOperation.Amount
        End If
        open.PaymentOperations.RemoveAll(Function(p) p.Id = paymentOperation.Id)
        open.PaymentOperations.Add(paymentOperation)
        UpdateAmounts(open)
        Return New Torvozo.Services.ValidationView(True)
    End Function

    Public Overrides Function RemovePaymentOperation(login As LoginView, shift As ShiftView, transaction As TransactionView, paymentOperation As PaymentOperationView) As Torvozo.Services.ValidationView
        Dim open As OpenTransaction = Find(transaction)
        If open Is Nothing Then
            Return Nothing
        End If
        open.PaymentOperations.RemoveAll(Function(p) p.Id = paymentOperation.Id)
        UpdateAmounts(open)
        Return New Torvozo.Services.ValidationView(True)
    End Function

    Public Overrides Function GetPaymentOperations(login As LoginView, shift As ShiftView, transaction As TransactionView) As PaymentOperationView()
        Dim open As OpenTransaction = FindShown(transaction)
        If open Is Nothing Then
            Return Nothing
        End If
        Return open.PaymentOperations.ToArray()
    End Function

    ''' <summary>
    ''' Writes the transaction into the shift. A basket with no line and payments short of its
    ''' amount are refused and nothing is written; the transaction then stays open.
    ''' </summary>
    Public Overrides Function CloseTransaction(login As LoginView, shift As ShiftView, transaction As TransactionView) As Torvozo.Services.ValidationView
        Dim open As OpenTransaction = Find(transaction)
        If open Is Nothing Then
            Return Nothing
        End If
        If open.ProductOperations.Count = 0 Then
            Return New Torvozo.Services.ValidationView(False, FindMessage(LocalizationEnum.NoProductOperation))
        End If
        If open.View.RemainingAmount > 0 Then
            Return New Torvozo.Services.ValidationView(False, FindMessage(LocalizationEnum.PaymentIsShort))
        End If
        Dim current As ShiftView = GShiftService.MyInstance.GetCurrentShift(login)
        If current Is Nothing OrElse shift Is Nothing OrElse current.Id <> shift.Id Then
            Return New Torvozo.Services.ValidationView(False, FindMessage(LocalizationEnum.ShiftIsNotOpen))
        End If
        If Not WriteTransaction(open) Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        _transactions.Remove(open.View.Id)
        WriteFiscalReceipt(open)
        ' Written, the transaction is known by its code in the shift, as the services that read the
        ' shift after this one (036's order) take it.
        open.View.Id = open.View.TransactionNumber
        _written = open
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' The receipt of a written sale goes to the machine's fiscal device when one is enabled
    ''' (GDevice's [FiscalDevice]), as 029's kiosk hands it over: its head, its lines with their
    ''' tax and key cards, its payments, then the close. The sale stays written whatever the device
    ''' answers; the device reports its refusals (GFiscalDevice traces them).
    ''' </summary>
    Private Shared Sub WriteFiscalReceipt(open As OpenTransaction)
        If Not GGlobal.MyGDevice.Init() OrElse Not GGlobal.MyGDevice.FiscalDevice.IsEnabled OrElse Not GGlobal.MyGDevice.FiscalDevice.IsAvailable Then
            Return
        End If
        Dim device As TorvoZo.FiscalDevices.IFiscalDevice = GGlobal.MyGDevice.FiscalDevice.Adapter
        If Not device.OpenTransaction(New TorvoZo.FiscalDevices.TransactionData(Now, "", Nothing, False, open.View.TransactionNumber)).MethodSuccessful Then
            Return
        End If
        For Each productOperation As ProductOperationView In open.ProductOperations
            Dim taxId As String = ""
            Dim ticket As GData.GTicket = GData.GDataProxy.GetTicket(productOperation.PriceCategoryId, productOperation.ProductId)
            Dim tax As New GData.GTax()
            If ticket IsNot Nothing AndAlso ticket.TaxCode.Value <> "" AndAlso GGlobal.MyGData.FindTax(ticket.Tax_CompanyCode, ticket.TaxCode, tax) Then
                taxId = tax.FiscalId.Value
            End If
            Dim cards(productOperation.Quantity - 1) As String
            For i As Integer = 0 To cards.Length - 1
                cards(i) = If(productOperation.DataCarrierId, "")
            Next
            device.AddItem(New TorvoZo.FiscalDevices.SkiItem(productOperation.Id, GBasic.GGBasic.GetCodeFromId(productOperation.ProductId).Value, productOperation.StringRepresentation, "",
                productOperation.UnitPrice, productOperation.Amount, taxId, TorvoZo.FiscalDevices.ItemType.Ticket, New TorvoZo.FiscalDevices.Discount(0, ""), cards))
        Next
        For Each paymentOperation As PaymentOperationView In open.PaymentOperations
            Dim code As String = GBasic.GGBasic.GetCodeFromId(paymentOperation.PaymentTypeId).Value
            Dim type As TorvoZo.FiscalDevices.PaymentType = TorvoZo.FiscalDevices.PaymentType.Other
            If code = GGlobal.MyGData.GDConfig.CashPayment_Code.Value Then
                type = TorvoZo.FiscalDevices.PaymentType.Cash
            ElseIf code = GGlobal.MyGData.GDConfig.TermPayment_Code.Value Then
                type = TorvoZo.FiscalDevices.PaymentType.CreditCard
            End If
            device.AddPayment(New TorvoZo.FiscalDevices.Payment(paymentOperation.AmountInMainCurrency + paymentOperation.AmountDifferenceInMainCurrency, type, code, paymentOperation.StringRepresentation, Nothing, 0))
        Next
        device.CloseTransaction()
    End Sub

    Private Function WriteTransaction(open As OpenTransaction) As Boolean
        Dim sale As GSale.GGSale = GGlobal.MyGSale
        Dim state As GSale.GSCashState = sale.SCashState
        Dim last As GSale.GSOperation = Nothing
        Dim transactionCode As Integer = 1
        If sale.FindLastOperation(last) Then
            transactionCode = last.TransactionCode + 1
        End If
        Dim mainCurrency As String = GGlobal.MyGData.MainCurrency.Code.Value
        Dim numLastTicket As Integer = state.NumLastTicket

        If Not sale.BeginTransaction() Then
            Return False
        End If
        Dim ok As Boolean = True
        ' The lines sold to a customer (the line's B2CCustomerId, the client of the operation).
        Dim sold As New List(Of GSale.GSOperation)()
        For Each productOperation As ProductOperationView In open.ProductOperations
            Dim ope As GSale.GSOperation = NewOperation(GSale.GDeclaration.EOperation.EOpeSale, transactionCode, mainCurrency)
            ope.TicketCompanyCode.Value = GBasic.GGBasic.GetCompanyCodeFromId(productOperation.ProductId).Value
            ope.TicketCode.Value = GBasic.GGBasic.GetCodeFromId(productOperation.ProductId).Value
            ope.TicketMinUnit = GBasic.GGBasic.GetValidityUnitFromId(productOperation.ProductId)
            ope.TicketLabel.Value = productOperation.StringRepresentation
            ope.Label.Value = productOperation.StringRepresentation
            ope.TicketPrice.Value = CDbl(productOperation.UnitPrice)
            ope.CurrencyTicketPrice.Value = CDbl(productOperation.UnitPrice)
            ope.Quantity = productOperation.Quantity
            ope.Amount.Value = CDbl(productOperation.Amount)
            ope.CurrencyAmount.Value = CDbl(productOperation.Amount)
            ope.PriceGroupCode.Value = GBasic.GGBasic.GetCodeFromId(productOperation.PriceCategoryId).Value
            ope.StartValidityDate.Value = productOperation.ValidityStartDate
            If Not productOperation.NoValidityEndDate Then
                ope.EndValidityDate.Value = productOperation.ValidityEndDate
            End If
            ope.Deposit.Value = productOperation.Deposit
            ope.ClientCompanyCode.Value = GBasic.GGBasic.GetCompanyCodeFromId(productOperation.B2CCustomerId).Value
            ope.ClientCode.Value = GBasic.GGBasic.GetCodeFromId(productOperation.B2CCustomerId).Value
            ope.ContractCustomerCode.Value = GBasic.GGBasic.GetCodeFromId(open.View.B2BCustomerId).Value
            If ope.ClientCode.Value <> "" Then sold.Add(ope)
            ope.NumFirstTicket = numLastTicket + 1
            numLastTicket += productOperation.Quantity
            ok = ope.AddNew(False)
            ' The key card the line is sold on goes with each of its tickets (CTNUM), as the kiosk
            ' writes it.
            If ok AndAlso Not String.IsNullOrEmpty(productOperation.DataCarrierId) Then
                For numOrder As Short = 1 To CShort(productOperation.Quantity)
                    Dim card As New GSale.GSSaleMoreInfo()
                    card.Code.Value = "CTNUM"
                    card.Info.Value = productOperation.DataCarrierId
                    card.NumOrder = numOrder
                    card.Quantity = 1
                    card.Store.Value = True
                    ok = ope.AddNewSSaleMoreInfo(card, False)
                    If Not ok Then Exit For
                Next
            End If
            If Not ok Then Exit For
        Next
        If ok Then
            For Each paymentOperation As PaymentOperationView In open.PaymentOperations
                Dim ope As GSale.GSOperation = NewOperation(GSale.GDeclaration.EOperation.EOpePayment, transactionCode, mainCurrency)
                Dim paymentType As New GData.GPaymentType()
                If GGlobal.MyGData.FindPaymentType(GBasic.GGBasic.GetCompanyCodeFromId(paymentOperation.PaymentTypeId), GBasic.GGBasic.GetCodeFromId(paymentOperation.PaymentTypeId), paymentType) Then
                    ope.CurrencyCode.Value = GPaymentOperationService.CurrencyCode(paymentType).Value
                    ope.TicketLabel.Value = paymentType.Label.Value
                End If
                ope.PaymentTypeCode.Value = GBasic.GGBasic.GetCodeFromId(paymentOperation.PaymentTypeId).Value
                ope.Amount.Value = CDbl(paymentOperation.AmountInMainCurrency)
                ope.Difference.Value = CDbl(paymentOperation.AmountDifferenceInMainCurrency)
                ope.CurrencyAmount.Value = CDbl(paymentOperation.Amount)
                ope.Amountlabel.Value = GGlobal.MyGData.MainCurrency.FormatCurr(CDbl(ope.Amount.Value))
                ope.Label.Value = paymentOperation.StringRepresentation
                ope.ContractCustomerCode.Value = GBasic.GGBasic.GetCodeFromId(open.View.B2BCustomerId).Value
                ok = ope.AddNew(False)
                If Not ok Then Exit For
            Next
        End If
        If ok Then
            Dim ope As GSale.GSOperation = NewOperation(GSale.GDeclaration.EOperation.EOpeTransaction, transactionCode, mainCurrency)
            ope.Amount.Value = CDbl(open.View.Amount)
            ope.Amountlabel.Value = GGlobal.MyGData.MainCurrency.FormatCurr(CDbl(ope.Amount.Value))
            ope.MakeTransactionLabel(True, True)
            ok = ope.AddNew(False)
        End If
        If ok Then
            Dim numLastBefore As Integer = state.NumLastTicket
            state.NumLastTicket = numLastTicket
            ok = state.Update(False)
            If Not ok Then state.NumLastTicket = numLastBefore
        End If
        sale.EndTransaction(ok)
        If ok Then
            open.View.TransactionNumber = CStr(transactionCode)
            For Each ope As GSale.GSOperation In sold
                AddClientSaleOperation(ope, state.AccountingDate)
            Next
        End If
        Return ok
    End Function

    ''' <summary>
    ''' A line written for a customer goes into the customer's sales that DallaBex keeps (its client
    ''' sale operations, which the customer's sale history lists).
    ''' </summary>
    Private Shared Sub AddClientSaleOperation(ope As GSale.GSOperation, accountingDate As GBasic.GBDate)
        Dim clientSale As New DallaBex.GClientSaleOperation()
        With clientSale
            .CompanyCode = ope.CompanyCode
            .CashState_InternalRef = ope.SCashState_InternalRef
            .InternalRef = ope.InternalRef
            .AccountingDate = accountingDate
            .OperationDate = ope.OperationDate
            .OperationType = ope.OperationType
            .TransactionCode = ope.TransactionCode
            .NumFirstTicket = ope.NumFirstTicket
            .StartValidityDate = ope.StartValidityDate
            .EndValidityDate = ope.EndValidityDate
            .Amount = ope.Amount
            .RateTax = ope.TaxRate
            .TicketCompanyCode = ope.TicketCompanyCode
            .TicketCode = ope.TicketCode
            .TicketMinUnit = ope.TicketMinUnit
            .TicketLabel = ope.TicketLabel
            .TicketQuantity = CShort(ope.Quantity)
            .MainCurrencyCode = ope.MainCurrencyCode
            .TicketPrice = ope.TicketPrice
            .PriceGroupCompanyCode = ope.CompanyCode
            .PriceGroupCode = ope.PriceGroupCode
            .ClientCompanyCode = ope.ClientCompanyCode
            .ClientCode = ope.ClientCode
            .Deposit = ope.Deposit
            .AddNew(True)
        End With
    End Sub

    ''' <summary>
    ''' The invoice of a closed transaction: its lines and payments in the shift (GSale), listed
    ''' under the invoice's name, the company and the transaction number.
    ''' </summary>
    Public Overrides Function GetInvoiceReport(login As LoginView, shift As ShiftView, transaction As TransactionView, attributes As Torvozo.Services.AttributeView(), invoiceReport As InvoiceReportView) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim rs As GBasic.GMDBResultSet = Nothing
        If Not GGlobal.MyGSale.ExecuteQueryWithResult("SELECT Label, Quantity, TicketPrice, Amount FROM SOperation WHERE SCashState_InternalRef=? AND TransactionCode=? AND OperationType IN (?,?) ORDER BY InternalRef", rs, 0,
                shift.Id, CInt(transaction.TransactionNumber), CInt(GSale.GDeclaration.EOperation.EOpeSale), CInt(GSale.GDeclaration.EOperation.EOpePayment)) Then
            Return Nothing
        End If
        Dim lines As New DataTable("Invoice")
        For Each column As String In New String() {"Label", "Quantity", "TicketPrice", "Amount"}
            lines.Columns.Add(column, GetType(Object))
        Next
        Do While Not rs.EOF
            lines.Rows.Add(rs.rdoColumns("Label").Value, rs.rdoColumns("Quantity").Value, rs.rdoColumns("TicketPrice").Value, rs.rdoColumns("Amount").Value)
            rs.MoveNext()
        Loop
        rs.Close()
        Dim report As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
        report.SummaryInfo.ReportTitle = invoiceReport.StringRepresentation
        report.SetParameterValue("Company", GGCashDeskService.MyInstance.Company.Name.Value)
        report.SetParameterValue("Transaction", transaction.TransactionNumber)
        report.SetDataSource(lines)
        Return report
    End Function

    Public Overrides Function PrintInvoiceReport(login As LoginView, shift As ShiftView, transaction As TransactionView, attributes As Torvozo.Services.AttributeView(), invoiceReport As InvoiceReportView) As Torvozo.Services.ValidationView
        Dim report As CrystalDecisions.CrystalReports.Engine.ReportDocument = GetInvoiceReport(login, shift, transaction, attributes, invoiceReport)
        If report Is Nothing Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        report.PrintToPrinter(Math.Max(1, invoiceReport.CopiesQuantity), True, 0, 0)
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' The invoice goes as a PDF attachment through the company's mail server.
    ''' </summary>
    Public Overrides Function SendInvoiceReport(login As LoginView, shift As ShiftView, transaction As TransactionView, attributes As Torvozo.Services.AttributeView(), invoiceReport As InvoiceReportView, emailAddress As String) As Torvozo.Services.ValidationView
        Dim report As CrystalDecisions.CrystalReports.Engine.ReportDocument = GetInvoiceReport(login, shift, transaction, attributes, invoiceReport)
        If report Is Nothing Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Dim attachment As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".pdf")
        report.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, attachment)
        Dim mail As New Torvozo.Services.EMailView()
        mail.DisplayNameFrom = GGCashDeskService.MyInstance.Company.Name.Value
        mail.AddressTo = emailAddress
        mail.Subject = invoiceReport.StringRepresentation & " " & transaction.TransactionNumber
        mail.Attachments = New String() {attachment}
        Try
            Return Torvozo.Services.EMailServiceManager.MyInstance.SendEMail(GEMailService.MyInstance.GetEMailConfiguration(), mail)
        Catch ex As Exception When TypeOf ex Is System.Net.Mail.SmtpException OrElse TypeOf ex Is FormatException
            Return New Torvozo.Services.ValidationView(False, ex.Message)
        Finally
            System.IO.File.Delete(attachment)
        End Try
    End Function

    ''' <summary>
    ''' An operation of the cash state, in the main currency, now.
    ''' </summary>
    Friend Shared Function NewOperation(operationType As GSale.GDeclaration.EOperation, transactionCode As Integer, mainCurrency As String) As GSale.GSOperation
        Dim ope As New GSale.GSOperation()
        ope.OperationType = operationType
        ope.TransactionCode = transactionCode
        ope.InternalRef = GGlobal.MyGBasic.InternalRef()
        ope.MainCurrencyCode.Value = mainCurrency
        ope.CurrencyCode.Value = mainCurrency
        Return ope
    End Function
End Class
