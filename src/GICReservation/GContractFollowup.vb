' Builds and validates reservation-based invoices for one contract customer, and computes the
' turnover figures shown in that customer's contract follow-up. The class overrides the invoicing
' base class. AddNewInvoice first creates a reservation invoice for the open period, then lets the
' shared invoicing engine add a standard invoice. CalculateInvoice sends reservation invoices to
' the local calculation and every other type to the engine. Invoice lines and turnover both come
' from Reservation rows, priced either per resource ticket or per group at the contract price,
' depending on the contract type held in Contract. Generate fills the per-day turnover buckets and
' totals before deriving the remaining-to-invoice figures, and ValidateInvoice stamps billed
' reservations with the invoice code so that queries requiring Invoice_Code IS NULL no longer see
' them.
Option Strict Off
Option Explicit On

Imports GBasic.GDeclaration
Imports GInvoicing.GDeclaration

Public Class GContractFollowup
    Inherits GInvoicing.GAbstractContractFollowup
    ''' <summary>
    ''' Contract settings that drive every calculation here: CTYPE_Renamed chooses resource or group
    ''' pricing, and the contract also supplies the price group, price, duration, duration unit and
    ''' tax code. Its CompanyCode filters the turnover queries.
    ''' </summary>
    Public Contract As New GDCReservation.GContract
    ''' <summary>
    ''' Remaining amount to invoice, counting only reservations dated no later than the moment
    ''' Generate runs. Only Generate sets it.
    ''' </summary>
    Public InvoiceRestNow As New GBasic.GBDouble

    ''' <summary>
    ''' Per-day turnover buckets keyed by the date string of the reservation start. Each bucket
    ''' holds the reserved Amount and the already invoiced AmountInvoice, and the Generate*TurnOver
    ''' methods fill them.
    ''' </summary>
    Public DTurnOverDetails As New GCollectionGTurnOverDetail
    ''' <summary>
    ''' Turnover of all the customer's reservations, invoiced or not. DTurnOverInvoice holds the
    ''' invoiced part, so DTurnOver minus DTurnOverInvoice is what Generate treats as still to
    ''' invoice.
    ''' </summary>
    Public DTurnOver As New GBasic.GBDouble
    ''' <summary>
    ''' Same sum as DTurnOver, restricted to buckets whose date is not later than Now at the time of
    ''' accumulation.
    ''' </summary>
    Public DTurnOverNow As New GBasic.GBDouble
    ''' <summary>
    ''' Turnover of reservations that already carry an invoice code, accumulated by the second pass
    ''' of each turnover method.
    ''' </summary>
    Public DTurnOverInvoice As New GBasic.GBDouble
    ''' <summary>
    ''' Invoiced turnover restricted to buckets dated no later than Now. Generate subtracts it from
    ''' DTurnOverNow.
    ''' </summary>
    Public DTurnOverInvoiceNow As New GBasic.GBDouble
    Public DTurnOverEUR As New GBasic.GBDouble

    Private SSLabel1 As String
    Private SSLabel2 As String
    Private SSLabel3 As String

    ''' <summary>
    ''' Message numbers passed to MMessage.FindMessage in the contract follow-up domain to build a
    ''' group invoice line label: the EGroupLabel text comes before the time range and the EGroup
    ''' text after the group count.
    ''' </summary>
    Private Enum ELabel
        EGroupLabel = 0
        EGroup = 1
    End Enum
    ''' <summary>
    ''' Creates at most two invoices for the customer and group, first a reservation invoice and
    ''' then a standard one through the engine. NbInvoice is passed through so each creator can
    ''' count what it writes, and the result is False only when a creation step reports failure.
    ''' </summary>
    Public Overrides Function AddNewInvoice(ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Inv As GBasic.GBDate, ByRef Group As GData.GGroup, ByRef InvoiceVouchers As GBasic.GCollectionGBString, ByRef IDateMode As GInvoicing.GDeclaration.EIDateMode, ByRef NbInvoice As Short) As Boolean
        Dim InvoiceDetail As New GInvoicing.GInvoice
        Dim RetInvoiceDetail As GInvoicing.GInvoice
        Dim RetSale As Boolean
        RetSale = True
        ' The reservation invoice is built only when no reservation invoice is found for this
        ' customer and group. InvoiceDetail serves only as the lookup's output and is reused by
        ' the second lookup.
        If Not GInvoicingGIGlobal_definst.GI.FindInvoiceWithContractCustomer(ContractCustomer.CompanyCode, ContractCustomer.Code, Group, GInvoicing.GDeclaration.EInvoiceType.EITReservation, InvoiceDetail) Then
            RetInvoiceDetail = New GInvoicing.GInvoice
            RetInvoiceDetail.IDateMode = IDateMode
            RetSale = AddNewInvoiceReservation(StartDate, EndDate, Inv, Group, RetInvoiceDetail, NbInvoice)
        End If


        ' The standard invoice is attempted only when none exists yet and RetSale is still True.
        ' RetSale stays True when the reservation step was skipped, so only a failed reservation
        ' step blocks it.
        If Not GInvoicingGIGlobal_definst.GI.FindInvoiceWithContractCustomer(ContractCustomer.CompanyCode, ContractCustomer.Code, Group, GInvoicing.GDeclaration.EInvoiceType.EITStandard, InvoiceDetail) Then

            If RetSale Then
                RetInvoiceDetail = New GInvoicing.GInvoice
                RetInvoiceDetail.InvoiceVouchers = InvoiceVouchers
                RetInvoiceDetail.IDateMode = IDateMode
                ' The engine receives this follow-up as Me, together with the vouchers and date
                ' mode set on the fresh invoice just above.
                RetSale = GInvoicingGIGlobal_definst.GI.AddNewInvoice(StartDate, EndDate, Inv, Group, Me, False, RetInvoiceDetail, NbInvoice, Nothing)
            End If
        End If
        AddNewInvoice = RetSale
    End Function

    ''' <summary>
    ''' Reservation invoices use the local calculation, which does not use IGlobal. Every other
    ''' invoice type goes to the shared engine together with this follow-up.
    ''' </summary>
    Public Overrides Function CalculateInvoice(ByRef Invoice As GInvoicing.GInvoice, ByRef WithPersist As Boolean, ByRef IGlobal As Boolean) As Boolean
        Dim Ret As Boolean
        Ret = True

        If (Invoice.IType = GInvoicing.GDeclaration.EInvoiceType.EITReservation) Then
            Ret = CalculateInvoiceReservation(Invoice, WithPersist)
        Else
            Ret = GInvoicingGIGlobal_definst.GI.CalculateInvoice(Invoice, WithPersist, IGlobal, Me, False, Nothing)
        End If

        CalculateInvoice = Ret
    End Function

    ''' <summary>
    ''' The order matters. Reservation turnover is accumulated first, then the base engine's
    ''' Generate runs, and only after both are the remainders derived from the totals plus whatever
    ''' the engine left in InvoiceRest.
    ''' </summary>
    Public Overrides Function Generate() As Boolean
        Dim Ret As Boolean = True
        Dim RestTmp As Double
        Dim RetEuro As Double

        If Ret Then
            ' A failed turnover step skips the engine's Generate, but the remainders below are
            ' still computed from whatever was accumulated.
            Ret = GenerateRTurnOver()
        End If

        If Ret Then
            Ret = GInvoicingGIGlobal_definst.GI.Generate(Me, True)
        End If
        ' InvoiceRest is read after the engine has run, and that value is added into both
        ' remainders. Example: the engine leaves 50, DTurnOver is 500 and DTurnOverInvoice is 200,
        ' so InvoiceRest becomes 350; with DTurnOverNow 300 and DTurnOverInvoiceNow 200,
        ' InvoiceRestNow becomes 150.
        RestTmp = InvoiceRest.Value
        InvoiceRestNow.Value = DTurnOverNow.Value - DTurnOverInvoiceNow.Value + RestTmp


        ' InvoiceRest is overwritten only after RestTmp has captured its earlier value, so
        ' InvoiceRestNow above and InvoiceRest here add the same base.
        InvoiceRest.Value = DTurnOver.Value - DTurnOverInvoice.Value + RestTmp
        ' The second-currency remainder is only filled when a second currency is configured. Ret
        ' then also needs the conversion to succeed.
        If Not GDataGDGlobal_definst.GD.SecondCurrency Is Nothing Then
            Ret = Ret And GDataGDGlobal_definst.GD.MainCurrency.Convert(InvoiceRest.Value, GDataGDGlobal_definst.GD.SecondCurrency, RetEuro)
            InvoiceRestEUR.Value = RetEuro
        End If

        Generate = Ret
    End Function

    ''' <summary>
    ''' Builds one reservation invoice in memory, calculates it, and writes it unless it is empty or
    ''' a suppressed zero invoice. Inside, Ret means "skip this invoice", while the function returns
    ''' FollowupOK. A skip without error therefore still reports True, and only a failed calculation
    ''' or write reports False.
    ''' </summary>
    Private Function AddNewInvoiceReservation(ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Inv As GBasic.GBDate, ByRef Group As GData.GGroup, ByRef Invoice As GInvoicing.GInvoice, ByRef NbInvoice As Short) As Boolean
        Dim LastDate As New GBasic.GBDate
        Dim Ret As Boolean
        Dim TmpStartDate As Date
        Dim InvoiceFollowupExist As Boolean
        Dim FollowupOK As Boolean
        Dim Follow As New GInvoicing.GCCFollowUp

        FollowupOK = True
        ' The invoice is counted up front and uncounted at the end whenever it is skipped. A
        ' failed write leaves Ret False, so it stays counted.
        NbInvoice = NbInvoice + 1
        Ret = False


        ' The customer's reservation follow-up record supplies the last invoiced date. The new
        ' period starts one second after that date, or at the configured start date when there is
        ' no record or its last date is null.
        InvoiceFollowupExist = GInvoicingGIGlobal_definst.GI.FindCCFollowup(GICRI.Company.Code, ContractCustomer.CompanyCode, ContractCustomer.Code, GInvoicing.GDeclaration.EInvoiceType.EITReservation, Follow)

        If Not InvoiceFollowupExist Then
            LastDate.Value = GDataGDGlobal_definst.GD.GDConfig.StartDate.Value
        Else
            If (Follow.LastInvoiceDate.DateIsNull) Then
                LastDate.Value = GDataGDGlobal_definst.GD.GDConfig.StartDate.Value
            Else
                LastDate.Value = DateAdd(DateInterval.Second, 1, Follow.LastInvoiceDate.Value)
            End If
        End If

        ' A caller start date replaces LastDate only when it is not later than LastDate, which
        ' reopens an earlier period. A later start date marks the invoice as skipped. Example: the
        ' last invoice ended at day D 23:59:59, so LastDate is D+1 00:00:00; a StartDate of D+5
        ' skips, and a StartDate of D-3 restarts from D-3.
        If Not StartDate.DateIsNull Then
            If StartDate.Value > LastDate.Value Then
                Ret = True
            Else
                LastDate.Value = StartDate.Value
            End If
        End If

        If Not Ret Then
            Invoice.CompanyCode.Value = GICRI.Company.Code.Value
            Invoice.StartDate.Value = LastDate.Value
            ' The period end is moved to the last second of the EndDate day by adding one day and
            ' removing one second, so an EndDate at 00:00:00 becomes 23:59:59 of that same day.
            TmpStartDate = EndDate.Value
            TmpStartDate = DateAdd(DateInterval.Day, 1, TmpStartDate)
            TmpStartDate = DateAdd(DateInterval.Second, -1, TmpStartDate)
            Invoice.EndDate.Value = TmpStartDate
            ' An empty or reversed period, for example a StartDate later than the end of the
            ' EndDate day, is skipped without error.
            If Invoice.StartDate.Value >= Invoice.EndDate.Value Then
                Ret = True
            Else
                ' A new reservation invoice starts in control status and in the main currency.
                ' Validation later changes the status.
                Invoice.Status = GInvoicing.GDeclaration.EInvoiceStatus.EISControl
                Invoice.CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
                ' Group fields are copied only when a group is given. Otherwise they keep the
                ' values the new invoice was constructed with.
                If Not Group Is Nothing Then
                    Invoice.Group_CompanyCode.Value = Group.CompanyCode.Value
                    Invoice.Group_Type.Value = Group.GroupType_Code.Value
                    Invoice.Group_Code.Value = Group.Code.Value
                End If
                Invoice.ContractCustomer_CompanyCode.Value = ContractCustomer.CompanyCode.Value
                Invoice.ContractCustomer_Code.Value = ContractCustomer.Code.Value
                Invoice.InvoiceDate.Value = Inv.Value
                Invoice.MoreInfo.Value = False
                Invoice.IType = GInvoicing.GDeclaration.EInvoiceType.EITReservation
                ' IType is set just above, so CalculateInvoice dispatches to
                ' CalculateInvoiceReservation. WithPersist False keeps the details in memory until
                ' the invoice header has been written below.
                FollowupOK = CalculateInvoice(Invoice, False, True)
                ' A failed calculation marks the invoice as skipped, and FollowupOK carries the
                ' failure back to the caller.
                Ret = (Not FollowupOK)
                ' This overwrites the calculated amount with detail minus sale only, so the
                ' zero-amount tests below ignore extra discount and partial payment.
                Invoice.InvoiceAmount.Value = Invoice.DetailAmount.Value - Invoice.SaleAmount.Value


                ' No uninvoiced reservations in the period means no invoice. Such an invoice is
                ' skipped, not treated as a failure.
                If Invoice.InvoiceDetails.Count = 0 Then
                    Ret = True
                Else

                    ' A zero invoice is kept only when the NullInvoice configuration has the bit
                    ' matching its case. Each test masks the flag set with one bit. Example: all
                    ' details are cancelled and the ENICancel bit is clear, so the invoice is
                    ' skipped.
                    If Invoice.InvoiceAmount.Value = 0 Then
                        If Invoice.IsAllDetailCancelled And Not ((GInvoicingGIGlobal_definst.GI.IConfig.NullInvoice And GInvoicing.GDeclaration.ENullInvoice.ENICancel) = GInvoicing.GDeclaration.ENullInvoice.ENICancel) Then
                            Ret = True  'Facture a zero avec detail annule
                        ElseIf Invoice.DetailAmount.Value = Invoice.SaleAmount.Value And Not ((GInvoicingGIGlobal_definst.GI.IConfig.NullInvoice And GInvoicing.GDeclaration.ENullInvoice.ENISalePay) = GInvoicing.GDeclaration.ENullInvoice.ENISalePay) Then
                            Ret = True
                        ElseIf Invoice.NumberOfDetailFree = Invoice.InvoiceDetails.Count And Not ((GInvoicingGIGlobal_definst.GI.IConfig.NullInvoice And GInvoicing.GDeclaration.ENullInvoice.ENIFree) = GInvoicing.GDeclaration.ENullInvoice.ENIFree) Then
                            Ret = True
                        End If
                    End If

                    ' The header is written first, then the invoice lines, then the payment
                    ' details. Each write runs only if the previous one succeeded.
                    If Not Ret Then
                        FollowupOK = Invoice.AddNew(True)
                        If FollowupOK Then FollowupOK = Invoice.AddNewAllInvoiceDetail(True)
                        If FollowupOK Then FollowupOK = Invoice.AddNewAllPaymentDetail(True)
                    End If
                End If
            End If
        End If
        If Ret Then
            NbInvoice = NbInvoice - 1
        End If
        AddNewInvoiceReservation = FollowupOK
    End Function

    ''' <summary>
    ''' Rebuilds a reservation invoice from scratch. It zeroes the totals, replaces the collections,
    ''' deletes the stored details, then recomputes the lines and tax, the customer's invoice and
    ''' payment totals, and the dates. Details are written only when WithPersist is set. The closing
    ''' amount formula runs even when an earlier step failed.
    ''' </summary>
    Private Function CalculateInvoiceReservation(ByRef Invoice As GInvoicing.GInvoice, ByRef WithPersist As Boolean) As Boolean

        Dim Ret As Boolean
        Dim TotalAmount As New GBasic.GBDouble

        Ret = True

        ' Totals are reset because the detail methods add into DetailAmount and TaxAmount rather
        ' than assigning them.
        Invoice.InvoiceAmount.Value = 0
        Invoice.DetailAmount.Value = 0
        Invoice.SalePayDetailAmount.Value = 0
        Invoice.TermPayDetailAmount.Value = 0
        Invoice.InvoiceAmountTotal.Value = 0
        Invoice.TaxAmount.Value = 0
        Invoice.PaymentAmountTotal.Value = 0

        Invoice.InvoiceDetails = New GInvoicing.GCollectionGInvoiceDetail
        Invoice.SalePaymentDetails = New GInvoicing.GCollectionGSalePaymentDetail
        Invoice.TermPaymentDetails = New GInvoicing.GCollectionGSalePaymentDetail

        ' Stored detail rows are deleted before recomputing so that a recalculation does not
        ' duplicate lines. A failure here skips every later step except the closing amount
        ' formula.
        Ret = Invoice.DeleteAllDetail(True)

        If Ret Then
            Ret = CalculateInvoiceDetail(Invoice)
        End If

        If Ret Then
            ' TotalAmount is reused for both totals, which cover the whole contract customer
            ' rather than this invoice alone.
            Ret = GInvoicingGIGlobal_definst.GI.GetInvoiceTotal(ContractCustomer, TotalAmount)
            Invoice.InvoiceAmountTotal.Value = TotalAmount.Value
        End If


        If Ret Then
            Ret = GInvoicingGIGlobal_definst.GI.GetPaymentTotal(ContractCustomer, TotalAmount)
            Invoice.PaymentAmountTotal.Value = TotalAmount.Value
        End If


        If Ret Then
            ' Only the payment date result feeds Ret. CalculateInvoiceDate is called without any
            ' result being checked.
            Ret = Invoice.CalculatePaymentDate
            Invoice.CalculateInvoiceDate()
        End If

        'Ecriture physique
        If WithPersist And Ret Then
            ' Lines are written before payment details, and the second write happens only when the
            ' first succeeds.
            Ret = Invoice.AddNewAllInvoiceDetail(True)
            If Ret Then
                Ret = Invoice.AddNewAllPaymentDetail(True)
            End If
        End If

        'A la fin on decremente le montant total par le montant deja facture pour faire apparaitre le reste a facturer
        Invoice.InvoiceAmount.Value = Invoice.DetailAmount.Value - Invoice.SaleAmount.Value

        ' Example: DetailAmount 300, SaleAmount 0, ExtraDiscount 20 and PartialPayment 30 give 250
        ' before RoundAmount applies the currency rounding.
        Invoice.InvoiceAmount.Value = Invoice.InvoiceAmount.Value - Invoice.ExtraDiscount.Value
        Invoice.InvoiceAmount.Value = Invoice.InvoiceAmount.Value - Invoice.PartialPayment.Value
        Invoice.RoundAmount()
        CalculateInvoiceReservation = Ret
    End Function
    ''' <summary>
    ''' Resource contracts are priced per resource ticket through the price group. Every other
    ''' contract type is priced per group at the contract price.
    ''' </summary>
    Private Function CalculateInvoiceDetail(ByRef Invoice As GInvoicing.GInvoice) As Boolean

        Dim Ret As Boolean
        Ret = True
        If Contract.CTYPE_Renamed = GDCReservation.GDeclaration.EContractType.EContractTypeResource Then
            Ret = CalculateInvoiceResourceDetail(Invoice)
        Else
            Ret = CalculateInvoiceGroupDetail(Invoice)

        End If

        CalculateInvoiceDetail = Ret
    End Function

    ''' <summary>
    ''' Adds one line for each uninvoiced reservation of the customer inside the invoice period
    ''' whose resource has a ticket, priced through the contract's price group. DetailAmount and
    ''' TaxAmount are accumulated on the invoice. Line lookups that fail lower the price or tax to
    ''' zero instead of failing the invoice.
    ''' </summary>
    Private Function CalculateInvoiceResourceDetail(ByRef Invoice As GInvoicing.GInvoice) As Boolean

        Dim StrSql As String
        Dim RdoCol As GBasic.GMDBResultSet
        Dim NbLigne As Integer
        Dim MTmpTaxAmount As Double
        Dim Price As New GData.GPriceGroup
        Dim TicketPrice As New GBasic.GBDouble
        Dim Ret As Boolean
        Dim NumLine As Short
        Dim InvoiceDetail As GInvoicing.GInvoiceDetail
        Dim RetLig As Boolean
        Dim NbMinByUnit As Integer
        Dim TicketTmp As New GData.GTicket
        Dim UnitTmp As New GData.GUnit
        Dim TTC As Double
        Dim TicketCode As New GBasic.GBString
        Dim TicketMinUnit As Short
        Dim Reference As New GBasic.GBString
        Dim TaxTmp As New GBasic.GBDouble
        Dim TVA As New GBasic.GBDouble
        Dim CollTaxAmount As New GBasic.GGenericCollection(Of Double)
        Dim ItemTVA As Double
        RetLig = True
        Ret = True
        ' DATEFORM is filled from the company setting the first time any query is built. Every
        ' query uses it to format BDate and to order the rows.
        If DATEFORM = "" Then
            DATEFORM = GICRI.InitDateFormat
        End If

        ' Columns: BDate is the formatted start, Ref is the resource code, Design is the resource
        ' label followed by the start and end times as hh:nn, Qte is the reservation length in
        ' minutes from GDateDiff with "n", plus the resource's ticket code and minimum unit.
        StrSql = " SELECT " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(EDBDriverType.EDBDriverTypeAccess, "R.StartDate", DATEFORM)
        StrSql = StrSql & " AS BDate,RR.Resource_Code AS Ref,D.Label+' '+"
        StrSql = StrSql & "LTRIM(rtrim(" & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(EDBDriverType.EDBDriverTypeAccess, "R.StartDate", "hh:nn")
        StrSql = StrSql & "))+'->'+LTRIM(rtrim(" & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(EDBDriverType.EDBDriverTypeAccess, "R.EndDate", "hh:nn")
        StrSql = StrSql & ")) AS Design," & GBasicGBGlobal_definst.GB.SQLConverter.GDateDiff(EDBDriverType.EDBDriverTypeAccess, "n", "R.StartDate", "R.EndDate")
        StrSql = StrSql & " AS Qte,"
        StrSql = StrSql & "D.Ticket_Code,D.Ticket_MinUnit"
        StrSql = StrSql & " FROM Reservation AS R, ResourceReservation AS RR, Resource AS D"
        StrSql = StrSql & " WHERE R.CompanyCode" & Invoice.CompanyCode.VBtoSQLEgal
        StrSql = StrSql & " AND R.Customer_Code" & ContractCustomer.Code.VBtoSQLEgal
        StrSql = StrSql & " AND R.InternalRef=RR.Reservation_InternalRef"
        StrSql = StrSql & " AND R.CompanyCode=RR.CompanyCode"
        StrSql = StrSql & " AND RR.CompanyCode=D.CompanyCode"
        StrSql = StrSql & " AND RR.Resource_Code=D.Code"
        StrSql = StrSql & " AND R.StartDate>=" & Invoice.StartDate.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess)
        StrSql = StrSql & " AND R.EndDate<=" & Invoice.EndDate.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess)
        ' Only reservations lying fully inside the period and not yet stamped by ValidateInvoice
        ' are selected, so a validated reservation is never billed twice.
        StrSql = StrSql & " AND R.Invoice_Code IS NULL"
        StrSql = StrSql & " ORDER BY " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(EDBDriverType.EDBDriverTypeAccess, "R.StartDate", DATEFORM)
        StrSql = StrSql & ",RR.Resource_Code"

        ' A failed query returns False with no lines. An empty result returns True with no lines,
        ' which AddNewInvoiceReservation treats as nothing to invoice.
        Ret = GGResourceGGRGlobal_definst.GGR.ExecuteQueryWithResult(StrSql, RdoCol, NbLigne)
        If Ret Then
            NumLine = 1
            Do While Not RdoCol.EOF
                Reference.Value = Trim(RdoCol.rdoColumns("Ref").Value)
                ' Resources without a ticket code produce no line and do not use up a line number,
                ' so Num stays consecutive.
                If Trim(RdoCol.rdoColumns("Ticket_Code").Value) <> "" Then
                    TicketCode.Value = Trim(RdoCol.rdoColumns("Ticket_Code").Value)
                    TicketMinUnit = RdoCol.rdoColumns("Ticket_MinUnit").Value
                    InvoiceDetail = New GInvoicing.GInvoiceDetail
                    InvoiceDetail.IDType = GInvoicing.GDeclaration.EInvoiceDetailType.EIDTStandard
                    InvoiceDetail.AccountingDate.Value = RdoCol.rdoColumns("BDate").Value
                    InvoiceDetail.CompanyCode.Value = Invoice.CompanyCode.Value
                    InvoiceDetail.Invoice_Code.Value = Invoice.Code.Value

                    InvoiceDetail.OperationDate.Value = RdoCol.rdoColumns("BDate").Value

                    InvoiceDetail.Reference.SQLToVB(RdoCol.rdoColumns("Ref").Value)
                    InvoiceDetail.Label.SQLToVB(RdoCol.rdoColumns("Design").Value)
                    InvoiceDetail.Quantity.Value = RdoCol.rdoColumns("Qte").Value
                    RetLig = True
                    ' Ticket, then price group, then the price valid on the operation date. If any
                    ' of these lookups fails, the price becomes 0 instead of the call failing.
                    ' Line failures never reach Ret.
                    RetLig = GDataGDGlobal_definst.GD.FindTicket(Invoice.CompanyCode, TicketCode, TicketMinUnit, TicketTmp)
                    If RetLig Then
                        RetLig = GDataGDGlobal_definst.GD.FindPriceGroup(Contract.IPriceGroup_CompanyCode, Contract.IPriceGroup_Code, Price)
                        If RetLig Then
                            RetLig = Price.FindPriceWithDate(TicketTmp, TicketTmp.MinUnit, GDataGDGlobal_definst.GD.MainCurrency.Code, InvoiceDetail.OperationDate, TicketPrice, False)
                        End If
                        If Not RetLig Then
                            TicketPrice.Value = 0
                        End If
                        InvoiceDetail.UnitPrice.Value = TicketPrice.Value
                    End If
                    ' Converts reservation minutes into ticket units as minutes / 60 /
                    ' NbMinByUnit, with a zero guard that sets the quantity to 0 instead of
                    ' dividing by zero. Example: an hour unit with NumberOfRefUnit 1 and a
                    ' 90-minute reservation gives 1.5.
                    RetLig = GDataGDGlobal_definst.GD.FindUnit(TicketTmp.CompanyCode, TicketTmp.Unit_Code, UnitTmp)
                    If RetLig Then
                        Select Case UnitTmp.RefUnit
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitDay
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 24
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitMonth
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 12
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitWeek
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 60
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitHour
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitYear
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 30 * 24
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitMinute
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value / 60
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitQuarter
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 7 * 24
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitCentury
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 365 * 24
                        End Select
                        If NbMinByUnit = 0 Then
                            InvoiceDetail.Quantity.Value = 0
                        Else
                            InvoiceDetail.Quantity.Value = InvoiceDetail.Quantity.Value / 60 / NbMinByUnit
                        End If

                    End If

                    ' Each line amount is rounded by the currency formatting before it is added to
                    ' DetailAmount, so DetailAmount is the sum of rounded line amounts.
                    InvoiceDetail.Amount.Value = InvoiceDetail.Quantity.Value * TicketPrice.Value
                    InvoiceDetail.Amount.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(InvoiceDetail.Amount.Value)

                    ' A missing tax rate is treated as 0% and does not stop the line.
                    RetLig = GDataGDGlobal_definst.GD.FindTaxRate(Invoice.CompanyCode, TicketTmp.TaxCode, InvoiceDetail.OperationDate, TaxTmp)
                    If Not RetLig Then
                        TaxTmp.Value = 0
                    End If
                    InvoiceDetail.TaxRate.Value = TaxTmp.Value

                    ' The line amount is treated as tax-inclusive: TTC is the amount without tax
                    ' and TVA the tax inside it. Example: 120 at 20% gives TTC 100 and TVA 20.
                    TTC = 100 * InvoiceDetail.Amount.Value / (100 + InvoiceDetail.TaxRate.Value)
                    TVA.Value = TTC * (InvoiceDetail.TaxRate.Value * 0.01)

                    ' Tax accumulates per rate, keyed by the rate's text, by removing the stored
                    ' sum and adding it back increased. Rounding happens once per rate at the end.
                    ' Example: two lines with 3.333 tax each at the same rate give 6.666, which
                    ' rounds once to 6.67 at two decimals instead of 3.33 + 3.33 = 6.66.
                    If CollTaxAmount.ExistItem(InvoiceDetail.TaxRate.Value.ToString) Then
                        ItemTVA = CollTaxAmount.FindItem(InvoiceDetail.TaxRate.Value.ToString)
                        ItemTVA = ItemTVA + TVA.Value
                        CollTaxAmount.Remove(InvoiceDetail.TaxRate.Value.ToString)
                        CollTaxAmount.Add(ItemTVA, InvoiceDetail.TaxRate.Value.ToString, Nothing, Nothing)
                    Else
                        CollTaxAmount.Add(TVA.Value, InvoiceDetail.TaxRate.Value.ToString, Nothing, Nothing)
                    End If

                    Invoice.DetailAmount.Value = Invoice.DetailAmount.Value + InvoiceDetail.Amount.Value
                    InvoiceDetail.Num = NumLine
                    ' Lines are keyed by the database date string plus the trimmed label. Num
                    ' preserves the query order.
                    Invoice.InvoiceDetails.Add(InvoiceDetail, InvoiceDetail.OperationDate.DateFormatStringDB & Trim(InvoiceDetail.Label.Value), Nothing, Nothing)
                    InvoiceDetail = Nothing
                    NumLine = NumLine + 1

                End If
                RdoCol.MoveNext()
            Loop
            ' TaxAmount was zeroed by CalculateInvoiceReservation, so it ends up as the sum of the
            ' rounded per-rate taxes.
            For Each MTmpTaxAmount In CollTaxAmount
                Invoice.TaxAmount.Value = Invoice.TaxAmount.Value + GDataGDGlobal_definst.GD.MainCurrency.RoundCurrencyPrecision(MTmpTaxAmount)
            Next
        End If
        CalculateInvoiceResourceDetail = Ret
    End Function


    ''' <summary>
    ''' Every uninvoiced reservation of the customer in the period becomes one line, with no ticket
    ''' filter. The quantity is the group count scaled by the reservation length relative to the
    ''' contract duration, and the price is Contract.Price.
    ''' </summary>
    Private Function CalculateInvoiceGroupDetail(ByRef Invoice As GInvoicing.GInvoice) As Boolean
        Dim StrSql As String
        Dim RdoCol As GBasic.GMDBResultSet
        Dim NbLigne As Integer
        Dim MTmpTaxAmount As Double
        Dim Ret As Boolean
        Dim NumLine As Short
        Dim InvoiceDetail As GInvoicing.GInvoiceDetail
        Dim RetLig As Boolean
        Dim NbMinByUnit As Integer
        Dim TTC As Double
        Dim TaxTmp As New GBasic.GBDouble
        Dim TVA As New GBasic.GBDouble
        Dim CollTaxAmount As New GBasic.GGenericCollection(Of Double)
        Dim ItemTVA As Double
        RetLig = True
        Ret = True
        If DATEFORM = "" Then
            DATEFORM = GICRI.InitDateFormat
        End If
        ' Columns: BDate is the formatted start, Ref is the weekday name from "dddd", Design is
        ' the start and end times, Unit is the length in minutes and Qte is GroupNumber.
        StrSql = " SELECT " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(EDBDriverType.EDBDriverTypeAccess, "R.StartDate", DATEFORM)
        StrSql = StrSql & " AS BDate," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(EDBDriverType.EDBDriverTypeAccess, "R.StartDate", "dddd")
        StrSql = StrSql & " as Ref,LTRIM(rtrim(" & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(EDBDriverType.EDBDriverTypeAccess, "R.StartDate", "hh:nn")
        StrSql = StrSql & "))+'->'+LTRIM(rtrim(" & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(EDBDriverType.EDBDriverTypeAccess, "R.EndDate", "hh:nn")
        StrSql = StrSql & ")) AS Design," & GBasicGBGlobal_definst.GB.SQLConverter.GDateDiff(EDBDriverType.EDBDriverTypeAccess, "n", "R.StartDate", "R.EndDate")
        StrSql = StrSql & " AS Unit,R.GroupNumber AS Qte"
        StrSql = StrSql & " FROM Reservation AS R"
        StrSql = StrSql & " WHERE R.CompanyCode" & Invoice.CompanyCode.VBtoSQLEgal
        StrSql = StrSql & " AND R.Customer_Code" & ContractCustomer.Code.VBtoSQLEgal
        StrSql = StrSql & " AND R.StartDate>=" & Invoice.StartDate.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess)
        StrSql = StrSql & " AND R.EndDate<=" & Invoice.EndDate.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess)
        StrSql = StrSql & " AND R.Invoice_Code IS NULL"
        StrSql = StrSql & " ORDER BY " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(EDBDriverType.EDBDriverTypeAccess, "R.StartDate", DATEFORM)

        Ret = GGResourceGGRGlobal_definst.GGR.ExecuteQueryWithResult(StrSql, RdoCol, NbLigne)
        If Ret Then
            NumLine = 1
            Do While Not RdoCol.EOF
                InvoiceDetail = New GInvoicing.GInvoiceDetail
                ' In this method NbMinByUnit holds the reservation length in minutes, not a unit
                ' size.
                NbMinByUnit = RdoCol.rdoColumns("Unit").Value
                InvoiceDetail.IDType = GInvoicing.GDeclaration.EInvoiceDetailType.EIDTStandard
                InvoiceDetail.AccountingDate.Value = RdoCol.rdoColumns("BDate").Value
                InvoiceDetail.CompanyCode.Value = Invoice.CompanyCode.Value
                InvoiceDetail.Invoice_Code.Value = Invoice.Code.Value

                InvoiceDetail.OperationDate.Value = RdoCol.rdoColumns("BDate").Value


                InvoiceDetail.Reference.SQLToVB(RdoCol.rdoColumns("Ref").Value)
                InvoiceDetail.Quantity.Value = RdoCol.rdoColumns("Qte").Value
                ' The label is built from the message text, the time range, a line break, the
                ' group count and a second message text. The count is the raw GroupNumber because
                ' Quantity is scaled only afterwards.
                InvoiceDetail.Label.SQLToVB(MMessage.FindMessage(GDeclaration.EGICRDDomain.EGICRContractFollowup, ELabel.EGroupLabel) & " " & Trim(RdoCol.rdoColumns("Design").Value) & vbCrLf & InvoiceDetail.Quantity.Value & " " & MMessage.FindMessage(GDeclaration.EGICRDDomain.EGICRContractFollowup, ELabel.EGroup))
                InvoiceDetail.UnitPrice.Value = Contract.Price.Value
                Dim PeriodValueSale As Integer
                PeriodValueSale = Contract.Duration.Value
                If Ret Then

                    ' This block runs only inside a successful query, so Ret is True here and the
                    ' duration conversion always runs.
                    Select Case Contract.DurationUnit

                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitDay
                            PeriodValueSale = PeriodValueSale * 24
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitMonth
                            PeriodValueSale = PeriodValueSale * 12
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitWeek
                            PeriodValueSale = PeriodValueSale * 60
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitHour
                            PeriodValueSale = PeriodValueSale
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitYear
                            PeriodValueSale = PeriodValueSale * 30 * 24
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitMinute
                            PeriodValueSale = PeriodValueSale * 60
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitQuarter
                            PeriodValueSale = PeriodValueSale * 7 * 24
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitCentury
                            PeriodValueSale = PeriodValueSale * 365 * 24
                    End Select


                    ' Example: contract duration 1 in hours, a 90-minute reservation and
                    ' GroupNumber 2 give 2 × (90 / 60 / 1) = 3. With Contract.Price 10, the line
                    ' amount is 30.
                    InvoiceDetail.Quantity.Value = InvoiceDetail.Quantity.Value * (NbMinByUnit / 60 / PeriodValueSale)
                End If

                InvoiceDetail.Amount.Value = InvoiceDetail.Quantity.Value * InvoiceDetail.UnitPrice.Value
                InvoiceDetail.Amount.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(InvoiceDetail.Amount.Value)

                ' Group lines take their tax rate from the contract's tax code rather than a
                ' ticket's. A missing rate counts as 0%.
                RetLig = GDataGDGlobal_definst.GD.FindTaxRate(Invoice.CompanyCode, Contract.TaxCode, InvoiceDetail.OperationDate, TaxTmp)
                If Not RetLig Then
                    TaxTmp.Value = 0
                End If
                InvoiceDetail.TaxRate.Value = TaxTmp.Value

                TTC = 100 * InvoiceDetail.Amount.Value / (100 + InvoiceDetail.TaxRate.Value)
                TVA.Value = TTC * (InvoiceDetail.TaxRate.Value * 0.01)


                If CollTaxAmount.ExistItem(InvoiceDetail.TaxRate.Value.ToString) Then
                    ItemTVA = CollTaxAmount.FindItem(InvoiceDetail.TaxRate.Value.ToString)
                    ItemTVA = ItemTVA + TVA.Value
                    CollTaxAmount.Remove(InvoiceDetail.TaxRate.Value.ToString)
                    CollTaxAmount.Add(ItemTVA, InvoiceDetail.TaxRate.Value.ToString, Nothing, Nothing)
                Else
                    CollTaxAmount.Add(TVA.Value, InvoiceDetail.TaxRate.Value.ToString, Nothing, Nothing)
                End If
                Invoice.DetailAmount.Value = Invoice.DetailAmount.Value + InvoiceDetail.Amount.Value
                InvoiceDetail.Num = NumLine
                Invoice.InvoiceDetails.Add(InvoiceDetail, InvoiceDetail.OperationDate.DateFormatStringDB & Trim(InvoiceDetail.Label.Value), Nothing, Nothing)
                InvoiceDetail = Nothing
                NumLine = NumLine + 1
                RdoCol.MoveNext()
            Loop
            For Each MTmpTaxAmount In CollTaxAmount
                Invoice.TaxAmount.Value = Invoice.TaxAmount.Value + GDataGDGlobal_definst.GD.MainCurrency.RoundCurrencyPrecision(MTmpTaxAmount)
            Next

        End If
        CalculateInvoiceGroupDetail = Ret
    End Function

    ''' <summary>
    ''' Uses the same contract-type rule as CalculateInvoiceDetail, so turnover and invoice lines
    ''' use the same pricing model.
    ''' </summary>
    Private Function GenerateRTurnOver() As Boolean
        Dim Ret As Boolean = True
        If Contract.CTYPE_Renamed = GDCReservation.GDeclaration.EContractType.EContractTypeResource Then
            Ret = GenerateResourceTurnOver()
        Else
            Ret = GenerateGroupTurnOver()

        End If
        GenerateRTurnOver = Ret
    End Function

    ''' <summary>
    ''' Two passes over the customer's group reservations. The first pass takes all of them, with no
    ''' date or invoice filter, into Amount and DTurnOver. The second takes only those with an
    ''' invoice code into AmountInvoice and DTurnOverInvoice. Both use the invoice line formula, so
    ''' a reservation contributes the same value to each side.
    ''' </summary>
    Private Function GenerateGroupTurnOver() As Boolean
        Dim OpDate As New GBasic.GBDate
        Dim TmpAmount As New GBasic.GBDouble
        Dim TmpAmount1 As New GBasic.GBDouble
        Dim NbLigne As Integer
        Dim Ret As Boolean
        Dim StrSql As String
        Dim RdoCol As GBasic.GMDBResultSet = Nothing
        Dim TurnOverDetail As GTurnOverDetail
        Dim NbMinByUnit As Integer
        Dim PeriodValueSale As Integer
        Dim Qte As New GBasic.GBDouble
        Ret = True

        If DATEFORM = "" Then
            DATEFORM = GICRI.InitDateFormat
        End If
        StrSql = " SELECT " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(EDBDriverType.EDBDriverTypeAccess, "R.StartDate", DATEFORM)
        StrSql = StrSql & " AS BDate," & GBasicGBGlobal_definst.GB.SQLConverter.GDateDiff(EDBDriverType.EDBDriverTypeAccess, "n", "R.StartDate", "R.EndDate")
        StrSql = StrSql & " AS Unit,R.GroupNumber AS Qte"
        StrSql = StrSql & " FROM Reservation AS R"
        ' Filters on the contract's company because no invoice exists at this stage to provide a
        ' company code.
        StrSql = StrSql & " WHERE R.CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
        StrSql = StrSql & " AND R.Customer_Code" & ContractCustomer.Code.VBtoSQLEgal
        StrSql = StrSql & " ORDER BY " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(EDBDriverType.EDBDriverTypeAccess, "R.StartDate", DATEFORM)
        Ret = GGResourceGGRGlobal_definst.GGR.ExecuteQueryWithResult(StrSql, RdoCol, NbLigne)

        If Ret Then
            Do While Not RdoCol.EOF
                OpDate.Value = RdoCol.rdoColumns("BDate").Value
                NbMinByUnit = RdoCol.rdoColumns("Unit").Value
                Qte.Value = RdoCol.rdoColumns("Qte").Value

                ' Reservations whose starts share the same formatted date share one bucket, which
                ' is created the first time that date is seen.
                TurnOverDetail = DTurnOverDetails.FindItem(OpDate.DateFormatString)
                If TurnOverDetail Is Nothing Then
                    TurnOverDetail = New GTurnOverDetail
                    TurnOverDetail.OpDate.Value = OpDate.Value
                    DTurnOverDetails.Add(TurnOverDetail, OpDate.DateFormatString, Nothing, Nothing)
                End If

                PeriodValueSale = Contract.Duration.Value
                If Ret Then

                    Select Case Contract.DurationUnit

                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitDay
                            PeriodValueSale = PeriodValueSale * 24
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitMonth
                            PeriodValueSale = PeriodValueSale * 12
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitWeek
                            PeriodValueSale = PeriodValueSale * 60
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitHour
                            PeriodValueSale = PeriodValueSale
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitYear
                            PeriodValueSale = PeriodValueSale * 30 * 24
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitMinute
                            PeriodValueSale = PeriodValueSale * 60
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitQuarter
                            PeriodValueSale = PeriodValueSale * 7 * 24
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitCentury
                            PeriodValueSale = PeriodValueSale * 365 * 24
                    End Select


                    ' Same scaling as CalculateInvoiceGroupDetail: GroupNumber × minutes / 60 /
                    ' converted contract duration.
                    Qte.Value = Qte.Value * (NbMinByUnit / 60 / PeriodValueSale)
                End If

                ' The bucket amount is re-rounded after each addition, while DTurnOver accumulates
                ' unrounded values, so the total can differ slightly from the sum of the buckets.
                TurnOverDetail.Amount.Value = TurnOverDetail.Amount.Value + (Qte.Value * Contract.Price.Value)
                TurnOverDetail.Amount.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(TurnOverDetail.Amount.Value)
                DTurnOver.Value = DTurnOver.Value + (Qte.Value * Contract.Price.Value)

                ' Only buckets whose stored date is not later than the current time count toward
                ' the "now" total.
                If TurnOverDetail.OpDate.Value <= Now Then
                    DTurnOverNow.Value = DTurnOverNow.Value + (Qte.Value * Contract.Price.Value)
                End If

                RdoCol.MoveNext()
                TurnOverDetail = Nothing
            Loop
        End If


        ' The second pass selects only reservations already stamped with an invoice code. They
        ' feed the invoiced side of the same buckets, creating a bucket when a date is missing.
        StrSql = " SELECT " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(EDBDriverType.EDBDriverTypeAccess, "R.StartDate", DATEFORM)
        StrSql = StrSql & " AS BDate," & GBasicGBGlobal_definst.GB.SQLConverter.GDateDiff(EDBDriverType.EDBDriverTypeAccess, "n", "R.StartDate", "R.EndDate")
        StrSql = StrSql & " AS Unit,R.GroupNumber AS Qte"
        StrSql = StrSql & " FROM Reservation AS R"
        StrSql = StrSql & " WHERE R.CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
        StrSql = StrSql & " AND R.Customer_Code" & ContractCustomer.Code.VBtoSQLEgal
        StrSql = StrSql & " AND R.Invoice_Code IS NOT NULL"
        StrSql = StrSql & " ORDER BY " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(EDBDriverType.EDBDriverTypeAccess, "R.StartDate", DATEFORM)
        Ret = GGResourceGGRGlobal_definst.GGR.ExecuteQueryWithResult(StrSql, RdoCol, NbLigne)

        If Ret Then
            Do While Not RdoCol.EOF
                OpDate.Value = RdoCol.rdoColumns("BDate").Value
                NbMinByUnit = RdoCol.rdoColumns("Unit").Value
                Qte.Value = RdoCol.rdoColumns("Qte").Value
                TurnOverDetail = DTurnOverDetails.FindItem(OpDate.DateFormatString)
                If TurnOverDetail Is Nothing Then
                    TurnOverDetail = New GTurnOverDetail
                    TurnOverDetail.OpDate.Value = OpDate.Value
                    DTurnOverDetails.Add(TurnOverDetail, OpDate.DateFormatString, Nothing, Nothing)
                End If
                PeriodValueSale = Contract.Duration.Value
                If Ret Then

                    Select Case Contract.DurationUnit

                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitDay
                            PeriodValueSale = PeriodValueSale * 24
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitMonth
                            PeriodValueSale = PeriodValueSale * 12
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitWeek
                            PeriodValueSale = PeriodValueSale * 60
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitHour
                            PeriodValueSale = PeriodValueSale
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitYear
                            PeriodValueSale = PeriodValueSale * 30 * 24
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitMinute
                            PeriodValueSale = PeriodValueSale * 60
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitQuarter
                            PeriodValueSale = PeriodValueSale * 7 * 24
                        Case GDCReservation.GDeclaration.ERefUnit.ERefUnitCentury
                            PeriodValueSale = PeriodValueSale * 365 * 24
                    End Select

                    Qte.Value = Qte.Value * (NbMinByUnit / 60 / PeriodValueSale)
                End If

                ' Like Amount in the first pass, AmountInvoice is rounded after each addition,
                ' while DTurnOverInvoice stays unrounded.
                TurnOverDetail.AmountInvoice.Value = TurnOverDetail.AmountInvoice.Value + (Qte.Value * Contract.Price.Value)
                TurnOverDetail.AmountInvoice.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(TurnOverDetail.AmountInvoice.Value)
                DTurnOverInvoice.Value = DTurnOverInvoice.Value + (Qte.Value * Contract.Price.Value)

                If TurnOverDetail.OpDate.Value <= Now Then
                    DTurnOverInvoiceNow.Value = DTurnOverInvoiceNow.Value + (Qte.Value * Contract.Price.Value)
                End If

                RdoCol.MoveNext()
                TurnOverDetail = Nothing
            Loop
        End If
        GenerateGroupTurnOver = Ret
    End Function


    ''' <summary>
    ''' Resource version of the turnover: the same two passes, but each reservation is priced
    ''' through its resource's ticket and the contract price group. Rows whose resource has no
    ''' ticket code are ignored in both passes.
    ''' </summary>
    Private Function GenerateResourceTurnOver() As Boolean
        Dim OpDate As New GBasic.GBDate
        Dim TmpAmount As New GBasic.GBDouble
        Dim TmpAmount1 As New GBasic.GBDouble
        Dim NbLigne As Integer
        Dim Ret As Boolean
        Dim StrSql As String
        Dim RdoCol As GBasic.GMDBResultSet = Nothing
        Dim Price As New GData.GPriceGroup
        Dim TicketPrice As New GBasic.GBDouble
        Dim TurnOverDetail As GTurnOverDetail
        Dim TicketTmp As New GData.GTicket
        Dim UnitTmp As New GData.GUnit
        Dim TicketCode As New GBasic.GBString
        Dim TicketMinUnit As Short
        Dim Reference As New GBasic.GBString
        Dim NbMinByUnit As Integer
        Dim Qte As New GBasic.GBDouble
        Ret = True

        If DATEFORM = "" Then
            DATEFORM = GICRI.InitDateFormat
        End If
        ' Qte here is the reservation length in minutes. It is converted to ticket units below
        ' exactly as for invoice lines.
        StrSql = " SELECT " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(EDBDriverType.EDBDriverTypeAccess, "R.StartDate", DATEFORM)
        StrSql = StrSql & " AS BDate," & GBasicGBGlobal_definst.GB.SQLConverter.GDateDiff(EDBDriverType.EDBDriverTypeAccess, "n", "R.StartDate", "R.EndDate")
        StrSql = StrSql & " AS Qte,D.Ticket_Code,D.Ticket_MinUnit"
        StrSql = StrSql & " FROM Reservation AS R, ResourceReservation AS RR, Resource AS D"
        StrSql = StrSql & " WHERE R.CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
        StrSql = StrSql & " AND R.Customer_Code" & ContractCustomer.Code.VBtoSQLEgal
        StrSql = StrSql & " AND R.InternalRef=RR.Reservation_InternalRef"
        StrSql = StrSql & " AND R.CompanyCode=RR.CompanyCode"
        StrSql = StrSql & " AND RR.CompanyCode=D.CompanyCode"
        StrSql = StrSql & " AND RR.Resource_Code=D.Code"
        StrSql = StrSql & " ORDER BY " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(EDBDriverType.EDBDriverTypeAccess, "R.StartDate", DATEFORM)
        Ret = GGResourceGGRGlobal_definst.GGR.ExecuteQueryWithResult(StrSql, RdoCol, NbLigne)

        If Ret Then
            Do While Not RdoCol.EOF
                If Trim(RdoCol.rdoColumns("Ticket_Code").Value) <> "" Then
                    TicketCode.Value = Trim(RdoCol.rdoColumns("Ticket_Code").Value)
                    TicketMinUnit = RdoCol.rdoColumns("Ticket_MinUnit").Value
                    OpDate.Value = RdoCol.rdoColumns("BDate").Value
                    Qte.Value = RdoCol.rdoColumns("Qte").Value
                    ' Same date-keyed bucket lookup as the group version. A new bucket is added
                    ' before pricing, so a bucket can exist with a zero amount.
                    TurnOverDetail = DTurnOverDetails.FindItem(OpDate.DateFormatString)
                    If TurnOverDetail Is Nothing Then
                        TurnOverDetail = New GTurnOverDetail
                        TurnOverDetail.OpDate.Value = OpDate.Value
                        DTurnOverDetails.Add(TurnOverDetail, OpDate.DateFormatString, Nothing, Nothing)
                    End If
                    ' If the ticket, price group or dated price lookup fails, the price becomes 0
                    ' and the loop continues to the next row.
                    Ret = GDataGDGlobal_definst.GD.FindTicket(Contract.CompanyCode, TicketCode, TicketMinUnit, TicketTmp)
                    If Ret Then
                        Ret = GDataGDGlobal_definst.GD.FindPriceGroup(Contract.IPriceGroup_CompanyCode, Contract.IPriceGroup_Code, Price)
                        If Ret Then
                            Ret = Price.FindPriceWithDate(TicketTmp, TicketTmp.MinUnit, GDataGDGlobal_definst.GD.MainCurrency.Code, TurnOverDetail.OpDate, TicketPrice, False)
                        End If
                        If Not Ret Then
                            TicketPrice.Value = 0
                        End If
                    End If
                    ' Converts minutes to ticket units as minutes / 60 / NbMinByUnit, with the
                    ' zero guard setting the quantity to 0.
                    Ret = GDataGDGlobal_definst.GD.FindUnit(TicketTmp.CompanyCode, TicketTmp.Unit_Code, UnitTmp)
                    If Ret Then
                        Select Case UnitTmp.RefUnit
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitDay
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 24
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitMonth
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 12
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitWeek
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 60
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitHour
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitYear
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 30 * 24
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitMinute
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value / 60
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitQuarter
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 7 * 24
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitCentury
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 365 * 24
                        End Select
                        If NbMinByUnit = 0 Then
                            Qte.Value = 0
                        Else
                            Qte.Value = Qte.Value / 60 / NbMinByUnit
                        End If
                    End If
                    ' The bucket amount is rounded after each addition. DTurnOver and DTurnOverNow
                    ' receive the unrounded value.
                    TurnOverDetail.Amount.Value = TurnOverDetail.Amount.Value + (Qte.Value * TicketPrice.Value)
                    TurnOverDetail.Amount.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(TurnOverDetail.Amount.Value)
                    DTurnOver.Value = DTurnOver.Value + (Qte.Value * TicketPrice.Value)
                    If TurnOverDetail.OpDate.Value <= Now Then
                        DTurnOverNow.Value = DTurnOverNow.Value + (Qte.Value * TicketPrice.Value)
                    End If
                End If

                RdoCol.MoveNext()
                TurnOverDetail = Nothing
            Loop
        End If


        ' Second pass: only reservations already stamped with an invoice code, feeding
        ' AmountInvoice and the invoiced totals.
        StrSql = " SELECT " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(EDBDriverType.EDBDriverTypeAccess, "R.StartDate", DATEFORM)
        StrSql = StrSql & " AS BDate," & GBasicGBGlobal_definst.GB.SQLConverter.GDateDiff(EDBDriverType.EDBDriverTypeAccess, "n", "R.StartDate", "R.EndDate")
        StrSql = StrSql & " AS Qte,D.Ticket_Code,D.Ticket_MinUnit"
        StrSql = StrSql & " FROM Reservation AS R, ResourceReservation AS RR, Resource AS D"
        StrSql = StrSql & " WHERE R.CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
        StrSql = StrSql & " AND R.Customer_Code" & ContractCustomer.Code.VBtoSQLEgal
        StrSql = StrSql & " AND R.InternalRef=RR.Reservation_InternalRef"
        StrSql = StrSql & " AND R.CompanyCode=RR.CompanyCode"
        StrSql = StrSql & " AND RR.CompanyCode=D.CompanyCode"
        StrSql = StrSql & " AND RR.Resource_Code=D.Code"
        StrSql = StrSql & " AND R.Invoice_Code IS NOT NULL"
        StrSql = StrSql & " ORDER BY " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(EDBDriverType.EDBDriverTypeAccess, "R.StartDate", DATEFORM)
        Ret = GGResourceGGRGlobal_definst.GGR.ExecuteQueryWithResult(StrSql, RdoCol, NbLigne)

        If Ret Then
            Do While Not RdoCol.EOF
                If Trim(RdoCol.rdoColumns("Ticket_Code").Value) <> "" Then
                    TicketCode.Value = Trim(RdoCol.rdoColumns("Ticket_Code").Value)
                    TicketMinUnit = RdoCol.rdoColumns("Ticket_MinUnit").Value
                    OpDate.Value = RdoCol.rdoColumns("BDate").Value
                    Qte.Value = RdoCol.rdoColumns("Qte").Value
                    TurnOverDetail = DTurnOverDetails.FindItem(OpDate.DateFormatString)
                    If TurnOverDetail Is Nothing Then
                        TurnOverDetail = New GTurnOverDetail
                        TurnOverDetail.OpDate.Value = OpDate.Value
                        DTurnOverDetails.Add(TurnOverDetail, OpDate.DateFormatString, Nothing, Nothing)
                    End If
                    Ret = GDataGDGlobal_definst.GD.FindTicket(Contract.CompanyCode, TicketCode, TicketMinUnit, TicketTmp)

                    If Ret Then
                        Ret = GDataGDGlobal_definst.GD.FindPriceGroup(Contract.IPriceGroup_CompanyCode, Contract.IPriceGroup_Code, Price)
                        If Ret Then
                            Ret = Price.FindPriceWithDate(TicketTmp, TicketTmp.MinUnit, GDataGDGlobal_definst.GD.MainCurrency.Code, TurnOverDetail.OpDate, TicketPrice, False)
                        End If
                        If Not Ret Then
                            TicketPrice.Value = 0
                        End If
                    End If

                    Ret = GDataGDGlobal_definst.GD.FindUnit(TicketTmp.CompanyCode, TicketTmp.Unit_Code, UnitTmp)
                    If Ret Then
                        Select Case UnitTmp.RefUnit
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitDay
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 24
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitMonth
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 12
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitWeek
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 60
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitHour
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitYear
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 30 * 24
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitMinute
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value / 60
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitQuarter
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 7 * 24
                            Case GDCReservation.GDeclaration.ERefUnit.ERefUnitCentury
                                NbMinByUnit = UnitTmp.NumberOfRefUnit.Value * 365 * 24
                        End Select
                        If NbMinByUnit = 0 Then
                            Qte.Value = 0
                        Else
                            Qte.Value = Qte.Value / 60 / NbMinByUnit
                        End If
                    End If
                    ' The invoiced side mirrors the first pass: the bucket is rounded and the
                    ' totals are unrounded.
                    TurnOverDetail.AmountInvoice.Value = TurnOverDetail.AmountInvoice.Value + (Qte.Value * TicketPrice.Value)
                    TurnOverDetail.AmountInvoice.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(TurnOverDetail.AmountInvoice.Value)
                    DTurnOverInvoice.Value = DTurnOverInvoice.Value + (Qte.Value * TicketPrice.Value)

                    If TurnOverDetail.OpDate.Value <= Now Then
                        DTurnOverInvoiceNow.Value = DTurnOverInvoiceNow.Value + (Qte.Value * TicketPrice.Value)
                    End If

                End If
                RdoCol.MoveNext()
                TurnOverDetail = Nothing
            Loop
        End If
        GenerateResourceTurnOver = Ret
    End Function
    ''' <summary>
    ''' Reservation follow-ups add no extra invoice lines. The override only reports success.
    ''' </summary>
    Public Overrides Function CalculateMoreInvoiceDetail(ByRef Invoice As GInvoicing.GInvoice, ByRef n As Short) As Boolean
        Dim Ret As Boolean
        Ret = True

        CalculateMoreInvoiceDetail = Ret
    End Function

    ''' <summary>
    ''' Collects quantities already billed on valid standard invoices of this customer into Tmps,
    ''' one entry per grouped row. Entries are keyed by the operation date string, with the group
    ''' code appended when the customer invoices by group.
    ''' </summary>
    Private Function GenerateAlreadyInvoicing(ByRef Tmps As Collection) As Boolean
        Dim TmpGroup As GInvoicing.GInvoiceDetail
        Dim Ret As Boolean
        Dim StrSql As String
        Dim RdoCol As GBasic.GMDBResultSet = Nothing

        Ret = True
        ' InvoicingWithGroup decides whether the grouping, and so the collection key, also splits
        ' by Group_Code.
        If Not ContractCustomer.InvoicingWithGroup.Value Then

            StrSql = " SELECT AccountingDate,OperationDate,SUM(Quantity) AS QTE ,UnitPrice "
            StrSql = StrSql & " FROM InvoiceDetail as ID, Invoice as I "

            StrSql = StrSql & " WHERE ID.CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            StrSql = StrSql & " and ID.CompanyCode=I.CompanyCode "
            StrSql = StrSql & " and ID.Invoice_Code=I.Code "
            StrSql = StrSql & " and I.ContractCustomer_CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            StrSql = StrSql & " and I.ContractCustomer_Code" & ContractCustomer.Code.VBtoSQLEgal
            ' The status and type enum values are concatenated into the SQL as their numeric
            ' values.
            StrSql = StrSql & " and I.Status = " & GInvoicing.GDeclaration.EInvoiceStatus.EISValid
            StrSql = StrSql & " and I.IType = " & GInvoicing.GDeclaration.EInvoiceType.EITStandard
            StrSql = StrSql & " Group By OperationDate,AccountingDate,UnitPrice "

        Else

            StrSql = " SELECT AccountingDate,OperationDate,Group_Code,UnitPrice,SUM(Quantity) AS QTE "
            StrSql = StrSql & " FROM InvoiceDetail AS ID, Invoice AS I "
            StrSql = StrSql & " WHERE ID.CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            StrSql = StrSql & " AND ID.CompanyCode=I.CompanyCode "
            StrSql = StrSql & " AND ID.Invoice_Code=I.Code "
            StrSql = StrSql & " AND I.ContractCustomer_CompanyCode" & ContractCustomer.CompanyCode.VBtoSQLEgal
            StrSql = StrSql & " AND I.ContractCustomer_Code" & ContractCustomer.Code.VBtoSQLEgal
            StrSql = StrSql & " AND I.Status = " & GInvoicing.GDeclaration.EInvoiceStatus.EISValid
            StrSql = StrSql & " AND I.IType = " & GInvoicing.GDeclaration.EInvoiceType.EITStandard
            StrSql = StrSql & " GROUP BY OperationDate,AccountingDate,Group_Code,UnitPrice "
        End If

        ' The variant without a row count is used because the loop only needs the result set.
        Ret = GInvoicingGIGlobal_definst.GI.ExecuteQueryWithResultNoNbr(StrSql, RdoCol)

        Do While Not RdoCol.EOF
            TmpGroup = New GInvoicing.GInvoiceDetail
            TmpGroup.OperationDate.Value = RdoCol.rdoColumns("OperationDate").Value
            TmpGroup.AccountingDate.Value = RdoCol.rdoColumns("AccountingDate").Value
            TmpGroup.Quantity.Value = RdoCol.rdoColumns("QTE").Value
            TmpGroup.UnitPrice.Value = RdoCol.rdoColumns("UnitPrice").Value

            ' The same InvoicingWithGroup test as the query chooses the key, so a Group_Code
            ' column exists whenever it is read.
            If ContractCustomer.InvoicingWithGroup.Value Then

                Tmps.Add(TmpGroup, TmpGroup.OperationDate.DateFormatString & Trim(RdoCol.rdoColumns("Group_Code").Value))
            Else
                Tmps.Add(TmpGroup, TmpGroup.OperationDate.DateFormatString)
            End If
            RdoCol.MoveNext()
        Loop
        GenerateAlreadyInvoicing = Ret
    End Function

    ''' <summary>
    ''' For reservation invoices, validation and the reservation stamping run together, inside
    ''' transactions on both the invoicing and the resource store when GCommit is set. Without
    ''' GCommit the caller owns the transaction.
    ''' </summary>
    Public Overrides Function ValidateInvoice(ByRef Invoice As GInvoicing.GInvoice, ByRef GCommit As Boolean) As Boolean
        Dim StrSql As String
        Dim Ret As Boolean

        Ret = True

        If Invoice.IType = GInvoicing.GDeclaration.EInvoiceType.EITReservation Then
            ' The invoicing transaction is opened first and the resource one second; they are
            ' closed below in the reverse order.
            If GCommit Then
                Ret = GInvoicingGIGlobal_definst.GI.BeginTransaction
            End If
            If GCommit And Ret Then
                Ret = GGResourceGGRGlobal_definst.GGR.BeginTransaction
            End If
            ' The invoice is validated with False so that it does not end the transaction by
            ' itself.
            If Ret Then Ret = Invoice.Validate(False)

            If Ret Then
                ' Uses the same company, customer, period and Invoice_Code IS NULL filters as the
                ' detail queries. Once stamped, these reservations drop out of later invoice lines
                ' and count as invoiced turnover.
                StrSql = " UPDATE Reservation SET Invoice_Code=" & Invoice.Code.VBtoSQL
                StrSql = StrSql & " WHERE CompanyCode" & Invoice.CompanyCode.VBtoSQLEgal
                StrSql = StrSql & " AND Customer_Code" & ContractCustomer.Code.VBtoSQLEgal

                StrSql = StrSql & " AND StartDate>=" & Invoice.StartDate.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess)
                StrSql = StrSql & " AND EndDate<=" & Invoice.EndDate.DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess)
                StrSql = StrSql & " AND Invoice_Code IS NULL"

                Ret = GGResourceGGRGlobal_definst.GGR.ExecuteQuery(StrSql)
            End If
            ' Both transactions are closed with the same Ret, so a failure at any step ends both
            ' with the same outcome.
            If GCommit Then
                GGResourceGGRGlobal_definst.GGR.EndTransaction(Ret)
            End If
            If GCommit Then
                GInvoicingGIGlobal_definst.GI.EndTransaction(Ret)
            End If


        Else
            ' Other invoice types are validated by the invoice itself, which receives GCommit
            ' directly.
            Ret = Invoice.Validate(GCommit)
        End If

        ValidateInvoice = Ret

    End Function
    ''' <summary>
    ''' Resets the local turnover totals and the inherited turnover, payment and remainder figures
    ''' to zero before any Generate.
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
    ''' <summary>
    ''' The base constructor runs first, then the totals are zeroed, so accumulation always starts
    ''' from zero.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
