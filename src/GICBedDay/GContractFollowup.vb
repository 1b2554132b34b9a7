''' <summary>
''' Builds and totals "exceeding" invoices for one contract customer: for each day, sale quantity
''' beyond Contract.NumberOfDay is priced with the contract's ticket, while standard invoices are
''' left to the shared GI invoicing routines. AddNewInvoice creates the exceeding invoice through
''' AddNewInvoiceExceeding, which sets the invoice type so CalculateInvoice routes to
''' CalculateInvoiceExceeding and CalculateInvoiceDetail before the invoice and its details are
''' saved; a standard invoice follows unless one already exists or that save failed. Generate runs
''' GenerateDTurnOver and then GI.Generate, and combines their totals into the rest amounts.
''' CalculateInvoiceDetail and GenerateDTurnOver both spread each zero-amount sale row over
''' consecutive days, using the ticket's day factor times its usage. Both learn from
''' GenerateAlreadyInvoicing what valid standard invoices already billed per day.
''' </summary>
Public Class GContractFollowup
Inherits GInvoicing.GAbstractContractFollowup
	
	''' <summary>
	''' Supplies Ticket_Code and Ticket_minunit for the price and tax look-ups. It also supplies
	''' NumberOfDay and SixDays, which decide how much of each day's quantity is charged in both
	''' CalculateInvoiceDetail and GenerateDTurnOver.
	''' </summary>
	Public Contract As New GDCBedDay.GContract
	''' <summary>
	''' Filled by GenerateDTurnOver with one row per day, keyed by DateFormatStringDB, with the
	''' trimmed group code appended when the customer invoices by group. A row found again by key
	''' has its quantity increased instead of being added twice. It is created with the object and
	''' only added to afterwards.
	''' </summary>
	Public DTurnOverDetails As New GCollectionGTurnOverDetail
	''' <summary>
	''' Sum of every turnover row amount, while DTurnOverNow keeps only rows whose day is not later
	''' than the current time. Generate subtracts the matching invoiced totals from these to form
	''' InvoiceRest and InvoiceRestNow.
	''' </summary>
	Public DTurnOver As New GBasic.GBDouble
	Public DTurnOverNow As New GBasic.GBDouble
	''' <summary>
	''' Amount that valid standard invoices already billed for the days in DTurnOverDetails, taken
	''' as quantity times averaged unit price. The Now variant uses the same current-time cut as
	''' DTurnOverNow.
	''' </summary>
	Public DTurnOverInvoice As New GBasic.GBDouble
	Public DTurnOverInvoiceNow As New GBasic.GBDouble
	''' <summary>
	''' DTurnOver in the second currency, written only when GD has a second currency; otherwise it
	''' keeps its last value.
	''' </summary>
	Public DTurnOverEUR As New GBasic.GBDouble
	''' <summary>
	''' Outstanding amount counting only turnover and invoicing dated up to now, set at the end of
	''' Generate.
	''' </summary>
	Public InvoiceRestNow As New GBasic.GBDouble
	
    ''' <summary>
    ''' Message texts loaded at the start of CalculateInvoiceDetail and spliced into each detail
    ''' label between the quantities.
    ''' </summary>
    Private SSLabel1 As String 'UPGRADE_NOTE: SSlabel1 was upgraded to SSLabel1. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Private SSLabel2 As String 'UPGRADE_NOTE: SSlabel2 was upgraded to SSLabel2. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Private SSLabel3 As String
    ''' <summary>
    ''' The members take the default values 0 to 3 and are passed as message numbers to FindMessage,
    ''' so reordering them changes which text is loaded.
    ''' </summary>
    Private Enum ELabel
        ESlabel1
        ESlabel2
        ESlabel3
        EerrorGroup
    End Enum
	
    ''' <summary>
    ''' Rejects customers that invoice by group. Otherwise it makes at most one exceeding and one
    ''' standard invoice for the period, each only when none of its type already exists for this
    ''' customer and group. Returns False when the group check fails or a creation step reports
    ''' failure, and True otherwise, including when both invoices already exist.
    ''' </summary>
    Public Overrides Function AddNewInvoice(ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Inv As GBasic.GBDate, ByRef Group As GData.GGroup, ByRef InvoiceVouchers As GBasic.GCollectionGBString, ByRef IDateMode As GInvoicing.GDeclaration.EIDateMode, ByRef NbInvoice As Short) As Boolean 'UPGRADE_ISSUE: Optional parameter InvoiceVouchers was not upgraded. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="FAE78A8D-8978-4FD4-8208-5B7324A8F795"'
        Dim StatusMessage As String
        Dim ExcInvoice As New GInvoicing.GInvoice
        Dim Invoice As GInvoicing.GInvoice
        Dim VNewInvoice As Boolean
		
		If ContractCustomer.InvoicingWithGroup.Value Then
			
			' Grouped invoicing is not handled here. The EerrorGroup message is recorded through
			' GI.Error_Renamed with level ENone, naming this class and method, and no invoice is
			' made.
			StatusMessage = GGlobal.MMessage.FindMessage(GInvoicing.GDeclaration.EMessageType.EMessError, ELabel.EerrorGroup)
            GInvoicingGIGlobal_definst.GI.Error_Renamed.InitWithString(StatusMessage, GBasic.GDeclaration.EErrorLevel.ENone, "GContractFollowUp", "AddNewInvoice", ContractCustomer.Name.Value, "", 0, "")
            AddNewInvoice = False
        Else
            ' Starts True so that a standard invoice is still attempted when an exceeding invoice
            ' already exists and the exceeding step is skipped.
            VNewInvoice = True
            'UPGRADE_WARNING: Couldn't resolve default property of object ContractCustomer.CompanyCode. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            'UPGRADE_WARNING: Couldn't resolve default property of object ContractCustomer.Code. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            'UPGRADE_WARNING: Couldn't resolve default property of object Group. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If Not GInvoicingGIGlobal_definst.GI.FindInvoiceWithContractCustomer(ContractCustomer.CompanyCode, ContractCustomer.Code, Group, GInvoicing.GDeclaration.EInvoiceType.EITExceeding, ExcInvoice) Then
                'create a invoice type exceeding
                Invoice = New GInvoicing.GInvoice
                ' The caller's date mode is carried onto the exceeding invoice. The object is
                ' dropped after the call because AddNewInvoiceExceeding does its own AddNew.
                Invoice.IDateMode = IDateMode
                ' Becomes False only when a save step fails. Skipped periods and empty or null
                ' exceeding invoices return True, so they do not block the standard invoice.
                VNewInvoice = AddNewInvoiceExceeding(StartDate, EndDate, Inv, Group, Invoice, NbInvoice)
                
                Invoice = Nothing
            End If
            'create a invoice type normal
            'UPGRADE_WARNING: Couldn't resolve default property of object ContractCustomer.Code. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            'UPGRADE_WARNING: Couldn't resolve default property of object ContractCustomer.CompanyCode. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            'UPGRADE_WARNING: Couldn't resolve default property of object Group. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If Not GInvoicingGIGlobal_definst.GI.FindInvoiceWithContractCustomer(ContractCustomer.CompanyCode, ContractCustomer.Code, Group, GInvoicing.GDeclaration.EInvoiceType.EITStandard, ExcInvoice) Then
                ' ExcInvoice serves only as the out argument of both look-ups and is never read.
                ' This branch runs when no standard invoice exists and the exceeding step did not
                ' fail.
                If VNewInvoice Then
                    'create a invoice type normal
                    Invoice = New GInvoicing.GInvoice
                    ' Only the standard invoice receives the caller's vouchers.
                    Invoice.InvoiceVouchers = InvoiceVouchers
                    Invoice.IDateMode = IDateMode
                    ' NbInvoice goes on to the shared routine after the exceeding step has already
                    ' adjusted it.
                    VNewInvoice = GInvoicingGIGlobal_definst.GI.AddNewInvoice(StartDate, EndDate, Inv, Group, Me, True, Invoice, NbInvoice, Nothing)
                    Invoice = Nothing
                End If
            End If
            AddNewInvoice = VNewInvoice
        End If
	End Function

    ''' <summary>
    ''' Chooses the calculation by invoice type. Exceeding invoices are computed in this class, and
    ''' every other type by GI.CalculateInvoice with this object passed along. IGlobal is used only
    ''' on the GI path.
    ''' </summary>
    Public Overrides Function CalculateInvoice(ByRef Invoice As GInvoicing.GInvoice, ByRef WithPersist As Boolean, ByRef IGlobal As Boolean) As Boolean

        Dim VCalculateInvoice As Boolean = True


        If Invoice.IType = GInvoicing.GDeclaration.EInvoiceType.EITExceeding Then
            'invoice type exceeding
            VCalculateInvoice = CalculateInvoiceExceeding(Invoice, WithPersist)
        Else
            'invoice type normal calcul by gInvocing
            VCalculateInvoice = GInvoicingGIGlobal_definst.GI.CalculateInvoice(Invoice, WithPersist, IGlobal, Me, True, Nothing)
        End If

        CalculateInvoice = VCalculateInvoice

    End Function
	
	''' <summary>
	''' Order matters: the turnover totals are built first, and GI.Generate runs only if that
	''' succeeded. The rest amounts are then computed whatever the outcome, so a failure still
	''' leaves InvoiceRest rewritten.
	''' </summary>
	Public Overrides Function Generate() As Boolean
        Dim VGenerate As Boolean = True
        Dim XRestNow As Double
        Dim XRestEUR As Double
		
		'calculate invoice to generate
        If VGenerate Then
            VGenerate = GenerateDTurnOver()
        End If
        
		'Call global function for invoicing
        If VGenerate Then
            VGenerate = GInvoicingGIGlobal_definst.GI.Generate(Me, True)
        End If


        ' InvoiceRest is read after GI.Generate and before it is overwritten below, so both rests
        ' add this earlier value. Example: an earlier rest of 100 with DTurnOver 500 and
        ' DTurnOverInvoice 300 gives InvoiceRest 300; DTurnOverNow 200 and DTurnOverInvoiceNow 150
        ' give InvoiceRestNow 150.
        XRestNow = InvoiceRest.Value


        ' set Invoice Rest now
        InvoiceRestNow.Value = DTurnOverNow.Value - DTurnOverInvoiceNow.Value + XRestNow

        InvoiceRest.Value = DTurnOver.Value - DTurnOverInvoice.Value + XRestNow

        ' When a second currency exists, the returned value also needs the conversion to
        ' succeed.
        If GDataGDGlobal_definst.GD.SecondCurrency IsNot Nothing Then
            ' Without a second currency, InvoiceRestEUR keeps its previous value.
            VGenerate = VGenerate And GDataGDGlobal_definst.GD.MainCurrency.Convert(InvoiceRest.Value, GDataGDGlobal_definst.GD.SecondCurrency, XRestEUR)
            InvoiceRestEUR.Value = XRestEUR
        End If
        Generate = VGenerate
    End Function

    ''' <summary>
    ''' Works out the period of a new exceeding invoice, then builds and calculates it. It saves the
    ''' invoice with its details unless it is empty or a zero invoice that the NullInvoice settings
    ''' do not allow. Returns False only when a save step fails. NbInvoice ends one higher only when
    ''' saving was attempted.
    ''' </summary>
    Private Function AddNewInvoiceExceeding(ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Inv As GBasic.GBDate, ByRef Group As GData.GGroup, ByRef Invoice As GInvoicing.GInvoice, ByRef NbInvoice As Short) As Boolean
        Dim XBDate As New GBasic.GBDate
        Dim XIFollowup As New GInvoicing.GCCFollowUp

        Dim VNewInvoice As Boolean
        Dim VCalculateInvoice As Boolean = True

        Dim VDate As Date

        Dim VReturn As Boolean

        'init for invoice Normaly
        VReturn = True

        ' The count is raised before the attempt. It is lowered at the end only when
        ' VCalculateInvoice ends True: skipped, failed calculation, no details, or a null invoice.
        NbInvoice = NbInvoice + 1

        'New invoice = no
        VNewInvoice = False

        '1-Look for last invoice type exceeding
        VReturn = GInvoicingGIGlobal_definst.GI.FindCCFollowup(GGlobal.GICBDI.Company.Code, _
                                                               ContractCustomer.CompanyCode, _
                                                               ContractCustomer.Code, GInvoicing.GDeclaration.EInvoiceType.EITExceeding, _
                                                            XIFollowup)

        ' The period starts from the configured global start date when no exceeding follow-up
        ' exists for this company and customer. Otherwise it starts one second after the last
        ' exceeding invoice date, so consecutive invoices do not overlap.
        If Not VReturn Then
            'if the invoice normal "NSMT" doesn't exist then
            'Find start date in global data Config
            XBDate.Value = GDataGDGlobal_definst.GD.GDConfig.StartDate.Value
        Else
            'if the invoice  normal "NSMT" exist then

            If ContractCustomer.InvoicingWithGroup.Value Then
                ' With group invoicing the last date is taken per group, and a failed look-up or a
                ' null date falls back to the configured start.
                VReturn = XIFollowup.FindLastInvoiceDate(Group, XBDate)
                If Not VReturn Or XBDate.DateIsNull Then
                    'Find start date in global data Config
                    XBDate.Value = GDataGDGlobal_definst.GD.GDConfig.StartDate.Value
                Else
                    'Find date of last invoice type normal
                    XBDate.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Second, 1, XBDate.Value)
                End If
            Else
                ' Without groups, the follow-up's own LastInvoiceDate is used, again falling back
                ' to the configured start when null. Example: a last invoice ending at 23:59:59
                ' gives a start at 00:00:00 of the next day.
                If XIFollowup.LastInvoiceDate.DateIsNull Then
                    'Find start date in global data Config
                    XBDate.Value = GDataGDGlobal_definst.GD.GDConfig.StartDate.Value
                Else
                    'Find date of last invoice type normal
                    XBDate.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Second, 1, XIFollowup.LastInvoiceDate.Value)
                End If
            End If


        End If
        ' The look-ups above only chose the start; the result starts True again, as set above.
        VReturn = True

        'new invoice exist 
        'check with date of input
        If Not StartDate.DateIsNull Then
            ' From here VNewInvoice acts as a skip flag: True means no invoice is built. A caller
            ' start date later than the computed start skips the invoice; a null StartDate leaves
            ' the flag False.
            If StartDate.Value > XBDate.Value Then
                VNewInvoice = True ' no new find invoice type exceeding
            End If
        End If

        If Not VNewInvoice Then 'create new invoice

            'Init StartDate of Invoice with last invoicedate +1
            Invoice.CompanyCode.Value = GGlobal.GICBDI.Company.Code.Value
            ' The caller's StartDate is used only for the check above; the invoice itself starts
            ' at the computed date.
            Invoice.StartDate.Value = XBDate.Value
            'Find end date 
            'this code is for don't take 2 invoice in the same day
            VDate = EndDate.Value
            ' The end is pushed to the last second of EndDate's day: an end at 00:00 of day D
            ' becomes D 23:59:59. Sales starting on that day then pass the end-date test in
            ' CalculateInvoiceDetail, and the next invoice, starting one second later, begins at
            ' the following midnight.
            VDate = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, VDate)
            VDate = DateAdd(Microsoft.VisualBasic.DateInterval.Second, -1, VDate)
            Invoice.EndDate.Value = VDate

            'Control Start date >= End date
            If Invoice.StartDate.Value >= Invoice.EndDate.Value Then
                ' An empty or reversed period creates nothing, and NbInvoice is lowered at the end.
                VNewInvoice = True
            Else
                ' Status EISControl and the main currency are set here. The prices looked up in
                ' CalculateInvoiceDetail use the main currency code as well.
                Invoice.Status = GInvoicing.GDeclaration.EInvoiceStatus.EISControl
                Invoice.CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value

                'Init value specifiaque for Invoice.
                'Check value of group
                If Not Group Is Nothing Then
                    ' Group fields stay unset when no group is passed. CalculateInvoiceDetail
                    ' later compares each sale's group code with Invoice.Group_Code.
                    Invoice.Group_CompanyCode.Value = Group.CompanyCode.Value
                    Invoice.Group_Type.Value = Group.GroupType_Code.Value
                    Invoice.Group_Code.Value = Group.Code.Value
                End If

                Invoice.ContractCustomer_CompanyCode.Value = ContractCustomer.CompanyCode.Value
                Invoice.ContractCustomer_Code.Value = ContractCustomer.Code.Value

                Invoice.InvoiceDate.Value = Inv.Value
                '/* not need
                Invoice.MoreInfo.Value = False
                ' IType must be set before CalculateInvoice so that it dispatches to
                ' CalculateInvoiceExceeding.
                Invoice.IType = GInvoicing.GDeclaration.EInvoiceType.EITExceeding

                ' Negated result: VCalculateInvoice now means "do not save" and is True when
                ' calculation failed. WithPersist is False, so nothing is written during
                ' calculation.
                VCalculateInvoice = Not CalculateInvoice(Invoice, False, True)
                ' Recomputed from detail and sale amounts only, replacing the net amount that
                ' CalculateInvoiceExceeding derived after discount and partial payment. This
                ' figure drives the zero-amount checks below.
                Invoice.InvoiceAmount.Value = Invoice.DetailAmount.Value - Invoice.SaleAmount.Value
                'check n umber of invoice detail
                If Invoice.InvoiceDetails.Count = 0 Then
                    ' No detail rows means no day in the period exceeded, so the invoice is not
                    ' saved.
                    VCalculateInvoice = True
                Else
                    'init value for invoice amount
                    If Invoice.InvoiceAmount.Value = 0 Then
                        'Case all detail are cancelled
                        If Invoice.IsAllDetailCancelled() And (Not CType(GInvoicingGIGlobal_definst.GI.IConfig.NullInvoice And GInvoicing.GDeclaration.ENullInvoice.ENICancel, Boolean)) Then
                            ' Each ENullInvoice bit in IConfig.NullInvoice allows one kind of zero
                            ' invoice to be kept: all details cancelled, sales equal to the
                            ' details, or every detail free. When the matching bit is clear, the
                            ' zero invoice is dropped.
                            VCalculateInvoice = True
                        ElseIf Invoice.DetailAmount.Value = Invoice.SaleAmount.Value And (Not CType(GInvoicingGIGlobal_definst.GI.IConfig.NullInvoice And GInvoicing.GDeclaration.ENullInvoice.ENISalePay, Boolean)) Then
                            VCalculateInvoice = True
                        ElseIf Invoice.NumberOfDetailFree = Invoice.InvoiceDetails.Count And (Not CType(GInvoicingGIGlobal_definst.GI.IConfig.NullInvoice And GInvoicing.GDeclaration.ENullInvoice.ENIFree, Boolean)) Then
                            VCalculateInvoice = True
                        End If
                    End If

                    ' Reached only when calculation succeeded, details exist, and the amount is
                    ' non-zero or a zero invoice the settings allow.
                    If Not VCalculateInvoice Then
                        ' The header is saved first, then invoice details, payment details and
                        ' information details, each only if every earlier save succeeded. A
                        ' failure stops the chain and becomes the return value.
                        VReturn = Invoice.AddNew(True)
                        'Save All information
                        If VReturn Then
                            VReturn = Invoice.AddNewAllInvoiceDetail(True)
                        End If

                        'Save All SalePayment
                        If VReturn Then
                            VReturn = Invoice.AddNewAllPaymentDetail(True)
                        End If

                        'Save all Information
                        If VReturn Then
                            VReturn = Invoice.AddNewAllInformationDetail(True)
                        End If

                    End If
                End If
            End If
        End If

        'If invoice null decrease NumberOfInvoice-1
        If VCalculateInvoice Then NbInvoice = NbInvoice - 1

        ' True unless a save step failed; a failed calculation or a skipped period still returns
        ' True.
        AddNewInvoiceExceeding = VReturn
    End Function

    ''' <summary>
    ''' Rebuilds an exceeding invoice from scratch. All amounts are zeroed and the in-memory detail
    ''' collections replaced before DeleteAllDetail runs. Details, customer totals and payment dates
    ''' are then computed, with an optional save. The net amount is recomputed at the end even after
    ''' a failure.
    ''' </summary>
    Private Function CalculateInvoiceExceeding(ByRef Invoice As GInvoicing.GInvoice, ByRef WithPersist As Boolean) As Boolean
        Dim VInvoiceInvoiceAmount As New GBasic.GBDouble
        Dim VReturn As Boolean = True

        Invoice.InvoiceAmount.Value = 0 ' for normal
        Invoice.DetailAmount.Value = 0
        Invoice.SalePayDetailAmount.Value = 0
        Invoice.TermPayDetailAmount.Value = 0
        Invoice.InvoiceAmountTotal.Value = 0
        Invoice.TaxAmount.Value = 0
        Invoice.PaymentAmountTotal.Value = 0

        Invoice.InvoiceDetails = New GInvoicing.GCollectionGInvoiceDetail
        Invoice.SalePaymentDetails = New GInvoicing.GCollectionGSalePaymentDetail
        Invoice.TermPaymentDetails = New GInvoicing.GCollectionGSalePaymentDetail

        'control if detail invoice don't contain free else delete
        VReturn = Invoice.DeleteAllDetail(True)

        If VReturn Then
            ' Detail calculation adds into DetailAmount and TaxAmount, which is why both are
            ' zeroed first.
            VReturn = CalculateInvoiceDetail(Invoice)
        End If

        If VReturn Then
            ' VInvoiceInvoiceAmount is reused for both customer totals, and each value is copied
            ' out right after its call.
            VReturn = GInvoicingGIGlobal_definst.GI.GetInvoiceTotal(ContractCustomer, VInvoiceInvoiceAmount)
            Invoice.InvoiceAmountTotal.Value = VInvoiceInvoiceAmount.Value
        End If
        If VReturn Then
            VReturn = GInvoicingGIGlobal_definst.GI.GetPaymentTotal(ContractCustomer, VInvoiceInvoiceAmount)
            Invoice.PaymentAmountTotal.Value = VInvoiceInvoiceAmount.Value
        End If
        If VReturn Then
            ' The result of CalculateInvoiceDate is not checked, so only CalculatePaymentDate can
            ' fail this step.
            VReturn = Invoice.CalculatePaymentDate
            Invoice.CalculateInvoiceDate()
        End If

        ' Persisting saves invoice details and payment details but not the header or information
        ' details. AddNewInvoiceExceeding calls with WithPersist False and saves all four itself.
        If WithPersist And (VReturn) Then
            'Save All information
            VReturn = Invoice.AddNewAllInvoiceDetail(True)
            'Save All SalePayment
            If VReturn Then
                VReturn = Invoice.AddNewAllPaymentDetail(True)
            End If
        End If

        'calculate the net amount for invoice type exceeding
        Invoice.InvoiceAmount.Value = Invoice.DetailAmount.Value - Invoice.SaleAmount.Value
        Invoice.InvoiceAmount.Value = Invoice.InvoiceAmount.Value - Invoice.ExtraDiscount.Value
        'percel paiement
        Invoice.InvoiceAmount.Value = Invoice.InvoiceAmount.Value - Invoice.PartialPayment.Value
        ' Rounding applies to the net amount built by the three subtractions above. Detail 120,
        ' sale 20, discount 5 and partial payment 15 give 80 before rounding.
        Invoice.RoundAmount()

        CalculateInvoiceExceeding = VReturn
    End Function

    ''' <summary>
    ''' Builds one invoice detail per day of the invoice period from this customer's zero-amount
    ''' sale operations. It removes what was already billed and the contract's NumberOfDay per day,
    ''' prices each day with the contract ticket, and totals detail and tax amounts into the
    ''' invoice. Returns False when the company, price group, ticket or already-invoiced look-up
    ''' fails. When details exist, the result is that of the last tax-rate look-up.
    ''' </summary>
    Private Function CalculateInvoiceDetail(ByRef Invoice As GInvoicing.GInvoice) As Boolean
        Dim VOpDate As New GBasic.GBDate
        Dim VNumberOfRefUnit As New GBasic.GCollectionGBDouble
        Dim VQuantityRefUnit As New GBasic.GBDouble
        Dim TicketFactorNump As GBasic.GBDouble
        Dim VGroupLocalTo As New GBasic.GCollectionGBString
        Dim VSQLRS As GBasic.GMDBResultSet = Nothing
        Dim VQuery As String


        Dim VPriceG As New GData.GPriceGroup
        Dim VTicket As New GData.GTicket
        Dim VPriceInfo As New GBasic.GBDouble
        Dim VRes As Boolean
        Dim VTicketSum As New GBasic.GBDouble
        Dim VCol As Short
        Dim VNum As Short
        Dim VDetailInvoice As New GInvoicing.GInvoiceDetail
        Dim VDetailAlreadyInvoice As GInvoicing.GInvoiceDetail

        Dim VContractCustomerTicket As String

        Dim VDetailsAlreadyInvoiced As New GInvoicing.GCollectionGInvoiceDetail

        Dim VCompany As New GData.GCompany
        Dim VTaxRate As New GBasic.GBDouble
        Dim TmpGroupCode As New GBasic.GBString

        Dim InitialAmount As Double
        Dim TaxAmount As New GBasic.GBDouble
        Dim TaxTotalAmount As New GBasic.GGenericCollection(Of Double)
        Dim TmpTotalAmount As Double

        'generate already invoicing
        VRes = True

        ' Loaded at each call and used only to build detail labels.
        SSLabel1 = GGlobal.MMessage.FindMessage(GInvoicing.GDeclaration.EMessageType.EMessError, ELabel.ESlabel1)
        SSLabel2 = GGlobal.MMessage.FindMessage(GInvoicing.GDeclaration.EMessageType.EMessError, ELabel.ESlabel2)
        SSLabel3 = GGlobal.MMessage.FindMessage(GInvoicing.GDeclaration.EMessageType.EMessError, ELabel.ESlabel3)
        VCol = 0

        ' Each look-up runs only if the previous one succeeded. The contract's ticket found here
        ' prices and taxes every detail, whatever ticket the sale used.
        VRes = GDataGDGlobal_definst.GD.FindCompany(ContractCustomer.CompanyCode, VCompany)

        If VRes Then
            'find the price for ticket
            VRes = GDataGDGlobal_definst.GD.FindPriceGroup(VCompany.Code, VCompany.PriceGroup_Code, VPriceG)
        End If

        If VRes Then
            'Find Ticket
            VRes = GDataGDGlobal_definst.GD.FindTicket(VCompany.Code, Contract.Ticket_Code, _
                                                     Contract.Ticket_minunit.Value, VTicket)
        End If


        ' Holds the already-invoiced quantities and prices of valid standard invoices, keyed by
        ' DateFormatString, plus the group code when grouping.
        If VRes Then
            'Generate ALready Invoicing
            VRes = GenerateAlreadyInvoicing(VDetailsAlreadyInvoiced)
        End If


        'generate DTurnover
        'Find the number of refunit of all ticket
        If VRes Then
            'declare new query
            VQuery = " SELECT Ticket.Code,MinUnit,NumberOfRefUnit "
            ' Only tickets whose unit's reference unit is a day and whose NumberOfRefUnit is
            ' non-zero are mapped. The key is the trimmed ticket code followed by MinUnit, and the
            ' value is the number of days one usage covers.
            VQuery = VQuery & " FROM Ticket,Unit "
            VQuery = VQuery & " WHERE Ticket.CompanyCode" & GGlobal.GICBDI.Company.Code.VBtoSQLEgal
            VQuery = VQuery & " AND Ticket.CompanyCode=Unit.CompanyCode "
            VQuery = VQuery & " AND Ticket.Unit_Code=Unit.Code "
            VQuery = VQuery & " AND Unit.RefUnit= " & GData.GDeclaration.ERefUnit.ERUDay
            VQuery = VQuery & " AND Unit.NumberOfRefUnit<>0 "
            VRes = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(VQuery, VSQLRS)
            While Not VSQLRS.EOF
                VQuantityRefUnit = New GBasic.GBDouble
                'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                VQuantityRefUnit.Value = CDbl(VSQLRS.rdoColumns("NumberOfRefUnit").Value)
                'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                VNumberOfRefUnit.Add(VQuantityRefUnit, CStr(Trim(VSQLRS.rdoColumns("Code").Value)) & Trim(Str(VSQLRS.rdoColumns("MinUnit").Value)))
                VSQLRS.MoveNext()
            End While
            ' When grouping, the ticket-to-group map is read from GroupTicket for the geographic
            ' group type and the invoice's own group, so only tickets of that group get a code.
            If ContractCustomer.InvoicingWithGroup.Value Then
                'Find All ticket with group associate with contract customer
                'create query
                VQuery = " SELECT Group_Code,Ticket_Code,Ticket_MinUnit "
                VQuery = VQuery & " FROM GroupTicket "
                VQuery = VQuery & " WHERE CompanyCode" & GGlobal.GICBDI.Company.Code.VBtoSQLEgal
                VQuery = VQuery & " AND Group_Type" & GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCGEO).VBtoSQLEgal
                VQuery = VQuery & " AND Group_Code " & Invoice.Group_Code.VBtoSQLEgal
                VRes = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(VQuery, VSQLRS)
                'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                While Not VSQLRS.EOF
                    TmpGroupCode = New GBasic.GBString
                    'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                    TmpGroupCode.SQLToVB(VSQLRS.rdoColumns("Group_Code").Value)
                    'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                    'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                    VGroupLocalTo.Add(TmpGroupCode, CStr(Trim(VSQLRS.rdoColumns("Ticket_Code").Value)) & Trim(Str(VSQLRS.rdoColumns("Ticket_MinUnit").Value)))
                    VSQLRS.MoveNext()
                End While
                
            End If

            'Find All Sale Operation For contract customer
            VQuery = " SELECT S.StartValidityDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit,S.TicketUsage, SUM(S.TicketQuantity) as QTE "
            VQuery = VQuery & " FROM SaleOperation AS S  "
            VQuery = VQuery & " WHERE S.ContractCustomerCode" & ContractCustomer.Code.VBtoSQLEgal
            VQuery = VQuery & " AND S.TicketCompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            VQuery = VQuery & " AND S.Amount = 0 "
            VQuery = VQuery & " GROUP BY S.StartValidityDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit,S.TicketUsage "

            ' Sale operations are read through GA, only rows with a zero amount are taken, and
            ' quantities are summed per start day and ticket.
            VRes = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(VQuery, VSQLRS)
            ' Detail numbers start at 1 and rise by one for each new day.
            VCol = 1
            'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            While Not VSQLRS.EOF
                'for each sale operation
                'Find the rfunit with ticket
                If ContractCustomer.InvoicingWithGroup.Value Then
                    'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                    TmpGroupCode = VGroupLocalTo.FindItem(CStr(Trim(VSQLRS.rdoColumns("TicketCode").Value)) & Trim(Str(VSQLRS.rdoColumns("TicketMinUnit").Value)))
                    ' Tickets missing from the map, and all tickets when not grouping, get the
                    ' same blank code. A row counts only when its code equals Invoice.Group_Code.
                    If TmpGroupCode Is Nothing Then
                        VContractCustomerTicket = ""
                    Else
                        VContractCustomerTicket = TmpGroupCode.Value
                    End If
                Else
                    VContractCustomerTicket = ""
                End If

                If VContractCustomerTicket = Invoice.Group_Code.Value Then
                    'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                    VOpDate.VBSetValue(VSQLRS.rdoColumns("StartValidityDate").Value)
                    ' Sales starting after the period end are ignored. Those starting earlier are
                    ' still walked, since their days may reach into the period.
                    If VOpDate.IsInfOrEgalTo(Invoice.EndDate) Then
                        'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                        TicketFactorNump = VNumberOfRefUnit.FindItem(Trim(VSQLRS.rdoColumns("TicketCode").Value) & Trim(VSQLRS.rdoColumns("TicketMinUnit").Value))
                        ' Tickets without a day-based unit in the map are skipped.
                        If Not TicketFactorNump Is Nothing Then
                            'convert number of refunit in number of day
                            VTicketSum.Value = TicketFactorNump.Value * CDbl(VSQLRS.rdoColumns("TicketUsage").Value)
                            ' VTicketSum is the number of days the sale covers, factor times
                            ' TicketUsage. Days before the period start are counted down without
                            ' adding quantity, and the walk stops past the period end. Example:
                            ' factor 1 and usage 3 for a sale starting two days before the period
                            ' gives quantity only on the period's first day. The body runs at
                            ' least once.
                            Do
                                ' Keeps days before the period start out of the invoice while they
                                ' still use up the sale's days.
                                If VOpDate.IsSupOrEgalTo(Invoice.StartDate) Then
                                    ' The key is DateFormatStringDB plus the trimmed group code,
                                    ' so several sale rows on the same day share one detail and
                                    ' their quantities add up.
                                    VContractCustomerTicket = VOpDate.DateFormatStringDB & Trim(Invoice.Group_Code.Value)
                                    VDetailInvoice = Invoice.InvoiceDetails.FindItem(VContractCustomerTicket)
                                    If VDetailInvoice Is Nothing Then
                                        ' A new day detail is of standard type, uses the day for
                                        ' both operation and accounting date, and takes day/month
                                        ' as its reference.
                                        VDetailInvoice = New GInvoicing.GInvoiceDetail
                                        VDetailInvoice.IDType = GInvoicing.GDeclaration.EInvoiceDetailType.EIDTStandard
                                        VDetailInvoice.OperationDate.Value = VOpDate.Value
                                        VDetailInvoice.AccountingDate.Value = VOpDate.Value
                                        VDetailInvoice.CompanyCode.Value = Invoice.CompanyCode.Value
                                        VDetailInvoice.Invoice_Code.Value = Invoice.Code.Value
                                        VDetailInvoice.Reference.Value = VOpDate.Value.Day & "/" & VOpDate.Value.Month
                                        VDetailInvoice.Num = VCol
                                        VCol = VCol + 1

                                        Invoice.InvoiceDetails.Add(VDetailInvoice, VDetailInvoice.OperationDate.DateFormatStringDB & Trim(Invoice.Group_Code.Value))
                                    End If
                                    'Add quantity
                                    VDetailInvoice.Quantity.Value = VDetailInvoice.Quantity.Value + CInt(VSQLRS.rdoColumns("QTE").Value)
                                End If
                                VTicketSum.Value = VTicketSum.Value - 1
                                VOpDate.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, VOpDate.Value)
                            Loop Until VTicketSum.Value <= 0 Or (VOpDate.IsSupTo(Invoice.EndDate))
                        End If
                    End If
                End If
                VSQLRS.MoveNext()

            End While
            ' Second pass: each day detail now holds the total quantity sold that day and is
            ' priced, reduced and taxed.
            For VNum = 1 To Invoice.InvoiceDetails.Count
                VDetailInvoice = Invoice.InvoiceDetails.Item(VNum)

                'find vprice from Ticket and minunit
                VRes = VPriceG.FindPriceWithDate(VTicket, VTicket.MinUnit, GDataGDGlobal_definst.GD.MainCurrency.Code, VDetailInvoice.OperationDate, VPriceInfo, False)
                ' A missing price gives a zero unit price and amount instead of failing the
                ' calculation; VRes is overwritten again by the tax look-up below.
                If Not VRes Then
                    VPriceInfo.Value = 0
                End If

                'set price with Ticket and Price
                'Init UnitPrice
                'Init number of day
                If Not ContractCustomer.InvoicingWithGroup.Value Then
                    ' Look-up keys use DateFormatString, matching the keys
                    ' GenerateAlreadyInvoicing builds. Without grouping, the group code is left
                    ' out.
                    VDetailAlreadyInvoice = VDetailsAlreadyInvoiced.FindItem(VDetailInvoice.OperationDate.DateFormatString)
                Else
                    VDetailAlreadyInvoice = VDetailsAlreadyInvoiced.FindItem(VDetailInvoice.OperationDate.DateFormatString & Invoice.Group_Code.Value)
                End If
                ' Weekday with Sunday first returns 7 for Saturday. When SixDays is set, the
                ' Saturday quantity is charged in full after removing the already-invoiced
                ' quantity, with no NumberOfDay deduction.
                If (Contract.SixDays.Value) And (Weekday(VDetailInvoice.OperationDate.Value, Microsoft.VisualBasic.FirstDayOfWeek.Sunday) = 7) Then
                    If Not VDetailAlreadyInvoice Is Nothing Then
                        VDetailInvoice.Quantity.Value = VDetailInvoice.Quantity.Value - VDetailAlreadyInvoice.Quantity.Value
                    End If
                    VDetailInvoice.Amount.Value = VDetailInvoice.Quantity.Value * VPriceInfo.Value
                    VDetailInvoice.Label.Value = Trim(Str(VDetailInvoice.Quantity.Value)) & " " & SSLabel1 & " " & Trim(Str(VDetailInvoice.Quantity.Value)) & " " & SSLabel2
                Else
                    ' Other days charge only the quantity above NumberOfDay. Example: 10 sold,
                    ' NumberOfDay 6 and 2 already invoiced give quantity 2; with nothing invoiced
                    ' it gives 4. At or below NumberOfDay the day is kept at zero with the
                    ' SSLabel3 text.
                    If VDetailInvoice.Quantity.Value - Contract.NumberOfDay > 0 Then
                        If Not VDetailAlreadyInvoice Is Nothing Then
                            ' Quantity is reduced before the label is built, so this label shows
                            ' the reduced quantity twice.
                            VDetailInvoice.Quantity.Value = VDetailInvoice.Quantity.Value - (VDetailAlreadyInvoice.Quantity.Value + Contract.NumberOfDay)
                            VDetailInvoice.Amount.Value = VDetailInvoice.Quantity.Value * VPriceInfo.Value
                            VDetailInvoice.Label.Value = Trim(Str(VDetailInvoice.Quantity.Value)) & " " & SSLabel1 & " " & Trim(Str(VDetailInvoice.Quantity.Value)) & " " & SSLabel2
                        Else
                            ' The label is built before Quantity is reduced, so it shows both the
                            ' full quantity and the charged quantity.
                            VDetailInvoice.Amount.Value = (VDetailInvoice.Quantity.Value - Contract.NumberOfDay) * VPriceInfo.Value
                            VDetailInvoice.Label.Value = Trim(Str(VDetailInvoice.Quantity.Value)) & " " & SSLabel1 & " " & Trim(Str(VDetailInvoice.Quantity.Value - Contract.NumberOfDay)) & " " & SSLabel2
                            VDetailInvoice.Quantity.Value = VDetailInvoice.Quantity.Value - Contract.NumberOfDay
                        End If

                    Else
                        ' Quantity is cleared after the label is built, so the label still shows
                        ' how many were sold.
                        VDetailInvoice.Amount.Value = 0
                        VDetailInvoice.Label.Value = Trim(Str(VDetailInvoice.Quantity.Value)) & " " & SSLabel1 & " 0 " & SSLabel3
                        VDetailInvoice.Quantity.Value = 0
                    End If
                End If
                ' UnitPrice is the day's price in every branch, including zero days.
                VDetailInvoice.UnitPrice.Value = VPriceInfo.Value
                ' Amount is formatted to the main currency's precision before tax is derived from
                ' it.
                VDetailInvoice.Amount.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(VDetailInvoice.Amount.Value)
                ' The tax rate depends on the contract ticket's tax code and the day, and its
                ' result becomes VRes.
                VRes = GDataGDGlobal_definst.GD.FindTaxRate(Invoice.CompanyCode, VTicket.TaxCode, VDetailInvoice.OperationDate, VTaxRate)
                VDetailInvoice.TaxRate.Value = VTaxRate.Value
                ' Amount is treated as tax-inclusive: rate 20 and amount 120 give 100 net and 20
                ' tax.
                InitialAmount = 100 * VDetailInvoice.Amount.Value / (100 + VDetailInvoice.TaxRate.Value)

                TaxAmount = New GBasic.GBDouble

                TaxAmount.Value = InitialAmount * (VDetailInvoice.TaxRate.Value * 0.01)


                ' Tax is summed per rate, keyed by the rate as a string. An existing total is
                ' removed and re-added because the collection holds Double values, which are
                ' copied out on look-up.
                If TaxTotalAmount.ExistItem(VDetailInvoice.TaxRate.Value.ToString) Then
                    TmpTotalAmount = TaxTotalAmount.FindItem(VDetailInvoice.TaxRate.Value.ToString)
                    TmpTotalAmount = TmpTotalAmount + TaxAmount.Value
                    TaxTotalAmount.Remove(VDetailInvoice.TaxRate.Value.ToString)

                    TaxTotalAmount.Add(TmpTotalAmount, VDetailInvoice.TaxRate.Value.ToString)
                Else
                    TaxTotalAmount.Add(TaxAmount.Value, VDetailInvoice.TaxRate.Value.ToString)
                End If

                ' DetailAmount gathers the formatted amounts; CalculateInvoiceExceeding zeroed it
                ' before this call.
                Invoice.DetailAmount.Value = Invoice.DetailAmount.Value + VDetailInvoice.Amount.Value
            Next VNum

            ' Rounding is applied once per rate total, not per detail, before the totals are added
            ' into TaxAmount.
            For Each TmpTotalAmount In TaxTotalAmount

                Invoice.TaxAmount.Value = Invoice.TaxAmount.Value + GDataGDGlobal_definst.GD.MainCurrency.RoundCurrencyPrecision(TmpTotalAmount)

            Next
        End If

        CalculateInvoiceDetail = VRes
    End Function

    ''' <summary>
    ''' Builds the customer's turnover by day over all zero-amount sale operations, with no period
    ''' bound. Each day is priced like CalculateInvoiceDetail but without removing already-invoiced
    ''' quantity. Amounts and already-billed amounts are added into the DTurnOver totals. Returns
    ''' False when a look-up fails. When rows exist, the result is that of the last price look-up
    ''' or, with a second currency, of the conversion.
    ''' </summary>
    Private Function GenerateDTurnOver() As Boolean

        Dim ExtractDate As New GBasic.GBDate
        Dim TicketFactorNump As New GBasic.GBDouble
        Dim VTicketSum As New GBasic.GBDouble
        Dim VContractCustomerTicket As New GBasic.GBString
        Dim VPriceInfo As New GBasic.GBDouble
        Dim VCompany As New GData.GCompany
        Dim VRes As Boolean
        Dim VCol As Short
        Dim VDetailInvoice As GInvoicing.GInvoiceDetail
        Dim VQuery As String
        Dim VPMaturityFromTicket As New GData.GPriceGroup
        Dim VTicket As New GData.GTicket
        Dim VQTERefUnit As New GBasic.GBDouble
        Dim VSQLRS As GBasic.GMDBResultSet

        Dim VTurnOverDetail As GTurnOverDetail

        Dim VNumberOfRefUnit As New GBasic.GCollectionGBDouble

        Dim VVouchers As New GInvoicing.GCollectionGInvoiceDetail

        Dim IsFound As Boolean

        'value for generate DTurnOver
        VSQLRS = Nothing
        ExtractDate = New GBasic.GBDate
        VQTERefUnit = New GBasic.GBDouble
        VContractCustomerTicket = New GBasic.GBString
        VPMaturityFromTicket = New GData.GPriceGroup
        VTicket = New GData.GTicket
        VPriceInfo = New GBasic.GBDouble
        VCompany = New GData.GCompany


        'generate already invoicing
        VRes = True

        ' Same look-up chain as in CalculateInvoiceDetail: the company, its price group, the
        ' contract's ticket, then the already-invoiced details.
        VRes = GDataGDGlobal_definst.GD.FindCompany(ContractCustomer.CompanyCode, VCompany)

        If VRes Then
            'find the price for ticket
            VRes = GDataGDGlobal_definst.GD.FindPriceGroup(VCompany.Code, _
                                                       VCompany.PriceGroup_Code, _
                                                       VPMaturityFromTicket)
        End If

        If VRes Then
            'Find Ticket
            VRes = GDataGDGlobal_definst.GD.FindTicket(VCompany.Code, Contract.Ticket_Code, _
                                                     Contract.Ticket_minunit.Value, VTicket)
        End If


        If VRes Then
            'Generate ALready Invoicing
            VRes = GenerateAlreadyInvoicing(VVouchers)
        End If


        'generate DTurnover
        'Find the number of refunit of all ticket
        If VRes Then
            'declare new query
            VQuery = " SELECT Ticket.Code,MinUnit,NumberOfRefUnit "
            VQuery = VQuery & " FROM Ticket,Unit "
            VQuery = VQuery & " WHERE Ticket.CompanyCode" & GGlobal.GICBDI.Company.Code.VBtoSQLEgal
            VQuery = VQuery & " AND Ticket.CompanyCode=Unit.CompanyCode "
            VQuery = VQuery & " AND Ticket.Unit_Code=Unit.Code "
            VQuery = VQuery & " AND Unit.RefUnit= " & GData.GDeclaration.ERefUnit.ERUDay
            VQuery = VQuery & " AND Unit.NumberOfRefUnit<>0 "
            ' Builds the day-factor map keyed by trimmed ticket code plus MinUnit, as in
            ' CalculateInvoiceDetail.
            VRes = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(VQuery, VSQLRS)
            'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            While Not VSQLRS.EOF
                VQTERefUnit = New GBasic.GBDouble
                'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                VQTERefUnit.Value = CDbl(VSQLRS.rdoColumns("NumberOfRefUnit").Value)
                'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                VNumberOfRefUnit.Add(VQTERefUnit, CStr(Trim(VSQLRS.rdoColumns("Code").Value)) & Trim(Str(VSQLRS.rdoColumns("MinUnit").Value)))

                VSQLRS.MoveNext()
            End While

            'Find All Sale Operation by ticket for every mounth
            If Not ContractCustomer.InvoicingWithGroup.Value Then

                ' Without grouping, one query returns all zero-amount sale rows grouped per start
                ' day and ticket, with summed quantity.
                VQuery = " SELECT S.StartValidityDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit,S.TicketUsage, SUM(S.TicketQuantity) as QTE "
                VQuery = VQuery & " FROM SaleOperation AS S "
                VQuery = VQuery & " WHERE S.ContractCustomerCode" & ContractCustomer.Code.VBtoSQLEgal
                VQuery = VQuery & " AND S.TicketCompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
                'no take the karman ticket because it no ticket
                VQuery = VQuery & " AND S.Amount = 0 "
                VQuery = VQuery & " GROUP BY S.StartValidityDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit,S.TicketUsage "

                VRes = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(VQuery, VSQLRS)

                'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                While Not VSQLRS.EOF
                    ' The date object is reused across rows; VBSetValue resets it to each row's
                    ' start day before the walk moves it forward.
                    ExtractDate.VBSetValue(VSQLRS.rdoColumns("StartValidityDate").Value)
                    'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                    TicketFactorNump = VNumberOfRefUnit.FindItem(Trim(VSQLRS.rdoColumns("TicketCode").Value) & Trim(VSQLRS.rdoColumns("TicketMinUnit").Value))


                    If Not TicketFactorNump Is Nothing Then  'exist in collection
                        ' Each row's quantity is added to every day it covers: factor 2 and usage
                        ' 3 spread it over 6 consecutive days from the start date. There is no end
                        ' bound here, and the body runs at least once.
                        VTicketSum.Value = TicketFactorNump.Value * CDbl(VSQLRS.rdoColumns("TicketUsage").Value)

                        'Find the number of presta
                        Do
                            'populate DTurnOver
                            VContractCustomerTicket.Value = ExtractDate.DateFormatStringDB
                            ' Rows found by date key are reused, so sales that overlap on a day
                            ' add into one turnover row.
                            VTurnOverDetail = DTurnOverDetails.FindItem(VContractCustomerTicket.Value)
                            If VTurnOverDetail Is Nothing Then
                                VTurnOverDetail = New GTurnOverDetail

                                VTurnOverDetail.OpDate.Value = ExtractDate.Value

                                DTurnOverDetails.Add(VTurnOverDetail, VTurnOverDetail.OpDate.DateFormatStringDB)

                            End If

                            'init quttity 
                            VTurnOverDetail.Quantity = VTurnOverDetail.Quantity + CInt(VSQLRS.rdoColumns("QTE").Value)

                            'get a nem day
                            VTicketSum.Value = VTicketSum.Value - 1

                            ExtractDate.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, ExtractDate.Value)
                        Loop Until VTicketSum.Value <= 0

                    End If
                    VSQLRS.MoveNext()
                End While
            Else
                Dim VListTicketGroupByCC As GBasic.GCollectionGBString
                Dim TmpGroup As GBasic.GBString
                ' With grouping, the ticket-to-group map comes from GI.MakeGroupTicketCollection
                ' for the customer rather than from a single invoice group. Each row key adds the
                ' ticket's group code.
                VListTicketGroupByCC = GInvoicingGIGlobal_definst.GI.MakeGroupTicketCollection(ContractCustomer)
                VQuery = " SELECT S.StartValidityDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit,S.TicketUsage, SUM(S.TicketQuantity) as QTE "
                VQuery = VQuery & " FROM SaleOperation AS S "
                VQuery = VQuery & " WHERE S.ContractCustomerCode" & ContractCustomer.Code.VBtoSQLEgal
                VQuery = VQuery & " AND S.TicketCompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
                'no take the karman ticket because it no ticket
                VQuery = VQuery & " AND S.Amount = 0 "
                VQuery = VQuery & " GROUP BY S.StartValidityDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit,S.TicketUsage "

                VRes = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(VQuery, VSQLRS)
                'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                While Not VSQLRS.EOF
                    ' Tickets missing from the group map are skipped; IsFound stays True only for
                    ' mapped tickets.
                    IsFound = True
                    If ContractCustomer.InvoicingWithGroup.Value Then
                        TmpGroup = VListTicketGroupByCC.FindItem(CStr(Trim(VSQLRS.rdoColumns("TicketCode").Value)) & Trim(Str(VSQLRS.rdoColumns("TicketMinUnit").Value)))
                        If TmpGroup Is Nothing Then
                            IsFound = False
                        End If
                    End If
                    If IsFound Then
                        ExtractDate.VBSetValue(VSQLRS.rdoColumns("StartValidityDate").Value)
                        'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                        TicketFactorNump = VNumberOfRefUnit.FindItem(Trim(VSQLRS.rdoColumns("TicketCode").Value) & Trim(VSQLRS.rdoColumns("TicketMinUnit").Value))


                        If Not TicketFactorNump Is Nothing Then  'exist in collection
                            VTicketSum.Value = TicketFactorNump.Value * CDbl(VSQLRS.rdoColumns("TicketUsage").Value)
                            
                            'Find the number of presta
                            Do
                                'populate DTurnOver

                                VContractCustomerTicket.Value = ExtractDate.DateFormatStringDB & TmpGroup.Value
                                VTurnOverDetail = DTurnOverDetails.FindItem(VContractCustomerTicket.Value)
                                If VTurnOverDetail Is Nothing Then
                                    VTurnOverDetail = New GTurnOverDetail

                                    VTurnOverDetail.OpDate.Value = ExtractDate.Value
                                    ' Stored trimmed. The trimmed code is part of the key when the
                                    ' row is added and in the already-invoiced look-up below.
                                    VTurnOverDetail.Group_Code.Value = Trim$(TmpGroup.Value)

                                    DTurnOverDetails.Add(VTurnOverDetail, VTurnOverDetail.OpDate.DateFormatStringDB & VTurnOverDetail.Group_Code.Value)

                                End If

                                'init quttity 
                                VTurnOverDetail.Quantity = VTurnOverDetail.Quantity + CInt(VSQLRS.rdoColumns("QTE").Value)

                                'get a nem day
                                VTicketSum.Value = VTicketSum.Value - 1

                                ExtractDate.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, ExtractDate.Value)
                            Loop Until VTicketSum.Value <= 0

                        End If
                    End If

                    VSQLRS.MoveNext()
                End While

            End If

            ' Prices each turnover row with the contract ticket on its day; a missing price gives
            ' zero.
            For VCol = 1 To DTurnOverDetails.Count
                VTurnOverDetail = DTurnOverDetails.Item(VCol)


                'find price for ticket
                VRes = VPMaturityFromTicket.FindPriceWithDate(VTicket, VTicket.MinUnit, GDataGDGlobal_definst.GD.MainCurrency.Code, VTurnOverDetail.OpDate, VPriceInfo, False)
                If Not VRes Then
                    VPriceInfo.Value = 0
                End If

                'Set the price
                'Init Amount && Quantity
                If (Contract.SixDays.Value) And (Weekday(VTurnOverDetail.OpDate.Value, Microsoft.VisualBasic.FirstDayOfWeek.Sunday) = 7) Then
                    VTurnOverDetail.Amount.Value = VTurnOverDetail.Quantity * VPriceInfo.Value
                Else
                    ' Same charging rule as the invoice details: Saturday with SixDays counts the
                    ' full quantity, and other days count only what exceeds NumberOfDay. Example:
                    ' quantity 9 with NumberOfDay 6 at price 10 gives 30.
                    If VTurnOverDetail.Quantity - Contract.NumberOfDay > 0 Then
                        VTurnOverDetail.Amount.Value = (VTurnOverDetail.Quantity - Contract.NumberOfDay) * VPriceInfo.Value
                    Else
                        VTurnOverDetail.Amount.Value = 0
                    End If

                End If

                ' add amount in  data total
                'must add amount the date.now
                DTurnOver.Value = DTurnOver.Value + VTurnOverDetail.Amount.Value
                ' Only rows dated no later than the current moment count toward DTurnOverNow.
                If VTurnOverDetail.OpDate.Value <= Now Then DTurnOverNow.Value = DTurnOverNow.Value + VTurnOverDetail.Amount.Value

                'find amount invoice
                If Not ContractCustomer.InvoicingWithGroup.Value Then
                    VDetailInvoice = VVouchers.FindItem(VTurnOverDetail.OpDate.DateFormatString)
                Else
                    VDetailInvoice = VVouchers.FindItem(VTurnOverDetail.OpDate.DateFormatString & VTurnOverDetail.Group_Code.Value)
                End If
                If VDetailInvoice Is Nothing Then
                    VTurnOverDetail.AmountInvoice.Value = 0
                Else
                    ' Quantity times the merged unit price restores the total already billed that
                    ' day: 5 at an average of 14 gives 70.
                    VTurnOverDetail.AmountInvoice.Value = VDetailInvoice.Quantity.Value * VDetailInvoice.UnitPrice.Value
                End If
                ' add amount in  data total invoice
                DTurnOverInvoice.Value = DTurnOverInvoice.Value + VTurnOverDetail.AmountInvoice.Value
                If VTurnOverDetail.OpDate.Value <= Now Then DTurnOverInvoiceNow.Value = DTurnOverInvoiceNow.Value + VTurnOverDetail.AmountInvoice.Value

            Next VCol


            ' The conversion into DTurnOverEUR runs only with a second currency, and its result
            ' replaces VRes.
            If GDataGDGlobal_definst.GD.SecondCurrency IsNot Nothing Then
                VRes = GDataGDGlobal_definst.GD.MainCurrency.Convert(DTurnOver.Value, GDataGDGlobal_definst.GD.SecondCurrency, DTurnOverEUR.Value)
            End If
        End If


        GenerateDTurnOver = VRes
    End Function

    ''' <summary>
    ''' Adds no further details and reports success.
    ''' </summary>
    Public Overrides Function CalculateMoreInvoiceDetail(ByRef Invoice As GInvoicing.GInvoice, ByRef n As Short) As Boolean
        Dim VReturn As Boolean

        VReturn = True



        CalculateMoreInvoiceDetail = VReturn
    End Function

    ''' <summary>
    ''' Collects per-day quantity and unit price from the details of this customer's valid standard
    ''' invoices into Tmps. Keys are DateFormatString plus the trimmed group code when grouping.
    ''' Rows sharing a key are merged into one detail with a quantity-weighted unit price. Returns
    ''' the query result.
    ''' </summary>
    Private Function GenerateAlreadyInvoicing(ByRef Tmps As GInvoicing.GCollectionGInvoiceDetail) As Boolean
        Dim VSQLRS As GBasic.GMDBResultSet = Nothing
        Dim VRes As Boolean
        Dim VDetail As GInvoicing.GInvoiceDetail
        Dim VExisting As GInvoicing.GInvoiceDetail
        Dim VKey As String
        Dim VAmount As Double
        Dim VQuery As String

        'set value default
        VRes = True

        'control if customer invoicing with group
        If Not ContractCustomer.InvoicingWithGroup.Value Then
            'construct query
            VQuery = " SELECT AccountingDate,OperationDate,SUM(Quantity) AS QTE ,UnitPrice "
            ' Without grouping, rows are grouped by operation date, accounting date and unit
            ' price, so one day can yield several rows.
            VQuery = VQuery & " FROM InvoiceDetail as ID, Invoice as I "
            VQuery = VQuery & " WHERE ID.CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            VQuery = VQuery & " AND ID.CompanyCode=I.CompanyCode "
            VQuery = VQuery & " AND ID.Invoice_Code=I.Code "
            VQuery = VQuery & " AND I.ContractCustomer_CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            VQuery = VQuery & " AND I.ContractCustomer_Code" & ContractCustomer.Code.VBtoSQLEgal
            VQuery = VQuery & " AND I.Status = " & CInt(GInvoicing.GDeclaration.EInvoiceStatus.EISValid)
            VQuery = VQuery & " AND I.IType = " & CInt(GInvoicing.GDeclaration.EInvoiceType.EITStandard)
            VQuery = VQuery & " Group By OperationDate,AccountingDate,UnitPrice "
        Else
            'construct query
            VQuery = " SELECT AccountingDate,OperationDate,Group_Code,UnitPrice,SUM(Quantity) AS QTE"
            VQuery = VQuery & " FROM InvoiceDetail AS ID, Invoice AS I"
            VQuery = VQuery & " WHERE ID.CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            VQuery = VQuery & " AND ID.CompanyCode=I.CompanyCode "
            VQuery = VQuery & " AND ID.Invoice_Code=I.Code "
            VQuery = VQuery & " AND I.ContractCustomer_CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            VQuery = VQuery & " AND I.ContractCustomer_Code" & ContractCustomer.Code.VBtoSQLEgal
            VQuery = VQuery & " AND I.Status = " & CInt(GInvoicing.GDeclaration.EInvoiceStatus.EISValid)
            VQuery = VQuery & " AND I.IType = " & CInt(GInvoicing.GDeclaration.EInvoiceType.EITStandard)
            ' With grouping, the group code joins both the SQL grouping and the collection key.
            VQuery = VQuery & " Group By OperationDate,AccountingDate,Group_Code,UnitPrice "
        End If
        'run query
        VRes = GInvoicingGIGlobal_definst.GI.ExecuteQueryWithResultNoNbr(VQuery, VSQLRS)
        
        'loop in result and create Detail with normal only
        'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        While Not VSQLRS.EOF
            ' Only the first row of a key keeps its accounting date.
            VDetail = New GInvoicing.GInvoiceDetail
            'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            VDetail.OperationDate.Value = VSQLRS.rdoColumns("OperationDate").Value
            'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            VDetail.AccountingDate.Value = VSQLRS.rdoColumns("AccountingDate").Value
            'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            VDetail.Quantity.Value = CInt(VSQLRS.rdoColumns("QTE").Value)
            'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.10.0/commoner/redir/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            VDetail.UnitPrice.Value = CDbl(VSQLRS.rdoColumns("UnitPrice").Value)
            'Create detail then add into Tmpcollection
            If ContractCustomer.InvoicingWithGroup.Value Then
                ' The group code from the result is trimmed before it joins the key.
                VKey = VDetail.OperationDate.DateFormatString & Trim(CStr(VSQLRS.rdoColumns("Group_Code").Value))
            Else
                VKey = VDetail.OperationDate.DateFormatString
            End If
            ' Rows of the same day with another price or accounting date are merged into one detail.
            VExisting = Tmps.FindItem(VKey)
            If VExisting Is Nothing Then
                Tmps.Add(VDetail, VKey)
            Else
                ' The weighted merge keeps the total amount: 3 at 10 plus 2 at 20 gives 5 at 14,
                ' that is 70. When the merged quantity is zero, the earlier unit price is kept to
                ' avoid dividing by zero.
                VAmount = VExisting.Quantity.Value * VExisting.UnitPrice.Value + VDetail.Quantity.Value * VDetail.UnitPrice.Value
                VExisting.Quantity.Value = VExisting.Quantity.Value + VDetail.Quantity.Value
                If VExisting.Quantity.Value <> 0 Then VExisting.UnitPrice.Value = VAmount / VExisting.Quantity.Value
            End If
            VSQLRS.MoveNext()
        End While
        GenerateAlreadyInvoicing = VRes
    End Function

    ''' <summary>
    ''' Validation is delegated entirely to the invoice, with GCommit passed on unchanged.
    ''' </summary>
    Public Overrides Function ValidateInvoice(ByRef Invoice As GInvoicing.GInvoice, ByRef GCommit As Boolean) As Boolean
        Dim VValidateInvoice As Boolean = True

        'Validate invoice type
        VValidateInvoice = Invoice.Validate(GCommit)


        ValidateInvoice = VValidateInvoice

    End Function
    ''' <summary>
    ''' Zeroes this class's DTurnOver totals along with the inherited turnover, sale payment, term
    ''' payment and rest totals. Nothing else in this class zeroes the DTurnOver sums, so a later
    ''' Generate adds on top of earlier ones.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        DTurnOver.Value = 0
        DTurnOverEUR.Value = 0
        DTurnOverInvoice.Value = 0
        DTurnOverInvoiceNow.Value = 0
        DTurnOverNow.Value = 0

        TurnOver.Value = 0
        TurnOverEUR.Value = 0
        SalePayment.Value = 0
        SalePaymentEUR.Value = 0
        TurnOverInvoice.Value = 0
        SalePaymentInvoice.Value = 0
        InvoiceRest.Value = 0
        InvoiceRestNow.Value = 0
        InvoiceRestEUR.Value = 0
        TermPayment.Value = 0
        TermPaymentEUR.Value = 0
    End Sub

    Public Sub New()

        MyBase.New()

        ' Called after MyBase.New, so the inherited totals are set to zero once base construction
        ' has finished.
        Class_Initialize_Renamed()

    End Sub

End Class
