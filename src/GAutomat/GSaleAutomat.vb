' Runs the cash desk shift for the sale automat: it opens or resumes a cash state, records each
' cart as one transaction with its payments, and closes the shift. OpenCashDesk must run before
' WriteTransaction, because it seeds the state the others share. That state is the current cash
' state in UpgradeSupport.GSL, the control record SCashStateControl, the transaction operation
' SOpeTransaction, the internal reference counter SOpeInternalRef and the ticket counter
' SCSNumLastTicket. WriteTransaction totals the cart with GetInfoTransaction and writes the sales,
' payments and cash state inside one database transaction. It then prepares the next transaction
' operation. When bNoAccount is set, every shift method returns at once without touching any
' record.
Option Strict Off
Option Explicit On

Imports System
Imports VB = Microsoft.VisualBasic

Friend Class GSaleAutomat


    '**********************************************************************************************************
    'Retourne true si un CashState de ce caddy est ouvert
    '**********************************************************************************************************
    Public Function IsCashDeskNotClosed() As Boolean
        ' With bNoAccount no shift is tracked, so no shift is ever reported as open.
        If bNoAccount Then
            IsCashDeskNotClosed = False
            Exit Function
        End If
        ' The lookup uses the four keys (company, user, cash desk model, cash desk) held in the
        ' shared SCashState.
        IsCashDeskNotClosed = UpgradeSupport.GSL.IsExistCurrentSCashState(UpgradeSupport.GSL.SCashState.CompanyCode, UpgradeSupport.GSL.SCashState.UserCode, UpgradeSupport.GSL.SCashState.CashDeskModelCode, UpgradeSupport.GSL.SCashState.CashDeskCode)
    End Function

    '**********************************************************************************************************
    'Fermeture du CashState de ce caddy
    '**********************************************************************************************************
    Public Function StopCashDesk() As Boolean
        Dim TmpDate As GBasic.GBDate
        TmpDate = New GBasic.GBDate
        ' With bNoAccount, closing succeeds without any database work, as in OpenCashDesk and
        ' WriteTransaction.
        If bNoAccount Then
            StopCashDesk = True
            Exit Function
        End If
        Trace(SelraLia.TraceLevel.Info, "StopCashDesk")

        ' A shift that is already closed is only logged, and the function returns its default
        ' False.
        If Not IsCashDeskNotClosed Then
            LogError("The shift is already closed")
        Else
            ' Loads the current cash state into UpgradeSupport.GSL.SCashState, so the control
            ' check and the close below act on that record.
            If Not UpgradeSupport.GSL.GetCurrentSCashState(UpgradeSupport.GSL.SCashState.CompanyCode, UpgradeSupport.GSL.SCashState.UserCode, UpgradeSupport.GSL.SCashState.CashDeskModelCode, UpgradeSupport.GSL.SCashState.CashDeskCode) Then
                LogGError("StopCashDesk Error (1)")
            Else
                ' The control record must exist or be created before closing, because it is saved
                ' again once the close succeeds.
                If Not CheckCashStateControl() Then
                    LogGError("StopCashDesk Error (2)")
                Else
                    TmpDate.Value = VB.DateAndTime.Today
                    ' The status is set on the in-memory cash state first, so that StopCashDesk
                    ' persists it along with the closing date.
                    UpgradeSupport.GSL.SCashState.Status = GSale.GDeclaration.ECashStateStatus.ECashStateCloture
                    If Not UpgradeSupport.GSL.StopCashDesk(TmpDate) Then
                        LogGError("StopCashDesk Error (3)")
                    Else
                        ' The control record is committed and the cash state disconnected only
                        ' after a successful close; any earlier failure leaves the result False.
                        SCashStateControl.Update(True)
                        UpgradeSupport.GSL.DisconnectSCashState()
                        StopCashDesk = True
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Finds the control record by the cash state's InternalRef and saves it again. If none is
    ''' found, it creates one whose TurnOver is computed in the main currency. Returns False when
    ''' the add or the update fails.
    ''' </summary>
    Private Function CheckCashStateControl() As Boolean
        Dim dCashAmount As Double
        Dim dTurnOver As Double
        If Not MSCashStateControl.FindSCashStateControlFromInternalRef(UpgradeSupport.GSL.SCashState.CompanyCode, UpgradeSupport.GSL.SCashState.InternalRef, SCashStateControl) Then
            ' Only the turnover output of CalculateTurnOver goes into the new record.
            UpgradeSupport.GSL.CalculateTurnOver(UpgradeSupport.GD.MainCurrency, Nothing, dTurnOver, dCashAmount, False)
            SCashStateControl.TurnOver.Value = dTurnOver
            If Not SCashStateControl.AddNew(True) Then
                Exit Function
            End If
        Else
            If Not SCashStateControl.Update(True) Then
                Exit Function
            End If
        End If
        CheckCashStateControl = True
    End Function

    ''' <summary>
    ''' Passes back the turnover in the main currency and the term-only turnover; the cash amount
    ''' output of CalculateTurnOver is not returned.
    ''' </summary>
    Public Sub GetCashDeskAmount(ByRef TurnOver As Double, ByRef TermAmount As Double)
        Dim dCashAmount As Double

        UpgradeSupport.GSL.CalculateTurnOver(UpgradeSupport.GD.MainCurrency, Nothing, TurnOver, dCashAmount, False)

        TermAmount = UpgradeSupport.GSL.CalculateTurnOverTermOnly()

    End Sub

    '**********************************************************************************************************
    'Ouverture d'un CashState pour ce caddy
    '**********************************************************************************************************
    Public Function OpenCashDesk() As Boolean
        Dim FirstTicket As Integer
        Dim NextSOperation As GSale.GSOperation = New GSale.GSOperation()
        If bNoAccount Then
            OpenCashDesk = True
            Exit Function
        End If
        ' An existing current cash state means the shift is resumed: it is loaded and its control
        ' record is found or created. Otherwise a new cash state and a new control record are
        ' created.
        If UpgradeSupport.GSL.IsExistCurrentSCashState(UpgradeSupport.GSL.SCashState.CompanyCode, UpgradeSupport.GSL.SCashState.UserCode, UpgradeSupport.GSL.SCashState.CashDeskModelCode, UpgradeSupport.GSL.SCashState.CashDeskCode) Then
            If Not UpgradeSupport.GSL.GetCurrentSCashState(UpgradeSupport.GSL.SCashState.CompanyCode, UpgradeSupport.GSL.SCashState.UserCode, UpgradeSupport.GSL.SCashState.CashDeskModelCode, UpgradeSupport.GSL.SCashState.CashDeskCode) Then
                GoTo OpenCashDesk_Error
            End If
            If Not CheckCashStateControl() Then
                GoTo OpenCashDesk_Error
            End If
        Else
            If Not UpgradeSupport.GSL.CreateCurrentSCashState(UpgradeSupport.GSL.SCashState.CompanyCode, UpgradeSupport.GSL.SCashState.UserCode, UpgradeSupport.GSL.SCashState.CashDeskModelCode, UpgradeSupport.GSL.SCashState.CashDeskCode) Then
                GoTo OpenCashDesk_Error
            End If
            ' For a new shift, NumLastTicket is set one below the first ticket number, so the
            ' first GetNumFirstTicket call returns that number. For example, FirstTicket 500 gives
            ' NumLastTicket 499, and the next ticket is 500.
            If MSCashStateControl.FindNumFirstTicket(UpgradeSupport.GSL.SCashState.CompanyCode, UpgradeSupport.GSL.SCashState.UserCode, UpgradeSupport.GSL.SCashState.CashDeskModelCode, UpgradeSupport.GSL.SCashState.CashDeskCode, FirstTicket) Then
                UpgradeSupport.GSL.SCashState.NumFirstTicket = FirstTicket
                UpgradeSupport.GSL.SCashState.NumLastTicket = FirstTicket - 1
                UpgradeSupport.GSL.SCashState.Update(True)
            End If
            If Not SCashStateControl.AddNew(True) Then
                GoTo OpenCashDesk_Error
            End If
        End If
        ' The in-memory counter is seeded from the cash state; GetNumFirstTicket advances it and
        ' WriteTransaction writes it back.
        SCSNumLastTicket = UpgradeSupport.GSL.SCashState.NumLastTicket

        ' If a pending operation exists, the reference counter and the transaction continue from
        ' it. Otherwise both start at 0, and AddNewSOpeTransaction raises them to 1 before
        ' inserting the first transaction operation.
        If UpgradeSupport.GSL.FindNextOperation(NextSOperation) Then
            SOpeInternalRef = NextSOperation.InternalRef
            SOpeTransaction = NextSOperation
        Else
            SOpeInternalRef = 0
            SOpeTransaction = New GSale.GSOperation()
            With SOpeTransaction
                .TransactionCode = 0
                .CompanyCode.Value = MyCompany.Code.Value
            End With
            If Not AddNewSOpeTransaction(True) Then
                GoTo OpenCashDesk_Error
            End If
        End If
        TraceRemoteDBConnectionStatus()
        OpenCashDesk = True
        Exit Function

' Every failure jumps here, and the function returns its default False.
OpenCashDesk_Error:
        LogGError("Error OpenCashDesk")

    End Function

    ''' <summary>
    ''' Totals the cart in SaleInfos. bSold counts requested quantities; otherwise printed
    ''' quantities are counted. bMagOnly keeps only sales in the EContextMagn context. Amounts and
    ''' VAT are split by whether the customer or the cash desk pays.
    ''' </summary>
    Public Sub GetInfoTransaction(ByVal bSold As Boolean, ByVal bMagOnly As Boolean, ByRef NbTickets As Short, ByRef CashAmount As Double, ByRef CustomerAmount As Double, ByRef VATCashAmount As Double, ByRef VATCustomerAmount As Double)
        Dim HeadOpe As GSaleOpeMain
        Dim LinkOpe As GSaleOpeLink
        Dim IncAmount As Double
        Dim IncCaution As Double
        Dim IncTickets As Short
        Dim InpTickets As Short

        NbTickets = 0
        CashAmount = 0.0#
        CustomerAmount = 0.0#
        VATCashAmount = 0.0#
        VATCustomerAmount = 0.0#

        For Each si As GSaleInfo In SaleInfos
            If bMagOnly And Not si.ITick.Context = GDeclaration.EContext.EContextMagn Then
                Continue For
            End If
            HeadOpe = si.MainOpe
            If bSold Then
                ' When bSold is off, RealNumberOfPrinted is used unless NumberOfPrinted is -2, in
                ' which case the ordered Quantity is counted.
                InpTickets = HeadOpe.QtyAsked
            Else
                If HeadOpe.SOpe.NumberOfPrinted <> -2 Then
                    InpTickets = HeadOpe.SOpe.RealNumberOfPrinted
                Else
                    InpTickets = HeadOpe.SOpe.Quantity
                End If
            End If

            ' Only printable products add to the ticket count, but every operation adds to the
            ' amounts.
            If HeadOpe.Product.IsPrintable Then
                NbTickets = NbTickets + InpTickets
            End If

            ' The amount is the ticket price times the quantity. ComputeVAT treats it as
            ' tax-inclusive.
            IncAmount = HeadOpe.SOpe.TicketPrice.Value * InpTickets
            If HeadOpe._bCustomerPay Then
                CustomerAmount = CustomerAmount + IncAmount
                VATCustomerAmount = VATCustomerAmount + ComputeVAT(IncAmount, HeadOpe.SOpe.TaxRate.Value)
            Else
                CashAmount = CashAmount + IncAmount
                VATCashAmount = VATCashAmount + ComputeVAT(IncAmount, HeadOpe.SOpe.TaxRate.Value)
            End If
            ' The deposit (caution) uses its own price, tax rate and customer-pay flag, so it can
            ' fall on a different side than the ticket price.
            If HeadOpe.bWithCaution Then
                IncCaution = HeadOpe._cautionPrice * InpTickets
                If HeadOpe._bCautionCustomerPay Then
                    CustomerAmount = CustomerAmount + IncCaution
                    VATCustomerAmount = VATCustomerAmount + ComputeVAT(IncCaution, HeadOpe._cautionTaxRate)
                Else
                    CashAmount = CashAmount + IncCaution
                    VATCashAmount = VATCashAmount + ComputeVAT(IncCaution, HeadOpe._cautionTaxRate)
                End If
            End If

            ' Linked operations follow the same rules as the main operation, each with its own
            ' price, tax and pay flags.
            For Each LinkOpe In si.LinkOpes
                If bSold Then
                    IncTickets = LinkOpe.QtyAsked
                Else
                    ' CShort raises an overflow error if the printed count exceeds the Short
                    ' range.
                    IncTickets = CShort(LinkOpe.NumberOfPrintedTickets)
                End If
                If LinkOpe.IsPrintable Then
                    NbTickets = NbTickets + IncTickets
                End If
                IncAmount = LinkOpe.SOpe.TicketPrice.Value * IncTickets
                If LinkOpe._bCustomerPay Then
                    CustomerAmount = CustomerAmount + IncAmount
                    VATCustomerAmount = VATCustomerAmount + ComputeVAT(IncAmount, LinkOpe.SOpe.TaxRate.Value)
                Else
                    CashAmount = CashAmount + IncAmount
                    VATCashAmount = VATCashAmount + ComputeVAT(IncAmount, LinkOpe.SOpe.TaxRate.Value)
                End If
                If LinkOpe.bWithCaution Then
                    IncCaution = LinkOpe._cautionPrice * IncTickets
                    If LinkOpe._bCautionCustomerPay Then
                        CustomerAmount = CustomerAmount + IncCaution
                        VATCustomerAmount = VATCustomerAmount + ComputeVAT(IncCaution, LinkOpe._cautionTaxRate)
                    Else
                        CashAmount = CashAmount + IncCaution
                        VATCashAmount = VATCashAmount + ComputeVAT(IncCaution, LinkOpe._cautionTaxRate)
                    End If
                End If
            Next

        Next
    End Sub

    ''' <summary>
    ''' Extracts the VAT from a tax-inclusive amount as amount − amount/(1+tax/100), rounded to the
    ''' main currency precision. For example, 120 at 20 gives 120 − 100 = 20. A zero rate returns 0
    ''' without rounding.
    ''' </summary>
    Private Function ComputeVAT(ByVal amount As Double, ByVal tax As Double) As Double
        If tax = 0.0# Then Return 0
        Return UpgradeSupport.GD.MainCurrency.RoundCurrencyPrecision(amount - amount / (1.0# + tax / 100.0#))
    End Function

    Public Function WriteTransaction(ByVal PT As GData.GPaymentType, ByVal strPaymentReceipt As String, ByVal cardIssuer As String) As Boolean
        Dim CashAmount As Double
        Dim CustomerAmount As Double
        Dim NbTickets As Short
        Dim dxx As Double
        Dim dxx2 As Double
        If bNoAccount Then
            WriteTransaction = True
            Exit Function
        End If

        ' Totals use printed quantities over all contexts; the two VAT outputs are not needed
        ' here.
        GetInfoTransaction(False, False, NbTickets, CashAmount, CustomerAmount, dxx, dxx2)
        ' A cart with no printable tickets is refused before any database transaction starts.
        If NbTickets = 0 Then
            LogError("WriteTransaction Error: no products sold")
            Return False
        End If

        If Not UpgradeSupport.GSL.BeginTransaction() Then GoTo WriteTransaction_Error

        ' When the contract customer has OrderEntry set, each sale is first updated with True,
        ' before the normal update below.
        If ContractCustomer IsNot Nothing AndAlso ContractCustomer.OrderEntry.Value Then
            'Si l'établissement a un GACEtabUpdateOrdered alors on met-à-jour les méga-cache
            For Each si As GSaleInfo In SaleInfos
                If Not si.UpdateSale(True) Then GoTo WriteTransaction_Error
            Next
        End If
        'mise-à-jour de la vente
        For Each si As GSaleInfo In SaleInfos
            If Not si.UpdateSale(False) Then GoTo WriteTransaction_Error
        Next
        ' A payment record is written only for a non-zero total. The cash part uses the given
        ' type, receipt and card issuer; the customer part uses CustomerPaymentType with neither.
        If Not UpgradeSupport.GB.IsDoubleEQ(CashAmount, 0) Then
            If Not AddPayment(PT, CashAmount, strPaymentReceipt, cardIssuer) Then GoTo WriteTransaction_Error
        End If
        If Not UpgradeSupport.GB.IsDoubleEQ(CustomerAmount, 0) Then
            If Not AddPayment(CustomerPaymentType, CustomerAmount, "", "") Then GoTo WriteTransaction_Error
        End If
        ' The transaction operation, payments and cash state are all saved without commit, so
        ' EndTransaction(True) commits them together.
        If Not UpdateSOpeTransaction(False, CashAmount + CustomerAmount) Then GoTo WriteTransaction_Error
        UpgradeSupport.GSL.SCashState.NumLastTicket = SCSNumLastTicket
        If Not UpgradeSupport.GSL.SCashState.Update(False) Then GoTo WriteTransaction_Error

        UpgradeSupport.GSL.EndTransaction(True)

        ' The control record's turnover is raised after the commit, outside the database
        ' transaction, so an error here does not roll back the sale.
        SCashStateControl.TurnOver.Value = SCashStateControl.TurnOver.Value + (CashAmount + CustomerAmount)
        SCashStateControl.Update(True)

        ' The next transaction operation is created at once. If that fails, False is returned even
        ' though the sale is already committed.
        If Not AddNewSOpeTransaction(True) Then
            LogGError("Error AddNewSOpeTransaction")
            Return False
        End If

        TraceRemoteDBConnectionStatus()
        Return True

' Failures before the commit roll back every write made since BeginTransaction.
WriteTransaction_Error:
        LogGError("Error WriteTransaction")
        UpgradeSupport.GSL.EndTransaction(False)
        Return False

    End Function


    ''' <summary>
    ''' Reuses the shared SOpeTransaction object. It increments TransactionCode, takes the next
    ''' internal reference, clears the client, contract customer, voucher and order fields and
    ''' rebuilds the label. It then inserts the result as a new record.
    ''' </summary>
    Private Function AddNewSOpeTransaction(ByVal GCommit As Boolean) As Boolean
        Dim SOpe As GSale.GSOperation
        SOpe = SOpeTransaction
        With SOpe
            .CompanyCode.Value = MyCompany.Code.Value
            .OperationType = GSale.GDeclaration.EOperation.EOpeTransaction
            .TransactionCode = .TransactionCode + 1
            .InternalRef = GetSOpeInternalRef
            .Amountlabel.Value = ""
            .ClientCode.Value = ""
            .ClientCompanyCode.Value = ""
            .ContractCustomerCode.Value = ""
            .Voucher.Value = ""
            .OrderCompanyCode.Value = ""
            .OrderCode.Value = ""
            .MakeTransactionLabel(False, False, Nothing, .Voucher, Nothing, Nothing, Nothing, Nothing)

            Return .AddNew(GCommit)
        End With

    End Function

    ''' <summary>
    ''' The reader ID and label come from the current GGC client, if any. They are passed to the
    ''' label only; the client codes themselves are set by SetClientToOperation.
    ''' </summary>
    Private Function UpdateSOpeTransaction(ByVal GCommit As Boolean, ByVal amount As Double) As Boolean
        Dim ReaderID As GBasic.GBString
        Dim ReaderLabel As GBasic.GBString

        ReaderID = Nothing
        ReaderLabel = Nothing

        If UpgradeSupport.GGC.Client IsNot Nothing Then
            ReaderID = New GBasic.GBString
            ReaderLabel = New GBasic.GBString
            ReaderID.Value = UpgradeSupport.GGC.Client.Code.Value
            ReaderLabel.Value = UpgradeSupport.GGC.Client.Name.Value
        End If

        SetClientToOperation(SOpeTransaction)
        GCRMOrder.SetOrderToOperation(SOpeTransaction)

        GGlobal.SetContractCustomerAndVoucherToSOperation(SOpeTransaction)

        With SOpeTransaction
            ' The label shows the cart total formatted in the main currency.
            .Amountlabel.Value = UpgradeSupport.GD.MainCurrency.FormatCurr(amount)
            .MakeTransactionLabel(False, False, ContractCustomer, .Voucher, ReaderID, ReaderLabel, Nothing, Nothing)
            Return .Update(GCommit)
        End With

    End Function

    ''' <summary>
    ''' Builds a payment operation under the current TransactionCode with its own internal
    ''' reference. Both amount and currency amount are in the main currency, with no difference. It
    ''' is inserted without commit, so the caller's EndTransaction decides.
    ''' </summary>
    Private Function AddPayment(ByVal PaymentType As GData.GPaymentType, ByVal amount As Double, ByVal strReceipt As String, ByVal cardIssuer As String) As Boolean
        Dim SOpe As GSale.GSOperation
        SOpe = New GSale.GSOperation
        With SOpe
            .TicketCompanyCode.Value = MyCompany.Code.Value
            .CompanyCode.Value = MyCompany.Code.Value
            .OperationType = GSale.GDeclaration.EOperation.EOpePayment
            .TransactionCode = SOpeTransaction.TransactionCode
            .InternalRef = GetSOpeInternalRef
            .PaymentTypeCode.Value = PaymentType.Code.Value
            .MainCurrencyCode.Value = UpgradeSupport.GD.MainCurrency.Code.Value
            .Amount.Value = amount
            .Difference.Value = 0
            .CurrencyCode.Value = UpgradeSupport.GD.MainCurrency.Code.Value
            .CurrencyAmount.Value = amount
            .Amountlabel.Value = UpgradeSupport.GD.MainCurrency.FormatCurr(.Amount.Value)
            .TicketLabel.Value = PaymentType.Label.Value
            .Label.Value = MMessage.FindMessage(2, EReferential.EPayLabel) & " " & PaymentType.Label.Value
            GGlobal.SetContractCustomerAndVoucherToSOperation(SOpe)
            SetClientToOperation(SOpe)
            GCRMOrder.SetOrderToOperation(SOpe)
            If Not .AddNew(False) Then
                Exit Function
            End If
        End With

        ' Only CBPaymentType payments store the receipt text and the card issuer ("ICARD") as
        ' extra payment info.
        If PaymentType Is CBPaymentType AndAlso strReceipt <> "" Then
            If Not AddMoreInfoReceipt(SOpe, strReceipt) Then
                Exit Function
            End If
        End If

        If PaymentType Is CBPaymentType AndAlso Not String.IsNullOrEmpty(cardIssuer) Then
            Dim info As New GSale.GSPaymentMoreInfo
            With info
                .Code.Value = "ICARD"
                .Info.Value = cardIssuer
            End With
            If Not SOpe.AddNewSPaymentMoreInfo(info, False) Then
                Exit Function
            End If
        End If

        AddPayment = True
    End Function

    ''' <summary>
    ''' Stores the receipt as exactly five info entries, SBRE1 to SBRE5. Each entry holds whole
    ''' lines while the chunk stays under 128 characters; empty slots get a placeholder. Text beyond
    ''' five chunks is not stored.
    ''' </summary>
    Private Function AddMoreInfoReceipt(ByRef SOpe As GSale.GSOperation, ByVal strReceipt As String) As Boolean
        Dim strLine2Add As String ' ligne à ajouter dans GACVenteInfo
        Dim StartLine, EndLine As Integer
        Dim p As Integer
        Dim Info As GSale.GSPaymentMoreInfo

        Info = New GSale.GSPaymentMoreInfo

        p = 1
        For i As Short = 1 To 5 'Dans GSalInfoMaxParts : C'est en dur donc servirait à rien de mettre une constante
            If p <= VB.Len(strReceipt) Then 'il reste du texte à sauver
                StartLine = p
                Do
                    ' InStr is 1-based and returns 0 when no linefeed remains from p.
                    EndLine = InStr(p, strReceipt, vbLf)
                    If EndLine = 0 Then 'dernière ligne du reçu
                        EndLine = VB.Len(strReceipt) + 1 'on sauve jusqu'a la fin
                        ' A final line without a linefeed is taken whole only if the chunk stays
                        ' within 128 characters.
                        If (EndLine - StartLine) > 128 Then
                            Exit Do
                        End If
                        p = EndLine
                        Exit Do
                    End If
                    'on a trouvé une ligne
                    EndLine = EndLine + 1 'Linefeed included
                    ' A line is added with its linefeed only if the chunk including it stays under
                    ' 128 characters; otherwise the chunk ends before it.
                    If (EndLine - StartLine) >= 128 Then 'pas plus de 128 cars par ligne (sécurité)
                        Exit Do
                    End If
                    p = EndLine
                Loop
                ' If not even the first line fit, the chunk is cut at 127 characters. For example,
                ' a 300-character line with no linefeed gives 127 characters here, and the next
                ' entry starts at StartLine+127.
                If p = StartLine Then p = StartLine + 127 'ligne trop longue : on la coupe

                strLine2Add = Mid(strReceipt, StartLine, p - StartLine) ' on ajoute la ligne trouvée
            Else
                ' Once the text is used up, each remaining slot gets a dot and CRLF, so five
                ' entries are always written.
                strLine2Add = "." & vbCrLf
            End If

            With Info
                .Code.Value = "SBRE" & CStr(i)
                .Info.Value = strLine2Add 'Ajout de la ligne dans l'objet
            End With

            ' The same Info object is filled and added again for each entry.
            If Not SOpe.AddNewSPaymentMoreInfo(Info, False) Then
                Exit Function
            End If

        Next i


        AddMoreInfoReceipt = True
    End Function


    ''' <summary>
    ''' Pre-increments the shared counter: starting from 0, the first call returns 1.
    ''' </summary>
    Public Function GetSOpeInternalRef() As Double
        SOpeInternalRef = SOpeInternalRef + 1
        GetSOpeInternalRef = SOpeInternalRef
    End Function

    ''' <summary>
    ''' Returns the current control ticket number and reserves Qty numbers, committing the next free
    ''' value to SCashDesk. For example, NumControlTicket 10 and Qty 3 return 10 and store 13.
    ''' </summary>
    Public Function GetNumControlTicket(ByVal Qty As Short) As Integer
        GetNumControlTicket = NumControlTicket
        NumControlTicket = NumControlTicket + Qty
        SCashDesk.NumTicket = NumControlTicket
        SCashDesk.Update(True)
    End Function

    'Used to set auto-incremented value NumLastTicket to SCashState
    Public Function GetNumFirstTicket(ByVal Qty As Short) As Integer
        GetNumFirstTicket = SCSNumLastTicket + 1
        SCSNumLastTicket = SCSNumLastTicket + Qty
    End Function

    ''' <summary>
    ''' Copies the current GGC client's codes onto the operation, or blanks them when there is no
    ''' client, so no earlier client is left on a reused operation.
    ''' </summary>
    Private Sub SetClientToOperation(ByRef SOperation As GSale.GSOperation)
        If UpgradeSupport.GGC.Client IsNot Nothing Then
            SOperation.ClientCompanyCode.Value = UpgradeSupport.GGC.Client.CompanyCode.Value
            SOperation.ClientCode.Value = UpgradeSupport.GGC.Client.Code.Value
        Else
            SOperation.ClientCompanyCode.Value = ""
            SOperation.ClientCode.Value = ""
        End If
    End Sub

End Class
