' Helpers for the importer that check the contractor's currency against catalogue prices and the
' stored main currency, write per-language labels onto imported records, and find catalogue data
' either from the remote inventory service or from stored records. Stored records are found by an
' external reference that FormatId builds from a catalogue, contractor or company id plus an item
' id. Failures set the shared error object, print a trace and raise ErrorEvent (GetCatalog raises
' MessageEvent instead), then return False or Nothing. CheckContractor calls CheckCurrency, which
' calls GetPriceList for each price list a product references. GetPrice reads the main currency's
' ISO code that CheckContractor stores or confirms, so a price requested before that check uses
' whatever main currency is already stored.
Imports GWSDTACommon
Imports GData.GDeclaration

Partial Public Class GImporter
#Region "Private member variables"
#End Region
#Region "Constants Definitions"
#End Region
#Region "Helper functions"

    ''' <summary>
    ''' Picks one contractor currency and reconciles it with the stored main currency, setting
    ''' Me.DefaultCurrency on success. A set DefaultCurrency is taken as is. Otherwise the first
    ''' supported currency that passes CheckCurrency is used. For example, with supported {EUR,
    ''' CHF}, no default, and catalogue prices only in CHF, EUR fails the check and CHF is chosen.
    ''' Returns True only when the main currency was created, updated or matched and then saved.
    ''' </summary>
    Private Function CheckContractor(ByVal Contractor As Contractor, Cat As Catalog) As Boolean
        Dim ret As Boolean = False
        Dim SupportedCurrency As String

        ' A missing or empty supported list fails here, before DefaultCurrency is looked at, even
        ' when a default is set.
        If Contractor.SupportedCurrencies Is Nothing OrElse Contractor.SupportedCurrencies.Length = 0 Then
            GGlobal.GDTAI.Error.InitWithString(GGlobal.MMessage.FindMessage(4, 12), GBasic.GDeclaration.EErrorLevel.EInfo, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MMessage.FindMessage(4, 12))
            RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
            Return False
        End If

        Dim con As Currency = Nothing

        ' A default currency skips the catalogue price check entirely.
        If Contractor.DefaultCurrency Is Nothing Then

            For Each supported As Currency In Contractor.SupportedCurrencies
                ' The loop stops at the first currency for which every priced product has a price,
                ' so the order of SupportedCurrencies decides ties.
                ret = CheckCurrency(Contractor.Id, Cat, supported)
                If ret Then
                    con = supported
                    Exit For
                End If
            Next
        Else
            con = Contractor.DefaultCurrency
        End If


        ' Reached with Nothing only when there is no default and no supported currency passed
        ' CheckCurrency.
        If con Is Nothing Then
            GGlobal.GDTAI.Error.InitWithString(GGlobal.MMessage.FindMessage(4, 12), GBasic.GDeclaration.EErrorLevel.EInfo, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, "Currency check failed")
            RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
            Return (False)
        End If

        Dim curr As New GData.GCurrency

        Dim CurrCode As GBasic.GBString

        With curr
            ' An empty external reference on the main currency marks the first import. Later
            ' imports must take the ISO-code comparison branch below.
            If String.IsNullOrEmpty(GGlobal.MyGdata.GD.MainCurrency.ExternalRef.Value) Then
                CurrCode = New GBasic.GBString(con.CurrencyCode.ToString)
                ' Reuses an existing currency record with the same ISO code if there is one,
                ' filling curr. Otherwise a new record is built below.
                ret = GGlobal.MyGdata.GD.FindCurrencyByCodeIso(CurrCode, curr)
                If ret = False Then
                    curr = New GData.GCurrency
                    ' A new record needs a code from the generator for the company. On failure the
                    ' generator has already set its error, so only trace and event follow.
                    If GData.GCodeGenerator.GetNextCurrencyCode(GGlobal.GDTAI.Company, curr.Code.Value) = False Then
                        ' error reported by code generator
                        GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                        RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                        Return (False)
                    End If
                    ' The company code and the copied contractor data must be set before AddNew
                    ' stores the record.
                    curr.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                    TransfertCurrency(con, curr)
                    curr.AddNew(True)
                Else
                    TransfertCurrency(con, curr)
                End If

                ' Both the in-memory main currency and the configuration point to this record, so
                ' later lookups and GetPrice use it.
                GGlobal.MyGdata.GD.MainCurrency = curr
                GGlobal.MyGdata.GD.GDConfig.MainCurrency_Code.Value = curr.Code.Value
                GGlobal.MyGdata.GD.GDConfig.Update(True)

                ' Writing the external reference (contractor id plus ISO code) makes it non-empty,
                ' which sends every later call to the comparison branches instead of creating or
                ' searching again.
                GGlobal.MyGdata.GD.MainCurrency.ExternalRef.Value = GBasic.GGBasic.FormatId(New GBasic.GBString(Contractor.Id), GGlobal.MyGdata.GD.MainCurrency.CodeIso)

                ret = GGlobal.MyGdata.GD.MainCurrency.Update(True)
                If ret = False Then
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                    Return (False)
                End If

                ' DefaultCurrency holds the ISO code string, the same value used for the lookup
                ' above.
                Me.DefaultCurrency = CurrCode.Value
            ElseIf con.CurrencyCode.ToString = GGlobal.MyGdata.GD.MainCurrency.CodeIso.Value Then
                TransfertCurrency(con, GGlobal.MyGdata.GD.MainCurrency)
                ret = GGlobal.MyGdata.GD.MainCurrency.Update(True)
                If ret = False Then
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                    Return (False)
                End If
                Me.DefaultCurrency = con.CurrencyCode.ToString
            Else
                ' A different currency is refused rather than replacing the main one. For example,
                ' stored EUR and contractor CHF returns False and leaves EUR in place.
                GGlobal.GDTAI.Error.InitWithString("Contractor currency " & con.CurrencyCode.ToString & " don't match previously imported " & GGlobal.MyGdata.GD.MainCurrency.CodeIso.Value, GBasic.GDeclaration.EErrorLevel.EInfo, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name)
                GGlobal.Trace.Print(SelraLia.TraceLevel.Error, "Contractor currency " & con.CurrencyCode.ToString & " don't match previously imported " & GGlobal.MyGdata.GD.MainCurrency.CodeIso.Value)
                RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                Return (False)
            End If
        End With
        Return (True)
    End Function
    ''' <summary>
    ''' Returns True when every product that has price maps has at least one price-list item priced
    ''' in curr. For example, product A maps to lists L1 (EUR) and L2 (CHF) and product B only to
    ''' L1: checking CHF finds L2 for A but nothing for B, so it returns False. Each referenced
    ''' price list is fetched from the service again for each product that uses it.
    ''' </summary>
    Private Function CheckCurrency(ByVal ContractorId As String, ByVal Catalogue As Catalog, curr As Currency) As Boolean
        Dim found As Boolean
        ' A missing catalogue or product array counts as failure, not as a pass with nothing to
        ' check.
        If Catalogue Is Nothing OrElse Catalogue.Products Is Nothing Then
            GGlobal.GDTAI.Error.InitWithString(GGlobal.MMessage.FindMessage(4, 9), GBasic.GDeclaration.EErrorLevel.EInfo, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
            RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
            Return False
        End If

        For Each prod In Catalogue.Products

            'Check first that there is at least one price list for each type of currency for product... Return (False) if there is no list available

            If prod.PriceMaps Is Nothing Then
                ' Products without price maps are skipped, so a catalogue where no product has
                ' price maps passes for any currency.
                Continue For
            End If

            ' Reset per product. Any matching item in any of the product's lists is enough.
            found = False
            Dim pm As PriceMap

            For Each pm In prod.PriceMaps

                If pm.PriceListId Is Nothing Then
                    Continue For
                End If

                Dim pls As PriceList

                For Each priceListId In pm.PriceListId
                    ' GetPriceList returns Nothing on any service error, so such a list is
                    ' skipped. A product whose lists all fail to load counts as having no price in
                    ' curr.
                    pls = GetPriceList(priceListId)
                    If pls Is Nothing OrElse pls.PriceListItems Is Nothing Then
                        Continue For
                    End If

                    Dim PriceListItem As PriceListItem
                    For Each PriceListItem In pls.PriceListItems
                        ' The scan goes on after a match. This only costs time and does not change
                        ' the result.
                        If PriceListItem.UnitPrice.CurrencyCode = curr.CurrencyCode Then
                            found = True
                        End If
                    Next
                Next
            Next
            ' An empty PriceMaps array passes. A non-empty one with no usable list ids or items
            ' fails the whole check.
            If found = False AndAlso prod.PriceMaps.Length > 0 Then
                Return False
            End If
        Next

        Return True

    End Function
    ''' <summary>
    ''' Returns an empty string when the language has no language string. The label builders use
    ''' that empty result to skip the language.
    ''' </summary>
    Private Function GetMessage(ByVal Code As GImporter_Text, ByVal Language As EListLanguage) As String
        Dim lang As String = GGlobal.MyGdata.GD.GetLanguageString(Language)
        If lang = "" Then
            Return ""
        Else
            Return GGlobal.MMessage.FindMessageWithLanguage(4, Code, lang)
        End If
    End Function
#Region "Label"
    ''' <summary>
    ''' Same as the full overload without consumer texts, so the label is the product text alone.
    ''' </summary>
    Private Sub LabelTicket(ByVal Ticket As GData.GTicket, ByVal dtaProduct() As Global.GWSDTACommon.LocalizedText)
        Call LabelTicket(Ticket, dtaProduct, Nothing)
    End Sub
    ''' <summary>
    ''' Replaces, per recognised language, the ticket's label with the product text, followed by a
    ''' space and the consumer text in the same language when consumer texts are given. For example,
    ''' "Day pass" and "Adult" in English give "Day pass Adult". Entries with empty text or an
    ''' unrecognised language code are skipped, and labels in languages absent from the input stay
    ''' as they are.
    ''' </summary>
    Private Sub LabelTicket(ByVal Ticket As GData.GTicket, ByVal dtaProduct() As Global.GWSDTACommon.LocalizedText, ByVal dtaConsumer() As Global.GWSDTACommon.LocalizedText)
        If dtaProduct Is Nothing Then
            Return
        End If

        Dim lang As EListLanguage
        Dim loct1 As LocalizedText
        Dim ret As Boolean
        Dim label As String
        For Each loct1 In dtaProduct
            If String.IsNullOrEmpty(loct1.Text) Then
                Continue For
            End If
            ' Cleared on each pass so no value from a previous entry carries into the language
            ' lookup.
            lang = Nothing
            If GGlobal.TryGetG7Lang(loct1.LanguageCode, lang) Then
                label = loct1.Text
                If dtaConsumer IsNot Nothing Then
                    label &= " " & GGlobal.GetText(dtaConsumer, loct1.LanguageCode)
                End If
                ' The new label is added only if deleting the old one succeeded. A failure in
                ' either step leaves that language unchanged or empty, and is not reported.
                ret = Ticket.DeleteLocalizedLabel(lang, True)
                If ret Then
                    ret = Ticket.AddNewLocalizedLabel(New GData.GLabelView(label, lang), True)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same delete-then-add per language as for tickets, using only the consumer texts.
    ''' </summary>
    Private Sub LabelCustomer(ByVal Consumer As GData.GCustomerType, ByVal dtaConsumer() As Global.GWSDTACommon.LocalizedText)
        If dtaConsumer Is Nothing Then
            Return
        End If

        Dim lang As EListLanguage
        Dim loct2 As LocalizedText
        Dim ret As Boolean
        Dim label As String
        For Each loct2 In dtaConsumer
            If String.IsNullOrEmpty(loct2.Text) Then
                Continue For
            End If
            lang = Nothing
            If GGlobal.TryGetG7Lang(loct2.LanguageCode, lang) Then
                label = loct2.Text
                ret = Consumer.DeleteLocalizedLabel(lang, True)
                If ret Then
                    ret = Consumer.AddNewLocalizedLabel(New GData.GLabelView(label, lang), True)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Used when no consumer texts exist: clears all labels, then writes the LblNone message in
    ''' every language that has one. Nothing is written if clearing fails.
    ''' </summary>
    Private Sub LabelCustomer(ByVal Consumer As GData.GCustomerType)
        If Consumer.DeleteLocalizedLabels(True) = False Then
            Return
        End If

        Dim lang As EListLanguage
        Dim msg As String
        Dim ret As Boolean
        ' Walks every EListLanguage value. Languages for which GetMessage returns an empty string
        ' get no label.
        For Each lang In [Enum].GetValues(GetType(EListLanguage))
            msg = GetMessage(GImporter_Text.LblNone, lang)
            If msg <> "" Then
                ret = Consumer.AddNewLocalizedLabel(New GData.GLabelView(msg, lang), True)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Replaces each recognised language's label with the given text. Other languages keep their
    ''' labels.
    ''' </summary>
    Private Sub LabelProductType(ByVal productType As GData.GProductType, ByVal loct1() As Global.GWSDTACommon.LocalizedText)
        If loct1 Is Nothing Then
            Return
        End If

        Dim lang As EListLanguage
        Dim loct As LocalizedText
        Dim ret As Boolean
        Dim label As String
        For Each loct In loct1
            If String.IsNullOrEmpty(loct.Text) Then
                Continue For
            End If
            lang = Nothing
            If GGlobal.TryGetG7Lang(loct.LanguageCode, lang) Then
                label = loct.Text
                ret = productType.DeleteLocalizedLabel(lang, True)
                If ret Then
                    ret = productType.AddNewLocalizedLabel(New GData.GLabelView(label, lang), True)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds labels as the Loct2 text in the same language, a hyphen, then the loct1 text. For
    ''' example, Loct2 "Adult" and loct1 "Ski" give "Adult-Ski". Without Loct2 the label is the
    ''' loct1 text alone. loct1 drives the loop, so languages present only in Loct2 get no label.
    ''' </summary>
    Private Sub LabelProductType(ByVal productType As GData.GProductType, ByVal loct1() As Global.GWSDTACommon.LocalizedText, ByVal Loct2() As Global.GWSDTACommon.LocalizedText)
        If loct1 Is Nothing Then
            Return
        End If

        Dim lang As EListLanguage
        Dim loct As LocalizedText
        Dim ret As Boolean
        Dim label As String
        For Each loct In loct1
            If String.IsNullOrEmpty(loct.Text) Then
                Continue For
            End If
            lang = Nothing
            If GGlobal.TryGetG7Lang(loct.LanguageCode, lang) Then
                label = String.Empty
                If Loct2 IsNot Nothing Then
                    label = GGlobal.GetText(Loct2, loct.LanguageCode) & "-"
                End If
                label &= loct.Text

                ret = productType.DeleteLocalizedLabel(lang, True)
                If ret Then
                    ret = productType.AddNewLocalizedLabel(New GData.GLabelView(label, lang), True)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fallback when no texts exist: clears all labels and writes the LblProductType message per
    ''' language.
    ''' </summary>
    Private Sub LabelProductType(ByVal productType As GData.GProductType)
        If productType.DeleteLocalizedLabels(True) = False Then
            Return
        End If

        Dim lang As EListLanguage
        Dim msg As String
        Dim ret As Boolean
        For Each lang In [Enum].GetValues(GetType(EListLanguage))
            msg = GetMessage(GImporter_Text.LblProductType, lang)
            If msg <> "" Then
                ret = productType.AddNewLocalizedLabel(New GData.GLabelView(msg, lang), True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Takes the label source from MultiplePriceCategories: the price texts when it is set, the
    ''' contractor texts otherwise. A Nothing source leaves the labels untouched.
    ''' </summary>
    Private Sub LabelPriceCategory(ByVal priceCategory As GData.GPriceGroup, ByVal dtaPrice() As Global.GWSDTACommon.LocalizedText, ByVal dtaContractor() As Global.GWSDTACommon.LocalizedText)
        Dim locList() As Global.GWSDTACommon.LocalizedText
        If MultiplePriceCategories Then
            locList = dtaPrice
        Else
            locList = dtaContractor
        End If

        LabelPriceCategory(priceCategory, locList)
    End Sub
    ''' <summary>
    ''' Same delete-then-add replacement per recognised language as the other label builders.
    ''' </summary>
    Private Sub LabelPriceCategory(ByVal priceCategory As GData.GPriceGroup, ByVal locn() As Global.GWSDTACommon.LocalizedText)
        If locn Is Nothing Then
            Return
        End If

        Dim lang As EListLanguage
        Dim loct As LocalizedText
        Dim ret As Boolean
        Dim label As String
        For Each loct In locn
            If String.IsNullOrEmpty(loct.Text) Then
                Continue For
            End If
            lang = Nothing
            If GGlobal.TryGetG7Lang(loct.LanguageCode, lang) Then
                label = loct.Text
                ret = priceCategory.DeleteLocalizedLabel(lang, True)
                If ret Then
                    ret = priceCategory.AddNewLocalizedLabel(New GData.GLabelView(label, lang), True)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Replaces validity labels per recognised language from the given texts.
    ''' </summary>
    Private Sub LabelValidity(ByVal Validity As GData.GValidity, ByVal dtaValidity() As Global.GWSDTACommon.LocalizedText)
        If dtaValidity Is Nothing Then
            Return
        End If

        Dim lang As EListLanguage
        Dim loct As LocalizedText
        Dim ret As Boolean
        Dim label As String
        For Each loct In dtaValidity
            If String.IsNullOrEmpty(loct.Text) Then
                Continue For
            End If
            lang = Nothing
            If GGlobal.TryGetG7Lang(loct.LanguageCode, lang) Then
                label = loct.Text
                ret = Validity.DeleteLocalizedLabel(lang, True)
                If ret Then
                    ret = Validity.AddNewLocalizedLabel(New GData.GLabelView(label, lang), True)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Fallback when no validity texts exist: clears all labels and writes the LblNone message in
    ''' each language that has one.
    ''' </summary>
    Private Sub LabelValidity(ByVal Validity As GData.GValidity)
        If Validity.DeleteLocalizedLabels(True) = False Then
            Return
        End If

        Dim lang As EListLanguage
        Dim msg As String
        Dim ret As Boolean
        For Each lang In [Enum].GetValues(GetType(EListLanguage))
            msg = GetMessage(GImporter_Text.LblNone, lang)
            If msg <> "" Then
                ret = Validity.AddNewLocalizedLabel(New GData.GLabelView(msg, lang), True)
            End If
        Next
    End Sub
#End Region
    ''' <summary>
    ''' Returns Nothing both when the service throws and when it returns no response, so callers
    ''' cannot tell an unknown id from a service failure.
    ''' </summary>
    Private Function GetPriceList(ByVal Id As String) As PriceList
        ' Obtains price list from DTA service
        Dim reqPrice As New GWSDTACommon.GetPriceListRequest
        Dim respPrice As GWSDTACommon.GetPriceListResponse

        reqPrice.PriceListId = Id
        Try
            respPrice = GGlobal.InvServ.GetPriceList(reqPrice)
            If Not respPrice Is Nothing Then
                Return (respPrice.PriceList)
            End If
        Catch ex As Exception
            ' probably invalid price list id
        End Try
        Return (Nothing)
    End Function
    ''' <summary>
    ''' Finds a stored group by the contractor id and group id. A failed lookup reports the data
    ''' layer's error. An empty result reports message (4, 7) with the group id. When several
    ''' records match, Item(1) is returned.
    ''' </summary>
    Private Function GetGdataGroup(ByVal ContractorId As String, ByVal GroupId As String) As GData.GGroup
        Dim extRef As New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContractorId), New GBasic.GBString(GroupId)))
        Dim grCol As GBasic.GGenericCollection(Of GData.GGroup) = GData.GGroup.FindByExternalRef(extRef)
        If grCol Is Nothing Then
            ' problem to find 
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
            RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
            Return (Nothing)
        End If
        If grCol.Count = 0 Then
            GGlobal.GDTAI.Error.InitWithString(GGlobal.MMessage.FindMessage(4, 7), GBasic.GDeclaration.EErrorLevel.EInfo, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, GroupId)
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
            RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
            Return (Nothing)
        End If
        Return (grCol.Item(1))
    End Function
    ''' <summary>
    ''' Fetches the catalogue by id. A service exception is stored in the shared error and traced,
    ''' and it raises MessageEvent (not ErrorEvent) with the full exception text before returning
    ''' Nothing.
    ''' </summary>
    Private Function GetCatalog(ByVal CatalogId As String) As Catalog
        Dim reqCat As New GWSDTACommon.GetCatalogRequest
        Dim respCat As New GWSDTACommon.GetCatalogResponse
        reqCat.ProductSearchCriteria = New ProductSearchCriteria
        reqCat.ProductSearchCriteria.CatalogId = CatalogId

        Try
            respCat = GGlobal.InvServ.GetCatalog(reqCat)
        Catch ex As Exception
            GGlobal.GDTAI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.EInfo, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, ex.ToString)
            RaiseEvent MessageEvent(ex.ToString)
            Return Nothing
        End Try

        Return (respCat.Catalog)
    End Function
    ''' <summary>
    ''' Asks the service for the price of one unit of the product in the main currency, adding
    ''' consumer and price categories only when given. On success UnitPrice receives the best
    ''' price's amount and the result is True.
    ''' </summary>
    Private Function GetPrice(prod As GWSDTACommon.Product, consumerId As String, priceId As String, ByRef UnitPrice As Decimal) As Boolean
        ' use calculate price web service to obtain the price
        Dim req As New GWSDTACommon.CalculatePriceRequest
        If Not String.IsNullOrEmpty(consumerId) Then
            req.ConsumerCategoryId = consumerId
        End If
        ' Parsed outside the Try, so a stored ISO code with no matching CurrencyCodeEnum member
        ' throws to the caller instead of returning False.
        req.CurrencyCode = [Enum].Parse(GetType(GWSDTACommon.CurrencyCodeEnum), GGlobal.MyGdata.GD.MainCurrency.CodeIso.Value)
        req.DepotTicket = False
        req.OrderDate = Now.ToUniversalTime
        req.OrderDateSpecified = True
        If Not String.IsNullOrEmpty(priceId) Then
            req.PriceCategoryId = priceId
        End If
        req.ProductId = prod.Id
        req.Quantity = 1
        req.QuantitySpecified = True
        ' Today is local midnight converted to UTC. For example, at UTC+1 it becomes 23:00 of the
        ' previous day, while the order date is the current instant.
        req.ValidityStart = Today.ToUniversalTime
        req.ValidityStartSpecified = True

        Try
            Dim resp As GWSDTACommon.CalculatePriceResponse = GGlobal.InvServ.CalculatePrice(req)
            ' Any exception from the call or from reading the best price returns False and leaves
            ' UnitPrice as the caller passed it.
            UnitPrice = resp.CalculatedPrice.BestPrice.Amount
            Return (True)
        Catch ex As Exception
            ' probably invalid price list id
            Return (False)
        End Try
    End Function
    ''' <summary>
    ''' Linear search by id. Returns Nothing when the catalogue has no attribute types or no id
    ''' matches.
    ''' </summary>
    Private Function GetAttributeType(Catalog As GWSDTACommon.Catalog, AttTypeId As String) As AttributeType

        If Catalog.AttributeTypes Is Nothing = False Then
            For Each attT In Catalog.AttributeTypes
                If AttTypeId = attT.Id Then
                    Return (attT)
                End If
            Next
        End If
        Return (Nothing)
    End Function
    ''' <summary>
    ''' Scans every product's variable attributes for AttributeKey. The first one whose external
    ''' reference (catalogue id, attribute type id, key) finds exactly one stored record returns
    ''' that record. A lookup error stops the scan with ErrorEvent. Zero or several matches let the
    ''' scan go on to later attributes and products.
    ''' </summary>
    Private Function GetMoreInfoFromAttributeKey(ContCat As ContractorCatalogue, Cat As Catalog, AttributeKey As String) As GData.GMoreInfo
        Dim ExtRef As New GBasic.GBString
        Dim mf As New GData.GMoreInfo
        Dim Spgroupcolmi As New GBasic.GGenericCollection(Of GData.GMoreInfo)
        If Cat.Products Is Nothing = False Then
            If Cat.Products.Length > 0 Then
                For Each Product In Cat.Products
                    If Product.Attributes Is Nothing = False Then
                        If Product.Attributes.Length > 0 Then
                            For Each attributeKVP In Product.Attributes
                                ' Only variable attributes with a non-empty key take part. Others
                                ' are passed over without comparing keys.
                                If attributeKVP.Value.Attribute.IsVariable AndAlso attributeKVP IsNot Nothing AndAlso String.IsNullOrEmpty(attributeKVP.Value.Attribute.Key) = False Then
                                    If attributeKVP.Value.Attribute.Key <> AttributeKey Then
                                        Continue For
                                    End If

                                    ExtRef = GACDTA.GAccessControlDTA.CreateExternalRefForMoreInfo(ContCat.CatalogId, attributeKVP.Value.Attribute.AttributeTypeId, attributeKVP.Value.Attribute.Key)
                                    Spgroupcolmi = GData.GMoreInfo.FindByExternalRef(ExtRef)
                                    If Spgroupcolmi Is Nothing Then
                                        GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                                        RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                                        Return (Nothing)
                                    ElseIf Spgroupcolmi.Count = 1 Then
                                        Return (Spgroupcolmi.Item(1))
                                    End If

                                End If
                            Next
                        End If

                    End If

                Next

            End If
        End If

        Return (Nothing)
    End Function

    ''' <summary>
    ''' Linear search by id. Returns Nothing when the catalogue has no print masks or none matches.
    ''' </summary>
    Private Function GetPrintMask(Catalog As GWSDTACommon.Catalog, PrintMaskId As String) As PrintMask

        If Catalog.PrintMasks Is Nothing = False Then
            For Each dtaPrintMask In Catalog.PrintMasks
                If dtaPrintMask.Id = PrintMaskId Then
                    Return (dtaPrintMask)
                End If
            Next
        End If
        Return (Nothing)
    End Function
    ''' <summary>
    ''' Finds a stored tax by catalogue id and tax id. Tax is set only on a unique match. No match
    ''' and several matches both return False without an event, and only a failed lookup raises
    ''' ErrorEvent.
    ''' </summary>
    Private Function GetTax(ContCat As ContractorCatalogue, TaxId As String, ByRef Tax As GData.GTax) As Boolean
        Dim ExtRef As New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(TaxId)))
        Dim taxRefCol As GBasic.GGenericCollection(Of GData.GTax) = GData.GTax.FindByExternalRef(ExtRef)
        If taxRefCol Is Nothing Then
            ' problem to find
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
            RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
            Return (False)
        ElseIf taxRefCol.Count = 1 Then
            Tax = taxRefCol.Item(1)
            Return (True)
        Else
            Return (False)
        End If
    End Function
    ''' <summary>
    ''' Finds the catalogue's main product group, keyed by catalogue id and the MAINPROD constant.
    ''' As with taxes, only a single match returns True and sets the group.
    ''' </summary>
    Private Function GetMainProductGroup(ContCat As ContractorCatalogue, ByRef group As GData.GGroup) As Boolean
        Dim ExtRef As New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(MAINPROD)))
        Dim mainGrCol As GBasic.GGenericCollection(Of GData.GGroup) = GData.GGroup.FindByExternalRef(ExtRef)
        If mainGrCol Is Nothing Then
            ' problem to find main product group
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
            RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
            Return (False)
        ElseIf mainGrCol.Count = 1 Then
            group = mainGrCol.Item(1)
            Return (True)
        Else
            Return (False)
        End If
    End Function
    ''' <summary>
    ''' Keyed by company code and the DEFSALPROF constant, not by catalogue, so every catalogue of
    ''' the company shares one default sale profile.
    ''' </summary>
    Private Function GetDefaultSaleProfile(ByRef SaleProfile As GData.GCashDeskModel) As Boolean
        Dim ExtRef As New GBasic.GBString(GBasic.GGBasic.FormatId(GGlobal.GDTAI.Company.Code, New GBasic.GBString(DEFSALPROF)))
        Dim saleProfCol As GBasic.GGenericCollection(Of GData.GCashDeskModel) = GData.GCashDeskModel.FindByExternalRef(ExtRef)
        If saleProfCol Is Nothing Then
            ' problem to find default sale profile
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
            RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
            Return (False)
        ElseIf saleProfCol.Count = 1 Then
            SaleProfile = saleProfCol.Item(1)
            Return (True)
        Else
            Return (False)
        End If
    End Function
    ''' <summary>
    ''' Finds the stored ticket for an additional product by catalogue id and product id. A failed
    ''' lookup is treated as not found, with no event. With several tickets it picks the one whose
    ''' customer type's external reference equals the catalogue id formatted with
    ''' ConsumerExternalRef.
    ''' </summary>
    Private Function GetLinkedProduct(ContCat As ContractorCatalogue, ap As GWSDTACommon.AdditionalProductItem, ConsumerExternalRef As String) As GData.GTicket
        Dim linkedProductRef As New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(ap.ProductId)))
        Dim ExtRef As New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(ConsumerExternalRef)))
        Dim genericProdCol As GBasic.GGenericCollection(Of GData.GTicket) = GData.GTicket.FindByExternalRef(linkedProductRef)
        Dim genericProd As GData.GTicket
        If genericProdCol Is Nothing Then
            'no problem : product not found is returned                
            Return (Nothing)
        ElseIf genericProdCol.Count = 1 Then
            ' unique product found
            genericProd = genericProdCol.Item(1)
            Return (genericProd)
        ElseIf genericProdCol.Count > 1 Then
            ' multiple products found : find G7 product corresponding to the expected contractor productline
            Dim ConsumerCheck As New GData.GCustomerType
            ' A single customer-type object is reloaded by Find for each ticket. Tickets whose
            ' customer type cannot be found are skipped.
            For Each genericProd In genericProdCol
                If ConsumerCheck.Find(genericProd.CustomerType_CompanyCode, genericProd.CustomerType_Code) Then
                    ' correct consumer category
                    If ConsumerCheck.ExternalRef.Value = ExtRef.Value Then
                        Return (genericProd)
                    End If
                End If
            Next
        End If
        Return (Nothing)
    End Function
    ''' <summary>
    ''' Returns the first product whose id matches, or Nothing for a missing catalogue, an empty id,
    ''' or no match.
    ''' </summary>
    Private Function GetProduct(ByVal cat As Catalog, ByVal prodId As String) As Product
        If cat Is Nothing Then
            Return Nothing
        End If
        If String.IsNullOrEmpty(prodId) Then
            Return Nothing
        End If


        For Each prod As Product In cat.Products
            If prod.Id = prodId Then
                Return prod
            End If
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' Finds the stored ticket for a catalogue product. When several exist, the customer type's
    ''' external reference is compared with ConsumerExternalRef as given, without the catalogue
    ''' prefix that GetLinkedProduct adds.
    ''' </summary>
    Private Function GetProduct(ContCat As ContractorCatalogue, prod As GWSDTACommon.Product, ConsumerExternalRef As String) As GData.GTicket
        Dim catalogId As New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(prod.Id)))
        Dim genericProdCol As GBasic.GGenericCollection(Of GData.GTicket) = GData.GTicket.FindByExternalRef(catalogId)
        Dim genericProd As GData.GTicket
        If genericProdCol Is Nothing Then
            ' problem
            Return (Nothing)
        ElseIf genericProdCol.Count = 1 Then
            ' unique product found
            genericProd = genericProdCol.Item(1)
            Return (genericProd)
        ElseIf genericProdCol.Count > 1 Then
            ' multiple products found : find G7 product corresponding to the expected contractor productline
            Dim ConsumerCheck As New GData.GCustomerType
            For Each genericProd In genericProdCol
                If ConsumerCheck.Find(genericProd.CustomerType_CompanyCode, genericProd.CustomerType_Code) Then
                    ' correct consumer category
                    If ConsumerCheck.ExternalRef.Value = ConsumerExternalRef Then
                        Return (genericProd)
                    End If
                End If
            Next
        End If
        Return (Nothing)
    End Function
    ''' <summary>
    ''' Returns the first category with the given id, or Nothing for a missing catalogue, an empty
    ''' id, or no match.
    ''' </summary>
    Private Function GetProductCategory(Cat As GWSDTACommon.Catalog, Id As String) As GWSDTACommon.Category
        If Cat Is Nothing Then
            Return (Nothing)
        End If

        If String.IsNullOrEmpty(Id) Then
            Return (Nothing)
        End If

        For Each dtaPG In Cat.ProductCategories
            If dtaPG.Id = Id Then
                ' found
                Return (dtaPG)
            End If
        Next

        Return (Nothing)
    End Function
    ''' <summary>
    ''' Returns the stored record only on a unique match. Lookup failure, no match and several
    ''' matches all give Nothing, with no event.
    ''' </summary>
    Private Function GetMoreInfo(ExternalRef As GBasic.GBString) As GData.GMoreInfo
        Dim genericMI As New GData.GMoreInfo
        Dim genericMICol As GBasic.GGenericCollection(Of GData.GMoreInfo) = GData.GMoreInfo.FindByExternalRef(ExternalRef)
        If genericMICol Is Nothing Then
            Return (Nothing)
        ElseIf genericMICol.Count = 1 Then
            ' unique more info found
            genericMI = genericMICol.Item(1)
            Return (genericMI)
        End If
        Return (Nothing)
    End Function
    ''' <summary>
    ''' Same unique-match rule as GetMore Info, applied to stored media.
    ''' </summary>
    Private Function GetMedium(ExternalRef As GBasic.GBString) As GData.GSupport
        Dim genericMI As New GData.GSupport
        Dim genericMICol As GBasic.GGenericCollection(Of GData.GSupport) = GData.GSupport.FindByExternalRef(ExternalRef)
        If genericMICol Is Nothing Then
            Return (Nothing)
        ElseIf genericMICol.Count = 1 Then
            ' unique medium found
            genericMI = genericMICol.Item(1)
            Return (genericMI)
        End If
        Return (Nothing)
    End Function

#End Region
End Class
