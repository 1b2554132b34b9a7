' Builds ride invoices and expense invoices for one contract customer, and computes the ride
' turnover figures behind the outstanding invoice balance. Generate first runs the general
' invoicing pass. It then prices every ride of the configured period into RTurnOver, sums the
' valid ride invoices into RTurnOverInvoice, and adds the difference to InvoiceRest. A ride
' invoice is built along the path AddNewInvoice → AddNewInvoiceRide → CalculateInvoiceRide →
' CalculateInvoiceRideDetail → GetRides. GetRides rebuilds the shared RideDetails collection, and
' AddNewAllInvoiceRides later reads it to persist the ride links, so a calculation must come
' before that persistence. Rides are selected through filters built from the contract's sale price
' groups and the customer's invoicing filters, and each one is priced through its valorisation
' price group.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports GSDControl
Imports GBasic
Imports GInvoicing
Imports GAccount
Imports GData

''' <summary>
''' Contract follow-up for ride contracts, overriding the abstract follow-up so that ride-type
''' invoices are built here while other invoice types go to the generic invoicing engine.
''' </summary>
Public Class GContractFollowup
    Inherits GAbstractContractFollowup

    ''' <summary>
    ''' Message key only: GetRides passes ElblRide to MMessage.FindMessage to get the text that
    ''' prefixes every ride detail label.
    ''' </summary>
    Private Enum EGContractFollowUp
        ElblRide
    End Enum
    ''' <summary>
    ''' Source of InvoiceMode, the sale price group list and the mapping from a sale price group to
    ''' its valorisation price group, all of which drive ride selection and pricing.
    ''' </summary>
    Public Contract As New GDCRide.GContract
    ''' <summary>
    ''' Rebuilt from scratch by every GetRides call, so it holds only the rides of the most recent
    ''' call. CalculateInvoiceRideDetail stamps each entry's InvoiceDetail_Num, and
    ''' AddNewAllInvoiceRides writes one invoice-ride row per entry.
    ''' </summary>
    Public RideDetails As GCollectionGRideDetail = New GCollectionGRideDetail
    ''' <summary>
    ''' Sum of ride prices over the configured period, already invoiced rides included, filled by
    ''' GenerateRTurnOver.
    ''' </summary>
    Public RTurnOver As New GBasic.GBDouble
    ''' <summary>
    ''' Sum of InvoiceAmount over this customer's valid ride invoices, filled by
    ''' GenerateRTurnOverInvoice.
    ''' </summary>
    Public RTurnOverInvoice As New GBasic.GBDouble


    Public Event BeforeProcess(ByVal nbStep As Integer)
    Public Event StatusChanged(ByVal status As String)
    Public Event ProcessStep()

    ''' <summary>
    ''' Runs two independent passes: a ride invoice is created only when no ride invoice already
    ''' exists for the customer and group, and a standard (expense) invoice only when the ride pass
    ''' succeeded and no standard invoice exists. When a ride invoice already exists, OK stays True
    ''' and the expense pass still runs. NbInvoice is adjusted by the calls made in each pass.
    ''' </summary>
    Public Overrides Function AddNewInvoice(ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Inv As GBasic.GBDate, ByRef Group As GData.GGroup, ByRef InvoiceVouchers As GBasic.GCollectionGBString, ByRef IDateMode As GInvoicing.GDeclaration.EIDateMode, ByRef NbInvoice As Short) As Boolean
        Dim TmpInvoice As New GInvoicing.GInvoice
        Dim TotalGroupePriceList As New GBasic.GCollectionGCodeAndCompany
        Dim OK As Boolean
        Dim Invoice As GInvoicing.GInvoice

        OK = True

        ' Create Sales
        If (GInvoicing.GIGlobal.GI.FindInvoiceWithContractCustomer(ContractCustomer.CompanyCode, ContractCustomer.Code, Group, GInvoicing.GDeclaration.EInvoiceType.EITRide, TmpInvoice) = False) Then
            ' A fresh invoice object gets only the date mode and the price-group flag here;
            ' AddNewInvoiceRide fills in the period, customer, group and amounts.
            Invoice = New GInvoicing.GInvoice
            Invoice.IDateMode = IDateMode
            Invoice.PriceGroup.Value = GICRI.PriceGroup.Value

            OK = AddNewInvoiceRide(StartDate, EndDate, Inv, Group, Invoice, NbInvoice)
        End If

        If OK = True Then
            ' Create Expenses
            If (GInvoicing.GIGlobal.GI.FindInvoiceWithContractCustomer(ContractCustomer.CompanyCode, ContractCustomer.Code, Group, GInvoicing.GDeclaration.EInvoiceType.EITStandard, TmpInvoice) = False) Then
                Invoice = New GInvoicing.GInvoice
                Invoice.InvoiceVouchers = InvoiceVouchers
                Invoice.IDateMode = IDateMode
                Invoice.PriceGroup.Value = GICRI.PriceGroup.Value

                ' The contract's valorisation price groups are handed to the generic engine so it
                ' can value the standard invoice with the same groups.
                TotalGroupePriceList = Contract.ValPriceGroup()

                OK = GInvoicing.GIGlobal.GI.AddNewInvoice(StartDate, EndDate, Inv, Group, Me, False, Invoice, NbInvoice, TotalGroupePriceList)
            End If
        End If

        AddNewInvoice = OK
    End Function

    ''' <summary>
    ''' Dispatches on invoice type. Ride invoices are recalculated locally, and IGlobal is not
    ''' passed on for them. Every other type goes to the generic engine together with the contract's
    ''' price group list.
    ''' </summary>
    Public Overrides Function CalculateInvoice(ByRef Invoice As GInvoicing.GInvoice, ByRef WithPersist As Boolean, ByRef IGlobal As Boolean) As Boolean
        Dim TotalGroupePriceList As New GBasic.GCollectionGCodeAndCompany
        Dim OK As Boolean

        OK = True
        If Invoice.IType = GInvoicing.GDeclaration.EInvoiceType.EITRide Then
            OK = CalculateInvoiceRide(Invoice, WithPersist)
        Else
            TotalGroupePriceList = Contract.ValPriceGroup()
            OK = GInvoicing.GIGlobal.GI.CalculateInvoice(Invoice, WithPersist, IGlobal, Me, False, TotalGroupePriceList)
        End If

        CalculateInvoice = OK
    End Function

    ''' <summary>
    ''' Ride contracts add no extra detail lines, so this always returns True without touching the
    ''' invoice.
    ''' </summary>
    Public Overrides Function CalculateMoreInvoiceDetail(ByRef Invoice As GInvoicing.GInvoice, ByRef n As Short) As Boolean
        Dim OK As Boolean

        OK = True
        CalculateMoreInvoiceDetail = OK
    End Function

    ''' <summary>
    ''' The three steps run in order, and each is skipped once an earlier one fails. The InvoiceRest
    ''' update after them runs whatever OK holds. Example: RTurnOver 1200, RTurnOverInvoice 900 and
    ''' InvoiceRest 50 give InvoiceRest 350.
    ''' </summary>
    Public Overrides Function Generate() As Boolean
        Dim TmpAmount As Double
        Dim OK As Boolean

        OK = True

        If OK = True Then
            OK = GInvoicing.GIGlobal.GI.Generate(Me, True)
        End If

        If OK = True Then
            OK = GenerateRTurnOver(GData.GDGlobal.GD.GDConfig.StartDate, GData.GDGlobal.GD.GDConfig.EndDate)
        End If

        If OK = True Then
            OK = GenerateRTurnOverInvoice()
        End If

        ' Ride turnover not yet covered by valid ride invoices is added to the outstanding amount,
        ' using whatever values the two totals hold at this point.
        InvoiceRest.Value = InvoiceRest.Value + (RTurnOver.Value - RTurnOverInvoice.Value)

        ' The conversion into the second currency happens only when one is configured, and a
        ' failed conversion turns the overall result False.
        If Not GData.GDGlobal.GD.SecondCurrency Is Nothing Then
            OK = OK And GData.GDGlobal.GD.MainCurrency.Convert(InvoiceRest.Value, GData.GDGlobal.GD.SecondCurrency, TmpAmount)
            InvoiceRestEUR.Value = TmpAmount
        End If

        Generate = OK
    End Function

    ''' <summary>
    ''' Validation is delegated entirely to the invoice, with the commit flag passed through.
    ''' </summary>
    Public Overrides Function ValidateInvoice(ByRef Invoice As GInvoicing.GInvoice, ByRef GCommit As Boolean) As Boolean
        ValidateInvoice = Invoice.Validate(GCommit)
    End Function

    ''' <summary>
    ''' Writes one invoice-ride row per entry of RideDetails, linking each ride to its invoice line
    ''' through InvoiceDetail_Num. A single GInvoiceRide object is reused: every field is
    ''' overwritten before each AddNew. The loop stops at the first failure, leaving earlier rows
    ''' written, and an empty RideDetails returns True with nothing written.
    ''' </summary>
    Private Function AddNewAllInvoiceRides(ByVal Invoice As GInvoicing.GInvoice, ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean
        Dim InvoiceRide As GInvoicing.GInvoiceRide
        Dim RideDetail As GRideDetail

        OK = True

        InvoiceRide = New GInvoicing.GInvoiceRide

        For Each RideDetail In RideDetails
            InvoiceRide.Invoice_Code.Value = Invoice.Code.Value

            InvoiceRide.PermissionId.Value = RideDetail.PermissionId.Value
            InvoiceRide.CompanyCode.Value = Invoice.CompanyCode.Value
            ' The ride date is stored only in DayEntry mode, where a ride is identified per day.
            ' In the other modes it is stored as null, which matches the null-date key that
            ' GetUnInvoicedSales builds.
            If Contract.InvoiceMode = GSDControl.IRide.RideForInvoicingModeEnum.DayEntry Then
                InvoiceRide.RideDate.Value = RideDetail.RideDate.Value
            Else
                InvoiceRide.RideDate.SetDateNull()
            End If
            InvoiceRide.SerialNumber.Value = RideDetail.SerialNumber.Value
            ' This is the line number CalculateInvoiceRideDetail assigned, so the row points at
            ' the invoice detail produced for this ride.
            InvoiceRide.InvoiceDetail_Num = RideDetail.InvoiceDetail_Num

            OK = InvoiceRide.AddNew(GCommit)
            If Not OK Then Exit For
        Next

        AddNewAllInvoiceRides = OK
    End Function

    ''' <summary>
    ''' Calls GetRides with WithAlreadyInvoiced True, so every ride in the period counts and the tax
    ''' rate is left at zero. As a side effect it replaces RideDetails.
    ''' </summary>
    Public Function GenerateRTurnOver(ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate) As Boolean
        GenerateRTurnOver = GetRides(StartDate, EndDate, True, RTurnOver)
    End Function

    ''' <summary>
    ''' Works out the invoice period, fills the header, calculates without persisting, applies the
    ''' null-invoice rules and then persists. It returns OK, so a skipped invoice still returns True
    ''' unless the calculation itself failed.
    ''' </summary>
    Private Function AddNewInvoiceRide(ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Inv As GBasic.GBDate, ByRef Group As GData.GGroup, ByRef Invoice As GInvoicing.GInvoice, ByRef NbInvoice As Short) As Boolean
        Dim LastInvoiceDate As New GBasic.GBDate
        Dim CCFollowUp As New GInvoicing.GCCFollowUp
        Dim TmpDate As Date
        Dim OK As Boolean
        Dim Found As Boolean
        Dim DoNothing As Boolean
        Dim STitle As String

        STitle = "GICRide.GContractFollowup.AddNewInvoiceRide"
        GInvoicing.Trace.WriteStart(STitle)

        OK = True
        ' The count is raised up front and lowered again at the end whenever DoNothing ends up
        ' True. A persistence failure leaves DoNothing False, so the count stays raised and OK is
        ' False.
        NbInvoice = NbInvoice + 1


        ' Find the Period
        DoNothing = False
        GICRI.Log.Print(SelraLia.TraceLevel.Verbose, "AddNewInvoiceRide : " & ContractCustomer.Code.Value)
        ' The period starts at the configured start date when there is no follow-up record, or
        ' when the relevant last invoice date is missing or null. Otherwise it starts one second
        ' after the group's or the customer's last invoice date, so a previous period ending at
        ' 23:59:59 gives a new start at 00:00:00 of the next day.
        Found = GInvoicing.GIGlobal.GI.FindCCFollowup(GICRI.Company.Code, ContractCustomer.CompanyCode, ContractCustomer.Code, GInvoicing.GDeclaration.EInvoiceType.EITRide, CCFollowUp)

        If Found = False Then
            LastInvoiceDate.Value = GData.GDGlobal.GD.GDConfig.StartDate.Value
        Else
            If ContractCustomer.InvoicingWithGroup.Value = True Then
                Found = CCFollowUp.FindLastInvoiceDate(Group, LastInvoiceDate)

                If Found = False Or LastInvoiceDate.DateIsNull = True Then
                    LastInvoiceDate.Value = GData.GDGlobal.GD.GDConfig.StartDate.Value
                Else
                    LastInvoiceDate.Value = VB.DateAdd(VB.DateInterval.Second, 1, LastInvoiceDate.Value)
                End If
            Else
                If CCFollowUp.LastInvoiceDate.DateIsNull = True Then
                    LastInvoiceDate.Value = GData.GDGlobal.GD.GDConfig.StartDate.Value
                Else
                    LastInvoiceDate.Value = VB.DateAdd(VB.DateInterval.Second, 1, CCFollowUp.LastInvoiceDate.Value)
                End If
            End If
        End If

        ' An explicit StartDate later than the computed start would leave a gap, so no invoice is
        ' made. An earlier or equal one replaces the computed start. Example: computed start day
        ' 10 and requested day 5 give start day 5, while a request for day 12 gives nothing.
        If StartDate.DateIsNull = False Then
            If StartDate.Value > LastInvoiceDate.Value Then
                DoNothing = True
            Else
                LastInvoiceDate.Value = StartDate.Value
            End If
        End If

        If DoNothing = False Then
            ' Create the Invoice
            Invoice.CompanyCode.Value = GICRI.Company.Code.Value
            Invoice.StartDate.Value = LastInvoiceDate.Value

            ' The end is pushed to the last second of the given day: adding one day then
            ' subtracting one second turns 00:00:00 into 23:59:59 of the same day.
            TmpDate = EndDate.Value
            TmpDate = VB.DateAdd(VB.DateInterval.Day, 1, TmpDate)
            TmpDate = VB.DateAdd(VB.DateInterval.Second, -1, TmpDate)
            Invoice.EndDate.Value = TmpDate

            ' An empty or inverted period produces no invoice and is traced as an invalid period.
            If Invoice.StartDate.Value >= Invoice.EndDate.Value Then
                DoNothing = True
                GInvoicing.Trace.WriteAbortedReason(STitle, GInvoicing.Trace.AbortedReasonEnum.InvalidPeriod)
            Else
                Invoice.Status = GInvoicing.GDeclaration.EInvoiceStatus.EISControl

                Invoice.CurrencyCode.Value = GData.GDGlobal.GD.MainCurrency.Code.Value

                If Not Group Is Nothing Then
                    Invoice.Group_CompanyCode.Value = Group.CompanyCode.Value
                    Invoice.Group_Type.Value = Group.GroupType_Code.Value
                    Invoice.Group_Code.Value = Group.Code.Value
                End If

                Invoice.ContractCustomer_CompanyCode.Value = ContractCustomer.CompanyCode.Value
                Invoice.ContractCustomer_Code.Value = ContractCustomer.Code.Value
                Invoice.InvoiceDate.Value = Inv.Value

                Invoice.MoreInfo.Value = False

                Invoice.IType = GInvoicing.GDeclaration.EInvoiceType.EITRide

                ' Calculated without persisting, because the header row does not exist yet. A
                ' failed calculation suppresses the insert and is returned through OK.
                OK = CalculateInvoiceRide(Invoice, False)
                DoNothing = Not OK
                ' The amount is reset to details minus sale amount, the figure the zero-amount
                ' rules below test.
                Invoice.InvoiceAmount.Value = Invoice.DetailAmount.Value - Invoice.SaleAmount.Value


                ' An invoice with no lines is never created. A zero-amount invoice is kept only
                ' when the matching bit of IConfig.NullInvoice is set, and the cases are tested in
                ' order: all lines cancelled, fully paid at sale, all lines free. Example: amount
                ' 0, every line free and the ENIFree bit clear means the invoice is aborted as
                ' FreeNotAllowed.
                If Invoice.InvoiceDetails.Count = 0 Then
                    DoNothing = True
                    GInvoicing.Trace.WriteAbortedReason(STitle, GInvoicing.Trace.AbortedReasonEnum.NoData)
                ElseIf Invoice.InvoiceAmount.Value = 0 Then
                    If Invoice.IsAllDetailCancelled() = True And ((GInvoicing.GIGlobal.GI.IConfig.NullInvoice And GInvoicing.GDeclaration.ENullInvoice.ENICancel) <> GInvoicing.GDeclaration.ENullInvoice.ENICancel) Then
                        DoNothing = True
                        GInvoicing.Trace.WriteAbortedReason(STitle, GInvoicing.Trace.AbortedReasonEnum.CancellationNotAllowed)
                    ElseIf Invoice.DetailAmount.Value = Invoice.SaleAmount.Value And ((GInvoicing.GIGlobal.GI.IConfig.NullInvoice And GInvoicing.GDeclaration.ENullInvoice.ENISalePay) <> GInvoicing.GDeclaration.ENullInvoice.ENISalePay) Then
                        DoNothing = True
                        GInvoicing.Trace.WriteAbortedReason(STitle, GInvoicing.Trace.AbortedReasonEnum.CashNotAllowed)
                    ElseIf Invoice.NumberOfDetailFree() = Invoice.InvoiceDetails.Count And ((GInvoicing.GIGlobal.GI.IConfig.NullInvoice And GInvoicing.GDeclaration.ENullInvoice.ENIFree) <> GInvoicing.GDeclaration.ENullInvoice.ENIFree) Then
                        DoNothing = True
                        GInvoicing.Trace.WriteAbortedReason(STitle, GInvoicing.Trace.AbortedReasonEnum.FreeNotAllowed)
                    End If
                End If

                If DoNothing = False Then
                    ' Persists the header, then the invoice details, payment details, information
                    ' details and the ride links, each only after the previous step succeeded and
                    ' each committed.
                    OK = Invoice.AddNew(True)

                    ' go to transact
                    If OK = True Then
                        OK = Invoice.AddNewAllInvoiceDetail(True)
                    End If

                    If OK = True Then
                        OK = Invoice.AddNewAllPaymentDetail(True)
                    End If

                    If OK = True Then
                        OK = Invoice.AddNewAllInformationDetail(True)
                    End If

                    If OK = True Then
                        OK = AddNewAllInvoiceRides(Invoice, True)
                    End If
                End If
            End If
        End If

        ' Undoes the optimistic increment made at the start when no invoice was created.
        If DoNothing = True Then
            NbInvoice = NbInvoice - 1
        End If

        GInvoicing.Trace.WriteEnd(STitle)

        AddNewInvoiceRide = OK
    End Function

    ''' <summary>
    ''' Recomputes a ride invoice from scratch: it clears the amounts and collections, deletes the
    ''' stored details, rebuilds the lines from the rides, loads the customer totals and computes
    ''' the payment and invoice dates. It persists only when WithPersist is set, then derives the
    ''' net amount. Net = DetailAmount − SaleAmount − ExtraDiscount − PartialPayment, then rounded;
    ''' for example 120 − 20 − 5 − 10 = 85.
    ''' </summary>
    Private Function CalculateInvoiceRide(ByRef Invoice As GInvoicing.GInvoice, ByRef WithPersist As Boolean) As Boolean
        Dim TotalAmount As New GBasic.GBDouble
        Dim OK As Boolean
        Dim STitle As String

        OK = True
        STitle = "GICRide.GContractFollowup.CalculateInvoiceRide"
        GInvoicing.Trace.WriteStart(STitle)

        Invoice.InvoiceAmount.Value = 0
        Invoice.DetailAmount.Value = 0
        Invoice.SalePayDetailAmount.Value = 0
        Invoice.TermPayDetailAmount.Value = 0
        Invoice.InvoiceAmountTotal.Value = 0
        Invoice.TaxAmount.Value = 0
        Invoice.PaymentAmountTotal.Value = 0

        ' New collections keep repeated calculations from appending to the lines of an earlier
        ' run.
        Invoice.InvoiceDetails = New GInvoicing.GCollectionGInvoiceDetail
        Invoice.SalePaymentDetails = New GInvoicing.GCollectionGSalePaymentDetail
        Invoice.TermPaymentDetails = New GInvoicing.GCollectionGSalePaymentDetail

        ' The stored details are deleted before the rebuild, so the persisted lines can be
        ' replaced by the new set.
        OK = Invoice.DeleteAllDetail(True)
        GICRI.Log.Print(SelraLia.TraceLevel.Verbose, "CalculateInvoiceRide : " & Invoice.Code.Value)

        If OK = True Then
            OK = CalculateInvoiceRideDetail(Invoice)
        End If

        If OK = True Then
            ' Both customer-wide totals go through the same TotalAmount object. Each value is
            ' copied into the invoice right after its call, before the object is reused.
            OK = GInvoicing.GIGlobal.GI.GetInvoiceTotal(ContractCustomer, TotalAmount)

            Invoice.InvoiceAmountTotal.Value = TotalAmount.Value
        End If

        If OK = True Then
            OK = GInvoicing.GIGlobal.GI.GetPaymentTotal(ContractCustomer, TotalAmount)

            Invoice.PaymentAmountTotal.Value = TotalAmount.Value
        End If

        If OK = True Then
            OK = Invoice.CalculatePaymentDate

            Invoice.CalculateInvoiceDate()
        End If


        ' AddNewInvoiceRide passes False here and persists on its own after inserting the header.
        ' A recalculation of an existing invoice can pass True to rewrite its lines and ride links
        ' directly.
        If WithPersist And OK Then
            OK = Invoice.AddNewAllInvoiceDetail(True)

            If OK = True Then
                OK = Invoice.AddNewAllPaymentDetail(True)
            End If

            If OK = True Then
                OK = AddNewAllInvoiceRides(Invoice, True)
            End If
        End If

        ' The net amount is computed even when an earlier step failed, so it reflects whatever
        ' details were built.
        Invoice.InvoiceAmount.Value = Invoice.DetailAmount.Value - Invoice.SaleAmount.Value
        Invoice.InvoiceAmount.Value = Invoice.InvoiceAmount.Value - Invoice.ExtraDiscount.Value
        Invoice.InvoiceAmount.Value = Invoice.InvoiceAmount.Value - Invoice.PartialPayment.Value
        Invoice.RoundAmount()


        GInvoicing.Trace.WriteEnd(STitle)

        CalculateInvoiceRide = OK
    End Function

    ''' <summary>
    ''' Reloads the not-yet-invoiced rides of the invoice period and turns each into one standard
    ''' line numbered from 1, with quantity 1 and the ride price as both unit price and amount. Tax
    ''' is taken out of the tax-inclusive price and accumulated per rate. Every ride price is added
    ''' to DetailAmount.
    ''' </summary>
    Private Function CalculateInvoiceRideDetail(ByRef Invoice As GInvoicing.GInvoice) As Boolean
        Dim TaxValueAmount As GBasic.GBDouble
        Dim TaxGrid As GBasic.GGenericCollection(Of Double)
        Dim OK As Boolean
        Dim STitle As String
        Dim RideDetail As GRideDetail
        Dim InvoiceDetail As GInvoicing.GInvoiceDetail
        Dim Line As Integer
        Dim TmpAmount As Double
        Dim TmpTotalAmount As New GBasic.GBDouble
        Dim TmpTotal As Double
        Dim TmpTaxValue As Double

        STitle = "GICRide.GContractFollowup.CalculateInvoiceRideDetail"
        GInvoicing.Trace.WriteStart(STitle)

        TaxGrid = New GBasic.GGenericCollection(Of Double)

        GICRI.Log.Print(SelraLia.TraceLevel.Verbose, "CalculateInvoiceRideDetail : " & Invoice.Code.Value)

        ' GetRides refills RideDetails for exactly this invoice's period. With WithAlreadyInvoiced
        ' False it skips rides already linked to an invoice and looks up real tax rates.
        OK = GetRides(Invoice.StartDate, Invoice.EndDate, False, TmpTotalAmount)

        Line = 1
        If OK = True Then
            For Each RideDetail In RideDetails
                InvoiceDetail = New GInvoicing.GInvoiceDetail

                InvoiceDetail.IDType = GInvoicing.GDeclaration.EInvoiceDetailType.EIDTStandard

                InvoiceDetail.OperationDate.Value = RideDetail.RideDate.Value
                InvoiceDetail.AccountingDate.Value = RideDetail.RideDate.Value

                InvoiceDetail.CompanyCode.Value = Invoice.CompanyCode.Value
                InvoiceDetail.Invoice_Code.Value = Invoice.Code.Value
                ' The reference is the trimmed ticket code followed directly by the usage number.
                InvoiceDetail.Reference.Value = VB.Trim$(RideDetail.TicketCode.Value) & Trim$(CStr(RideDetail.Usage))
                InvoiceDetail.Label.Value = RideDetail.Label.Value
                InvoiceDetail.Voucher.Value = RideDetail.Voucher.Value
                InvoiceDetail.Num = Line
                Line = Line + 1

                ' The line number is written back onto the ride so AddNewAllInvoiceRides can link
                ' the ride to this line.
                RideDetail.InvoiceDetail_Num = InvoiceDetail.Num

                InvoiceDetail.Quantity.Value = 1
                InvoiceDetail.Amount.Value = RideDetail.Amount.Value
                InvoiceDetail.UnitPrice.Value = RideDetail.Amount.Value
                ' Only Amount goes through the currency formatter; UnitPrice keeps the raw ride
                ' price.
                InvoiceDetail.Amount.Value = GData.GDGlobal.GD.MainCurrency.FormatCurrWithPointDouble(InvoiceDetail.Amount.Value)
                InvoiceDetail.TaxRate.Value = RideDetail.TaxRate.Value
                InvoiceDetail.PriceGroup_Code.Value = RideDetail.ValPriceGroup_Code.Value
                InvoiceDetail.PriceGroup_CompanyCode.Value = RideDetail.ValPriceGroup_CompanyCode.Value

                ' The price includes tax, so the net is price × 100 / (100 + rate). Example: price
                ' 12 at rate 20 gives net 10 and tax 2.
                TmpAmount = (100 * (RideDetail.Amount.Value / (100 + InvoiceDetail.TaxRate.Value)))

                TaxValueAmount = New GBasic.GBDouble
                TaxValueAmount.Value = RideDetail.Amount.Value - TmpAmount

                ' TaxGrid is keyed by the rate as text. An existing entry is updated by removing
                ' it and adding the new sum. Example: two lines at rate 20 with tax 2 and 1.5
                ' leave one entry of 3.5.
                If TaxGrid.ExistItem(InvoiceDetail.TaxRate.Value.ToString) Then
                    TmpTaxValue = TaxGrid.FindItem(InvoiceDetail.TaxRate.Value.ToString)

                    TmpTaxValue = TmpTaxValue + TaxValueAmount.Value

                    TaxGrid.Remove(InvoiceDetail.TaxRate.Value.ToString)
                    TaxGrid.Add(TmpTaxValue, InvoiceDetail.TaxRate.Value.ToString)
                Else
                    TaxGrid.Add(TaxValueAmount.Value, InvoiceDetail.TaxRate.Value.ToString)
                End If

                ' update total
                Invoice.DetailAmount.Value = Invoice.DetailAmount.Value + RideDetail.Amount.Value
                Invoice.InvoiceDetails.Add(InvoiceDetail)
            Next

            ' Rounding is applied once per rate total, not per line. Example with two-decimal
            ' precision: three lines with tax 0.333 each sum to 0.999, which rounds to 1.00, while
            ' rounding each line would give 0.99.
            For Each TmpTotal In TaxGrid
                Invoice.TaxAmount.Value = Invoice.TaxAmount.Value + GData.GDGlobal.GD.MainCurrency.RoundCurrencyPrecision(TmpTotal)
            Next
        End If

        GInvoicing.Trace.WriteEnd(STitle)

        CalculateInvoiceRideDetail = OK
    End Function

    ''' <summary>
    ''' Sums InvoiceAmount over this customer's ride invoices in valid status. The total stays 0
    ''' when the query fails, returns no result set or returns a null sum (no matching invoices).
    ''' The result set is closed whenever one was returned.
    ''' </summary>
    Private Function GenerateRTurnOverInvoice() As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim SQLQueryString As String
        Dim OK As Boolean

        OK = True

        RTurnOverInvoice.Value = 0
        SQLQueryString = " SELECT sum(I.InvoiceAmount) as Amount"
        SQLQueryString = SQLQueryString & " FROM Invoice as I"
        ' VBtoSQLEgal supplies the comparison for each column. The invoice's own CompanyCode is
        ' matched against the contract customer's company code as well.
        SQLQueryString = SQLQueryString & " WHERE I.CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
        SQLQueryString = SQLQueryString & " AND I.ContractCustomer_CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
        SQLQueryString = SQLQueryString & " AND I.ContractCustomer_Code" & ContractCustomer.Code.VBtoSQLEgal
        ' The enum values are concatenated as their numeric values, matching how status and type
        ' are stored in these columns.
        SQLQueryString = SQLQueryString & " AND I.Status = " & GInvoicing.GDeclaration.EInvoiceStatus.EISValid
        SQLQueryString = SQLQueryString & " AND I.IType = " & GInvoicing.GDeclaration.EInvoiceType.EITRide

        OK = GInvoicing.GIGlobal.GI.ExecuteQueryWithResultNoNbr(SQLQueryString, rs)

        If OK = True AndAlso Not rs Is Nothing AndAlso Not IsDBNull(rs.rdoColumns("Amount").Value) Then
            RTurnOverInvoice.Value = rs.rdoColumns("Amount").Value
        End If

        If Not rs Is Nothing Then
            rs.Close()
        End If

        GenerateRTurnOverInvoice = OK
    End Function

    ''' <summary>
    ''' Builds one ride filter per invoicing filter of the customer, taken over each sale price
    ''' group of the contract that has a valorisation mapping. It returns Nothing only when the sale
    ''' price group list cannot be read, and an empty collection when nothing matches. GetRides
    ''' treats Nothing as failure.
    ''' </summary>
    Private Function InitializeFilters(ByVal ContractCustomerCompany As GBasic.GBString, ByVal ContractCustomerCode As GBasic.GBString) As GSDControl.GCollectionGRideFilter
        Dim Found As Boolean
        Dim InvoicingFilter As New GAccount.GInvoicingFilter
        Dim OK As Boolean
        Dim SaleGroupPriceList As New GBasic.GCollectionGCodeAndCompany
        Dim RideFilters As New GSDControl.GCollectionGRideFilter
        Dim priceGroupCodeAndCompany As GBasic.GCodeAndCompany
        Dim rideFilter As GSDControl.GRideFilter

        OK = Contract.GetSalePriceGroupeList(SaleGroupPriceList)

        If OK = False Then
            InitializeFilters = Nothing
        Else

            For Each priceGroupCodeAndCompany In SaleGroupPriceList
                ' Sale price groups without a valorisation group are skipped, since their rides
                ' could not be priced in GetRides.
                If Not IsNothing(Contract.ValorisationPriceGroup( _
                    New GBasic.GBString(priceGroupCodeAndCompany.CompanyCode), _
                    New GBasic.GBString(priceGroupCodeAndCompany.Code))) Then
                    Found = GAccount.GAGlobal.GA.FindFirstInvoicingFilter( _
                        ContractCustomerCode, _
                        New GBasic.GBString(priceGroupCodeAndCompany.Code), _
                        InvoicingFilter)
                    ' Cursor-style walk: FindNextInvoicingFilter moves the same InvoicingFilter
                    ' object forward. Each GRideFilter copies its values, so reusing that object
                    ' is harmless.
                    Do While Found
                        rideFilter = New GSDControl.GRideFilter
                        With rideFilter
                            .CardSerialNumber = InvoicingFilter.SerialNumber.Value
                            .PermissionId = InvoicingFilter.PermissionId.Value
                            .PriceGroupCode = InvoicingFilter.SalePriceGroup_Code.Value
                            .PriceGroupCompanyCode = InvoicingFilter.SalePriceGroup_CompanyCode.Value
                            .TicketCompanyCode = InvoicingFilter.TicketCompanyCode.Value
                            .TicketCode = InvoicingFilter.TicketCode.Value
                            .Usage = InvoicingFilter.Usage
                            .Voucher = InvoicingFilter.Voucher.Value
                        End With
                        RideFilters.Add(rideFilter)
                        Found = GAccount.GAGlobal.GA.FindNextInvoicingFilter(InvoicingFilter)
                    Loop
                End If

            Next

            InitializeFilters = RideFilters

        End If
    End Function

    ''' <summary>
    ''' Keeps only the filters whose card serial and permission have no invoice-ride row yet. The
    ''' date is not part of the match, so in Entry mode a card/permission pair is invoiced at most
    ''' once rather than per day.
    ''' </summary>
    Private Function GetUnInvoicedSales( _
        ByVal Sales As GSDControl.GCollectionGRideFilter, _
        ByVal invoicedRides As GBasic.GGenericCollection(Of GInvoicing.GInvoiceRide)) As GSDControl.GCollectionGRideFilter

        Dim UnInvoicedSales As New GSDControl.GCollectionGRideFilter
        Dim ride As GSDControl.GRideFilter
        Dim Key As String = ""
        Dim TmpDate As New GBasic.GBDate
        TmpDate.SetDateNull()
        ' The key uses the formatted null date because rides are stored without a date outside
        ' DayEntry mode. It follows the date-serial-permission format that GetRides uses for its
        ' DayEntry lookups.
        Dim DateKey As String = TmpDate.Value.ToShortDateString

        For Each ride In Sales
            Key = DateKey & "-" & _
                ride.CardSerialNumber & "-" & _
                ride.PermissionId
            If Not invoicedRides.ExistItem(Key) Then
                UnInvoicedSales.Add(ride)
            End If
        Next

        Return UnInvoicedSales
    End Function

    ''' <summary>
    ''' Fills RideDetails and TotalAmount with the priced rides of the period. It builds the
    ''' filters, drops already invoiced rides (per filter in Entry mode, per ride day in DayEntry
    ''' mode), fetches the ride views and maps each sale price group to its valorisation group. Each
    ''' kept ride is then priced through its ticket, tax rate and price.
    ''' </summary>
    Private Function GetRides(ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef WithAlreadyInvoiced As Boolean, ByRef TotalAmount As GBasic.GBDouble) As Boolean
        Dim Found, OK As Boolean
        Dim Ride As GSDControl.GRideView
        Dim RideDetail As GRideDetail
        Dim priceSalePriceGroupAndCompany As GBasic.GCodeAndCompany
        Dim SaleGroupPriceList As GBasic.GCollectionGCodeAndCompany
        Dim PriceGroups As GData.GCollectionGPriceGroup
        Dim PriceGroup As GData.GPriceGroup
        Dim TmpPrice As New GBasic.GBDouble
        Dim Key As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim StreetCode As String
        Dim Ticket As New GData.GTicket
        Dim TmpTaxRate As New GBasic.GBDouble
        Dim RideDate As New GBasic.GBDate
        Dim InvoiceRide As New GInvoicing.GInvoiceRide
        Dim RideFilters As GSDControl.GCollectionGRideFilter
        Dim InvoicedRides As GBasic.GGenericCollection(Of GInvoicing.GInvoiceRide)
        Dim RideViews As GSDControl.GCollectionGRideView


        OK = True
        ' Both outputs are reset so a call never carries over the rides or totals of an earlier
        ' call.
        TotalAmount.Value = 0

        RideDetails = New GCollectionGRideDetail
        Key = ""

        StreetCode = GGlobal.MMessage.FindMessage(GDeclaration.EGICRDomain.EGICRDContractFollowup, EGContractFollowUp.ElblRide)

        RideFilters = InitializeFilters(ContractCustomer.CompanyCode, ContractCustomer.Code)

        If RideFilters Is Nothing Then
            GetRides = False
            Exit Function
        End If

        GICRI.Log.Print(SelraLia.TraceLevel.Verbose, "GetRides _ RideFilters : " & RideFilters.Count)

        InvoicedRides = GInvoicing.GGInvoicing.GetAllInvoiceRides(ContractCustomer)

        ' In Entry mode the already-invoiced check happens before the query, by removing whole
        ' filters. DayEntry mode checks each ride's date in the loop below instead.
        If Contract.InvoiceMode = GSDControl.IRide.RideForInvoicingModeEnum.Entry Then
            If Not WithAlreadyInvoiced Then
                RideFilters = GetUnInvoicedSales(RideFilters, InvoicedRides)
                GICRI.Log.Print(SelraLia.TraceLevel.Verbose, "GetRides _ UnInvoicedRideFilters : " & RideFilters.Count)
            End If
        End If
        RideViews = GSDControl.GAccessControl.CurrentAccessControl.GetRideForInvoicing( _
            GGlobal.GICRI.Company.Code.Value, _
            StartDate.Value, _
            EndDate.Value, _
            Contract.InvoiceMode, _
            RideFilters)
        If Not RideViews Is Nothing Then
            GICRI.Log.Print(SelraLia.TraceLevel.Verbose, "GetRides _ RideViews : " & RideViews.Count)
        End If

        PriceGroups = New GData.GCollectionGPriceGroup
        SaleGroupPriceList = New GBasic.GCollectionGCodeAndCompany
        PriceGroup = Nothing
        ' After the loop, OK holds the result of the last FindPriceGroup call made, or of
        ' GetSalePriceGroupeList when no group maps. That value gates the ride loop.
        OK = Contract.GetSalePriceGroupeList(SaleGroupPriceList)

        ' Find the sale Price Group
        For Each salePriceGroupAndCompany As GBasic.GCodeAndCompany In SaleGroupPriceList

            priceSalePriceGroupAndCompany = Contract.ValorisationPriceGroup( _
                New GBasic.GBString(salePriceGroupAndCompany.CompanyCode), _
                New GBasic.GBString(salePriceGroupAndCompany.Code))

            If Not IsNothing(priceSalePriceGroupAndCompany) Then

                PriceGroup = New GData.GPriceGroup

                OK = GData.GDGlobal.GD.FindPriceGroup( _
                    New GBasic.GBString(priceSalePriceGroupAndCompany.CompanyCode), _
                    New GBasic.GBString(priceSalePriceGroupAndCompany.Code), PriceGroup)

                If OK = True Then
                    ' The dictionary is keyed by the sale group but holds the valorisation group,
                    ' so a ride carrying sale price group codes is priced with its valorisation
                    ' group.
                    PriceGroups.Add(PriceGroup, salePriceGroupAndCompany.CompanyCode & "|" & salePriceGroupAndCompany.Code)
                End If
            End If
        Next

        If OK = True And Not RideViews Is Nothing Then
            For Each Ride In RideViews
                ' The turnover pass takes every ride. Otherwise only DayEntry mode checks for an
                ' existing invoice-ride row for the ride's date, card and permission; Entry mode
                ' was already filtered.
                If WithAlreadyInvoiced = True Then
                    Found = True
                Else
                    If Contract.InvoiceMode = GSDControl.IRide.RideForInvoicingModeEnum.DayEntry Then
                        RideDate = New GBasic.GBDate(Ride.RideDate)

                        If Not InvoicedRides Is Nothing Then
                            If InvoicedRides.ExistItem(RideDate.Value.ToShortDateString & "-" & Ride.CardSerialNumber & "-" & Ride.PermissionId) Then
                                Found = False
                            Else
                                Found = True
                            End If
                        Else
                            Found = True
                        End If
                    Else
                        Found = True
                    End If
                End If

                If Found = True Then
                    RideDetail = New GRideDetail

                    RideDetail.RideDate = New GBasic.GBDate(Ride.RideDate)
                    ' The ride's sale price group codes select the valorisation group loaded
                    ' above.
                    PriceGroup = PriceGroups(Ride.PriceGroupCompanyCode & "|" & Ride.PriceGroupCode)

                    Found = GData.GDGlobal.GD.FindTicketWithoutKeyInPG( _
                        PriceGroup.CompanyCode, _
                        PriceGroup.Code, _
                        New GBasic.GBString(Ride.TicketCompanyCode), _
                        New GBasic.GBString(Ride.TicketCode), _
                        Ride.Usage, Ticket)


                    GICRI.Log.Print(SelraLia.TraceLevel.Verbose, "GetRides _ Loading Ticket : " & Ride.TicketCode & " : " & CStr(Found))
                    If Found = False Then
                        GICRI.Log.Print(SelraLia.TraceLevel.Verbose, "GetRides _ Loading Ticket :( " & PriceGroup.CompanyCode.Value & _
                            ") (" & PriceGroup.Code.Value & _
                            ") (" & Ride.TicketCompanyCode & _
                            ") (" & Ride.TicketCode & _
                            ") (" & Ride.ToString & ")")
                    End If


                    ' A ticket not linked to the price group drops the ride entirely: the jump
                    ' skips pricing, adding and the per-line log.
                    If (PriceGroup.IsLinkTicketGroup(Ticket.Code, Ticket.MinUnit) = False) Then
                        GoTo NextRide
                    End If


                    ' A missing tax rate ends the loop with OK False. Rides already added stay in
                    ' RideDetails.
                    If Found = True Then
                        If WithAlreadyInvoiced = False Then
                            OK = GData.GDGlobal.GD.FindTaxRate(Ticket.Tax_CompanyCode, _
                                                 Ticket.TaxCode, RideDetail.RideDate, TmpTaxRate)

                            GICRI.Log.Print(SelraLia.TraceLevel.Verbose, "GetRides _ Loading VAT : " & Ticket.TaxCode.Value & " : " & CStr(OK))
                            If OK = False Then
                                GICRI.Log.Print(SelraLia.TraceLevel.Verbose, "GetRides _ Loading VAT :( " & Ticket.Tax_CompanyCode.Value & _
                                    ") (" & Ticket.TaxCode.Value & _
                                    ") (" & RideDetail.RideDate.DateFormatString & ")")
                            End If

                            If OK = False Then
                                Exit For
                            End If
                        Else
                            ' The turnover pass only needs prices, so no tax rate is looked up.
                            TmpTaxRate.Value = 0
                        End If
                    End If

                    If Found = True Then
                        ' A missing price aborts the whole load and returns False immediately.
                        OK = PriceGroup.FindPriceWithDate(Ticket, Ride.Usage, GData.GDGlobal.GD.MainCurrency.Code, RideDetail.RideDate, TmpPrice, False)

                        GICRI.Log.Print(SelraLia.TraceLevel.Verbose, "GetRides _ Loading Price : " & Ticket.Code.Value & " : " & CStr(OK))

                        If OK = False Then
                            GICRI.Log.Print(SelraLia.TraceLevel.Verbose, "GetRides _ Loading Price :( " & Ticket.Code.Value & _
                                ") (" & Ride.Usage.ToString & _
                                ") (" & RideDetail.RideDate.DateFormatString & ")")
                            GetRides = False

                            Exit Function
                        End If
                    End If

                    If Found = True Then
                        RideDetail.Amount.Value = TmpPrice.Value
                        RideDetail.TicketCode.Value = Ticket.Code.Value

                        ' The label is the message prefix, " - " and the ticket label, with the
                        ' price group code appended in parentheses when the GICRI.PriceGroup flag
                        ' is set.
                        RideDetail.Label.Value = StreetCode & " - " & Ticket.Label.Value
                        If GICRI.PriceGroup.Value = True Then
                            RideDetail.Label.Value = RideDetail.Label.Value & " (" & PriceGroup.Code.Value & ")"
                        End If

                        RideDetail.TaxRate.Value = TmpTaxRate.Value
                        RideDetail.MinUnit = Ticket.MinUnit
                        RideDetail.Usage = Ride.Usage
                        RideDetail.SerialNumber = New GBasic.GBString(Ride.CardSerialNumber)
                        RideDetail.PermissionId.Value = Ride.PermissionId
                        RideDetail.Voucher.Value = Ride.Voucher
                        RideDetail.ValPriceGroup_Code.Value = PriceGroup.Code.Value
                        RideDetail.ValPriceGroup_CompanyCode.Value = PriceGroup.CompanyCode.Value
                        ' TotalAmount sums the tax-inclusive ride prices; it becomes RTurnOver in
                        ' the turnover pass.
                        TotalAmount.Value = TotalAmount.Value + RideDetail.Amount.Value
                    End If

                    If Found = True Then RideDetails.Add(RideDetail)

                    GICRI.Log.Print(SelraLia.TraceLevel.Verbose, "GetRides _ AddLine: " & Found.ToString)
                End If
