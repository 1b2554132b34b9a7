' Renders a partner's serialized DTA catalogue, with its contractor data, as readable text in a
' local log file. Init brings up the dependent libraries in a fixed order and loads the message
' database. PrintDetailledCatalogue and PrintObjectInLanguage check and deserialize the same two
' inputs and write to the same catalogue.txt. The first lists each product with its price
' categories, calculation rule, dated prices, attributes and linked products in the current
' application language. The second dumps every localized name and description. Codes shown in the
' listing are shortened by CleanCode.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GDta
Imports GDTAPublish.GDTACommon


Public Class GGDTAPublish
    ''' <summary>
    ''' Message database used by the message helpers in GGlobal. It is loaded by Init, so message
    ''' lookups depend on Init having succeeded.
    ''' </summary>
    Public Shared MMessage As New GMMessage

    Public Overloads Shared Function Init() As Boolean
        Dim mMessageFilename As String 'Message database name

        Init = True

        ' Runs only while the InitOK flag from GGlobal is False. Each dependent library is
        ' initialised in turn, and the first one that returns False stops the chain and leaves
        ' Init False.
        If (Not (InitOK)) Then
            Init = GBasicGBGlobal_definst.GB.Init(True, "", "")
            If Init Then Init = GDataGDGlobal_definst.GD.Init()
            If Init Then Init = GSDControlGSDGlobal_definst.GGSDC.Init()
            If Init Then Init = GGDta.Init()

            If Init Then

                ' Relative to the basic library's G7Path. The full path is G7Path, a backslash,
                ' then this name.
                mMessageFilename = "Message\GMGDTAPublish.mdb"
                Init = MMessage.Init(GBasicGBGlobal_definst.GB.G7Path & "\" & mMessageFilename)
                ' A message database that fails to load is reported through the basic library's
                ' init error message, naming this component, and Init returns False.
                If Not Init Then
                    GBasicGBGlobal_definst.GB.ErrorInitMessage(GGBasic.MessageForInit(GGBasic.EInitMessages.EIMInitError) & " GDTAPublish", "GGDTAPublish", System.Reflection.MethodBase.GetCurrentMethod.Name, "")
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the Id unchanged when it has no hyphen. Otherwise it returns only the text between
    ''' the first and second hyphen: "ABC-123-X" gives "123", "-X" gives "X", and "ABC-" gives an
    ''' empty string.
    ''' </summary>
    Private Shared Function CleanCode(ByVal Id As String) As String
        Dim arrAdditionalProductItems() As String
        If Id.IndexOf("-"c) < 0 Then
            CleanCode = Id
        Else
            arrAdditionalProductItems = Id.Split("-"c)
            CleanCode = arrAdditionalProductItems(1)
        End If
    End Function

    'NextGeneration
    Private Shared Function MakeG7Code(ByVal ProductID As String, ByVal CustomerId As String) As String
        ' The result depends only on ProductID; CustomerId takes no part.
        MakeG7Code = CleanCode(ProductID)
    End Function

    ''' <summary>
    ''' Writes the detailed price listing of one catalogue to Log\DTA\catalogue.txt under the local
    ''' path and returns True once every product is written. It returns False without writing in
    ''' three cases: the catalogue text is empty (a small warning naming the partner and contract
    ''' codes is raised first), the catalogue fails to deserialize, or the contractor fails to
    ''' deserialize.
    ''' </summary>
    Public Shared Function PrintDetailledCatalogue(ByVal ticketCatalogue As GTicketCatalogue, ByVal Contractor As GContractor) As Boolean
        Dim oCatalog As Catalog
        Dim oContractor As Contractor
        Dim bOk As Boolean
        Dim sString As String

        Dim oLogFile As GBasic.GLogFile
        If ticketCatalogue.Catalogue.Value = "" Then
            'message d'erreur
            GBasicGBGlobal_definst.GB.Error.InitWithString("Catalogue not found", GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GGDTAPublish", System.Reflection.MethodBase.GetCurrentMethod.Name, ticketCatalogue.Partner_Code.Value & "-" & ticketCatalogue.Contract_Code.Value, "", 0, "")
            Return False
        End If

        oCatalog = New Catalog
        bOk = Catalog.deserialize(ticketCatalogue.Catalogue.Value, oCatalog)
        If Not bOk = True Then
            Return False
        End If

        oContractor = New Contractor
        bOk = GDTACommon.Contractor.deserialize(Contractor.Contractor.Value, oContractor)
        If Not bOk = True Then
            Return False
        End If

        oLogFile = New GLogFile
        ' This is the same path PrintObjectInLanguage uses, so both listings go to one file.
        oLogFile.Init(GBasicGBGlobal_definst.GB.GLocalPath & "\Log\DTA\catalogue.txt")
        oLogFile.Reset()

        ' The heading is the contractor name in the language set in the basic library, mapped to a
        ' DTA code (English when there is no match), followed by the partner and contract codes.
        ' The name part is empty when no text exists in that language.
        sString = getLocalizedItemBylanguage(oContractor.ContractorName, (GGlobal.GetDTALanguageCode(GDataGDGlobal_definst.GD.GetLanguageFromString(GBasicGBGlobal_definst.GB.Language))))
        sString &= " " & ticketCatalogue.Partner_Code.Value & " " & ticketCatalogue.Contract_Code.Value

        oLogFile.Log(sString, False, True)
        oLogFile.Log("", False, True)

        'LARGET-1166
        Dim cont As New GDta.GContract
        ' The sale profile line is added only when the contract is found by company code and
        ' contract code; otherwise the listing goes on without it.
        If cont.Find(ticketCatalogue.Contract_CompanyCode, ticketCatalogue.Contract_Code) Then
            oLogFile.Log("Based on sale profile : " & cont.CashDeskModelCode.Value, False, True)
            oLogFile.Log("", False, True)
        End If

        If oCatalog Is Nothing Then Return False

        'LARGET-1138
        Dim oTimePeriods As Collection
        ' Only TimeRange periods are indexed, keyed by Id, so a price item that points at any
        ' other period type is printed as not found. A VB Collection rejects a duplicate key, so
        ' two time ranges with the same Id make the method throw.
        oTimePeriods = New Collection
        If Not oCatalog.TimePeriods Is Nothing Then
            For Each oTimePeriod As TimePeriod In oCatalog.TimePeriods
                If TypeOf oTimePeriod Is TimeRange Then
                    oTimePeriods.Add(oTimePeriod, oTimePeriod.Id)
                End If
            Next
        End If

        Dim oPriceCategories As Collection
        ' Price categories are keyed by Id for the name lookup below; duplicate Ids throw, as
        ' above.
        oPriceCategories = New Collection
        If Not oCatalog.PriceCategories Is Nothing Then
            For Each oPriceCategory As Category In oCatalog.PriceCategories
                oPriceCategories.Add(oPriceCategory, oPriceCategory.Id)
            Next
        End If
        Dim oConsumerCategories As Collection
        oConsumerCategories = New Collection
        If Not oCatalog.ConsumerCategories Is Nothing Then
            For Each oConsumerCategory As Category In oCatalog.ConsumerCategories
                oConsumerCategories.Add(oConsumerCategory, oConsumerCategory.Id)
            Next
        End If

        'LARGET-952
        Dim PriceListsfromId As Dictionary(Of String, PriceList) = New Dictionary(Of String, PriceList)
        ' The dictionary indexer overwrites, so when price list Ids repeat the last list wins.
        For Each aPriceList As PriceList In oCatalog.PriceLists
            PriceListsfromId(aPriceList.Id) = aPriceList
        Next
        For Each oProduct As Product In oCatalog.Products
            Dim oSortedPriceGroups As SortedList(Of String, String)
            ' Holds the product's price category Ids in sorted key order, which sets the order of
            ' the category blocks below. A repeated Id throws on Add.
            oSortedPriceGroups = New SortedList(Of String, String)
            If Not oProduct.PriceCategoryIds Is Nothing Then
                For Each PriceCaterogyId As String In oProduct.PriceCategoryIds
                    oSortedPriceGroups.Add(PriceCaterogyId, PriceCaterogyId)
                Next
            End If
            Dim oSortedPriceMaps As SortedList(Of String, PriceMap)
            oSortedPriceMaps = New SortedList(Of String, PriceMap)
            If Not oProduct.PriceMaps Is Nothing Then
                For Each PriceMap As PriceMap In oProduct.PriceMaps
                    Dim skey As String
                    ' The key is price category then consumer category, so maps are visited
                    ' grouped by price category: "A|Adult" comes before "A|Child", which comes
                    ' before "B|Adult". Two maps with the same pair throw on Add.
                    skey = PriceMap.PriceCategoryId & "|" & PriceMap.ConsumerCategoryId
                    oSortedPriceMaps.Add(skey, PriceMap)
                Next
            End If
            Dim oCalculationSettings As Collection
            oCalculationSettings = New Collection
            If Not oProduct.CalculationSettings Is Nothing Then
                For Each oCalculationSetting As CalculationSetting In oProduct.CalculationSettings
                    ' Keyed by price category, so each category can have at most one calculation
                    ' setting; a second one for the same category throws.
                    oCalculationSettings.Add(oCalculationSetting, oCalculationSetting.PriceCategoryId)
                Next
            End If
            ' The product line is a tab, the name in the current language, then the shortened code
            ' in brackets. For example, the name "Day pass" with Id "P-DAY1" gives "Day pass
            ' (DAY1)".
            sString = vbTab & getLocalizedItemBylanguage(oProduct.Name, (GGlobal.GetDTALanguageCode(GDataGDGlobal_definst.GD.GetLanguageFromString(GBasicGBGlobal_definst.GB.Language))))

            'LARGET-1048
            sString = sString & " (" & MakeG7Code(oProduct.Id, "") & ")"
            oLogFile.Log(sString, False, True)

            If oProduct.IsAdditionalProductOnly Then
                sString = vbTab & " ADDITIONAL PRODUCT ONLY"
                oLogFile.Log(sString, False, True)
            End If

            ' The depot flag exists only on TicketProduct, so other product types never get this
            ' line.
            If (TypeOf oProduct Is TicketProduct) Then
                Dim tprod As TicketProduct = oProduct
                If (tprod.DepotPossible) Then
                    sString = vbTab & " DEPOT ALLOWED"
                    oLogFile.Log(sString, False, True)
                End If
            End If
            'LARGET-1050
            Dim oPriceCategory As Category
            ' One block per price category of the product, in sorted order. The not-found text is
            ' kept when the Id is not among the catalogue's price categories.
            For Each entry As KeyValuePair(Of String, String) In oSortedPriceGroups
                sString = vbTab & vbTab & "Price category not found (" & entry.Value & ")"
                If oPriceCategories.Contains(entry.Value) Then
                    oPriceCategory = oPriceCategories(entry.Value)
                    sString = vbTab & vbTab & getLocalizedItemBylanguage(oPriceCategory.Name, (GGlobal.GetDTALanguageCode(GDataGDGlobal_definst.GD.GetLanguageFromString(GBasicGBGlobal_definst.GB.Language))))
                    sString = sString & " (" & CleanCode(oPriceCategory.Id) & ")"
                End If

                Dim strRule As String
                ' The rule text comes from the product's calculation setting for this category.
                ' When there is no setting, or reading it throws, the contractor's default rule is
                ' used.
                If oCalculationSettings.Contains(entry.Value) Then
                    Try
                        'LARGET-1045
                        strRule = DirectCast(oCalculationSettings(entry.Value), CalculationSetting).CalculationRule.ToString
                    Catch ex As Exception
                        strRule = oContractor.DefaultCalculationRule.ToString
                    End Try
                Else
                    strRule = oContractor.DefaultCalculationRule.ToString
                End If

                sString = sString & " " & strRule

                Dim flagLogged As Boolean
                ' The category line is written once, just before the first price map of that
                ' category. A category with no price map gets no heading line, but its contact,
                ' attribute and linked-product lines below are still written.
                flagLogged = True
                For Each oPriceMapKey As KeyValuePair(Of String, PriceMap) In oSortedPriceMaps
                    If oPriceMapKey.Value.PriceCategoryId = entry.Value Then
                        'LARGET-1162
                        If flagLogged Then
                            oLogFile.Log(sString, False, True)
                            flagLogged = False
                        End If
                        ' Each price list named by the map is printed item by item. An Id missing
                        ' from PriceListsfromId gives a single not-found line instead.
                        For Each PriceListId As String In oPriceMapKey.Value.PriceListId
                            If PriceListsfromId.ContainsKey(PriceListId) Then
                                Dim oPriceList As PriceList
                                oPriceList = PriceListsfromId(PriceListId)
                                For Each oPriceListItem As PriceListItem In oPriceList.PriceListItem
                                    Dim dateFrom As Date
                                    Dim dateTo As Date
                                    'LARGET-1138
                                    If oTimePeriods.Contains(oPriceListItem.TimePeriodId) Then
                                        dateFrom = CType(oTimePeriods(oPriceListItem.TimePeriodId), TimeRange).Start
                                        dateTo = CType(oTimePeriods(oPriceListItem.TimePeriodId), TimeRange).End
                                        'LARGET-664
                                        If dateFrom.Kind <> DateTimeKind.Local Then
                                            dateFrom = DateTime.SpecifyKind(dateFrom, DateTimeKind.Utc)
                                            dateFrom = dateFrom.ToLocalTime
                                        End If
                                        If dateTo.Kind <> DateTimeKind.Local Then
                                            dateTo = DateTime.SpecifyKind(dateTo, DateTimeKind.Utc)
                                            dateTo = dateTo.ToLocalTime
                                        End If
                                        sString = vbTab & vbTab & vbTab & "[" & dateFrom.ToShortDateString
                                        sString = sString & " " & dateFrom.ToShortTimeString
                                        sString = sString & "]  [" & dateTo.ToShortDateString
                                        ' The end time uses the long format, so it shows seconds
                                        ' where the start time does not.
                                        sString = sString & " " & dateTo.ToLongTimeString
                                    Else
                                        sString = vbTab & vbTab & vbTab & "[Time period not found (" & oPriceListItem.TimePeriodId & ")"
                                    End If
                                    ' The amount is converted to Double and formatted with the
                                    ' data library's main currency.
                                    sString = sString & "] " & GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(Convert.ToDouble(oPriceListItem.UnitPrice.Amount))
                                    oLogFile.Log(sString, False, True)
                                Next
                            Else
                                sString = vbTab & vbTab & vbTab & "Price not found (" & PriceListId & ")"
                                oLogFile.Log(sString, False, True)
                            End If
                        Next

                    End If
                Next

                ' Checked inside the category loop, so this line repeats under every price
                ' category of a ticket product.
                If (TypeOf oProduct Is TicketProduct) Then
                    Dim tprod As TicketProduct = oProduct
                    If (tprod.ContactRequired) Then
                        sString = vbTab & vbTab & vbTab & " CONTACT REQUIRED"
                        oLogFile.Log(sString, False, True)
                    End If
                End If


                'LARGET-1051
                If Not oProduct.Attributes Is Nothing Then
                    For Each oAttributeMapItem As AttributeMapItem In oProduct.Attributes
                        If oAttributeMapItem.Key.PriceCategoryId = entry.Value Then
                            If oAttributeMapItem.Value.Attribute.Category = AttributeCategoryEnum.Any And oAttributeMapItem.Value.Attribute.IsVariable Then
                                sString = vbTab & vbTab & vbTab & " ATTRIBUTE : " & CleanCode(oAttributeMapItem.Value.Attribute.Key)
                                oLogFile.Log(sString, False, True)
                            End If
                        End If
                    Next
                End If

                If TypeOf oProduct Is MerchandizeProduct Then
                    Dim mprod As MerchandizeProduct = oProduct
                    'LARGET-1052
                    If Not mprod.AdditionalProductItems Is Nothing AndAlso mprod.AdditionalProductItems.Length > 0 Then
                        For Each oAdditionalProductItemMapItem As AdditionalProductItemMapItem In CType(oProduct, MerchandizeProduct).AdditionalProductItems
                            If oAdditionalProductItemMapItem.Key.PriceCategoryId = entry.Value Then
                                sString = vbTab & vbTab & vbTab & " LINKED PRODUCT"
                                If oAdditionalProductItemMapItem.Value.AdditionalProductItem.UsageType = AdditionalProductUsageEnum.Mandatory Then
                                    sString = sString & " MANDATORY   : "
                                ElseIf oAdditionalProductItemMapItem.Value.AdditionalProductItem.UsageType = AdditionalProductUsageEnum.Optional Then
                                    sString = sString & " OPTIONAL    : "
                                Else
                                    sString = sString & " RECOMMENDED : "
                                End If
                                sString = sString & CleanCode(oAdditionalProductItemMapItem.Value.AdditionalProductItem.ProductId)
                                sString = sString & "  *  " & oAdditionalProductItemMapItem.Value.AdditionalProductItem.Quantity.ToString
                                oLogFile.Log(sString, False, True)
                            End If
                        Next
                    End If

                End If

            Next
            oLogFile.Log("", False, True)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes every localized text of the contractor, and of the catalogue's categories, products
    ''' and attribute types, to the same catalogue.txt, one language per line as "code : text". The
    ''' inputs are checked and deserialized as in PrintDetailledCatalogue, with the same False
    ''' results.
    ''' </summary>
    Public Shared Function PrintObjectInLanguage(ByVal ticketCatalogue As GTicketCatalogue, ByVal Contractor As GContractor) As Boolean
        Dim oCatalog As Catalog
        Dim oContractor As Contractor
        Dim bOk As Boolean
        Dim sString As String
        Dim oLogFile As GBasic.GLogFile

        If ticketCatalogue.Catalogue.Value = "" Then
            'message d'erreur
            GBasicGBGlobal_definst.GB.Error.InitWithString("Catalogue not found", GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GGDTAPublish", System.Reflection.MethodBase.GetCurrentMethod.Name, ticketCatalogue.Partner_Code.Value & "-" & ticketCatalogue.Contract_Code.Value, "", 0, "")
            Return False
        End If

        oCatalog = New Catalog
        bOk = Catalog.deserialize(ticketCatalogue.Catalogue.Value, oCatalog)
        If Not bOk = True Then
            Return False
        End If

        oContractor = New Contractor
        bOk = GDTACommon.Contractor.deserialize(Contractor.Contractor.Value, oContractor)
        If Not bOk = True Then
            Return False
        End If

        oLogFile = New GLogFile
        oLogFile.Init(GBasicGBGlobal_definst.GB.GLocalPath & "\Log\DTA\catalogue.txt")
        oLogFile.Reset()

        ' Each section is built as one string joined with CRLF, then logged as a single entry
        ' followed by an empty entry.
        sString = "Contractor : " & vbCrLf & "Name :" & vbCrLf
        For Each oLocalizedText As LocalizedText In oContractor.ContractorName
            sString = sString & oLocalizedText.LanguageCode.ToString & " : " & oLocalizedText.Text & vbCrLf
        Next
        ' A description block appears only when its array is present and non-empty, while names
        ' are always iterated.
        If Not oContractor.ContractorDescription Is Nothing AndAlso oContractor.ContractorDescription.Length > 0 Then
            sString = sString & "Description : " & vbCrLf
            For Each oLocalizedText As LocalizedText In oContractor.ContractorDescription
                sString = sString & oLocalizedText.LanguageCode.ToString & " : " & oLocalizedText.Text & vbCrLf
            Next
        End If
        oLogFile.Log(sString, False, True)
        oLogFile.Log("", False, True)

        sString = "Price Categories " & vbCrLf
        For Each oPriceCategory As Category In oCatalog.PriceCategories
            ' The Id is written under the "Name :" label, followed by the name in each language.
            sString = sString & "Name : " & oPriceCategory.Id & vbCrLf
            For Each oLocalizedText As LocalizedText In oPriceCategory.Name
                sString = sString & oLocalizedText.LanguageCode.ToString & " : " & oLocalizedText.Text & vbCrLf
            Next
            If Not oPriceCategory.Description Is Nothing AndAlso oPriceCategory.Description.Length > 0 Then
                sString = sString & "Description : " & vbCrLf
                For Each oLocalizedText As LocalizedText In oPriceCategory.Description
                    sString = sString & oLocalizedText.LanguageCode.ToString & " : " & oLocalizedText.Text & vbCrLf
                Next
            End If
        Next
        oLogFile.Log(sString, False, True)
        oLogFile.Log("", False, True)

        sString = "Consumer Categories " & vbCrLf
        For Each oConsumerCategory As Category In oCatalog.ConsumerCategories
            sString = sString & "Name : " & oConsumerCategory.Id & vbCrLf
            For Each oLocalizedText As LocalizedText In oConsumerCategory.Name
                sString = sString & oLocalizedText.LanguageCode.ToString & " : " & oLocalizedText.Text & vbCrLf
            Next
            If Not oConsumerCategory.Description Is Nothing AndAlso oConsumerCategory.Description.Length > 0 Then
                sString = sString & "Description : " & vbCrLf
                For Each oLocalizedText As LocalizedText In oConsumerCategory.Description
                    sString = sString & oLocalizedText.LanguageCode.ToString & " : " & oLocalizedText.Text & vbCrLf
                Next
            End If
        Next
        oLogFile.Log(sString, False, True)
        oLogFile.Log("", False, True)

        sString = "Product Categories " & vbCrLf
        For Each oProductCategory As Category In oCatalog.ProductCategories
            sString = sString & "Name : " & oProductCategory.Id & vbCrLf
            For Each oLocalizedText As LocalizedText In oProductCategory.Name
                sString = sString & oLocalizedText.LanguageCode.ToString & " : " & oLocalizedText.Text & vbCrLf
            Next
            If Not oProductCategory.Description Is Nothing AndAlso oProductCategory.Description.Length > 0 Then
                sString = sString & "Description : " & vbCrLf
                For Each oLocalizedText As LocalizedText In oProductCategory.Description
                    sString = sString & oLocalizedText.LanguageCode.ToString & " : " & oLocalizedText.Text & vbCrLf
                Next
            End If
        Next
        oLogFile.Log(sString, False, True)
        oLogFile.Log("", False, True)

        sString = "Validity Categories " & vbCrLf
        For Each oValidityCategory As Category In oCatalog.ValidityCategories
            sString = sString & "Name : " & oValidityCategory.Id & vbCrLf
            For Each oLocalizedText As LocalizedText In oValidityCategory.Name
                sString = sString & oLocalizedText.LanguageCode.ToString & " : " & oLocalizedText.Text & vbCrLf
            Next
            If Not oValidityCategory.Description Is Nothing AndAlso oValidityCategory.Description.Length > 0 Then
                sString = sString & "Description : " & vbCrLf
                For Each oLocalizedText As LocalizedText In oValidityCategory.Description
                    sString = sString & oLocalizedText.LanguageCode.ToString & " : " & oLocalizedText.Text & vbCrLf
                Next
            End If
        Next
        oLogFile.Log(sString, False, True)
        oLogFile.Log("", False, True)

        sString = "Products " & vbCrLf
        For Each oProduct As Product In oCatalog.Products
            sString = sString & "Name : " & oProduct.Id & vbCrLf
            For Each oLocalizedText As LocalizedText In oProduct.Name
                sString = sString & oLocalizedText.LanguageCode.ToString & " : " & oLocalizedText.Text & vbCrLf
            Next
            If Not oProduct.Description Is Nothing AndAlso oProduct.Description.Length > 0 Then
                sString = sString & "Description : " & vbCrLf
                For Each oLocalizedText As LocalizedText In oProduct.Description
                    sString = sString & oLocalizedText.LanguageCode.ToString & " : " & oLocalizedText.Text & vbCrLf
                Next
            End If
        Next
        oLogFile.Log(sString, False, True)
        oLogFile.Log("", False, True)

        sString = "Attributes " & vbCrLf
        For Each oAttributeType As AttributeType In oCatalog.AttributeTypes
            sString = sString & "Name : " & oAttributeType.Id & vbCrLf
            For Each oLocalizedText As LocalizedText In oAttributeType.Name
                sString = sString & oLocalizedText.LanguageCode.ToString & " : " & oLocalizedText.Text & vbCrLf
            Next
            If Not oAttributeType.Description Is Nothing AndAlso oAttributeType.Description.Length > 0 Then
                sString = sString & "Description : " & vbCrLf
                For Each oLocalizedText As LocalizedText In oAttributeType.Description
                    sString = sString & oLocalizedText.LanguageCode.ToString & " : " & oLocalizedText.Text & vbCrLf
                Next
            End If
        Next
        oLogFile.Log(sString, False, True)
        oLogFile.Log("", False, True)

        Return True
    End Function

    ''' <summary>
    ''' Returns the text of the first entry whose language matches, or an empty string when none
    ''' does, so callers print a blank name rather than fail.
    ''' </summary>
    Private Shared Function getLocalizedItemBylanguage(ByVal col() As LocalizedText, ByVal lang As LanguageCodeEnum) As String
        For Each oLocalizedText As LocalizedText In col
            If oLocalizedText.LanguageCode = lang Then
                Return oLocalizedText.Text
            End If
        Next
        Return ""
    End Function

End Class
