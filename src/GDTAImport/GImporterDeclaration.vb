' Writes imported catalogue products into the ticketing data store. Tickets, or price-group param
' tickets, get extra info, printing formats, prices and linked add-on tickets, and deposit
' products are bound to keycard media supports. SaveTicketInfo drives the per-product work,
' calling SaveMoreInfo, one of the two SaveFormat overloads and SavePrice for each ticket code
' that MakeTicketCodes produces. ImportDeposits collects deposit products and passes them to
' LinkDepositToSupport, which reuses or clones a support through CloneSupport, then to
' ChangeAddProductInSupport. Records are found by external references that FormatId builds from
' the catalogue id and an item id.
Imports GACDTA
Imports GWSDTACommon

Partial Public Class GImporter

#Region "Declaration of events"
#End Region

#Region "Declaration of variables"

#End Region


#Region "Declaration of methods"

    ''' <summary>
    ''' Handles each product that already exists as a ticket under its catalogue-scoped external
    ''' reference. It resolves the product's ticket codes and saves details either on the ticket
    ''' itself or on a price-group param ticket. Products with no matching ticket are skipped.
    ''' Returns False only when the external-reference lookup yields Nothing; otherwise it returns
    ''' True whatever the individual Update or AddNew results were.
    ''' </summary>
    Private Function SaveTicketInfo(ByVal ContCat As ContractorCatalogue, ByVal Cat As Catalog) As Boolean
        Dim retour As Boolean

        ' count starts at the product count, so the progress pairs sent below are the second half
        ' of a bar twice that size: for 10 products they run from (20, 10) to (20, 19).
        Dim count As Integer = Cat.Products.Length ' for progress bar
        Dim ParamTick As GData.GParamTicket
        Dim Tick As GData.GTicket

        Dim prodtcol As GBasic.GGenericCollection(Of GData.GTicket)

        Dim detid As GBasic.GBString
        Dim dtcol As GBasic.GGenericCollection(Of DTicket)
        Dim dt As DTicket
        Dim pgrp As GData.GPriceGroup
        Dim cusedprod As GBasic.GTicketCodeUsage
        ' The ...prod variables serve the param-ticket branch and the ...cons variables the
        ' base-ticket branch; both branches run the same linking logic.
        Dim ptypeprod As GData.GDeclaration.ELinkTicketType
        Dim myprodprod As GData.GTicket
        Dim iotsprod As GBasic.GBBoolean
        Dim sapiprod As AdditionalProductItem
        Dim ConsumerColProd As GBasic.GGenericCollection(Of GData.GCustomerType)

        Dim cusedcons As GBasic.GTicketCodeUsage
        Dim ptypecons As GData.GDeclaration.ELinkTicketType
        Dim myprodcons As GData.GTicket
        Dim iotscons As GBasic.GBBoolean
        Dim sapicons As AdditionalProductItem
        Dim ConsumerColCons As GBasic.GGenericCollection(Of GData.GCustomerType)

        For Each elem As Product In Cat.Products

            RaiseEvent ProgressEvent(Cat.Products.Length * 2, count)
            count += 1

            ' Catalogue-scoped external reference of the product; the same FormatId pattern is
            ' used below for consumer categories.
            detid = New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(elem.Id)))
            prodtcol = GData.GTicket.FindByExternalRef(detid)

            ' A Nothing collection is treated as a store lookup failure, reported from the store's
            ' error object, and it aborts the whole catalogue; an empty collection only skips this
            ' product.
            If prodtcol Is Nothing Then
                GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                Return False
            End If

            If prodtcol.Count > 0 Then


                ' Expands the product into DTicket entries, each carrying its own ticket key,
                ' consumer reference and price group.
                dtcol = MakeTicketCodes(ContCat, Cat, elem, True)

                For Each dt In dtcol
                    ' A fresh GTicket for each code, because FindTicket fills it and it is then
                    ' handed to the save helpers; a code whose ticket is not found is skipped.
                    Tick = New GData.GTicket
                    If GGlobal.MyGdata.GD.FindTicket(dt.CompanyCode, dt.Code, dt.MinUnit, Tick) Then
                        pgrp = New GData.GPriceGroup

                        ' The price group is loaded only when there are multiple price categories;
                        ' otherwise pgrp stays blank, and the short-circuit in the next condition
                        ' keeps its fields from being read.
                        If MultiplePriceCategories Then
                            GGlobal.MyGdata.GD.FindPriceGroup(New GBasic.GBString(dt.PriceGroup_CompanyCode), New GBasic.GBString(dt.PriceGroup_Code), pgrp)
                        End If
                        ' A param ticket is used only for a price group other than "STAND" whose
                        ' label does not begin with "[" plus the contractor's name; for contractor
                        ' X, a label "[X] adult" goes to the base-ticket branch instead.
                        If MultiplePriceCategories AndAlso pgrp.Code.Value <> "STAND" AndAlso Not pgrp.Label.Value.StartsWith("[" & GGlobal.GetText(ContCat.contractor.Name)) Then
                            ParamTick = New GData.GParamTicket
                            ' In both outcomes the base ticket's data is copied over the param
                            ' ticket with the price group key after the lookup, so it overrides
                            ' loaded values; an existing record is updated and a missing one is
                            ' added.
                            If GGlobal.MyGdata.GD.FindParamTicket(New GBasic.GBString(dt.PriceGroup_CompanyCode), New GBasic.GBString(dt.PriceGroup_Code), dt.CompanyCode, dt.Code, dt.MinUnit, ParamTick) Then
                                CopyTicketToParamTicket(Tick, dt.PriceGroup_Code, dt.PriceGroup_CompanyCode, ParamTick)
                                retour = ParamTick.Update(True)
                            Else
                                CopyTicketToParamTicket(Tick, dt.PriceGroup_Code, dt.PriceGroup_CompanyCode, ParamTick)
                                retour = ParamTick.AddNew(True)
                            End If

                            ' Details, formats and prices are saved only when the param ticket
                            ' write succeeded; SavePrice works from the DTicket, not the param
                            ' ticket.
                            If retour Then
                                SaveMoreInfo(elem, dt, ParamTick)
                                SaveFormat(ContCat, Cat, ParamTick, elem, dt)
                                SavePrice(elem, dt)

                                ' Link ticket
                                If TypeOf elem Is MerchandizeProduct AndAlso Not TypeOf elem Is PackageProduct Then
                                    ' Link product
                                    For Each sapiprod In dt.LinkedTickets
                                        ' Linking applies only to merchandise products that are
                                        ' not packages. When an add-on item lists consumer
                                        ' categories, one link is made for each category that
                                        ' resolves to a ticket, and unresolved ones are skipped.
                                        If sapiprod.ConsumerCategoryIds IsNot Nothing Then
                                            For Each Id As String In sapiprod.ConsumerCategoryIds
                                                myprodprod = GetLinkedProduct(ContCat, sapiprod, Id)
                                                If myprodprod IsNot Nothing Then

                                                    cusedprod = New GBasic.GTicketCodeUsage(myprodprod.CompanyCode.Value, myprodprod.Code.Value, myprodprod.MinUnit)

                                                    ptypeprod = AdditionalProductType(sapiprod.UsageType)
                                                    iotsprod = New GBasic.GBBoolean(sapiprod.IssueOnSameTicket)

                                                    ' Links the add-on ticket with its usage type,
                                                    ' same-ticket flag and quantity, with the other
                                                    ' flags off, and saves right away, so each link gets
                                                    ' its own Update.
                                                    ParamTick.LinkTicket(cusedprod, ptypeprod, iotsprod, New GBasic.GBBoolean(False), New GBasic.GBBoolean(False), sapiprod.Quantity, New GBasic.GBBoolean(False), New GBasic.GBBoolean(False), True)
                                                    ParamTick.Update(True)
                                                End If

                                            Next
                                        Else

                                            ' Without explicit categories, the default consumer
                                            ' category CONSCAT is tried first, but only if exactly
                                            ' one customer type carries its reference; zero or
                                            ' several matches link nothing.
                                            detid = New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(CONSCAT)))
                                            ConsumerColProd = GData.GCustomerType.FindByExternalRef(detid)

                                            If ConsumerColProd.Count = 1 Then
                                                myprodprod = GetLinkedProduct(ContCat, sapiprod, CONSCAT)

                                                If myprodprod IsNot Nothing Then

                                                    cusedprod = New GBasic.GTicketCodeUsage(myprodprod.CompanyCode.Value, myprodprod.Code.Value, myprodprod.MinUnit)

                                                    ptypeprod = AdditionalProductType(sapiprod.UsageType)
                                                    iotsprod = New GBasic.GBBoolean(sapiprod.IssueOnSameTicket)

                                                    ParamTick.LinkTicket(cusedprod, ptypeprod, iotsprod, New GBasic.GBBoolean(False), New GBasic.GBBoolean(False), sapiprod.Quantity, New GBasic.GBBoolean(False), New GBasic.GBBoolean(False), True)
                                                    ParamTick.Update(True)

                                                Else
                                                    ' Fallback for when the default category exists but
                                                    ' gives no linked ticket: the DTicket's own consumer
                                                    ' reference is tried under the same exactly-one
                                                    ' rule.
                                                    detid = New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(dt.Consumer_ExternalRef)))
                                                    ConsumerColProd = GData.GCustomerType.FindByExternalRef(detid)

                                                    If ConsumerColProd.Count = 1 Then
                                                        myprodprod = GetLinkedProduct(ContCat, sapiprod, dt.Consumer_ExternalRef)

                                                        If myprodprod IsNot Nothing Then

                                                            cusedprod = New GBasic.GTicketCodeUsage(myprodprod.CompanyCode.Value, myprodprod.Code.Value, myprodprod.MinUnit)

                                                            ptypeprod = AdditionalProductType(sapiprod.UsageType)
                                                            iotsprod = New GBasic.GBBoolean(sapiprod.IssueOnSameTicket)

                                                            ParamTick.LinkTicket(cusedprod, ptypeprod, iotsprod, New GBasic.GBBoolean(False), New GBasic.GBBoolean(False), sapiprod.Quantity, New GBasic.GBBoolean(False), New GBasic.GBBoolean(False), True)
                                                            ParamTick.Update(True)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Else
                            ' Base-ticket branch: the same saves as above but on the GTicket, so
                            ' the GTicket overload of SaveFormat runs.
                            SaveMoreInfo(elem, dt, Tick)
                            SaveFormat(ContCat, Cat, Tick, elem, dt)
                            SavePrice(elem, dt)

                            ' Link ticket
                            If TypeOf elem Is MerchandizeProduct AndAlso Not TypeOf elem Is PackageProduct Then
                                ' Link product
                                For Each sapicons In dt.LinkedTickets
                                    ' Same linking rules as the param-ticket branch, applied to
                                    ' and saved on the base ticket.
                                    If sapicons.ConsumerCategoryIds IsNot Nothing Then
                                        For Each Id As String In sapicons.ConsumerCategoryIds
                                            myprodcons = GetLinkedProduct(ContCat, sapicons, Id)
                                            If myprodcons IsNot Nothing Then

                                                cusedcons = New GBasic.GTicketCodeUsage(myprodcons.CompanyCode.Value, myprodcons.Code.Value, myprodcons.MinUnit)

                                                ptypecons = AdditionalProductType(sapicons.UsageType)
                                                iotscons = New GBasic.GBBoolean(sapicons.IssueOnSameTicket)

                                                Tick.LinkTicket(cusedcons, ptypecons, iotscons, New GBasic.GBBoolean(False), New GBasic.GBBoolean(False), sapicons.Quantity, New GBasic.GBBoolean(False), New GBasic.GBBoolean(False), True)
                                                Tick.Update(True)
                                            End If

                                        Next
                                    Else

                                        detid = New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(CONSCAT)))
                                        ConsumerColCons = GData.GCustomerType.FindByExternalRef(detid)

                                        If ConsumerColCons.Count = 1 Then
                                            myprodcons = GetLinkedProduct(ContCat, sapicons, CONSCAT)


                                            If myprodcons IsNot Nothing Then

                                                cusedcons = New GBasic.GTicketCodeUsage(myprodcons.CompanyCode.Value, myprodcons.Code.Value, myprodcons.MinUnit)

                                                ptypecons = AdditionalProductType(sapicons.UsageType)
                                                iotscons = New GBasic.GBBoolean(sapicons.IssueOnSameTicket)

                                                Tick.LinkTicket(cusedcons, ptypecons, iotscons, New GBasic.GBBoolean(False), New GBasic.GBBoolean(False), sapicons.Quantity, New GBasic.GBBoolean(False), New GBasic.GBBoolean(False), True)
                                                Tick.Update(True)

                                            Else
                                                detid = New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(dt.Consumer_ExternalRef)))
                                                ConsumerColCons = GData.GCustomerType.FindByExternalRef(detid)

                                                If ConsumerColCons.Count = 1 Then
                                                    myprodcons = GetLinkedProduct(ContCat, sapicons, dt.Consumer_ExternalRef)

                                                    If myprodcons IsNot Nothing Then

                                                        cusedcons = New GBasic.GTicketCodeUsage(myprodcons.CompanyCode.Value, myprodcons.Code.Value, myprodcons.MinUnit)

                                                        ptypecons = AdditionalProductType(sapicons.UsageType)
                                                        iotscons = New GBasic.GBBoolean(sapicons.IssueOnSameTicket)

                                                        Tick.LinkTicket(cusedcons, ptypecons, iotscons, New GBasic.GBBoolean(False), New GBasic.GBBoolean(False), sapicons.Quantity, New GBasic.GBBoolean(False), New GBasic.GBBoolean(False), True)
                                                        Tick.Update(True)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If

                        End If
                    End If
                Next dt
            End If

        Next elem
        ' Reached after all products; failed writes of single records do not change this result.
        Return True
    End Function

    ''' <summary>
    ''' For each price map that applies to the DTicket's consumer, writes the product's price into
    ''' the company's configured price group for the ticket key, calendar period type and main
    ''' currency. It updates an existing price or creates one. A product with no price maps writes
    ''' nothing.
    ''' </summary>
    Private Sub SavePrice(ByVal prod As Product, ByVal dt As DTicket)

        ' check in BOReport ?
        Dim pri As GData.GPrice
        Dim cal As GData.GCalendar
        Dim per As GData.GPeriodType
        Dim periodTypeCode As GBasic.GBString
        Dim pgrp As GData.GPriceGroup

        ' The same GPrice, calendar, period type and price group instances are reused across all
        ' price maps, and each iteration refills them through lookups.
        pri = New GData.GPrice
        cal = New GData.GCalendar
        per = New GData.GPeriodType
        pgrp = New GData.GPriceGroup
        periodTypeCode = New GBasic.GBString

        If prod.PriceMaps IsNot Nothing AndAlso prod.PriceMaps.Length > 0 Then
            For Each premap As PriceMap In prod.PriceMaps
                ' The price group always comes from the company settings; the price map does not
                ' select it.
                pgrp.Code.Value = GGlobal.GDTAI.Company.PriceGroup_Code.Value
                pgrp.CompanyCode.Value = GGlobal.GDTAI.Company.PriceGroup_CompanyCode.Value
                GGlobal.MyGdata.GD.FindPriceGroup(pgrp.CompanyCode, pgrp.Code, pgrp)

                ' Matching is by suffix: a map with consumer id "ADU" applies to a DTicket whose
                ' consumer reference ends in "ADU", and an empty id applies to every consumer.
                If String.IsNullOrEmpty(premap.ConsumerCategoryId) OrElse dt.Consumer_ExternalRef.EndsWith(premap.ConsumerCategoryId) Then
                    GGlobal.MyGdata.GD.FindCalendar(pgrp.Calendar_CompanyCode, pgrp.Calendar_Code, pgrp.Calendar_Type, cal)
                    If cal IsNot Nothing Then

                        ' The calendar's own period type wins; otherwise the first period type
                        ' found for the company's instance calendar is used.
                        If Not String.IsNullOrEmpty(cal.PeriodType_Code.Value) Then
                            periodTypeCode.Value = cal.PeriodType_Code.Value
                        Else
                            ' Die Preise aufsuchen
                            If GGlobal.MyGdata.GD.FindFirstPeriodType(GGlobal.GDTAI.Company.Code, GData.GDeclaration.ECalendarType.Instance, cal.Code, per) Then
                                periodTypeCode.Value = per.Code.Value
                                ' The loop walks the remaining period types, but periodTypeCode
                                ' keeps the first one's code.
                                While GGlobal.MyGdata.GD.FindNextPeriodType(per)
                                End While
                            End If
                        End If

                        Dim price As Decimal = 0
                        ' GetPrice is asked for the map's consumer with an empty price category;
                        ' if it gives no price, nothing is written for this map.
                        If GetPrice(prod, premap.ConsumerCategoryId, "", price) Then
                            pri.Price.Value = Convert.ToDouble(price)
                            ' FindPrice loads the stored record into pri, replacing the price set
                            ' above, so the new price is assigned again before Update.
                            If GGlobal.MyGdata.GD.FindPrice(pgrp.CompanyCode, pgrp.Code, dt.CompanyCode, dt.Code, dt.MinUnit, cal.CompanyCode, cal.Code, cal.CType, periodTypeCode, GGlobal.MyGdata.GD.MainCurrency.CompanyCode, GGlobal.MyGdata.GD.MainCurrency.Code, pri) Then
                                pri.Price.Value = Convert.ToDouble(price)
                                pri.Update(True)
                            Else
                                ' No stored price: every key field is filled (company, price
                                ' group, currency, ticket, calendar and period type) so that
                                ' AddNew creates a complete record.
                                pri.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                                pri.PriceGroup_Code.Value = pgrp.Code.Value
                                pri.PriceGroup_CompanyCode.Value = pgrp.CompanyCode.Value
                                pri.TCurrency_Code.Value = GGlobal.MyGdata.GD.MainCurrency.Code.Value
                                pri.TCurrency_CompanyCode.Value = GGlobal.MyGdata.GD.MainCurrency.CompanyCode.Value
                                pri.Ticket_Code.Value = dt.Code.Value
                                pri.Ticket_CompanyCode.Value = dt.CompanyCode.Value
                                pri.Ticket_MinUnit = dt.MinUnit
                                pri.PeriodType_cal.Value = cal.Code.Value
                                pri.PeriodType_CalType = cal.CType
                                pri.PeriodType_CompanyCode.Value = cal.CompanyCode.Value
                                pri.PeriodType_Code.Value = periodTypeCode.Value
                                pri.AddNew(True)
                            End If
                        End If
                    End If
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills SupportCol only while it is Nothing, with the company's supports whose external
    ''' reference is empty, and returns the cached collection on later calls without reading the
    ''' store again. Supports built by CloneSupport carry an external reference and are left out.
    ''' </summary>
    Private Function MakeSupportCol() As GBasic.GGenericCollection(Of GData.GSupport)

        Dim retour As Boolean
        Dim elem As GData.GSupport

        elem = New GData.GSupport

        If SupportCol Is Nothing Then
            SupportCol = New GBasic.GGenericCollection(Of GData.GSupport)

            retour = GGlobal.MyGdata.GD.FindFirstSupport(GGlobal.GDTAI.Company.Code, elem)
            While retour
                'add only with extref =""
                If elem.ExternalRef.Value = "" Then
                    SupportCol.Add(elem)
                End If
                ' A new object for each record, so FindNextSupport does not overwrite the support
                ' just added to the collection.
                elem = New GData.GSupport
                retour = GGlobal.MyGdata.GD.FindNextSupport(elem)
            End While

        End If

        Return SupportCol
    End Function

    ''' <summary>
    ''' For a ticket product, assigns media and printing formats to the base ticket and saves it;
    ''' any other product is only marked non-printable and saved.
    ''' </summary>
    Private Sub SaveFormat(ByVal ContCat As ContractorCatalogue, ByVal Cat As Catalog, ByVal Tick As GData.GTicket, ByVal prod As Product, ByVal dt As DTicket)
        Dim consumer As String
        Dim priceCat As String

        ' this sub must be called only for ticket
        If TypeOf prod Is TicketProduct Then
            ' The default consumer (CONSCAT) and default price category (DEFPRICAT) are passed to
            ' AssignMediaToTicket as empty strings.
            consumer = String.Empty
            If dt.Consumer_ExternalRef <> CONSCAT Then
                consumer = dt.Consumer_ExternalRef
            End If

            priceCat = String.Empty
            If dt.PriceGroup_ExternalRef <> DEFPRICAT Then
                priceCat = dt.PriceGroup_ExternalRef
            End If

            AssignMediaToTicket(prod, consumer, priceCat, Tick)

            Dim tp As TicketProduct = prod
            If tp.PrintMaskMap IsNot Nothing AndAlso tp.PrintMaskMap.Length > 0 Then
                Dim retour As Boolean
                ' price version
                Dim PFCode As String
                For Each pm As PrintMaskMapItem In tp.PrintMaskMap

                    ' A print mask entry applies when its consumer id is empty or a suffix of the
                    ' DTicket's consumer reference, and its price category id is empty or a suffix
                    ' of the price group reference.
                    If String.IsNullOrEmpty(pm.Key.ConsumerCategoryId) OrElse dt.Consumer_ExternalRef.EndsWith(pm.Key.ConsumerCategoryId) Then
                        If Not String.IsNullOrEmpty(pm.Key.PriceCategoryId) AndAlso Not dt.PriceGroup_ExternalRef.EndsWith(pm.Key.PriceCategoryId) Then
                            retour = False
                        Else
                            retour = True
                        End If
                        ' Exception: a map with a single entry, on a product with exactly one
                        ' price category, is used even when its price category does not match; one
                        ' mask keyed to "P1" is still used for a DTicket in group "...P2".
                        If (Not retour) AndAlso (tp.PrintMaskMap.Length = 1 And prod.PriceCategoryIds IsNot Nothing) AndAlso prod.PriceCategoryIds.Length = 1 Then
                            retour = True
                        End If

                        If retour Then
                            Dim PF As New GData.GPrintingFormat
                            ' The format code is the ticket code followed by its minimum unit:
                            ' code "T10" with MinUnit 3 gives "T103". ManageBasePrintMasks stores
                            ' the format under this code, and the lookup below finds it by the
                            ' same code.
                            PFCode = Tick.Code.Value & Tick.MinUnit.ToString
                            ' Default and Undefined masks become sale formats (EPFTSale) and
                            ' Receipt masks become receipt formats (ReceiptOp). A usage matches at
                            ' most one of the two checks, and other usages link nothing.
                            If pm.Key.PrintMaskUsage = PrintMaskUsageEnum.[Default] OrElse pm.Key.PrintMaskUsage = PrintMaskUsageEnum.Undefined Then
                                ' *********************************
                                ' The price description mask
                                ' *********************************
                                If ManageBasePrintMasks(ContCat, Cat, pm.Value.PrintMaskId, prod, pm.Key.ConsumerCategoryId, pm.Key.PriceCategoryId,
                                                        pm.Value.TicketMediaId,
                                                        pm.Key.PrintMaskUsage, PFCode, Tick) Then
                                    ' add printing format to the ticket
                                    If GGlobal.MyGdata.GD.FindPrintingFormat(GGlobal.GDTAI.Company.Code, New GBasic.GBString(PFCode), PF) Then
                                        Tick.LinkPrintingFormat(GData.GDeclaration.EPFType.EPFTSale, PF.CompanyCode, PF.Code, True)
                                    End If
                                End If
                            End If
                            If pm.Key.PrintMaskUsage = PrintMaskUsageEnum.Receipt Then
                                If ManageBasePrintMasks(ContCat, Cat, pm.Value.PrintMaskId, prod, pm.Key.ConsumerCategoryId, pm.Key.PriceCategoryId,
                                                        pm.Value.TicketMediaId,
                                                        pm.Key.PrintMaskUsage, PFCode, Tick) Then
                                    If GGlobal.MyGdata.GD.FindPrintingFormat(GGlobal.GDTAI.Company.Code, New GBasic.GBString(PFCode), PF) Then
                                        Tick.LinkPrintingFormat(GData.GDeclaration.EPFType.ReceiptOp, PF.CompanyCode, PF.Code, True)
                                    End If
                                End If
                            End If
                        End If
                    End If

                Next
            Else
                ' no price then price desc --> link with default Printing Format
                Tick.LinkPrintingFormat(GData.GDeclaration.EPFType.EPFTSale, DefaultPrintingFormat.CompanyCode, DefaultPrintingFormat.Code, True)
            End If
            ' All link changes are persisted by this one Update after every mask has been handled.
            Tick.Update(True)
        Else
            ' Non-ticket products get no media or formats; they are only flagged non-printable.
            Tick.Printable.Value = False
            Tick.Update(True)
        End If
    End Sub

    ''' <summary>
    ''' Param-ticket counterpart with the same filtering and format codes. The masks are built from
    ''' the price group's base ticket, while the formats are linked to the param ticket.
    ''' </summary>
    Private Sub SaveFormat(ByVal ContCat As ContractorCatalogue, ByVal Cat As Catalog, ByVal Tick As GData.GParamTicket, ByVal prod As Product, ByVal dt As DTicket)
        Dim consumer As String
        Dim priceCat As String
        Dim myTick As GData.GTicket

        ' this sub must be called only for ticket
        If TypeOf prod Is TicketProduct Then
            consumer = String.Empty
            If dt.Consumer_ExternalRef <> CONSCAT Then
                consumer = dt.Consumer_ExternalRef
            End If

            priceCat = String.Empty
            If dt.PriceGroup_ExternalRef <> DEFPRICAT Then
                priceCat = dt.PriceGroup_ExternalRef
            End If

            AssignMediaToTicket(prod, consumer, priceCat, Tick)

            myTick = New GData.GTicket
            ' If the price group has no base ticket, returns before any format link or Update,
            ' after media assignment has already run.
            If Not GGlobal.MyGdata.GD.FindTicketInPG(Tick.PriceGroup_CompanyCode, Tick.PriceGroup_Code, Tick.Ticket_CompanyCode, Tick.Ticket_Code, Tick.Ticket_MinUnit, myTick) Then
                Exit Sub
            End If

            Dim tp As TicketProduct = prod
            If tp.PrintMaskMap IsNot Nothing AndAlso tp.PrintMaskMap.Length > 0 Then
                Dim retour As Boolean
                ' price version
                Dim PFCode As String
                For Each pm As PrintMaskMapItem In tp.PrintMaskMap
                    If String.IsNullOrEmpty(pm.Key.ConsumerCategoryId) OrElse dt.Consumer_ExternalRef.EndsWith(pm.Key.ConsumerCategoryId) Then
                        If Not String.IsNullOrEmpty(pm.Key.PriceCategoryId) AndAlso Not dt.PriceGroup_ExternalRef.EndsWith(pm.Key.PriceCategoryId) Then
                            retour = False
                        Else
                            retour = True
                        End If
                        If (Not retour) AndAlso (tp.PrintMaskMap.Length = 1 And prod.PriceCategoryIds IsNot Nothing) AndAlso prod.PriceCategoryIds.Length = 1 Then
                            retour = True
                        End If

                        If retour Then

                            Dim PF As New GData.GPrintingFormat
                            ' Built from the param ticket's ticket key, so it matches the code the
                            ' GTicket overload derives for the same ticket, e.g. "T103".
                            PFCode = Tick.Ticket_Code.Value & Tick.Ticket_MinUnit.ToString
                            If pm.Key.PrintMaskUsage = PrintMaskUsageEnum.[Default] OrElse pm.Key.PrintMaskUsage = PrintMaskUsageEnum.Undefined Then
                                If ManageBasePrintMasks(ContCat, Cat, pm.Value.PrintMaskId, prod, pm.Key.ConsumerCategoryId, pm.Key.PriceCategoryId,
                                                        pm.Value.TicketMediaId,
                                                        pm.Key.PrintMaskUsage, PFCode, myTick) Then
                                    ' add printing format to the Param ticket
                                    If GGlobal.MyGdata.GD.FindPrintingFormat(GGlobal.GDTAI.Company.Code, New GBasic.GBString(PFCode), PF) Then
                                        Tick.LinkPrintingFormat(GData.GDeclaration.EPFType.EPFTSale, PF.CompanyCode, PF.Code, True)
                                    End If
                                End If
                            End If
                            If pm.Key.PrintMaskUsage = PrintMaskUsageEnum.Receipt Then
                                If ManageBasePrintMasks(ContCat, Cat, pm.Value.PrintMaskId, prod, pm.Key.ConsumerCategoryId, pm.Key.PriceCategoryId,
                                                        pm.Value.TicketMediaId,
                                                        pm.Key.PrintMaskUsage, PFCode, myTick) Then
                                    If GGlobal.MyGdata.GD.FindPrintingFormat(GGlobal.GDTAI.Company.Code, New GBasic.GBString(PFCode), PF) Then
                                        Tick.LinkPrintingFormat(GData.GDeclaration.EPFType.ReceiptOp, PF.CompanyCode, PF.Code, True)
                                    End If
                                End If
                            End If
                        End If
                    End If

                Next
            Else
                ' no price then price desc --> link with default Printing Format
                Tick.LinkPrintingFormat(GData.GDeclaration.EPFType.EPFTSale, DefaultPrintingFormat.CompanyCode, DefaultPrintingFormat.Code, True)
            End If
            Tick.Update(True)
        Else
            Tick.Printable.Value = False
            Tick.Update(True)
        End If
    End Sub

    ''' <summary>
    ''' Collects the catalogue's deposit products, binds them to the keycard medium support and
    ''' passes the resulting supports to ChangeAddProductInSupport. Always returns True; a missing
    ''' or empty product list does nothing.
    ''' </summary>
    Private Function ImportDeposits(ByVal ContCat As ContractorCatalogue, ByVal Cat As Catalog) As Boolean

        Dim FoundDeposit As Boolean
        Dim dep As DepositProd
        Dim mydepcol As GBasic.GGenericCollection(Of DepositProd)
        Dim suppcol As GBasic.GGenericCollection(Of GData.GSupport)

        If Cat.Products IsNot Nothing AndAlso Cat.Products.Length > 0 Then
            mydepcol = New GBasic.GGenericCollection(Of DepositProd)

            FoundDeposit = False
            For Each pr As Product In Cat.Products
                ' Reset for each product so that the nature fallback below only sees products
                ' without a deposit attribute.
                FoundDeposit = False
                ' attribute de dépot ?
                If pr.Attributes IsNot Nothing AndAlso pr.Attributes.Length > 0 Then
                    For Each amp As AttributeMapItem In pr.Attributes
                        ' Any attribute whose key is "isdeposit" in any letter case marks a
                        ' deposit, and its value is not read. Each such attribute adds an entry
                        ' keyed by product id, with the attribute's consumer and price category,
                        ' empty when unset.
                        If amp.Value.Attribute.Key.ToLower = "isdeposit" Then
                            dep = New DepositProd
                            If String.IsNullOrEmpty(amp.Key.ConsumerCategoryId) Then
                                dep.Consumer = String.Empty
                            Else
                                dep.Consumer = amp.Key.ConsumerCategoryId
                            End If
                            If String.IsNullOrEmpty(amp.Key.PriceCategoryId) Then
                                dep.PriceCat = String.Empty
                            Else
                                dep.PriceCat = amp.Key.PriceCategoryId
                            End If

                            dep.Prod = pr
                            FoundDeposit = True
                            mydepcol.Add(dep, pr.Id)
                        End If
                    Next
                End If

                ' encaissement ? et pas de pricemap !!!
                If (Not FoundDeposit) AndAlso pr.NatureSpecified AndAlso pr.Nature = ProductNatureEnum.KEYCARD_DEPOSIT Then
                    ' Keycard-deposit products without the attribute are accepted only when they
                    ' have neither consumer nor price categories, and are recorded with both
                    ' empty.
                    Dim depbis As DepositProd = New DepositProd
                    If (pr.ConsumerCategoryIds Is Nothing AndAlso pr.PriceCategoryIds Is Nothing) Then
                        depbis.Consumer = String.Empty
                        depbis.PriceCat = String.Empty
                        depbis.Prod = pr
                        mydepcol.Add(depbis, pr.Id)
                    End If

                End If
            Next

            ' suppcol starts empty and LinkDepositToSupport fills it with the supports updated or
            ' created for the deposits.
            If mydepcol.Count > 0 Then
                suppcol = New GBasic.GGenericCollection(Of GData.GSupport)
                ' Associer aux supports de vente
                LinkDepositToSupport(ContCat, mydepcol, suppcol)

                'Tout les produits liés au support speed pass prenne comme champ ajoutée prix
                ChangeAddProductInSupport(suppcol)

            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Sets TomorrowSaleAllowed on each DTicket from the product's "dplus1possible" boolean
    ''' attribute that matches the ticket's consumer and price group. When the product has
    ''' attributes, every DTicket is first reset to True, and ticket products with PredatingPossible
    ''' false keep that True. Without attributes the DTickets are left unchanged.
    ''' </summary>
    Private Sub SaleForTommorrow(ByVal prod As Product, ByVal dtcol As GBasic.GGenericCollection(Of DTicket))
        Dim tp As TicketProduct
        Dim bavprod As BooleanAttributeValue
        Dim canuse As Boolean

        ' Attention une erreur ** dans le mapping des attributes
        If prod IsNot Nothing Then

            canuse = True
            If TypeOf prod Is TicketProduct Then
                tp = prod
                ' Non-ticket products may always use the attribute; ticket products only when
                ' predating is possible.
                canuse = tp.PredatingPossible
            End If

            If prod.Attributes IsNot Nothing AndAlso prod.Attributes.Length > 0 Then
                For Each dt As DTicket In dtcol
                    ' Par défaut faire comme avant
                    dt.TomorrowSaleAllowed.Value = True
                    If canuse Then
                        ' ne pas ecraser mais verifier si qq chose
                        For Each mymap As AttributeMapItem In prod.Attributes
                            ' Suffix matching as elsewhere; when several matching attributes
                            ' exist, the last one in the list decides, and non-boolean values are
                            ' ignored.
                            If String.IsNullOrEmpty(mymap.Key.ConsumerCategoryId) OrElse dt.Consumer_ExternalRef.EndsWith(mymap.Key.ConsumerCategoryId) Then
                                If String.IsNullOrEmpty(mymap.Key.PriceCategoryId) OrElse dt.PriceGroup_ExternalRef.EndsWith(mymap.Key.PriceCategoryId) Then
                                    If mymap.Value.Attribute.Key.ToLower = "dplus1possible" Then
                                        If TypeOf mymap.Value.Attribute.Value Is BooleanAttributeValue Then
                                            bavprod = mymap.Value.Attribute.Value
                                            dt.TomorrowSaleAllowed.Value = bavprod.Value
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next dt
            End If
        End If
    End Sub

    ''' <summary>
    ''' Binds each deposit's ticket to a keycard medium support. The first deposit reuses the
    ''' support found through KeycardMediumId, and later ones get clones saved as new supports.
    ''' Saved supports are added to Supports keyed by product id. Does nothing when deposits is
    ''' Nothing, KeycardMediumId is empty or the medium is not found.
    ''' </summary>
    Private Sub LinkDepositToSupport(ByVal ContCat As ContractorCatalogue, ByVal deposits As GBasic.GGenericCollection(Of DepositProd), ByRef Supports As GBasic.GGenericCollection(Of GData.GSupport))

        Dim retour As Boolean
        Dim detid As GBasic.GBString
        Dim prodtcol As GData.GTicket
        Dim count As Integer
        Dim newSup As GData.GSupport
        Dim sup As GData.GSupport
        Dim dep As DepositProd

        If deposits Is Nothing Then
            Exit Sub
        End If

        If String.IsNullOrEmpty(KeycardMediumId) Then
            Exit Sub
        End If

        detid = New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(KeycardMediumId)))
        sup = GetMedium(detid)

        If sup Is Nothing Then
            Exit Sub
        End If

        count = 0
        For Each dep In deposits
            ' count rises even when a deposit's ticket is not found. With deposits A (no ticket),
            ' B and C, the original support is left untouched and B and C each get a clone.
            count += 1
            prodtcol = GetProduct(ContCat, dep.Prod, dep.Consumer)
            If prodtcol IsNot Nothing Then
                If count = 1 Then
                    ' premier créé
                    sup.Ticket_Code.Value = prodtcol.Code.Value
                    sup.Ticket_CompanyCode.Value = prodtcol.CompanyCode.Value
                    sup.Ticket_MinUnit.Value = prodtcol.MinUnit
                    ' Only supports whose save succeeded are handed back to the caller.
                    retour = sup.Update(True)
                    If retour Then
                        Supports.Add(sup, dep.Prod.Id)
                    End If
                Else
                    ' to clone
                    ' have to create new supports
                    newSup = CloneSupport(ContCat, sup, dep.Prod)
                    If newSup IsNot Nothing Then
                        newSup.Ticket_Code.Value = prodtcol.Code.Value
                        newSup.Ticket_CompanyCode.Value = prodtcol.CompanyCode.Value
                        newSup.Ticket_MinUnit.Value = prodtcol.MinUnit
                        retour = newSup.AddNew(True)
                        If retour Then
                            Supports.Add(newSup, dep.Prod.Id)
                        End If
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds an unsaved support that copies company, duplicate flag and support type from sup. It
    ''' gets a newly generated code, the product's localised name as label and the catalogue-scoped
    ''' product id as external reference. On a code-generation failure it traces, raises ErrorEvent
    ''' and returns Nothing.
    ''' </summary>
    Private Function CloneSupport(ByVal ContCat As ContractorCatalogue, ByVal sup As GData.GSupport, ByVal pr As Product) As GData.GSupport

        Dim retour As Boolean
        Dim newsup As GData.GSupport
        newsup = New GData.GSupport

        With sup
            retour = GData.GCodeGenerator.GetNextSupportCode(GGlobal.GDTAI.Company, newsup.Code.Value)
            ' A failed code generation stops the clone before any field is copied.
            If Not retour Then
                GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                Return Nothing
            End If
            newsup.CompanyCode.Value = .CompanyCode.Value
            newsup.Duplicate.Value = .Duplicate.Value
            newsup.Label.Value = GetLocText(pr.Name)
            newsup.SupportType_Code.Value = .SupportType_Code.Value
            newsup.SupportType_CompanyCode.Value = .SupportType_CompanyCode.Value


            ' Ties the clone to the product with the same FormatId pattern, which also keeps it
            ' out of MakeSupportCol's empty-reference set.
            newsup.ExternalRef.Value = GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(pr.Id))
        End With
        Return newsup
    End Function

    ''' <summary>
    ''' Walks all of the company's supports and returns the codes of those whose support type has
    ''' the Magnetic media kind.
    ''' </summary>
    Private Function GetBarcodeSupport() As List(Of String)

        Dim boolret As Boolean
        Dim sup As GData.GSupport
        Dim stype As GData.GSupportType

        Dim retval As New List(Of String)

        sup = New GData.GSupport
        boolret = GGlobal.MyGdata.GD.FindFirstSupport(GGlobal.GDTAI.Company.Code, sup)

        While boolret
            stype = New GData.GSupportType
            ' Both parts of the type key must be non-empty before the lookup, and Kind is checked
            ' for Nothing before its value is compared.
            If Not String.IsNullOrEmpty(sup.SupportType_Code.Value) And Not String.IsNullOrEmpty(sup.SupportType_CompanyCode.Value) Then
                stype = GData.GSupportType.Find(sup.SupportType_CompanyCode.Value, sup.SupportType_Code.Value)
                If stype.Kind IsNot Nothing Then
                    If stype.Kind.Value = GDevice.GDeclaration.MediaKindEnum.Magnetic Then
                        retval.Add(sup.Code.Value)
                    End If
                End If
            End If
            boolret = GGlobal.MyGdata.GD.FindNextSupport(sup)
        End While

        Return retval

    End Function

#End Region
End Class