NextRide:
            Next
        End If

        GetRides = OK
    End Function

    ''' <summary>
    ''' Reads one invoice line by company, invoice code and line number into the object passed in.
    ''' It returns False when the query fails or gives no result set. The result set is closed
    ''' whenever one was returned.
    ''' </summary>
    Public Function FindInvoiceDetail(ByVal CompanyCode As GBasic.GBString, ByVal InvoiceCode As GBasic.GBString, ByVal Num As Integer, ByRef InvoiceDetail As GInvoicing.GInvoiceDetail) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim SQLQueryString As String
        Dim OK As Boolean

        OK = True

        SQLQueryString = "SELECT ID.CompanyCode,ID.Invoice_Code,ID.IDType,ID.Num,ID.AccountingDate,ID.OperationDate,"
        SQLQueryString = SQLQueryString & "ID.Reference,ID.Label,ID.Quantity,ID.UnitPrice,ID.TaxRate,ID.Amount,"
        SQLQueryString = SQLQueryString & "ID.Voucher,ID.PriceGroup_Code,ID.PriceGroup_CompanyCode"
        SQLQueryString = SQLQueryString & " FROM InvoiceDetail AS ID"
        SQLQueryString = SQLQueryString & " WHERE ID.CompanyCode" & CompanyCode.VBtoSQLEgal
        SQLQueryString = SQLQueryString & " AND ID.Invoice_Code" & InvoiceCode.VBtoSQLEgal
        SQLQueryString = SQLQueryString & " AND Num=" & Num

        OK = GInvoicing.GIGlobal.GI.ExecuteQueryWithResultNoNbr(SQLQueryString, rs)
        ' Without a result set the column reads below would fail, so they only run when the query
        ' produced one.
        OK = OK And Not rs Is Nothing

        If OK = True Then
            With InvoiceDetail
                .CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
                .Invoice_Code.SQLToVB(rs.rdoColumns("Invoice_Code").Value)
                .IDType = CInt(rs.rdoColumns("IDType").Value)
                .Num = CInt(rs.rdoColumns("Num").Value)
                .AccountingDate.SQLToVB(rs.rdoColumns("AccountingDate").Value)
                .OperationDate.SQLToVB(rs.rdoColumns("OperationDate").Value)
                .Reference.SQLToVB(rs.rdoColumns("Reference").Value)
                .Label.SQLToVB(rs.rdoColumns("Label").Value)
                .Quantity.Value = CDbl(rs.rdoColumns("Quantity").Value)
                .UnitPrice.Value = CDbl(rs.rdoColumns("UnitPrice").Value)
                .TaxRate.Value = CDbl(rs.rdoColumns("TaxRate").Value)
                .Amount.Value = CDbl(rs.rdoColumns("Amount").Value)
                .Voucher.SQLToVB(rs.rdoColumns("Voucher").Value)
                .PriceGroup_CompanyCode.SQLToVB(rs.rdoColumns("PriceGroup_CompanyCode").Value)
                .PriceGroup_Code.SQLToVB(rs.rdoColumns("PriceGroup_Code").Value)
            End With

            OK = True
        End If

        If Not rs Is Nothing Then
            rs.Close()
        End If

        FindInvoiceDetail = OK
    End Function

End Class
