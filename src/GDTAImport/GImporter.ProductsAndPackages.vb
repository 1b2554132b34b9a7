' Imports the products of a web service catalogue into local ticket records and then links the
' merchandise contents of package products to their package tickets. ImportProducts walks the
' catalogue's products and builds an external reference from the catalogue id and the product id.
' It creates tickets when no stored ticket carries that reference, and otherwise refreshes the
' matching ones, with one ticket per code returned by MakeTicketCodes; it then finishes with
' SaveTicketInfo. SetPriceMode chooses each new ticket's price mode from the product's attributes
' and its validity category. ImportPackages makes a separate pass over the same product list: it
' links compatible packages through SavePackagesInfo and SavePackageInfo, and it invalidates the
' tickets of packages that fail CheckPackage. Failures are traced and raised through ErrorEvent,
' and False is returned to stop the caller.
Imports GACDTA

Partial Public Class GImporter

    ''' <summary>Import of new products and saving product unique informations</summary>
    ''' <param name="ContCat">Contractor's catalogue</param>
    ''' <param name="Cat">Web service catalogue</param>
    ''' <returns> True if OK, False if error</returns>
    ''' <remarks></remarks>
    Private Function ImportProducts(ByVal ContCat As ContractorCatalogue, _
                                    ByVal Cat As InventoryService.Catalog) As Boolean
        ' GTick is replaced for every ticket code, GTax is filled by GetTax, and GCC is reused as
        ' a lookup buffer for customer-type labels throughout both branches.
        Dim GTick As New GData.GTicket
        Dim GTax As New GData.GTax
        Dim GCC As New GData.GCustomerType
        ' A missing or empty product list skips everything, including SaveTicketInfo, and counts
        ' as success.
        If Not Cat.Products Is Nothing AndAlso Cat.Products.Length > 0 Then
            Dim DataPres As New GData.GDataPresentation
            ' The product data presentation of the current company must load, because it is
            ' switched to custom sort order later if any product supplies a usable sort order.
            If Not DataPres.Find(GGlobal.GDTAI.Company.Code.Value, GData.GDeclaration.EDataType.EDTProduct) Then
                GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                Return False
            End If
            ' The progress total is twice the product count, and this loop reports the counter
            ' before incrementing it, so 10 products give a total of 20 with reported values 0 to
            ' 9.
            RaiseEvent ProgressEvent(Cat.Products.Length * 2, 0)
            Dim Counter As Integer = 0
            For Each Prod As InventoryService.Product In Cat.Products
                RaiseEvent ProgressEvent(Cat.Products.Length * 2, Counter)
                Counter += 1
                ' The catalogue id and product id combined by FormatId form the key that detects
                ' earlier imports; new tickets store it in ExternalRef so the next run finds them.
                Dim strCA As New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), _
                                                                         New GBasic.GBString(Prod.Id)))

                Dim GConsumers As GBasic.GGenericCollection(Of GData.GTicket)
                ' Nothing means the lookup itself failed and aborts the import, while an empty
                ' collection means the product has not been imported yet.
                GConsumers = GData.GTicket.FindByExternalRef(strCA)
                If GConsumers Is Nothing Then
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                    Return False
                End If
                ' No ticket with this reference leads to creation of all ticket codes; any match
                ' leads to the update branch below, which only touches tickets that already exist.
                If GConsumers.Count = 0 Then
                    Dim DTicks As GBasic.GGenericCollection(Of DTicket)
                    ' The create branch passes False as the last MakeTicketCodes argument and the
                    ' update branch passes True.
                    DTicks = MakeTicketCodes(ContCat, Cat, Prod, False)
                    ' make tickets for sale for tommorrow service
                    SaleForTommorrow(Prod, DTicks)
                    ' end sale for tommorrow
                    For Each DTick As DTicket In DTicks
                        ' A fresh object for every code keeps fields set for the previous code
                        ' from leaking into this insert.
                        GTick = New GData.GTicket
                        GTick.Code.Value = DTick.Code.Value
                        GTick.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                        GTick.CustomerType_Code.Value = DTick.CustomerType_Code.Value
                        GTick.CustomerType_CompanyCode.Value = DTick.CustomerType_CompanyCode.Value
                        GTick.DefaultPrice.Value = True
                        GTick.Duplicate.Value = Prod.AutomaticReceipt
                        GTick.ExternalRef.Value = strCA.Value
                        ' With no or one consumer category, or only one generated code, the label
                        ' is the localized product name, braced with the contractor name when
                        ' several contractors are imported; otherwise the customer-type label is
                        ' appended so codes of one product stay distinguishable.
                        If Prod.ConsumerCategoryIds Is Nothing OrElse Prod.ConsumerCategoryIds.Length = 1 OrElse DTicks.Count = 1 Then
                            GTick.Label.Value = GetLocText(Prod.Name)
                            If NumberOfContractors > 1 Then
                                GTick.Label.Value &= GetBracedText(ContCat.Name)
                            End If
                        Else
                            GCC.Find(DTick.CustomerType_CompanyCode, DTick.CustomerType_Code)
                            GTick.Label.Value = GetLocText(Prod.Name) & " " & GCC.Label.Value
                        End If
                        GTick.MaxUnit = DTick.MaxUnit
                        GTick.MinUnit = DTick.MinUnit
                        ' The price mode depends on the consumer and price-group references
                        ' carried by this ticket code, so codes of the same product can get
                        ' different modes.
                        GTick.PriceMode = SetPriceMode(Prod, Cat, DTick.Consumer_ExternalRef, DTick.PriceGroup_ExternalRef)
                        GTick.Printable.Value = DTick.Printable.Value
                        GTick.ProductType_Code.Value = DTick.ProductType_Code.Value
                        GTick.ProductType_CompanyCode.Value = DTick.ProductType_CompanyCode.Value
                        GTick.ProrataPrice.Value = False
                        GTick.Support_Code.Value = DTick.Support_Code.Value
                        GTick.Support_CompanyCode.Value = DTick.Support_CompanyCode.Value
                        GTick.VariableSupport.Value = False
                        ' When GetTax cannot map the product's tax rate id, the ticket falls back
                        ' to DEFTAXCODE of the current company.
                        If GetTax(ContCat, Prod.TaxRateId, GTax) Then
                            GTick.Tax_CompanyCode.Value = GTax.CompanyCode.Value
                            GTick.TaxCode.Value = GTax.Code.Value
                        Else
                            GTick.Tax_CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                            GTick.TaxCode.Value = DEFTAXCODE
                        End If
                        GTick.TType = GData.GDeclaration.ETicketType.ETTSimpleTicket
                        GTick.Unit_Code.Value = DTick.Unit_Code.Value
                        GTick.Unit_CompanyCode.Value = DTick.Unit_CompanyCode.Value
                        GTick.Valid.Value = Prod.Active
                        GTick.DepositAllowed.Value = False
                        GTick.TomorrowSaleAllowed.Value = DTick.TomorrowSaleAllowed.Value
                        ' For merchandise with an issue validity period, the calendar is looked up
                        ' under the same catalogue-plus-id key scheme; the calendar fields and the
                        ' sale-date validity rule are set only when that calendar exists.
                        If TypeOf Prod Is InventoryService.MerchandizeProduct Then
                            Dim MerchProd As InventoryService.MerchandizeProduct = Prod
                            If Not String.IsNullOrEmpty(MerchProd.IssueValidityPeriodId) Then
                                Dim StrCalID As New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), _
                                                                             New GBasic.GBString(MerchProd.IssueValidityPeriodId)))
                                Dim GCalendar As GData.GCalendar = GetCalendar(StrCalID)
                                If Not GCalendar Is Nothing Then
                                    GTick.Calendar_Code.Value = GCalendar.Code.Value
                                    GTick.Calendar_CompanyCode.Value = GCalendar.CompanyCode.Value
                                    GTick.Calendar_Type.Value = GCalendar.CType
                                    GTick.SaleValidityRule = GData.GDeclaration.ESaleValidityRule.ESVRSaleDate
                                End If
                            End If
                        End If
                        ' Ticket products start with a fixed validity date and switch to a
                        ' duration when their unit has a reference unit, e.g. a unit whose
                        ' NumberOfRefUnit is 3 gives Duration 3 counted in its RefUnit.
                        If TypeOf Prod Is InventoryService.TicketProduct Then
                            Dim GUnit As New GData.GUnit
                            GTick.EndSeason.Value = True ' end of calendar season
                            GTick.ValidityDateType = GData.GDeclaration.EValidityDateMode.EVDMFixedDate
                            ' The unit is looked up with the unit codes already copied from the
                            ' ticket code above, so those assignments must come first.
                            If GGlobal.MyGdata.GD.FindUnit(GTick.Unit_CompanyCode, GTick.Unit_Code, GUnit) Then
                                If GUnit.RefUnit <> GData.GDeclaration.ERefUnit.ERUNone Then
                                    GTick.ValidityDateType = GData.GDeclaration.EValidityDateMode.EVDMUnit ' relative date
                                    GTick.Duration.Value = GUnit.NumberOfRefUnit.Value
                                    GTick.DurationUnit = GUnit.RefUnit
                                End If
                            End If
                            Dim TickProd As InventoryService.TicketProduct
                            TickProd = Prod
                            ' DepositAllowed was reset to False earlier for every new ticket, so
                            ' it only needs setting here when deposit is possible.
                            If TickProd.DepotPossible Then
                                GTick.DepositAllowed.Value = True
                            End If
                            If IsContactRequired(TickProd, DTick) Then
                                GTick.B2CRequired.Value = True
                            Else
                                GTick.B2CRequired.Value = False
                            End If
                        Else
                            ' Non-ticket products need no contact data and are valid from the
                            ' actual date.
                            GTick.B2CRequired.Value = False
                            GTick.ValidityDateType = GData.GDeclaration.EValidityDateMode.ActualDate
                        End If
                        GTick.LinkedCancelable.Value = True
                        GTick.SortOrder = 0
                        ' A sort order is applied only when the service marks it as specified and
                        ' it is below 2147483647; otherwise the ticket keeps 0. The first such
                        ' product switches the presentation to custom order, and later products
                        ' find it already custom and skip the update.
                        If Prod.SortOrderSpecified AndAlso Prod.SortOrder < 2147483647L Then
                            If Not DataPres.SortOrder = GData.GDeclaration.ESortOrder.ESOCustom Then
                                DataPres.SortOrder = GData.GDeclaration.ESortOrder.ESOCustom
                                DataPres.Update(True)
                            End If
                            GTick.SortOrder = Prod.SortOrder
                        End If
                        ' The insert result goes into an info trace line built from message 4,26,
                        ' the label, the product id and the result; a failed insert also traces
                        ' the data layer error.
                        Dim Ret As Boolean = GTick.AddNew(False)
                        If Ret Then
                            GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(4, 26 _
                                                ) & " " & GTick.Label.Value & " [" & Prod.Id & "] ==> " & Ret.ToString)
                        Else
                            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MMessage.FindMessage(4, 26 _
                                                ) & " " & GTick.Label.Value & " [" & Prod.Id & "] ==> " & Ret.ToString)
                            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                        End If

                        ' Localized labels come from the product name alone for zero or one
                        ' consumer category; otherwise the catalogue category matching the
                        ' customer type's external reference code supplies the suffix. Unlike the
                        ' label rule above, this check ignores the number of generated codes.
                        If Prod.ConsumerCategoryIds Is Nothing OrElse Prod.ConsumerCategoryIds.Length = 1 Then
                            LabelTicket(GTick, Prod.Name)
                        Else
                            GCC.Find(DTick.CustomerType_CompanyCode, DTick.CustomerType_Code)
                            Dim cons As InventoryService.Category
                            ' GetCodeFromId extracts the code part of the stored external
                            ' reference, and that code is matched against the catalogue's
                            ' categories.
                            cons = GetConsumer(Cat, GBasic.GGBasic.GetCodeFromId(GCC.ExternalRef.Value).Value)
                            If cons Is Nothing Then
                                ' When the catalogue has no such category, a single localized text
                                ' in the contractor language is built from the customer-type label
                                ' instead.
                                GCC.Find(DTick.CustomerType_CompanyCode, DTick.CustomerType_Code)
                                Dim locText(0) As InventoryService.LocalizedText
                                locText(0) = New InventoryService.LocalizedText
                                locText(0).LanguageCode = GGlobal.ContractorLanguage
                                locText(0).Text = GCC.Label.Value

                                LabelTicket(GTick, Prod.Name, locText)
                            Else
                                LabelTicket(GTick, Prod.Name, cons.Name)
                            End If
                        End If
                    Next
                ElseIf GConsumers.Count > 0 Then
                    Dim DTicks As GBasic.GGenericCollection(Of DTicket)
                    ' Existing tickets are refreshed code by code, so the generated codes must
                    ' match the stored ones for the lookup below to hit.
                    DTicks = MakeTicketCodes(ContCat, Cat, Prod, True)
                    ' make tickets for sale for tommorrow service
                    SaleForTommorrow(Prod, DTicks)
                    ' end sale for tommorrow
                    For Each DTick As DTicket In DTicks
                        GTick = New GData.GTicket
                        ' Only tickets found by company, code and minimum unit are changed, and
                        ' codes without a stored ticket are skipped. Price mode, tax, units,
                        ' printability and customer type keep their stored values; only the fields
                        ' set in this block change.
                        If GGlobal.MyGdata.GD.FindTicket(DTick.CompanyCode, DTick.Code, DTick.MinUnit, GTick) Then
                            GTick.Valid.Value = Prod.Active
                            GTick.Support_Code.Value = DTick.Support_Code.Value
                            GTick.Support_CompanyCode.Value = DTick.Support_CompanyCode.Value
                            If Prod.ConsumerCategoryIds Is Nothing OrElse Prod.ConsumerCategoryIds.Length = 1 Then
                                GTick.Label.Value = GetLocText(Prod.Name)
                                If NumberOfContractors > 1 Then
                                    GTick.Label.Value &= GetBracedText(ContCat.Name)
                                End If
                            Else
                                GCC.Find(DTick.CustomerType_CompanyCode, DTick.CustomerType_Code)
                                GTick.Label.Value = GetLocText(Prod.Name) & " " & GCC.Label.Value
                            End If
                            If TypeOf Prod Is InventoryService.MerchandizeProduct Then
                                Dim MerchProd As InventoryService.MerchandizeProduct = Prod
                                If Not String.IsNullOrEmpty(MerchProd.IssueValidityPeriodId) Then
                                    Dim StrCalID As New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), _
                                                                     New GBasic.GBString(MerchProd.IssueValidityPeriodId)))
                                    Dim GCalendar As GData.GCalendar = GetCalendar(StrCalID)
                                    If Not GCalendar Is Nothing Then
                                        GTick.Calendar_Code.Value = GCalendar.Code.Value
                                        GTick.Calendar_CompanyCode.Value = GCalendar.CompanyCode.Value
                                        GTick.Calendar_Type.Value = GCalendar.CType
                                        GTick.SaleValidityRule = GData.GDeclaration.ESaleValidityRule.ESVRSaleDate
                                    End If
                                End If
                            End If
                            ' The same validity rules as for creation are applied, but the unit is
                            ' read from the stored ticket rather than from the generated code.
                            If TypeOf Prod Is InventoryService.TicketProduct Then
                                Dim GUnit As New GData.GUnit
                                GTick.EndSeason.Value = True ' end of calendar season
                                GTick.ValidityDateType = GData.GDeclaration.EValidityDateMode.EVDMFixedDate
                                If GGlobal.MyGdata.GD.FindUnit(GTick.Unit_CompanyCode, GTick.Unit_Code, GUnit) Then
                                    If GUnit.RefUnit <> GData.GDeclaration.ERefUnit.ERUNone Then
                                        GTick.ValidityDateType = GData.GDeclaration.EValidityDateMode.EVDMUnit ' relative date
                                        GTick.Duration.Value = GUnit.NumberOfRefUnit.Value
                                        GTick.DurationUnit = GUnit.RefUnit
                                    End If
                                End If
                                Dim TickProd As InventoryService.TicketProduct
                                TickProd = Prod
                                ' Both outcomes are set here because the stored ticket may still
                                ' allow deposit from an earlier import.
                                If TickProd.DepotPossible Then
                                    GTick.DepositAllowed.Value = True
                                Else
                                    GTick.DepositAllowed.Value = False
                                End If
                                If IsContactRequired(TickProd, DTick) Then
                                    GTick.B2CRequired.Value = True
                                Else
                                    GTick.B2CRequired.Value = False
                                End If
                            Else
                                ' For non-ticket products the stored validity date mode is left as
                                ' it is, unlike in creation.
                                GTick.DepositAllowed.Value = False
                                GTick.B2CRequired.Value = False
                            End If

                            If Prod.SortOrderSpecified AndAlso Prod.SortOrder < 2147483647L Then
                                If Not DataPres.SortOrder = GData.GDeclaration.ESortOrder.ESOCustom Then
                                    DataPres.SortOrder = GData.GDeclaration.ESortOrder.ESOCustom
                                    DataPres.Update(True)
                                End If
                                GTick.SortOrder = Prod.SortOrder
                            End If
                            GTick.TomorrowSaleAllowed.Value = DTick.TomorrowSaleAllowed.Value
                            ' The update result is traced with message 4,27; on failure the data
                            ' layer error is traced as well.
                            Dim Ret As Boolean = GTick.Update(False)
                            If Ret Then
                                GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(4, 27 _
                                                    ) & " " & GTick.Label.Value & " [" & Prod.Id & "] ==> " & Ret.ToString)
                            Else
                                GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(4, 27 _
                                                    ) & " " & GTick.Label.Value & " [" & Prod.Id & "] ==> " & Ret.ToString)
                                GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                            End If

                            ' Localized labels are rebuilt with the same rules as in the create
                            ' branch.
                            If Prod.ConsumerCategoryIds Is Nothing OrElse Prod.ConsumerCategoryIds.Length = 1 Then
                                LabelTicket(GTick, Prod.Name)
                            Else
                                GCC.Find(DTick.CustomerType_CompanyCode, DTick.CustomerType_Code)
                                Dim cons As InventoryService.Category
                                cons = GetConsumer(Cat, GBasic.GGBasic.GetCodeFromId(GCC.ExternalRef.Value).Value)
                                If cons Is Nothing Then
                                    Dim locText(0) As InventoryService.LocalizedText
                                    locText(0) = New InventoryService.LocalizedText
                                    locText(0).LanguageCode = GGlobal.ContractorLanguage
                                    GCC.Find(DTick.CustomerType_CompanyCode, DTick.CustomerType_Code)
                                    locText(0).Text = GCC.Label.Value

                                    LabelTicket(GTick, Prod.Name, locText)
                                Else
                                    LabelTicket(GTick, Prod.Name, cons.Name)
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            ' After all products are processed, the overall result is whatever SaveTicketInfo
            ' returns for this catalogue.
            Return SaveTicketInfo(ContCat, Cat)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns manual unit pricing when a matching attribute keyed "PUNKTE" is variable, or when a
    ''' ticket product's validity category is variable, and automatic pricing otherwise. An
    ''' attribute matches when its category ids are empty or equal to the given ones, and an empty
    ''' price category or DEFPRICAT matches any; e.g. consumerCat "A" skips an attribute keyed to
    ''' "B" but accepts one with no consumer category.
    ''' </summary>
    Private Function SetPriceMode(ByVal prod As InventoryService.Product, ByVal cat As InventoryService.Catalog, ByVal consumerCat As String, ByVal priceCat As String) As GData.GDeclaration.ETicketPriceMode
        If Not prod.Attributes Is Nothing AndAlso prod.Attributes.Length > 0 Then
            For Each item As InventoryService.AttributeMapItem In prod.Attributes
                If Not String.IsNullOrEmpty(consumerCat) AndAlso _
                   Not String.IsNullOrEmpty(item.Key.ConsumerCategoryId) AndAlso _
                   item.Key.ConsumerCategoryId <> consumerCat Then
                    ' An empty consumerCat argument disables this filter, so every attribute
                    ' passes it.
                    Continue For
                End If
                If Not String.IsNullOrEmpty(priceCat) AndAlso _
                   priceCat <> DEFPRICAT AndAlso _
                   Not String.IsNullOrEmpty(item.Key.PriceCategoryId) AndAlso _
                   item.Key.PriceCategoryId <> priceCat Then
                    Continue For
                End If
                ' The first matching variable "PUNKTE" attribute decides; non-matching or fixed
                ' attributes let the search continue to the validity category check.
                If item.Value.Attribute.Key = "PUNKTE" AndAlso _
                       item.Value.Attribute.IsVariable Then
                    Return GData.GDeclaration.ETicketPriceMode.ETPMManualUnit
                End If
            Next
        End If
        If TypeOf prod Is InventoryService.TicketProduct Then
            Dim tp As InventoryService.TicketProduct = prod
            Dim vc As InventoryService.ValidityCategory = GetValidity(cat, tp.ValidityCategoryId)
            ' Variable is honoured only when VariableSpecified is set, since an unspecified flag
            ' reads as its default.
            If vc.VariableSpecified AndAlso vc.Variable Then
                Return GData.GDeclaration.ETicketPriceMode.ETPMManualUnit
            End If
        End If
        Return GData.GDeclaration.ETicketPriceMode.ETPMAutomaticPrice
    End Function

    ''' <summary>Import of package products and saving package informations</summary>
    ''' <param name="ContCat">Contractor's catalogue</param>
    ''' <param name="Cat">Web service catalogue</param>
    ''' <returns> True if OK, False if error</returns>
    ''' <remarks></remarks>
    Private Function ImportPackages(ByVal ContCat As ContractorCatalogue, _
                                   ByVal Cat As InventoryService.Catalog) As Boolean
        ' Package products are checked for compatibility; compatible ones get their merchandise
        ' linked, while incompatible ones have every ticket found for them marked invalid. A
        ' missing catalogue or product list counts as success.
        If Cat Is Nothing Then Return True
        If Cat.Products Is Nothing OrElse Cat.Products.Length = 0 Then Return True

        For Each p As InventoryService.Product In Cat.Products
            ' Other product types were handled by ImportProducts and are ignored here.
            If TypeOf p Is InventoryService.PackageProduct Then
                ' The consumer category ids of the package, or a single empty string when there
                ' are none, are kept to locate tickets to deactivate if the check fails.
                Dim TickProd As List(Of String) = New List(Of String)
                ' store list of consumers
                If (p.ConsumerCategoryIds Is Nothing OrElse p.ConsumerCategoryIds.Length = 0) Then
                    TickProd.Add("")
                Else
                    TickProd.AddRange(p.ConsumerCategoryIds)
                End If

                Dim prod As InventoryService.PackageProduct = p
                ' compatibility check
                If CheckPackage(ContCat, Cat, prod, False) Then
                    If Not SavePackagesInfo(ContCat, Cat, prod) Then Return False
                Else
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Warning, "Package [" & GetLocText(prod.Name) & "] does not match import specification")
                    For Each cons As String In TickProd
                        ' Categories without a stored ticket are skipped; a failed invalidation
                        ' aborts the import with ErrorEvent.
                        Dim deact As GData.GTicket = GetProduct(ContCat, p, cons)
                        If deact Is Nothing Then Continue For
                        deact.Valid.Value = False
                        If Not deact.Update(False) Then
                            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                            RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                            Return False
                        End If
                    Next
                End If
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Saves package links once per consumer category, passing CONSCAT when the package has none,
    ''' and stops at the first failure.
    ''' </summary>
    Private Function SavePackagesInfo(ByVal ContCat As ContractorCatalogue, ByVal Cat As InventoryService.Catalog, ByVal Package As InventoryService.PackageProduct) As Boolean
        If Package.ConsumerCategoryIds Is Nothing OrElse Package.ConsumerCategoryIds.Length = 0 Then
            Return SavePackageInfo(ContCat, Cat, Package, CONSCAT)
        Else
            For Each ConsumerID As String In Package.ConsumerCategoryIds
                If Not SavePackageInfo(ContCat, Cat, Package, ConsumerID) Then Return False
            Next
        End If
        Return True
    End Function


    Private Function SavePackageInfo(ByVal ContCat As ContractorCatalogue, _
                                     ByVal Cat As InventoryService.Catalog, _
                                     ByVal Package As InventoryService.PackageProduct, _
                                     ByVal ConsumerId As String) As Boolean


        ' search only the given consumer category
        Dim strCA As String = GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), _
                                                   New GBasic.GBString(ConsumerId))
        ' The package ticket's key combines the catalogue id and the consumer id, as built just
        ' above.
        Dim contractor_item_id As String
        Dim lo_code As String
        Dim GLinkedTicket As GBasic.GTicketCodeUsage
        Dim GTicket As GData.GTicket
        Dim DefPriceFlag As Boolean
        Dim tmpPrice As Decimal = 0

        contractor_item_id = String.Empty
        ' The CONSCAT value becomes an empty contractor item id, so GetPrice is asked for the
        ' package price without a consumer category.
        If ConsumerId <> CONSCAT Then contractor_item_id = ConsumerId
        lo_code = String.Empty

        ' The GetPrice result becomes the default-price flag of every link made below.
        DefPriceFlag = GetPrice(Package, contractor_item_id, lo_code, tmpPrice)

        ' Without a stored package ticket there is nothing to link, and this counts as success so
        ' other packages continue.
        GTicket = GetProduct(ContCat, Package, strCA)
        If GTicket Is Nothing Then Return True
        ' strCA is reused inside the loop, now keyed by each item's consumer category to find the
        ' item's own ticket.
        For Each elem As InventoryService.PackageItem In Package.PackageItems
            ' If the catalogue lookup returns Nothing, the TypeOf test is False and the item is
            ' skipped.
            Dim Prod As InventoryService.Product = GetProduct(Cat, elem.ProductId)
            If TypeOf Prod Is InventoryService.MerchandizeProduct Then
                Dim merch As InventoryService.MerchandizeProduct = Prod
                strCA = GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), _
                                                   New GBasic.GBString(elem.ConsumerCategoryId))
                Dim GPackage As GData.GTicket = GetProduct(ContCat, merch, strCA)
                If Not GPackage Is Nothing Then
                    ' Items whose ticket code is listed in deposits are not linked to the package.
                    If deposits.Contains(GPackage.Code.Value) Then
                        Continue For
                    End If
                    ' The link refers to the item ticket by company, code and minimum unit, the
                    ' same key FindTicket uses.
                    GLinkedTicket = New GBasic.GTicketCodeUsage(GPackage.CompanyCode.Value, GPackage.Code.Value, GPackage.MinUnit)
                    ' Items are linked as optional with the package item's quantity; the first
                    ' failed link returns False, and links already made for earlier items stay in
                    ' place.
                    Dim ret As Boolean = GTicket.LinkTicket(GLinkedTicket, _
                                                           GData.GDeclaration.ELinkTicketType.ELTTOptional, _
                                                           New GBasic.GBBoolean(False), _
                                                           New GBasic.GBBoolean(DefPriceFlag), _
                                                           New GBasic.GBBoolean(False), _
                                                           elem.Quantity, _
                                                           New GBasic.GBBoolean(False), _
                                                           New GBasic.GBBoolean(False), _
                                                           False)
                    If Not ret Then Return False
                End If
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Copies the listed settings of a ticket into a parameter ticket; the ticket's own code,
    ''' company and minimum unit become its Ticket_ keys, and the price group is taken from the
    ''' arguments.
    ''' </summary>
    Private Sub CopyTicketToParamTicket(ByVal Tick As GData.GTicket, _
                                        ByVal PrCode As String, _
                                        ByVal PrCompanyCode As String, _
                                        ByRef Ptick As GData.GParamTicket)
        With Tick
            Ptick.B2CRequired.Value = .B2CRequired.Value
            Ptick.Calendar_Code.Value = .Calendar_Code.Value
            Ptick.Calendar_CompanyCode.Value = .Calendar_CompanyCode.Value
            Ptick.Calendar_Type.Value = .Calendar_Type.Value
            Ptick.CDuplicate.Value = .CDuplicate.Value
            Ptick.CompanyCode.Value = .CompanyCode.Value
            Ptick.CRetraining.Value = .CRetraining.Value
            Ptick.CRetrainingType = .CRetrainingType
            Ptick.CSupport_Code.Value = .CSupport_Code.Value
            Ptick.CSupport_CompanyCode.Value = .CSupport_CompanyCode.Value
            Ptick.CVariableSupport.Value = .CVariableSupport.Value
            Ptick.DefaultPrice.Value = .DefaultPrice.Value
            Ptick.DepositAllowed.Value = .DepositAllowed.Value
            Ptick.Discount.Value = .Discount.Value
            Ptick.Duplicate.Value = .Duplicate.Value
            Ptick.DuplicatePrintingFormat_Code.Value = .DuplicatePrintingFormat_Code.Value
            Ptick.DuplicatePrintingFormat_CompanyCode.Value = .DuplicatePrintingFormat_CompanyCode.Value
            Ptick.Duration.Value = .Duration.Value
            Ptick.DurationUnit = .DurationUnit
            Ptick.EndSeason.Value = .EndSeason.Value
            Ptick.ExternalRef.Value = .ExternalRef.Value
            Ptick.LinkedCancelable.Value = .LinkedCancelable.Value
            Ptick.OnePrinting.Value = .OnePrinting.Value
            Ptick.PaylaterContractOver_Code.Value = .PaylaterContractOver_Code.Value
            Ptick.PaylaterContractOver_CompanyCode.Value = .PaylaterContractOver_CompanyCode.Value
            Ptick.PaylaterContractOver_Type = .PaylaterContractOver_Type
            Ptick.PaylaterContractRefund_Code.Value = .PaylaterContractRefund_Code.Value
            Ptick.PaylaterContractRefund_CompanyCode.Value = .PaylaterContractRefund_CompanyCode.Value
            Ptick.PaylaterContractRefund_Type = .PaylaterContractRefund_Type
            Ptick.PermissionNumberOfUnits.Value = .PermissionNumberOfUnits.Value
            Ptick.PermissionType = .PermissionType
            Ptick.PriceMode = .PriceMode
            Ptick.Printable.Value = .Printable.Value
            Ptick.ProrataPrice.Value = .ProrataPrice.Value
            Ptick.RefundTicket_Code.Value = .RefundTicket_Code.Value
            Ptick.RefundTicket_CompanyCode.Value = .RefundTicket_CompanyCode.Value
            Ptick.RefundTicket_MinUnit.Value = .RefundTicket_MinUnit.Value
            Ptick.ReloadGroupTicket_Code.Value = .ReloadGroupTicket_Code.Value
            Ptick.ReloadGroupTicket_CompanyCode.Value = .ReloadGroupTicket_CompanyCode.Value
            Ptick.SaleValidityRule = .SaleValidityRule
            Ptick.Status = .Status
            Ptick.Support_Code.Value = .Support_Code.Value
            Ptick.Support_CompanyCode.Value = .Support_CompanyCode.Value
            Ptick.Tax_CompanyCode.Value = .Tax_CompanyCode.Value
            Ptick.TaxCode.Value = .TaxCode.Value
            Ptick.Valid.Value = .Valid.Value
            Ptick.ValidityDate.Value = .ValidityDate.Value
            Ptick.ValidityDateType = .ValidityDateType
            Ptick.VariableSupport.Value = .VariableSupport.Value
            Ptick.WithoutUsage.Value = .WithoutUsage.Value
            Ptick.Ticket_Code.Value = .Code.Value
            Ptick.Ticket_CompanyCode.Value = .CompanyCode.Value
            Ptick.Ticket_MinUnit = .MinUnit
        End With

        ' The price group is set after the With block, so it does not depend on any price group
        ' fields of the source ticket.
        Ptick.PriceGroup_Code.Value = PrCode
        Ptick.PriceGroup_CompanyCode.Value = PrCompanyCode
    End Sub
    ''' <summary>
    ''' Maps the service's additional product usage to a link type; any value without its own case
    ''' maps to Merchandize, the same result as the explicit Merchandize case.
    ''' </summary>
    Private Function AdditionalProductType(ByVal DTAType As InventoryService.AdditionalProductUsageEnum) As GData.GDeclaration.ELinkTicketType
        Select Case DTAType
            Case InventoryService.AdditionalProductUsageEnum.[Optional]
                Return GData.GDeclaration.ELinkTicketType.ELTTOptional
            Case InventoryService.AdditionalProductUsageEnum.Merchandize
                Return GData.GDeclaration.ELinkTicketType.Merchandize
            Case InventoryService.AdditionalProductUsageEnum.TicketProduct
                Return GData.GDeclaration.ELinkTicketType.Product
            Case Else
                Return GData.GDeclaration.ELinkTicketType.Merchandize
        End Select
    End Function
End Class
