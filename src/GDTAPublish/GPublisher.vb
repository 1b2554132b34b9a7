' Builds a DTA contractor record and ticket catalogue for one partner contract and cash desk, then
' serializes both and stores them. Publish runs three stages in order. PrepareCatalogTMP reads the
' referential into a temporary GTmpCatalog of products, ticket–price-groups, categories, taxes,
' more-infos and price periods. PublishContractor and PublishCatalog translate that catalogue into
' GDTACommon objects. StoreContractor and StoreCatalogue then clean, serialize and write them. The
' fields __pc and __cashDeskCode are set at the start of Publish and read by the preparation and
' publishing helpers, while _priceLists fills up during product publishing and is copied into the
' catalogue last. When the configured access-control type is not ENone, the current access-control
' service supplies IDs, locations, product views and permissions.
Imports GBasic
Imports SelraLia
Imports GData
Imports GDta
Imports GSDControl
Imports GSDControl.GAccessControl

Public Class GPublisher
    Inherits GPublisherBase

    ''' <summary>
    ''' Price lists built by PublishProduct_PriceMap, one per published ticket–price-group. Publish
    ''' resets the list at the start of each run. PublishCatalog copies it into Catalog.PriceLists
    ''' only when the whole catalogue build succeeded and the list is not empty.
    ''' </summary>
    Private _priceLists As New List(Of GDTACommon.PriceList)
    ''' <summary>
    ''' Cash desk code passed to Publish. PublishCatalog uses it as the catalogue ID, unless access
    ''' control is active, in which case the service maps it to its own ID.
    ''' </summary>
    Private __cashDeskCode As String
    ''' <summary>
    ''' Partner contract being published. It supplies the company codes, the publish type read by
    ''' IsOposPublishing, the depot permission and the owner of the stored contractor, catalogue and
    ''' published-ticket rows. Publish sets it before any helper runs.
    ''' </summary>
    Private __pc As GPartnerContract

    ''' <summary>
    ''' Lookup helper shared by every step. It resolves companies, price groups, product types,
    ''' customer types, validities, units and chip types, and one instance lives as long as the
    ''' publisher.
    ''' </summary>
    Private __proxy As New GTmpProxy

#Region "Publish Catalog"

    'Param :
    '   CashDeskCode : code de la caisse à publier
    Public Overrides Function Publish(ByVal CashdeskCode As String, _
                             ByVal pc As GPartnerContract) As Boolean

        ' Runs the whole publication and returns True only if preparation, translation and both
        ' stores succeed. The steps are chained through bOK, so the first failure skips the
        ' remaining ones. An exception anywhere in the three stages also sets bOK to False and
        ' records its message, so the outcome handling below still runs.
        Dim catalogTMP As New GTmpCatalog
        Dim cd As GDTACommon.Contractor
        Dim cat As GDTACommon.Catalog
        Dim StartTime As DateTime
        Dim bOK As Boolean = True

        cd = New GDTACommon.Contractor
        cat = New GDTACommon.Catalog

        ' Both values must be set before any helper runs. PrepareCatalogTMP, PublishContractor,
        ' PublishCatalog and the store methods all read them.
        __cashDeskCode = CashdeskCode
        __pc = pc

        StartTime = Now()

        ' A fresh list on each run, so price lists left over from an earlier Publish on the same
        ' instance are not published again.
        _priceLists = New List(Of GDTACommon.PriceList)

        MLog.LogSection(String.Format("Start catalog publishing {0}-{1}", pc.Partner_Code.Value, pc.Contract_Code.Value))

        ' Only the SQL Server driver brackets the work in a transaction. The store methods and
        ' PrepareProduct_PublishedTicket also write their rows only under this driver.
        If GGDta.BaseType = GBasic.GDeclaration.EDBDriverType.GDBOSQLServer Then
            GGDta.BeginTransaction()
        End If

        Try
            'Prepare tmp catalog
            If bOK Then bOK = PrepareCatalogTMP(catalogTMP)

            'Publish
            If bOK Then bOK = PublishContractor(catalogTMP, cd, cat)
            ' The contractor is stored before the catalogue. If the contractor store fails, the
            ' catalogue store is skipped.
            If bOK Then bOK = StoreContractor(cd)
            If bOK Then bOK = StoreCatalogue(cat)
        Catch ex As Exception
            bOK = False
            ' Any exception in the three stages is turned into a recorded error that carries this
            ' method's name. This includes failed conversions deep in the attribute or query code.
            InitError(ex.Message, "", System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        If GGDta.BaseType = GBasic.GDeclaration.EDBDriverType.GDBOSQLServer Then
            ' EndTransaction receives the overall outcome. A failure in any stage, including a
            ' caught exception, therefore ends the transaction with False.
            GGDta.EndTransaction(bOK)
        End If

        'Update
        If bOK Then
            ' The contract's publish state is updated whatever the outcome. On failure, the global
            ' error left by the failing step is also raised once through OnErrorEvent.
            pc.LastPublishState = GDta.GDeclaration.ELastPublishState.ESuccess
            pc.LastPublishDate.Value = Now()
        Else
            pc.LastPublishState = GDta.GDeclaration.ELastPublishState.EError
            OnErrorEvent(GGlobal.GBasicGBGlobal_definst.GB.Error)
        End If

        ' The contract update runs after EndTransaction has been called, outside the bracketed
        ' work. The new publish state and date are therefore saved whether the catalogue writes
        ' succeeded or not.
        pc.Update(True)

        MLog.LogSection("End catalog publishing", StartTime.ToString)

        Return bOK
    End Function

    ''' <summary>
    ''' Cleans the contractor and serializes it to a string, wraps the string in a GContractor for
    ''' the current contract, then replaces the stored row by deleting it before adding it again. A
    ''' serialization failure records ESerializationError and returns False. On any driver other
    ''' than SQL Server nothing is written, and the result stays True once serialization succeeded.
    ''' </summary>
    Private Function StoreContractor(ByVal contractor As GDTACommon.Contractor) As Boolean

        Dim oContractor As GDta.GContractor
        Dim bOK As Boolean = True
        Dim st As String = ""

        MLog.Log(TraceLevel.Info, "")
        MLog.Log(TraceLevel.Info, "Clean/Serialize contractor")

        GDTACommon.Contractor.clean(contractor)
        bOK = GDTACommon.Contractor.serialize(contractor, st)

        If bOK = False Then
            InitError(EPublishMessages.ESerializationError, "", _
                      System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End If

        oContractor = New GContractor(__pc, st)

        If GGDta.BaseType = GBasic.GDeclaration.EDBDriverType.GDBOSQLServer Then
            MLog.Log(TraceLevel.Info, "Store contractor")
            ' The row is replaced rather than updated. AddNew is skipped when Delete reports
            ' failure, and that failure becomes the result.
            bOK = oContractor.Delete(False)
            If bOK Then
                bOK = oContractor.AddNew(False)
            End If
        End If

        Return bOK
    End Function

    ''' <summary>
    ''' Same clean, serialize, delete and add sequence as StoreContractor, applied to the catalogue.
    ''' The catalogue is wrapped as a GTicketCatalogue for the current contract, and the row is
    ''' written only under SQL Server.
    ''' </summary>
    Private Function StoreCatalogue(ByVal catalogue As GDTACommon.Catalog) As Boolean

        Dim oTicketCatalog As GTicketCatalogue
        Dim bOK As Boolean = True
        Dim st As String = ""

        MLog.Log(TraceLevel.Info, "")
        MLog.Log(TraceLevel.Info, "Clean/Serialize catalog")

        GDTACommon.Catalog.clean(catalogue)
        bOK = GDTACommon.Catalog.serialize(catalogue, st)

        If bOK = False Then
            InitError(EPublishMessages.ESerializationError, "", _
                         System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End If

        oTicketCatalog = New GTicketCatalogue(__pc, st)

        If GGDta.BaseType = GBasic.GDeclaration.EDBDriverType.GDBOSQLServer Then
            MLog.Log(TraceLevel.Info, "Store catalog")
            bOK = oTicketCatalog.Delete(False)
            If bOK Then
                bOK = oTicketCatalog.AddNew(False)
            End If
        End If

        Return bOK
    End Function

    ''' <summary>
    ''' Fills the contractor from the configuration, the global data and the temporary catalogue:
    ''' ID, languages, access locations, currency, default calculation rule, chip types,
    ''' manufacturers, localized names and seasons. It then calls PublishCatalog to fill the
    ''' catalogue. Each mandatory item that is missing records an error and returns False at once,
    ''' leaving the contractor partly filled. Only the properties of the ByRef arguments are
    ''' changed.
    ''' </summary>
    Private Function PublishContractor(ByVal catalogTMP As GTmpCatalog, _
                                    ByRef contractor As GDTACommon.Contractor, _
                                    ByRef catalog As GDTACommon.Catalog) As Boolean

        Dim bOK As Boolean = True
        Dim Label As String = ""

        ' Raised once, after preparation has finished and before translation begins.
        OnAfterAllSteps()

        '--CD--
        With contractor

            ' The default ID is the contract's company code. It is replaced below when access
            ' control is configured.
            .ContractorId = __pc.Contract_CompanyCode.Value

            '--Contractor Common

            If _config.ACType <> GDta.GDeclaration.EControlType.ENone Then
                MLog.Log(TraceLevel.Info, "PublishContractor: CurrentAccessControl.GetDTAContractorId")

                bOK = ConnectCurrentAccessControl()
                If bOK = False Then Return False

                ' When access control is active, the ID returned by the service replaces the
                ' company code. A null or empty result is rejected just below with
                ' EDataIsUnknowOrEmpty.
                .ContractorId = CurrentAccessControl.GetDTAContractorId(__pc.Contract_CompanyCode.Value)
            End If

            If String.IsNullOrEmpty(.ContractorId) = True Then
                InitError(EPublishMessages.EDataIsUnknowOrEmpty, "ContractorId", _
                          System.Reflection.MethodBase.GetCurrentMethod.Name)
                Return False
            End If

            'LangueS publiées
            Dim ll As List(Of GDTACommon.LanguageCodeEnum) = New List(Of GDTACommon.LanguageCodeEnum)
            ' At least one supported language is required. Otherwise ENoPublishableLanguage is
            ' recorded for the contract code.
            If _config.SupportedLanguages.Count = 0 Then
                InitError(EPublishMessages.ENoPublishableLanguage, catalogTMP.Contract.Code.Value, _
                          System.Reflection.MethodBase.GetCurrentMethod().Name)
                Return False
            End If

            Dim bDefaultLanguagePublished As Boolean = False
            ' Each configured language is converted to its DTA code. The same loop checks that the
            ' global default language is among them, because that language becomes the
            ' contractor's DefaultLanguage. Publishing fails when it is absent.
            For Each sl As GSupportedLanguage In _config.SupportedLanguages
                ll.Add(GGlobal.GetDTALanguageCode(sl.LanguageCode))
                If sl.LanguageCode = GGlobal.GDataGDGlobal_definst.GD.DefaultLanguage Then
                    bDefaultLanguagePublished = True
                End If
            Next
            .SupportedLanguageSet = ll.ToArray()

            If bDefaultLanguagePublished = False Then
                InitError(EPublishMessages.EDefLanguageNotPublished, _
                        catalogTMP.Contract.Code.Value, _
                        System.Reflection.MethodBase.GetCurrentMethod().Name)
                Return False
            End If

            .DefaultLanguage = GGlobal.GetDTALanguageCode(GGlobal.GDataGDGlobal_definst.GD.DefaultLanguage)
            'Fin langues possibles

            'Création des AccessLocations pour un accès control
            Dim accessLocations As New List(Of GDTACommon.LocationDescriptor)
            ' Locations are assigned before the result is tested, so even a failed call leaves
            ' whatever was collected. An empty list is published as Nothing rather than as an
            ' empty array.
            bOK = PublishContractor_AccessLocations(_config.SupportedLanguages, catalogTMP, accessLocations)
            If accessLocations.Count > 0 Then
                .AccessLocations = accessLocations.ToArray()
            Else
                .AccessLocations = Nothing
            End If
            If bOK = False Then
                Return False
            End If

            'monnaies possibles
            Dim lm As List(Of GDTACommon.Currency) = New List(Of GDTACommon.Currency)
            ' Only the main currency is published, and it must have an ISO code. Otherwise the
            ' error names its alpha code.
            If GGlobal.GDataGDGlobal_definst.GD.MainCurrency.CodeIso.Value = "" Then
                InitError(EPublishMessages.EMissingCurrencyCodeIso, GGlobal.GDataGDGlobal_definst.GD.MainCurrency.CodeAlpha.Value, _
                          System.Reflection.MethodBase.GetCurrentMethod().Name)
                Return False
            End If

            ' The same currency conversion is done twice: once for the single-entry supported set
            ' and once for the default currency.
            lm.Add(GDTAPublish.MCurrency.GetCurrency(GGlobal.GDataGDGlobal_definst.GD.MainCurrency))
            .SupportedCurrencySet = lm.ToArray()
            .DefaultCurrency = GDTAPublish.MCurrency.GetCurrency(GGlobal.GDataGDGlobal_definst.GD.MainCurrency)

            'Règle de calcul par défaut
            catalogTMP.DefaultCalculationSetting = New GDTACommon.CalculationSetting(GDTACommon.CalculationCodeEnum.TODAY_SEASON_PRICE)
            ' The TODAY_SEASON_PRICE default goes both to the temporary catalogue and to the
            ' contractor. PublishCatalog reads the catalogue copy and passes it to every product.
            .DefaultCalculationRule = GDTACommon.CalculationCodeEnum.TODAY_SEASON_PRICE
            .DefaultCalculationRuleSpecified = True

            'ChipTypeS possibles
            Dim lct As List(Of GDTACommon.ContractorSystemChipType) = New List(Of GDTACommon.ContractorSystemChipType)
            ' At least one supported chip type is required. Each chip type code is converted to
            ' its string form for the contractor.
            If _config.SupportedChipTypes.Count = 0 Then
                InitError(EPublishMessages.ENoPublishableChipType, "", _
                        System.Reflection.MethodBase.GetCurrentMethod().Name)
                Return False
            End If
            For Each sct As GSupportedChipType In _config.SupportedChipTypes
                lct.Add(New GDTACommon.ContractorSystemChipType(CStr(sct.ChipTypeCode)))
            Next
            If lct.Count > 0 Then
                .SupportedChipTypeSet = lct.ToArray()
            Else
                .SupportedChipTypeSet = Nothing
            End If

            'Manufacturer possibles
            Dim lmf As List(Of String) = New List(Of String)
            ' Manufacturers are optional. With none configured, the property is Nothing.
            For Each smf As GSupportedManufacturer In _config.SupportedManufacturers
                lmf.Add(smf.ManufacturerCode.Value)
            Next
            If lmf.Count > 0 Then
                .SupportedManufacturers = lmf.ToArray()
            Else
                .SupportedManufacturers = Nothing
            End If

            'Nom Contractor, Pour chaque Langue
            Dim lnn As List(Of GDTACommon.LocalizedText) = New List(Of GDTACommon.LocalizedText)
            ' Names come from the contract company's label in each language.
            ' Localization_FindCompanyLabel already falls back to another language with its own
            ' warning, so False here means the company itself was not found. That language is then
            ' left out of ContractorName with a further warning.
            For Each sl As GSupportedLanguage In _config.SupportedLanguages
                If Localization_FindCompanyLabel(Me, catalogTMP.Contract.CompanyCode, sl.LanguageCode, Label) Then
                    lnn.Add(New GDTACommon.LocalizedText(GGlobal.GetDTALanguageCode(sl.LanguageCode), Label))
                Else
                    InitWarning(EPublishMessages.ELocalizedLabelNotFound, __pc.Partner_CompanyCode.Value & " " & GGlobal.GDataGDGlobal_definst.GD.MMessage.FindMessage(67, sl.LanguageCode), _
                                System.Reflection.MethodBase.GetCurrentMethod().Name)

                End If
            Next
            .ContractorName = lnn.ToArray()

            'Saison
            .Season = New GDTACommon.Season
            ' The current season comes straight from the global configuration's start and end
            ' dates.
            .Season.ActualSeasonStartDate = GGlobal.GDataGDGlobal_definst.GD.GDConfig.StartDate.Value
            .Season.ActualSeasonEndDate = GGlobal.GDataGDGlobal_definst.GD.GDConfig.EndDate.Value

            ' The next season starts on the day after the current one ends, with the time of day
            ' dropped, and ends exactly one year after the current end. Example: a current end of
            ' 30 April 23:59 gives a next start of 1 May 00:00 and a next end of 30 April 23:59
            ' one year later.
            Dim NextDate As Date = .Season.ActualSeasonEndDate.AddDays(1)
            .Season.NextSeasonStartDate = New Date(NextDate.Year, NextDate.Month, NextDate.Day)
            .Season.NextSeasonEndDate = .Season.ActualSeasonEndDate.AddYears(1)

            ' The catalogue is built last, inside the same With block, and its result becomes this
            ' method's result.
            bOK = PublishCatalog(_config.SupportedLanguages, catalogTMP, catalog)

        End With

        Return bOK
    End Function

    ''' <summary>
    ''' Builds the access-location descriptors. With access control, it asks the service for the
    ''' contract company's locations. Without access control, or when the service returns none, it
    ''' publishes a single area for the partner company. Returns False only when the access-control
    ''' connection fails; every other path returns True.
    ''' </summary>
    Private Function PublishContractor_AccessLocations(ByVal LanguageList As List(Of GSupportedLanguage), _
                                                       ByVal catalogTMP As GTmpCatalog, _
                                                       ByRef accessLocations As List(Of GDTACommon.LocationDescriptor)) As Boolean

        Dim locations As GSDControl.GCollectionLocationView
        Dim loc As GDTACommon.LocationDescriptor
        Dim Label As String = ""
        Dim bOK As Boolean

        locations = Nothing

        MLog.Log(TraceLevel.Info, "PublishContractor_AccessLocations")

        If _config.ACType <> GDta.GDeclaration.EControlType.ENone Then
            bOK = ConnectCurrentAccessControl()
            If bOK = False Then Return False

            MLog.Log(TraceLevel.Info, "PublishContractor_AccessLocations: CurrentAccessControl.GetDTALocations")
            ' locations stays Nothing when access control is off, which selects the single-area
            ' branch below.
            locations = CurrentAccessControl.GetDTALocations(__pc.Contract_CompanyCode.Value)
        End If

        'Publier une locationDescriptor si pas d'Access Control
        'ou si aucuns locations trouvés dans l'Access Control
        If locations Is Nothing OrElse locations.Count = 0 Then
            ' Single area: the ID is the partner company code, and the description is the contract
            ' company's label in the default language, copied into every language. The name is the
            ' raw partner company name, also repeated per language. The description stays unset if
            ' the company label cannot be found.
            loc = New GDTACommon.AreaDescriptor
            loc.Id = catalogTMP.Company.Code.Value

            'Computing catalog Description
            If Localization_FindCompanyLabel(Me, catalogTMP.Contract.CompanyCode, GGlobal.GDataGDGlobal_definst.GD.DefaultLanguage, Label) Then
                'Création d'un localizedtext pour chaque langue
                loc.Description = Localization_GetLocalizedTexts(LanguageList, Label)
            End If

            'Computing catalog Name
            loc.Name = Localization_GetLocalizedTexts(LanguageList, catalogTMP.Company.Name.Value)
            accessLocations.Add(loc)
        Else
            For Each l As LocationView In locations

                ' A location whose Type is exactly "Gate" becomes a gate descriptor. Any other
                ' type becomes an area.
                If l.Type = "Gate" Then
                    loc = New GDTACommon.GateDescriptor()
                Else
                    loc = New GDTACommon.AreaDescriptor()
                End If
                ' Service texts are not translated. The location's description and name are
                ' repeated unchanged for every supported language.
                loc.Id = l.Id

                'Création d'un localizedtext pour chaque langue
                loc.Description = Localization_GetLocalizedTexts(LanguageList, l.Description)
                loc.Name = Localization_GetLocalizedTexts(LanguageList, l.Name)

                accessLocations.Add(loc)
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Fills the catalogue in a fixed order: ID, optional OPOS print masks, ticket media, taxes,
    ''' attribute types, consumer, product, validity and price categories, time periods, products
    ''' and price lists. From taxes onward, each section runs only while bOK is True, so a failing
    ''' section leaves every later one unset. Price lists are attached last because publishing the
    ''' products is what fills _priceLists.
    ''' </summary>
    Private Function PublishCatalog(ByVal languageList As List(Of GSupportedLanguage), _
                                    ByVal catalogTMP As GTmpCatalog, _
                                    ByRef catalogDTA As GDTACommon.Catalog) As Boolean

        Dim bOK As Boolean = True
        Dim defaultLanguage As GDTACommon.LanguageCodeEnum
        Dim _header As Integer
        Dim _footer As Integer
        Dim _barcode As Integer
        Dim MediaList As List(Of GDTACommon.TicketMedia)
        Dim PrintMasks As List(Of GDTACommon.PrintMask)
        Dim AttributeTypes As List(Of GDTACommon.AttributeType)
        Dim PriceCategories, ProductCategories As List(Of GDTACommon.Category)
        Dim ValidityCategories As List(Of GDTACommon.ValidityCategory)
        Dim ConsumerCategories As List(Of GDTACommon.Category)
        Dim TimePeriods As List(Of GDTACommon.TimePeriod)
        Dim Products As List(Of GDTACommon.Product)
        Dim TaxRates As List(Of GDTACommon.TaxRate)
        Dim defaultCalculationSetting As GDTACommon.CalculationSetting

        ' The default language is converted once here, for PublishAttributeTypeList.
        defaultLanguage = GGlobal.GetDTALanguageCode(GGlobal.GDataGDGlobal_definst.GD.DefaultLanguage)

        With catalogDTA

            .SwissTaxCalculationMode = False

            'ID
            .CatalogId = __cashDeskCode
            ' The cash desk code is the default catalogue ID. With access control, the service
            ' maps it to its own ID, and an empty result fails below with EDataIsUnknowOrEmpty.
            If _config.ACType <> GDta.GDeclaration.EControlType.ENone Then
                MLog.Log(TraceLevel.Info, "PublishCatalog: CurrentAccessControl.GetDTACatalogId")

                bOK = ConnectCurrentAccessControl()
                If bOK = False Then Return False

                .CatalogId = CurrentAccessControl.GetDTACatalogId(__cashDeskCode)
            End If

            If String.IsNullOrEmpty(.CatalogId) = True Then
                InitError(EPublishMessages.EDataIsUnknowOrEmpty, "CatalogId", _
                          System.Reflection.MethodBase.GetCurrentMethod.Name)
                Return False
            End If

            '---Récupération des Impression (FORMAT OPOS)
            If bOK And IsOposPublishing() Then
                ' OPOS section. It runs only when IsOposPublishing holds, meaning the contract's
                ' publish type is OPOS and the access-control service supports OPOS. Progress is
                ' reported once per product.
                OnBeforePublishing(catalogTMP.ProducList.Count)

                ' At least one OPOS header, footer or barcode format must exist. The condition
                ' reads as bOK = False Or (all three counts zero), because And binds tighter than
                ' Or. Example: counts 0, 0 and 1 pass, while 0, 0 and 0 fail with
                ' ENoPrintingFormat.
                bOK = GGlobal.GDataGDGlobal_definst.GD.CountOPOSFormat(_header, _footer, _barcode)
                If bOK = False Or _header = 0 And _footer = 0 And _barcode = 0 Then
                    InitError(EPublishMessages.ENoPrintingFormat, _
                            "", System.Reflection.MethodBase.GetCurrentMethod.Name)
                    Return False
                End If

                PrintMasks = New List(Of GDTACommon.PrintMask)
                ' Print masks for all products are gathered into one list. The first product whose
                ' masks fail stops the whole catalogue.
                For Each p As GTmpProduct In catalogTMP.ProducList

                    OnPublishingStep()

                    If MPrinting.PublishPrintMask(catalogTMP, p, languageList, GGlobal.GDataGDGlobal_definst.GD.DefaultLanguage, PrintMasks, catalogTMP.PrintingAttributeList) = False Then
                        Return False
                    End If
                Next
                .PrintMasks = PrintMasks.ToArray()

                ' Called only after every product's print mask has been built.
                MPrinting.MovePrintingAttributes(catalogTMP.ProducList)
            End If
            '---fin Récupération des Impression (FORMAT OPOS)

            'TicketMedias
            MediaList = New List(Of GDTACommon.TicketMedia)
            ' Ticket media are built without checking bOK. PublishTicketMedia returns True in
            ' every case, so this step never stops the catalogue.
            bOK = PublishTicketMedia(catalogTMP, languageList, MediaList)
            If MediaList.Count > 0 Then
                .TicketMedias = MediaList.ToArray()
            Else
                .TicketMedias = Nothing
            End If

            'TaxRates
            If bOK Then
                TaxRates = New List(Of GDTACommon.TaxRate)
                bOK = PublishTaxList(catalogTMP.TaxList, languageList, TaxRates)
                If TaxRates.Count > 0 Then
                    .TaxRates = TaxRates.ToArray()
                Else
                    .TaxRates = Nothing
                End If
            End If

            'Attributes
            If bOK Then
                ' The shared "PrintingAttribute" type and the Boolean type are registered only
                ' when some product has printing attributes. The String type is always registered,
                ' because PublishProduct_AttributeMap gives every ticket–price-group a PRULE
                ' attribute of that type.
                If catalogTMP.PrintingAttributeList.Count > 0 Then
                    AddUniqueItem("PrintingAttribute", catalogTMP.AttributeTypeList)
                    AddUniqueItem(GetAttributeTypeId(GDTAProperty.TypeEnum.EBoolean), catalogTMP.AttributeTypeList)
                End If

                AddUniqueItem(GetAttributeTypeId(GDTAProperty.TypeEnum.EString), catalogTMP.AttributeTypeList)

                AttributeTypes = New List(Of GDTACommon.AttributeType)
                ' More-info types are declared first, then one type per collected attribute type
                ' ID. See PublishAttributeTypeList.
                bOK = PublishAttributeTypeList(catalogTMP.MoreInfoList, catalogTMP.AttributeTypeList, defaultLanguage, languageList, AttributeTypes)
                If AttributeTypes.Count > 0 Then
                    .AttributeTypes = AttributeTypes.ToArray()
                Else
                    .AttributeTypes = Nothing
                End If
            End If

            'ConsumerCategories
            If bOK Then
                ConsumerCategories = New List(Of GDTACommon.Category)
                bOK = PublishConsumerCategoryList(catalogTMP.ConsumerCategoryList, languageList, ConsumerCategories)
                If ConsumerCategories.Count > 0 Then
                    .ConsumerCategories = ConsumerCategories.ToArray()
                Else
                    .ConsumerCategories = Nothing
                End If
            End If

            'ProductCategories
            If bOK Then
                ProductCategories = New List(Of GDTACommon.Category)
                bOK = PublishProductCategoryList(catalogTMP.ProductCategoryList, languageList, ProductCategories)
                If ProductCategories.Count > 0 Then
                    .ProductCategories = ProductCategories.ToArray()
                Else
                    .ProductCategories = Nothing
                End If
            End If

            'ValidityCategories
            If bOK Then
                ValidityCategories = New List(Of GDTACommon.ValidityCategory)
                bOK = PublishValidityCategoryList(catalogTMP.ValidityCategoryList, languageList, ValidityCategories)
                If ValidityCategories.Count > 0 Then
                    .ValidityCategories = ValidityCategories.ToArray()
                Else
                    .ValidityCategories = Nothing
                End If
            End If

            'PriceCategories
            If bOK Then
                PriceCategories = New List(Of GDTACommon.Category)
                ' Price categories are built from the catalogue's price groups, which
                ' PrepareProduct collected once per key.
                bOK = PublishPriceCategoryList(catalogTMP.PriceGroupList, languageList, PriceCategories)
                If PriceCategories.Count > 0 Then
                    .PriceCategories = PriceCategories.ToArray()
                Else
                    .PriceCategories = Nothing
                End If
            End If

            'TimePeriods
            If bOK Then
                TimePeriods = New List(Of GDTACommon.TimePeriod)
                bOK = PublishTimePeriods(catalogTMP, languageList, TimePeriods)
                If TimePeriods.Count > 0 Then
                    .TimePeriods = TimePeriods.ToArray()
                Else
                    .TimePeriods = Nothing
                End If
            End If

            'CalculationSetting
            defaultCalculationSetting = catalogTMP.DefaultCalculationSetting

            'Products
            If bOK Then
                Products = New List(Of GDTACommon.Product)

                'Products
                For Each p As GTmpProduct In catalogTMP.ProducList

                    Dim product As GDTACommon.Product = Nothing

                    ' Only TicketProduct objects become ticket products. Every other object type,
                    ' such as additional products or merchandise, becomes a MerchandizeProduct.
                    ' PublishProduct branches on this runtime type.
                    If p.ObjectType = EProductObjectType.TicketProduct Then
                        product = New GDTACommon.TicketProduct(p.GetKey())
                    Else
                        'True = ObjectType = EAdditionalProduct Or Merchandize
                        product = New GDTACommon.MerchandizeProduct(p.GetKey())
                    End If

                    ' A single product failure aborts the whole catalogue.
                    bOK = PublishProduct(p, languageList, GGlobal.GDataGDGlobal_definst.GD.DefaultLanguage, _
                                         defaultCalculationSetting, catalogTMP.PrintingAttributeList, product)

                    If bOK = False Then
                        Return False
                    Else

                        ' A deposit product must carry one price category per catalogue price
                        ' group. Only the counts are compared. Example: with 3 price groups in the
                        ' catalogue and only 2 on the product, the catalogue fails with
                        ' EDepositNotFoundForAllPriceGroups.
                        If p.IsDeposit = True Then
                            If p.PriceCategoryList.Count <> catalogTMP.PriceGroupList.Count Then
                                InitError(EPublishMessages.EDepositNotFoundForAllPriceGroups, _
                                          p.GetKey(), System.Reflection.MethodBase.GetCurrentMethod.Name)
                                Return False
                            End If
                        End If

                        Products.Add(product)
                    End If
                Next p
                .Products = Products.ToArray()
            End If 'products

            ' Price lists are attached only when everything succeeded. Otherwise the property
            ' keeps its previous value.
            If bOK AndAlso _priceLists.Count > 0 Then
                .PriceLists = _priceLists.ToArray()
            End If

        End With

        Return bOK
    End Function

#End Region

#Region "Publish Catalog Data"

    ''' <summary>
    ''' Builds one TaxRate per tax key, described by the tax label in every language. Each rate gets
    ''' one TaxRateItem per period returned by the FindFirstTaxPeriod/FindNextTaxPeriod cursor,
    ''' holding the period's start date and rate. A key that FindTax cannot resolve is skipped
    ''' without error. A tax that is found but has no period fails the whole list with
    ''' ENoTaxPeriodFound.
    ''' </summary>
    Private Function PublishTaxList(ByVal TaxList As GGenericCollection(Of GTmpKey), _
                                    ByVal languageList As List(Of GSupportedLanguage), _
                                    ByRef TaxRates As List(Of GDTACommon.TaxRate)) As Boolean

        Dim bTaxPeriod As Boolean
        ' rsd, rsr and tax are reused for every key and every period. Each find call fills them in
        ' place.
        Dim rsd As New GBasic.GBDate
        Dim rsr As New GBasic.GBDouble
        Dim tax As New GTax

        For Each tTMP As GTmpKey In TaxList

            If GGlobal.GDataGDGlobal_definst.GD.FindTax(tTMP.GetCompanyCode, _
                                    tTMP.GetCode, tax) Then

                Dim tr As GDTACommon.TaxRate
                tr = New GDTACommon.TaxRate(tTMP.GetKey())
                tr.Description = Localization_GetLocalizedTexts(languageList, tax.Label.Value)

                Dim trl As List(Of GDTACommon.TaxRateItem) = New List(Of GDTACommon.TaxRateItem)
                bTaxPeriod = GGlobal.GDataGDGlobal_definst.GD.FindFirstTaxPeriod(tax.CompanyCode, _
                                    tax.Code, rsd, rsr)
                While bTaxPeriod

                    Dim tri As GDTACommon.TaxRateItem
                    ' rsd.Value is a Date and the rate is converted to Decimal, so each item holds
                    ' its own values rather than a reference to the reused buffers.
                    tri = New GDTACommon.TaxRateItem(rsd.Value, CDec(rsr.Value))
                    trl.Add(tri)

                    bTaxPeriod = GGlobal.GDataGDGlobal_definst.GD.FindNextTaxPeriod(rsd, rsr)
                End While
                tr.TaxRateItems = trl.ToArray()

                If tr.TaxRateItems.Length = 0 Then
                    InitError(EPublishMessages.ENoTaxPeriodFound, _
                        tTMP.GetKey(), System.Reflection.MethodBase.GetCurrentMethod.Name)
                    Return False
                End If

                TaxRates.Add(tr)
            End If
        Next tTMP

        Return True
    End Function

    ''' <summary>
    ''' Builds one ValidityCategory per validity key, with a sort order, a validity value and unit
    ''' chosen from DurationType, and localized names. It never returns False; labels that cannot be
    ''' found simply shorten the name list.
    ''' </summary>
    Private Function PublishValidityCategoryList(ByVal ValidityCategoryList As GGenericCollection(Of GTmpKeyValidityCategory), _
                                                 ByVal languageList As List(Of GSupportedLanguage), _
                                                 ByRef ValidityCategories As List(Of GDTACommon.ValidityCategory)) As Boolean

        Dim Label As String = ""

        For Each tvc As GTmpKeyValidityCategory In ValidityCategoryList
            Dim validity As GValidity = Nothing
            Dim vc As GDTACommon.ValidityCategory
            vc = New GDTACommon.ValidityCategory(tvc.GetKey())

            'Compute names (=Validity code label)
            Dim LocalizedTexts As New List(Of GDTACommon.LocalizedText)

            'Compute SortOrder
            vc.SortOrder = 0
            ' SortOrder stays 0 when the validity is not found. SortOrderSpecified is set only for
            ' positive values, so 0 and negative orders are left unspecified. The same rule is
            ' used for every sort order in this class.
            If __proxy.GetValidity(tvc, validity) Then vc.SortOrder = validity.SortOrder
            vc.SortOrderSpecified = vc.SortOrder > 0

            ' DurationType 50 and 54 publish the duration in days, 52 publishes it in points, and
            ' any other type publishes a fixed value of 1 day. Example: type 54 with Duration 24
            ' gives ValidityValue 24 in Day, while type 99 with Duration 24 gives 1 Day.
            Select Case tvc.DurationType
                'CAS d'un ages ou d'une time unit (possibilité de faire une duration de 24 mois)
                Case 50, 54
                    vc.ValidityValue = tvc.Duration
                    vc.ValueUnit = GDTACommon.ValueUnitEnum.Day
                    Exit Select
                Case 52
                    vc.ValidityValue = tvc.Duration
                    vc.ValueUnit = GDTACommon.ValueUnitEnum.Point
                Case Else
                    vc.ValidityValue = 1D
                    vc.ValueUnit = GDTACommon.ValueUnitEnum.Day
                    Exit Select
            End Select

            For Each sl As GSupportedLanguage In languageList
                ' A language whose label lookup fails is left out of the name instead of failing
                ' the list.
                If Localization_FindValidityCategoryLabel(Me, tvc, sl.LanguageCode, Label) Then
                    LocalizedTexts.Add(New GDTACommon.LocalizedText(GGlobal.GetDTALanguageCode(sl.LanguageCode), Label))
                End If
            Next
            vc.Name = LocalizedTexts.ToArray()
            ValidityCategories.Add(vc)
        Next tvc

        Return True
    End Function

    ''' <summary>
    ''' Builds one Category per product-category key from its product type. The sort order comes
    ''' from the type, and the name is the type label per language, with the validity label appended
    ''' when the key carries a validity. Returns False only when a product type cannot be found.
    ''' </summary>
    Private Function PublishProductCategoryList(ByVal ProductCategoryList As GGenericCollection(Of GTmpKeyProductCategory), _
                                                ByVal languageList As List(Of GSupportedLanguage), _
                                                ByRef ProductCategories As List(Of GDTACommon.Category)) As Boolean
        Dim Label As String = ""
        Dim bOK As Boolean

        For Each tpc As GTmpKeyProductCategory In ProductCategoryList

            Dim pc As GDTACommon.Category
            Dim ProductType As GProductType = Nothing
            Dim LocalizedTexts As List(Of GDTACommon.LocalizedText)

            pc = New GDTACommon.Category(tpc.GetKey())

            'Calcul du libellé principal
            bOK = __proxy.GetProductType(tpc.ProductType, ProductType)
            If bOK = False Then Return False

            'Compute names (=Product Type label)
            LocalizedTexts = New List(Of GDTACommon.LocalizedText)

            'Compute SortOrder
            pc.SortOrder = ProductType.SortOrder
            pc.SortOrderSpecified = pc.SortOrder > 0

            For Each sl As GSupportedLanguage In languageList
                If Localization_FindProductCategoryLabel(Me, tpc.ProductType, sl.LanguageCode, Label) Then

                    ' Example: a type label "Ski pass" and a validity label "6 days" give "Ski
                    ' pass 6 days". If the validity label is not found, the type label stands
                    ' alone.
                    If Not tpc.Validity Is Nothing Then
                        Dim vcLabel As String = ""
                        If Localization_FindValidityCategoryLabel(Me, tpc.Validity, sl.LanguageCode, vcLabel) Then
                            Label &= " " & vcLabel
                        End If
                    End If

                    LocalizedTexts.Add(New GDTACommon.LocalizedText(GGlobal.GetDTALanguageCode(sl.LanguageCode), Label))
                End If
            Next

            pc.Name = LocalizedTexts.ToArray()
            ProductCategories.Add(pc)
        Next tpc

        Return True
    End Function

    ''' <summary>
    ''' Builds one category per consumer-category key. A customer type with at least one age bound
    ''' becomes an AgeCategory; otherwise it is a plain category. The sort order and localized
    ''' labels come from the customer type. Returns False if a customer type is not found.
    ''' </summary>
    Private Function PublishConsumerCategoryList(ByVal ConsumerCategoryList As GGenericCollection(Of GTmpKey), _
                                                 ByVal languageList As List(Of GSupportedLanguage), _
                                                 ByRef ConsumerCategories As List(Of GDTACommon.Category)) As Boolean
        Dim Label As String = ""
        Dim bOK As Boolean

        For Each tcc As GTmpKey In ConsumerCategoryList
            Dim CustomerType As GCustomerType = Nothing
            Dim cc As GDTACommon.Category
            bOK = __proxy.GetCustomerType(tcc, CustomerType)
            If bOK = False Then Return False

            'Créer une catégorie age
            If CustomerType.AgeMin <> -1 Or _
                CustomerType.AgeMax <> -1 Then
                ' -1 marks a missing bound, which is replaced by 0 for the minimum and 144 for the
                ' maximum. Example: AgeMin -1 and AgeMax 15 give 0..15, AgeMin 65 and AgeMax -1
                ' give 65..144, and both -1 give a plain category.
                Dim AgeMin As Integer = 0
                Dim AgeMax As Integer = 144

                If CustomerType.AgeMin <> -1 Then
                    AgeMin = CustomerType.AgeMin
                End If
                If CustomerType.AgeMax <> -1 Then
                    AgeMax = CustomerType.AgeMax
                End If

                cc = New GDTACommon.AgeCategory(tcc.GetKey(), AgeMin, AgeMax)
            Else
                cc = New GDTACommon.Category(tcc.GetKey())
            End If

            'Compute names (=Consumer Category Label )
            Dim LocalizedTexts As List(Of GDTACommon.LocalizedText)
            LocalizedTexts = New List(Of GDTACommon.LocalizedText)

            cc.SortOrder = CustomerType.SortOrder
            cc.SortOrderSpecified = cc.SortOrder > 0

            For Each sl As GSupportedLanguage In languageList
                If Localization_FindConsumerCategoryLabel(Me, tcc, sl.LanguageCode, Label) Then
                    'Création d'un localizedtext pour chaque langue
                    LocalizedTexts.Add(New GDTACommon.LocalizedText(GGlobal.GetDTALanguageCode(sl.LanguageCode), Label))
                End If
            Next

            cc.Name = LocalizedTexts.ToArray()
            ConsumerCategories.Add(cc)
        Next tcc

        Return True
    End Function

    ''' <summary>
    ''' One category per catalogue price group, each with its own sort order and localized labels.
    ''' Never fails.
    ''' </summary>
    Private Function PublishPriceCategoryList(ByVal PriceCategoryList As GGenericCollection(Of GTmpPriceGroup), _
                                              ByVal languageList As List(Of GSupportedLanguage), _
                                              ByRef PriceCategories As List(Of GDTACommon.Category)) As Boolean
        Dim Label As String = ""

        For Each pg As GTmpPriceGroup In PriceCategoryList

            Dim pc As GDTACommon.Category
            pc = New GDTACommon.Category(pg.GetKey())

            'Compute names (=Price Group label)
            Dim LocalizedTexts As List(Of GDTACommon.LocalizedText)
            LocalizedTexts = New List(Of GDTACommon.LocalizedText)

            'Compute SortOrder
            pc.SortOrder = pg.SortOrder
            pc.SortOrderSpecified = pc.SortOrder > 0

            For Each sl As GSupportedLanguage In languageList
                If Localization_FindPriceCategoryLabel(Me, pg, sl.LanguageCode, Label) Then
                    'Création d'un localizedtext pour chaque langue
                    LocalizedTexts.Add(New GDTACommon.LocalizedText(GGlobal.GetDTALanguageCode(sl.LanguageCode), Label))
                End If
            Next

            pc.Name = LocalizedTexts.ToArray()
            PriceCategories.Add(pc)
        Next pg

        Return True
    End Function

    ''' <summary>
    ''' Produces attribute types in two passes. The first pass creates one type per more-info field,
    ''' chosen by its MIType. The second creates one type per string ID in AttributeTypeList.
    ''' More-info types with an unsupported MIType are skipped with a warning, and only a failed
    ''' info-list lookup returns False.
    ''' </summary>
    Private Function PublishAttributeTypeList(ByVal MoreInfoList As GGenericCollection(Of GTmpMoreInfo), _
                                              ByVal AttributeTypeList As GGenericCollection(Of String), _
                                              ByVal defaultLanguage As GDTACommon.LanguageCodeEnum, _
                                              ByVal languageList As List(Of GSupportedLanguage), _
                                              ByRef AttributeTypes As List(Of GDTACommon.AttributeType)) As Boolean

        Dim Label As String = ""
        Dim LocalizedTexts As New List(Of GDTACommon.LocalizedText)

        '-- More Infos Attribut Types
        For Each mi As GTmpMoreInfo In MoreInfoList
            Dim attrType As GDTACommon.AttributeType
            Select Case mi.MIType
                ' List more-infos become enum types. Their items are the info list's item codes,
                ' each named with its localized labels.
                Case GData.GDeclaration.EMoreInfoType.EMITList
                    '--Attributes de type StringAttributeType et Valeurs possibles = Item de Liste
                    attrType = New GDTACommon.EnumAttributeType
                    With CType(attrType, GDTACommon.EnumAttributeType)
                        Dim eal As List(Of GDTACommon.EnumAttributeItem)
                        eal = New List(Of GDTACommon.EnumAttributeItem)

                        Dim cItems As List(Of GInfoListItem) = New List(Of GInfoListItem)

                        If GGlobal.GDataGDGlobal_definst.GD.FindInfoListItems(mi.InfoList_CompanyCode, mi.InfoListCode, cItems) = False Then

                            ' The error is written straight into the global error object with this
                            ' class and method name and the more-info key, then the whole list
                            ' fails.
                            GGlobal.GBasicGBGlobal_definst.GB.Error.InitWithString("FindInfoListItems failed", GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType().Name, "PublishAttributeTypeList", mi.GetKey(), "", 0, "")

                            Return False
                        End If

                        For Each ili As GInfoListItem In cItems
                            Dim eai As GDTACommon.EnumAttributeItem
                            eai = New GDTACommon.EnumAttributeItem

                            eai.Value = New GDTACommon.StringAttributeValue(ili.Code.Value)

                            'Compute names (=le nom de la valeur pour chaque langue)
                            Dim lns As List(Of GDTACommon.LocalizedText)
                            lns = New List(Of GDTACommon.LocalizedText)
                            For Each sl As GSupportedLanguage In languageList
                                If Localization_FindInfoListItemLabel(Me, ili, sl.LanguageCode, Label) Then
                                    lns.Add(New GDTACommon.LocalizedText(GGlobal.GetDTALanguageCode(sl.LanguageCode), Label))
                                End If
                            Next
                            eai.Name = lns.ToArray()

                            eal.Add(eai)
                        Next ili

                        .EnumAttributeItems = eal.ToArray()
                    End With
                Case GData.GDeclaration.EMoreInfoType.EMITText
                    '--StringAttributeType avec Format via regular expression
                    attrType = New GDTACommon.StringAttributeType
                    With CType(attrType, GDTACommon.StringAttributeType)
                        ' Text more-infos carry their stored regular expression as the value
                        ' format.
                        .RegularExpression = mi.RegExp.Value
                    End With
                Case GData.GDeclaration.EMoreInfoType.EMITBoolean
                    attrType = New GDTACommon.BooleanAttributeType

                Case GData.GDeclaration.EMoreInfoType.EMITDate
                    attrType = New GDTACommon.DateAttributeType

                Case GData.GDeclaration.EMoreInfoType.EMITDateTime
                    attrType = New GDTACommon.DateTimeAttributeType

                Case GData.GDeclaration.EMoreInfoType.EMITLong
                    attrType = New GDTACommon.LongAttributeType

                    With CType(attrType, GDTACommon.LongAttributeType)

                        ' Each bound's Specified flag is the Boolean result of GMoreInfo.GetValue
                        ' for the stored text. The same pattern is used for the long, unsigned
                        ' long and integer cases.
                        .MaxIncludedSpecified = GMoreInfo.GetValue(mi.MaxValue.Value, .MaxIncluded)
                        .MinIncludedSpecified = GMoreInfo.GetValue(mi.MinValue.Value, .MinIncluded)

                    End With

                Case GData.GDeclaration.EMoreInfoType.EMITUlong
                    attrType = New GDTACommon.UnsignedLongAttributeType

                    With CType(attrType, GDTACommon.UnsignedLongAttributeType)
                        .MaxIncludedSpecified = GMoreInfo.GetValue(mi.MaxValue.Value, .MaxIncluded)
                        .MinIncludedSpecified = GMoreInfo.GetValue(mi.MinValue.Value, .MinIncluded)
                    End With

                Case GData.GDeclaration.EMoreInfoType.EMITInteger
                    attrType = New GDTACommon.IntAttributeType
                    With CType(attrType, GDTACommon.IntAttributeType)
                        .MaxIncludedSpecified = GMoreInfo.GetValue(mi.MaxValue.Value, .MaxIncluded)
                        .MinIncludedSpecified = GMoreInfo.GetValue(mi.MinValue.Value, .MinIncluded)
                    End With

                ' Continue For skips the ID, name and Add steps below, so an unsupported type
                ' produces no attribute type at all.
                Case Else
                    InitWarning(EPublishMessages.EMoreInfoTypeNotManaged, _
                                mi.GetKey(), System.Reflection.MethodBase.GetCurrentMethod.Name)
                    Continue For
            End Select

            attrType.Id = mi.GetKey()

            LocalizedTexts = New List(Of GDTACommon.LocalizedText)
            For Each sl As GSupportedLanguage In languageList
                If Localization_FindMoreInfoLabel(Me, mi, sl.LanguageCode, Label) Then
                    'Create a localizedtext for each language
                    LocalizedTexts.Add(New GDTACommon.LocalizedText(GGlobal.GetDTALanguageCode(sl.LanguageCode), Label))
                End If
            Next
            attrType.Name = LocalizedTexts.ToArray()

            AttributeTypes.Add(attrType)
        Next

        '--Product Attribute Types
        For Each s As String In AttributeTypeList
            ' Second pass. The IDs produced by GetAttributeTypeId map to fixed types with English
            ' descriptions, and "PosInt" and "PosDecimal" get a lower bound of 0 and no upper
            ' bound. "PrintingAttribute" is a described string type, and any other ID becomes a
            ' plain string type with no description.
            Dim attrType As GDTACommon.AttributeType
            Select Case s
                Case Me.GetAttributeTypeId(GDTAProperty.TypeEnum.EInteger)
                    attrType = New GDTACommon.IntAttributeType
                    With CType(attrType, GDTACommon.IntAttributeType)
                        .MinIncluded = 0
                        .MinIncludedSpecified = True
                        .MaxIncludedSpecified = False
                        .Description = Localization_GetLocalizedTexts(languageList, "A simple positive integer")
                    End With
                Case Me.GetAttributeTypeId(GDTAProperty.TypeEnum.EDecimal)
                    attrType = New GDTACommon.DecimalAttributeType
                    With CType(attrType, GDTACommon.DecimalAttributeType)
                        .MinIncluded = New Decimal(0)
                        .MinIncludedSpecified = True
                        .MaxIncludedSpecified = False
                        .Description = Localization_GetLocalizedTexts(languageList, "A simple positive decimal")
                    End With
                Case Me.GetAttributeTypeId(GDTAProperty.TypeEnum.EBoolean)
                    attrType = New GDTACommon.BooleanAttributeType
                    attrType.Description = Localization_GetLocalizedTexts(languageList, "A simple boolean")
                Case Me.GetAttributeTypeId(GDTAProperty.TypeEnum.EString)
                    attrType = New GDTACommon.StringAttributeType
                    attrType.Description = Localization_GetLocalizedTexts(languageList, "A simple string")
                Case "PrintingAttribute"
                    attrType = New GDTACommon.StringAttributeType
                    attrType.Description = Localization_GetLocalizedTexts(languageList, "A string for printing attributes")
                Case Else
                    attrType = New GDTACommon.StringAttributeType
            End Select
            attrType.Id = s
            ' The name is the ID itself, repeated for every language.
            attrType.Name = Localization_GetLocalizedTexts(languageList, s)

            AttributeTypes.Add(attrType)
        Next s

        Return True
    End Function

    ''' <summary>
    ''' Fills one DTA product from its temporary product. For each ticket–price-group it adds a
    ''' calculation setting, a price map with its price list, and attributes; it then sets nature,
    ''' flags, sort order, category IDs, tax and name. Merchandise products also get
    ''' additional-product items and an issue validity period. Ticket products get media, contact,
    ''' photo, depot, coding, printing, validity category and print-mask data. Any failing sub-step
    ''' returns False.
    ''' </summary>
    Private Function PublishProduct(ByVal productTMP As GTmpProduct, _
                                    ByVal languageList As List(Of GSupportedLanguage), _
                                    ByVal defaultLanguage As GData.GDeclaration.EListLanguage, _
                                    ByVal defaultCalculationSetting As GDTACommon.CalculationSetting, _
                                    ByVal PrintingAttributeList As GGenericCollection(Of String), _
                                    ByRef productDTA As GDTACommon.Product) As Boolean

        MLog.LogTitle("Publish product " & productTMP.GetKey())

        Dim bOK As Boolean
        Dim Label As String = ""

        With productDTA

            '--Calculation setting
            Dim calculationSettings As New List(Of GDTACommon.CalculationSetting)

            '--Price map 
            Dim priceMaps As New List(Of GDTACommon.PriceMap)

            '--Attributes
            Dim attributes As New List(Of GDTACommon.AttributeMapItem)

            '--Ticket Production Groups
            For Each tpg As GTmpTicketPriceGroup In productTMP.TicketPriceGroupList

                bOK = PublishProduct_CalculationSettings(tpg, defaultCalculationSetting, calculationSettings)
                If bOK = False Then Return False

                bOK = PublishProduct_PriceMap(tpg, languageList, priceMaps)
                If bOK = False Then Return False

                bOK = PublishProduct_AttributeMap(tpg, languageList, PrintingAttributeList, productTMP, attributes)
                If bOK = False Then Return False

            Next tpg

            ' The arrays are built after the loop, so all price groups of the product share one
            ' CalculationSettings, one PriceMaps and one Attributes array.
            .CalculationSettings = calculationSettings.ToArray()
            .PriceMaps = priceMaps.ToArray()
            .Attributes = attributes.ToArray()

            'Specifie si c'est un Produit DEPOT
            .Nature = IIf(productTMP.IsDeposit, GDTACommon.ProductNatureEnum.KEYCARD_DEPOSIT, GDTACommon.ProductNatureEnum.OTHER)
            ' Nature is KEYCARD_DEPOSIT for deposits and OTHER otherwise, but it is flagged as
            ' specified only for deposits.
            .NatureSpecified = productTMP.IsDeposit

            'BAR AUTOMATIC_RECEIPT
            .AutomaticReceipt = productTMP.AutomaticReceipt

            .IsAdditionalProductOnly = productTMP.IsAdditionalProductOnly

            '--Seqence number
            .SortOrder = productTMP.SortOrder
            .SortOrderSpecified = productTMP.SortOrderSpecified

            'ConsumerCategoryIds, PriceCategoryIds, ProductCategoryId, TaxRateId
            Dim consumerCategories As New List(Of String)
            ' The category IDs are the keys collected by PrepareProduct. PublishCatalog checks
            ' deposit products against the length of this price category list.
            For Each cc As GTmpKey In productTMP.ConsumerCategoryList
                consumerCategories.Add(cc.GetKey())
            Next

            Dim priceCategories As New List(Of String)
            For Each pg As GTmpKey In productTMP.PriceCategoryList
                priceCategories.Add(pg.GetKey())
            Next

            .ConsumerCategoryIds = consumerCategories.ToArray()
            .PriceCategoryIds = priceCategories.ToArray()
            .ProductCategoryId = productTMP.ProductCategory.GetKey()
            .TaxRateId = productTMP.Tax.GetKey()

            'Name
            Dim localizedTexts As List(Of GDTACommon.LocalizedText) = New List(Of GDTACommon.LocalizedText)
            For Each sl As GSupportedLanguage In languageList
                ' The name comes from the ticket of the product's first ticket–price-group.
                ' PrepareProduct adds an entry right after creating each product, so the first
                ' entry always exists.
                If Localization_FindProductLabel(Me, productTMP.TicketPriceGroupList(1).Ticket, sl.LanguageCode, Label) Then
                    'Create a localizedtext for each language
                    localizedTexts.Add(New GDTACommon.LocalizedText(GGlobal.GetDTALanguageCode(sl.LanguageCode), Label))
                End If
            Next
            .Name = localizedTexts.ToArray()

        End With

        '--Additional Products type
        If TypeOf productDTA Is GDTACommon.MerchandizeProduct Then
            ' Additional-product items from all price groups are merged into one list. An empty
            ' list leaves the property unset.
            With CType(productDTA, GDTACommon.MerchandizeProduct)

                '--Additional products items
                Dim addProdItems As List(Of GDTACommon.AdditionalProductItemMapItem)
                addProdItems = New List(Of GDTACommon.AdditionalProductItemMapItem)

                For Each tpg As GTmpTicketPriceGroup In productTMP.TicketPriceGroupList
                    bOK = PublishProduct_AdditionalProductItems(tpg, addProdItems)
                    If bOK = False Then
                        Return False
                    End If
                Next tpg

                If addProdItems.Count > 0 Then
                    .AdditionalProductItems = addProdItems.ToArray()
                End If

                ' Set from the product's validity calendar ID. PrepareProduct fills that ID only
                ' for OPOS publishing of tickets that have a calendar code.
                .IssueValidityPeriodId = productTMP.ValidityCalendarId

            End With 'Additional Product 
        End If

        '--Ticket Product 
        If TypeOf productDTA Is GDTACommon.TicketProduct Then
            ' OPOS ticket products default to the "KEYCARD" media ID, the same ID
            ' PublishTicketMedia handles as a keycard.
            With CType(productDTA, GDTACommon.TicketProduct)

                'OPOS : cas du FORMAT OPOS On indique le code media du Keycard (fixe en dur dans le référentiel)
                If IsOposPublishing() = True Then .DefaultTicketMediaId = "KEYCARD"

                .ContactRequired = productTMP.IsContactRequired
                .PhotoRequired = productTMP.IsPhotoRequired
                ' A depot is possible only when the product allows it and the partner contract
                ' allows depots.
                .DepotPossible = productTMP.IsDepotAllowed And __pc.DepotAllowed.Value

                .Coding = productTMP.IsControlled
                .Printing = productTMP.IsPrintable
                .ValidityCategoryId = productTMP.ValidityCategory.GetKey()

                'OPOS : Affectation des printMasks pour OPOS
                Dim tpms As New List(Of GDTACommon.PrintMaskMapItem)
                ' Sale and cancellation print masks from every price group are merged. The map is
                ' set only when at least one exists.
                For Each tpg As GTmpTicketPriceGroup In productTMP.TicketPriceGroupList
                    PublishProduct_PrintMaskMap(tpg, tpms)
                Next tpg
                If tpms.Count > 0 Then
                    .PrintMaskMap = tpms.ToArray()
                End If

            End With
        End If

        Return True
    End Function

    ''' <summary>
    ''' Adds one calculation setting keyed by the ticket's consumer category and the price group.
    ''' The rule comes from MCurrency.GetCalculationRule for the ticket. Never fails.
    ''' </summary>
    Private Function PublishProduct_CalculationSettings(ByVal tpg As GTmpTicketPriceGroup, _
            ByVal defaultCalculationSetting As GDTACommon.CalculationSetting, _
            ByRef CalculationSettings As List(Of GDTACommon.CalculationSetting)) As Boolean

        Dim cs As New GDTACommon.CalculationSetting

        MLog.Log(TraceLevel.Info, "PublishProduct_CalculationSettings")

        With cs
            .ConsumerCategoryId = tpg.Ticket.GetConsumerCategoryKey.GetKey()
            .PriceCategoryId = tpg.PriceGroup.GetKey()
            .CalculationRule = MCurrency.GetCalculationRule(tpg.Ticket)
            .CalculationRuleSpecified = True
        End With

        CalculationSettings.Add(cs)

        Return True
    End Function

    ''' <summary>
    ''' Collects the catalogue's time periods. It first adds one TimeRange per distinct price period
    ''' across all ticket–price-groups, then each publishable validity period not already present.
    ''' tpList is keyed by period key, so a period shared by several products is published once.
    ''' Fails on the first price period that is too short.
    ''' </summary>
    Private Function PublishTimePeriods(ByVal CatalogTMP As GTmpCatalog, _
                                        ByVal languageList As List(Of GSupportedLanguage), _
                                        ByRef TimePeriods As List(Of GDTACommon.TimePeriod)) As Boolean

        'uniquely represents the price period in the PriceMap element
        Dim tpList As New GGenericCollection(Of String)

        '-- Periodes de prix
        For Each tpg As GTmpTicketPriceGroup In CatalogTMP.TicketPriceGroupList
            ' PricePeriodList is keyed by date. The period's own key is what links it to the price
            ' list items built by PublishProduct_PriceMap.
            For Each tpg_pp As KeyValuePair(Of Date, MPricing.GPricePeriod) In tpg.PricePeriodList

                Dim pp As MPricing.GPricePeriod = tpg_pp.Value

                If tpList.ExistItem(pp.GetKey()) = False Then

                    'On associe une clé avec la period pour ne pas la republier en double
                    tpList.Add(pp.ToString(), pp.GetKey(), Nothing, Nothing)

                    ' When IsDayEgalTo reports the end on the same day as the start, the
                    ' hour-of-day difference must be at least 20. Example: 08:00 to 17:00 gives 9
                    ' and fails with EPeriodTooShort, while 00:00 to 23:59 gives 23 and passes.
                    ' Periods over several days are not checked.
                    If pp.EndDate.IsDayEgalTo(pp.StartDate) AndAlso pp.EndDate.Value.Hour - pp.StartDate.Value.Hour < 20 Then

                        InitError(EPublishMessages.EPeriodTooShort, _
                              pp.StartDate.DateFormatString, _
                              System.Reflection.MethodBase.GetCurrentMethod.Name)

                        Return False
                    End If

                    Dim timeRange As New GDTACommon.TimeRange
                    timeRange.Id = pp.GetKey()
                    timeRange.Start = pp.StartDate.Value
                    timeRange.End = pp.EndDate.Value

                    'Compute names (=Time Range)
                    timeRange.Name = Localization_GetLocalizedTexts(languageList, "TimeRange " & pp.GetKey())
                    TimePeriods.Add(timeRange)
                End If
            Next

        Next tpg

        '--Périodes de validité
        For Each p As GTmpTimePeriod In CatalogTMP.ValidityPeriodList
            ' Validity periods use the same key set, so a validity period whose key matches a
            ' price period is skipped. Periods marked not publishable by PrepareValidityPeriod are
            ' skipped too.
            If p.Publishable AndAlso tpList.ExistItem(p.GetKey()) = False Then

                ' The period's previous Id is stored as the collection value. The Id and Name of
                ' the shared period object are then overwritten in place with its key.
                tpList.Add(p.Period.Id, p.GetKey(), Nothing, Nothing)
                p.Period.Id = p.GetKey()
                p.Period.Name = Localization_GetLocalizedTexts(languageList, "Issuing period " & p.GetKey())

                'Add Validity time Periods
                TimePeriods.Add(p.Period)
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Builds the price map for one ticket–price-group and its matching price list. Each price
    ''' period becomes a price list item in the main currency. The list is named "&lt;key&gt;_Price"
    ''' in every language, is valid for the configured season, and is kept in _priceLists so
    ''' PublishCatalog can attach it. The map refers to the list by its ID.
    ''' </summary>
    Private Function PublishProduct_PriceMap(ByVal tpg As GTmpTicketPriceGroup, _
                                             ByVal languageList As List(Of GSupportedLanguage), _
                                             ByRef PriceMaps As List(Of GDTACommon.PriceMap)) As Boolean
        'create a priceMap tag
        Dim pm As New GDTACommon.PriceMap

        With pm
            .ConsumerCategoryId = tpg.Ticket.GetConsumerCategoryKey.GetKey()
            .PriceCategoryId = tpg.PriceGroup.GetKey()
            .Mode = GDTACommon.CalculationModeEnum.PRE_SALES
        End With

        MLog.Log(TraceLevel.Info, "PublishProduct_PriceMap")

        'Create a priceListItem for each time period
        Dim pliList As New List(Of GDTACommon.PriceListItem)
        For Each tpg_pp As KeyValuePair(Of Date, MPricing.GPricePeriod) In tpg.PricePeriodList

            Dim pli As New GDTACommon.PriceListItem
            With pli
                ' TimePeriodId is the same period key that PublishTimePeriods uses as the
                ' TimeRange Id. That shared key is what links each item to a published time range.
                .TimePeriodId = tpg_pp.Value.GetKey()

                'Will declare that priceListItem could be aggregated
                .Quantity = 1
                .QuantitySpecified = True

                'Will declare that it should be the top most priority price 
                .Priority = 1

                'Specify the price
                Dim m As New GDTACommon.Money
                ' The stored price is converted to Decimal. Example: a stored 45.5 gives an Amount
                ' of 45.5 with the main currency's code.
                m.Amount = CDec(tpg_pp.Value.Price.Value)

                m.CurrencyCode = MCurrency.GetCurrency(GGlobal.GDataGDGlobal_definst.GD.MainCurrency).CurrencyCode
                .UnitPrice = m
            End With
            pliList.Add(pli)
        Next

        '-- création du PriceList
        Dim priceListsLink As New List(Of String)
        Dim pl As New GDTACommon.PriceList
        With pl
            ' Example: a ticket–price-group with key K gives a list whose ID and every localized
            ' name are "K_Price".
            .Id = tpg.GetKey() & "_Price"

            .IsTemplate = False

            '-- name
            Dim priceLabels As New List(Of GDTACommon.LocalizedText)
            For Each slang As GSupportedLanguage In languageList
                priceLabels.Add(New GDTACommon.LocalizedText(GGlobal.GetDTALanguageCode(slang.LanguageCode), tpg.GetKey() & "_Price"))
            Next
            .Name = priceLabels.ToArray()

            .Type = GDTACommon.PriceTypeEnum.PRICE

            .ValidityEndDate = GGlobal.GDataGDGlobal_definst.GD.GDConfig.EndDate.Value
            .ValidityEndDateSpecified = True
            .ValidityStartDate = GGlobal.GDataGDGlobal_definst.GD.GDConfig.StartDate.Value
            .ValidityStartDateSpecified = True

            .PriceListItem = pliList.ToArray()
        End With

        'Retain the price list and add a pricelistId to the priceMap
        priceListsLink.Add(pl.Id)
        _priceLists.Add(pl)

        pm.PriceListId = priceListsLink.ToArray()
        PriceMaps.Add(pm)

        Return True
    End Function

    'Attributes
    Private Function PublishProduct_AttributeMap(ByVal tpg As GTmpTicketPriceGroup, _
                                                 ByVal languageList As List(Of GSupportedLanguage), _
                                                 ByVal PrintingAttributeList As GGenericCollection(Of String), _
                                                 ByVal productTMP As GTmpProduct, _
                                                 ByRef Attributes As List(Of GDTACommon.AttributeMapItem)) As Boolean
        ' Adds the attributes of one ticket–price-group, each keyed by its consumer category and
        ' price group. These are fixed print attributes, variable more-info attributes other than
        ' photos, permissions converted by value type, PaperTicket and NoCoding markers for paper
        ' tickets, and an IsDeposit marker for deposits. Every group also gets a variable PRULE
        ' string with an empty value. Fails only on a permission with an unexpected type.
        MLog.Log(TraceLevel.Info, "PublishProduct_AttributeMap")

        '-- Print Attributes
        For Each s As String In tpg.PrintAttributes
            ' Print attributes use the shared "PrintingAttribute" type that PublishCatalog
            ' registers when printing attributes exist. The name is the attribute text in every
            ' language, and the value comes from MPrinting for this group.
            Dim attrMapKey As New GDTACommon.AttributeMapItemKey(tpg.Ticket.GetConsumerCategoryKey.GetKey(), tpg.PriceGroup.GetKey())
            Dim attrMapValue As New GDTACommon.AttributeMapItemValue

            attrMapValue.Attribute = New GDTACommon.Attribute
            With attrMapValue.Attribute
                .AttributeTypeId = "PrintingAttribute"
                .Category = GDTACommon.AttributeCategoryEnum.Any
                .Name = Localization_GetLocalizedTexts(languageList, s)
                .IsVariable = False
                .Value = MPrinting.GetAttributeValue(s, tpg)
                .Key = s
            End With

            Attributes.Add(New GDTACommon.AttributeMapItem(attrMapKey, attrMapValue))
        Next

        '-- More Infos : On ajoute tous les MoreInfos
        For Each mimpg As GTmpMoreInfo In tpg.MoreInfoList

            Dim attrMapKey As New GDTACommon.AttributeMapItemKey(tpg.Ticket.GetConsumerCategoryKey.GetKey(), tpg.PriceGroup.GetKey())
            Dim attrMapValue As New GDTACommon.AttributeMapItemValue

            attrMapValue.Attribute = New GDTACommon.Attribute
            With attrMapValue.Attribute

                ' The more-info key serves as both type ID and key. This matches the IDs that
                ' PublishAttributeTypeList gives to more-info types.
                .AttributeTypeId = mimpg.GetKey()
                .Category = GDTACommon.AttributeCategoryEnum.Any
                .IsVariable = True
                .Key = mimpg.GetKey()

                'Computing Attribute Sort Order = MoreInfoPG_SortOrder
                .SortOrder = mimpg.SortOrder
                .SortOrderSpecified = (.SortOrder > 0)
            End With

            ' Photo more-infos are not published as attributes. PrepareProduct_MoreInfo turns them
            ' into the product's PhotoRequired value instead.
            If mimpg.MIType <> GData.GDeclaration.EMoreInfoType.EMITPhoto Then
                Attributes.Add(New GDTACommon.AttributeMapItem(attrMapKey, attrMapValue))
            End If
        Next mimpg

        '-- Permissions
        For Each perm As GDTAProperty In tpg.PermissionProperties
            Dim attrMapKey As New GDTACommon.AttributeMapItemKey(tpg.Ticket.GetConsumerCategoryKey.GetKey(), tpg.PriceGroup.GetKey())
            Dim attrMapValue As New GDTACommon.AttributeMapItemValue

            attrMapValue.Attribute = New GDTACommon.Attribute
            With attrMapValue.Attribute

                'Computing Attribute Value
                Select Case perm.Type
                    ' perm.Value is converted with CStr semantics, CInt, CDec or CBool. A value
                    ' that does not convert throws, and the exception reaches the Try block in
                    ' Publish.
                    Case GDTAProperty.TypeEnum.EString
                        .Value = New GDTACommon.StringAttributeValue(perm.Value)

                    Case GDTAProperty.TypeEnum.EInteger
                        .Value = New GDTACommon.IntAttributeValue(CInt(perm.Value))

                    Case GDTAProperty.TypeEnum.EDecimal
                        .Value = New GDTACommon.DecimalAttributeValue(CDec(perm.Value))

                    Case GDTAProperty.TypeEnum.EBoolean
                        .Value = New GDTACommon.BooleanAttributeValue(CBool(perm.Value))

                    Case Else
                        InitError("Unexpected AttributeType", _
                            perm.Type.ToString, _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
                        Return False
                End Select

                'Computing Attribut Type ID
                .AttributeTypeId = GetAttributeTypeId(perm.Type)

                'Compute Category
                .Category = GetAttributeCategory(perm)

                'Compute names (=Key is in english)
                .Name = Localization_GetLocalizedTexts(languageList, perm.Key)

                .IsVariable = False

                .Key = perm.Key
            End With

            'Add to attributeMap list
            Attributes.Add(New GDTACommon.AttributeMapItem(attrMapKey, attrMapValue))
        Next perm

        ' Paper tickets get two fixed string attributes, PaperTicket and NoCoding. For each, the
        ' key, name and value are the same text.
        If productTMP.IsPaperTicket = True Then
            Dim attrMapKey As GDTACommon.AttributeMapItemKey
            Dim attrMapValue As GDTACommon.AttributeMapItemValue

            attrMapKey = New GDTACommon.AttributeMapItemKey(tpg.Ticket.GetConsumerCategoryKey.GetKey(), tpg.PriceGroup.GetKey())
            attrMapValue = New GDTACommon.AttributeMapItemValue
            attrMapValue.Attribute = New GDTACommon.Attribute
            With attrMapValue.Attribute
                .AttributeTypeId = GetAttributeTypeId(GDTAProperty.TypeEnum.EString)
                .Category = GDTACommon.AttributeCategoryEnum.Any
                .Name = Localization_GetLocalizedTexts(languageList, "PaperTicket")
                .IsVariable = False
                .Value = New GDTACommon.StringAttributeValue("PaperTicket")
                .Key = "PaperTicket"
            End With
            Attributes.Add(New GDTACommon.AttributeMapItem(attrMapKey, attrMapValue))

            attrMapValue = New GDTACommon.AttributeMapItemValue
            attrMapValue.Attribute = New GDTACommon.Attribute
            With attrMapValue.Attribute
                .AttributeTypeId = GetAttributeTypeId(GDTAProperty.TypeEnum.EString)
                .Category = GDTACommon.AttributeCategoryEnum.Any
                .Name = Localization_GetLocalizedTexts(languageList, "NoCoding")
                .IsVariable = False
                .Value = New GDTACommon.StringAttributeValue("NoCoding")
                .Key = "NoCoding"
            End With
            Attributes.Add(New GDTACommon.AttributeMapItem(attrMapKey, attrMapValue))
        End If

        ' Deposit products get a Boolean IsDeposit attribute with the value True.
        If productTMP.IsDeposit = True Then
            Dim attrMapKey As GDTACommon.AttributeMapItemKey
            Dim attrMapValue As GDTACommon.AttributeMapItemValue

            attrMapKey = New GDTACommon.AttributeMapItemKey(tpg.Ticket.GetConsumerCategoryKey.GetKey(), tpg.PriceGroup.GetKey())
            attrMapValue = New GDTACommon.AttributeMapItemValue
            attrMapValue.Attribute = New GDTACommon.Attribute
            With attrMapValue.Attribute
                .AttributeTypeId = GetAttributeTypeId(GDTAProperty.TypeEnum.EBoolean)
                .Category = GDTACommon.AttributeCategoryEnum.Any
                .Name = Localization_GetLocalizedTexts(languageList, "IsDeposit")
                .IsVariable = False
                .Value = New GDTACommon.BooleanAttributeValue(True)
                .Key = "IsDeposit"
            End With
            Attributes.Add(New GDTACommon.AttributeMapItem(attrMapKey, attrMapValue))
        End If


        ' PRULE is added to every ticket–price-group with an empty string value and is marked as
        ' variable.
        Dim attrMapKey5 As New GDTACommon.AttributeMapItemKey(tpg.Ticket.GetConsumerCategoryKey.GetKey(), tpg.PriceGroup.GetKey())
        Dim attrMapValue5 As New GDTACommon.AttributeMapItemValue

        attrMapValue5.Attribute = New GDTACommon.Attribute
        With attrMapValue5.Attribute

            .AttributeTypeId = GetAttributeTypeId(GDTAProperty.TypeEnum.EString)
            .Category = GDTACommon.AttributeCategoryEnum.Any
            .Name = Localization_GetLocalizedTexts(languageList, "PRULE")
            .IsVariable = True
            .Value = New GDTACommon.StringAttributeValue("")
            .Key = "PRULE"
        End With
        Attributes.Add(New GDTACommon.AttributeMapItem(attrMapKey5, attrMapValue5))

        Return True
    End Function

    ''' <summary>
    ''' Permissions with no category map to Any; every other category maps to Permission.
    ''' </summary>
    Private Function GetAttributeCategory(ByVal ControlProperty As GSDControl.GDTAProperty) As GDTACommon.AttributeCategoryEnum
        Select Case ControlProperty.Category
            Case GSDControl.GDTAProperty.CategoryEnum.ENone
                Return GDTACommon.AttributeCategoryEnum.Any

            Case Else
                Return GDTACommon.AttributeCategoryEnum.Permission
        End Select
    End Function

    ''' <summary>
    ''' Maps a permission value type to the attribute type ID used across the catalogue: "String",
    ''' "PosInt", "PosDecimal" or "Boolean". Any other type records an error and returns an empty
    ''' string, and the caller continues with that value.
    ''' </summary>
    Private Function GetAttributeTypeId(ByVal type As GSDControl.GDTAProperty.TypeEnum) As String
        Select Case type
            Case GSDControl.GDTAProperty.TypeEnum.EString
                Return "String"

            Case GSDControl.GDTAProperty.TypeEnum.EInteger
                Return "PosInt"

            Case GSDControl.GDTAProperty.TypeEnum.EDecimal
                Return "PosDecimal"

            Case GSDControl.GDTAProperty.TypeEnum.EBoolean
                Return "Boolean"

            Case Else
                InitError("Unexpected attributeType", _
                    type.ToString, _
                    System.Reflection.MethodBase.GetCurrentMethod.Name)
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Turns the linked tickets of one ticket–price-group into additional-product items, one per
    ''' linked product key. Each new item gets its print masks, issue-on-same-ticket flag, product
    ''' ID, quantity and usage type. It is added to the output keyed by the group's consumer
    ''' category and price group. Never fails.
    ''' </summary>
    Private Function PublishProduct_AdditionalProductItems(ByVal tpg As GTmpTicketPriceGroup, _
                                                           ByRef AdditionalProductItems As List(Of GDTACommon.AdditionalProductItemMapItem)) As Boolean

        Dim apimvList As New GBasic.GGenericCollection(Of GDTACommon.AdditionalProductItemMapItemValue)

        MLog.Log(TraceLevel.Info, "PublishProduct_AdditionalProductItems")
        For Each ap As GTmpLinkedTicket In tpg.LinkedTicketList
            Dim apimv As GDTACommon.AdditionalProductItemMapItemValue
            'Check if the product to the Additional Product Items is already exist else create a new one
            apimv = apimvList.FindItem(ap.GetProductKey.GetKey())
            ' apimvList is local to this call, so items are merged by product key only within one
            ' price group.
            If apimv Is Nothing Then
                apimv = New GDTACommon.AdditionalProductItemMapItemValue
                apimv.AdditionalProductItem = New GDTACommon.AdditionalProductItem()
                With apimv.AdditionalProductItem
                    Dim prms As New List(Of GDTACommon.PrintMaskMapItem)
                    Me.PublishAdditionalProduct_PrintMaskMap(ap, tpg.PriceGroup, prms)
                    If prms.Count > 0 Then
                        .PrintMaskMap = prms.ToArray()
                    End If
                    .IssueOnSameTicket = ap.IssueOnSameTicket
                    .ProductId = ap.GetProductKey.GetKey()
                    .Quantity = CType(ap.LinkedQuantity, ULong)

                    '--Usage 
                    Select Case ap.lOptional
                        ' A link type outside these three leaves UsageType at its default value.
                        Case GData.GDeclaration.ELinkTicketType.ELTTMandatory
                            .UsageType = GDTACommon.AdditionalProductUsageEnum.Mandatory

                        Case GData.GDeclaration.ELinkTicketType.ELTTOptional
                            .UsageType = GDTACommon.AdditionalProductUsageEnum.Optional

                        Case GData.GDeclaration.ELinkTicketType.ELTTRecommended
                            .UsageType = GDTACommon.AdditionalProductUsageEnum.Recommended
                    End Select
                End With

                'Put into the collection
                apimvList.Add(apimv, ap.GetProductKey.GetKey(), Nothing, Nothing)

                'Add an additionalProductItemMapItem
                AdditionalProductItems.Add(New GDTACommon.AdditionalProductItemMapItem(tpg.Ticket.GetConsumerCategoryKey.GetKey(), _
                                                                                        tpg.PriceGroup.GetKey(), apimv))
            End If

            'Add the consumer category match to the productId
            Dim consumerCategories As New List(Of String)
            ' Assigned for every linked ticket, including one merged into an existing item. The
            ' array holds only this linked ticket's consumer category.
            consumerCategories.Add(ap.GetConsumerCategoryKey.GetKey())
            apimv.AdditionalProductItem.ConsumerCategoryIds = consumerCategories.ToArray()
        Next ap

        Return True
    End Function

    ''' <summary>
    ''' Adds one map item per sale print mask, with usage Default, and one per cancellation print
    ''' mask, with usage Cancelation. Each is keyed by the ticket's consumer category, the price
    ''' group and the Keycard media type, and carries the mask and media IDs.
    ''' </summary>
    Private Sub PublishProduct_PrintMaskMap(ByVal tpg As GTmpTicketPriceGroup, _
                                            ByRef PrintMasks As List(Of GDTACommon.PrintMaskMapItem))

        Dim printMask As GDTACommon.PrintMaskMapItem

        MLog.Log(TraceLevel.Info, "PublishProduct_PrintMaskMap")

        'Publish the sale print masks
        For Each pm As GPrintmaskMapId In tpg.SalePrintMaskIds
            printMask = New GDTACommon.PrintMaskMapItem()
            printMask.Value = New GDTACommon.PrintMaskMapItemValue()
            printMask.Value.PrintMaskId = pm.PrintMaskId
            printMask.Value.TicketMediaId = pm.MediaId

            printMask.Key = New GDTACommon.PrintMaskMapItemKey()
            printMask.Key.ConsumerCategoryId = tpg.Ticket.GetConsumerCategoryKey.GetKey()
            printMask.Key.PriceCategoryId = tpg.PriceGroup.GetKey()
            printMask.Key.TicketMediaType = GDTACommon.TicketMediaTypeEnum.Keycard
            printMask.Key.PrintMaskUsage = GDTACommon.PrintMaskUsageEnum.Default
            PrintMasks.Add(printMask)
        Next pm

        'Publish the cancellation print masks
        For Each pm As GPrintmaskMapId In tpg.CancelPrintMaskIds
            printMask = New GDTACommon.PrintMaskMapItem()
            printMask.Value = New GDTACommon.PrintMaskMapItemValue()
            printMask.Value.PrintMaskId = pm.PrintMaskId
            printMask.Value.TicketMediaId = pm.MediaId

            printMask.Key = New GDTACommon.PrintMaskMapItemKey()
            printMask.Key.ConsumerCategoryId = tpg.Ticket.GetConsumerCategoryKey.GetKey()
            printMask.Key.PriceCategoryId = tpg.PriceGroup.GetKey()
            printMask.Key.TicketMediaType = GDTACommon.TicketMediaTypeEnum.Keycard
            printMask.Key.PrintMaskUsage = GDTACommon.PrintMaskUsageEnum.Cancelation
            PrintMasks.Add(printMask)
        Next pm
    End Sub

    ''' <summary>
    ''' Like the sale part of PublishProduct_PrintMaskMap, but for a linked ticket. Items are keyed
    ''' by the linked ticket's consumer category and the main entry's price group, always with usage
    ''' Default and the Keycard media type.
    ''' </summary>
    Private Sub PublishAdditionalProduct_PrintMaskMap(ByVal ap As GTmpLinkedTicket, _
                                                      ByVal PriceGroup As GTmpPriceGroup, _
                                                      ByRef PrintMasks As List(Of GDTACommon.PrintMaskMapItem))

        Dim printMask As GDTACommon.PrintMaskMapItem

        For Each pm As GPrintmaskMapId In ap.LPrintMaskIds
            printMask = New GDTACommon.PrintMaskMapItem()
            printMask.Value = New GDTACommon.PrintMaskMapItemValue()
            printMask.Value.PrintMaskId = pm.PrintMaskId
            printMask.Value.TicketMediaId = pm.MediaId

            printMask.Key = New GDTACommon.PrintMaskMapItemKey()
            printMask.Key.ConsumerCategoryId = ap.GetConsumerCategoryKey.GetKey()
            printMask.Key.PriceCategoryId = PriceGroup.GetKey()
            printMask.Key.TicketMediaType = GDTACommon.TicketMediaTypeEnum.Keycard
            printMask.Key.PrintMaskUsage = GDTACommon.PrintMaskUsageEnum.Default
            PrintMasks.Add(printMask)

        Next pm
    End Sub

#End Region

#Region "Publish Catalog Basic Data"

    ''' <summary>
    ''' Creates one ticket media per media ID in the catalogue. "KEYCARD" is an erasable keycard
    ''' (KC, erase intensity 50, standard erase mode), "PAPER" is a non-erasable media of undefined
    ''' type (PP), and any other ID is a non-erasable barcode (BC). Every media uses its ID as Id
    ''' and gets print intensity 60. Always returns True.
    ''' </summary>
    Private Function PublishTicketMedia(ByVal catalogTMP As GTmpCatalog, _
                                        ByVal languageList As List(Of GSupportedLanguage), _
                                        ByRef TicketMedias As List(Of GDTACommon.TicketMedia)) As Boolean

        Dim tm As GDTACommon.TicketMedia

        For Each strMedia As String In catalogTMP.MediaList
            tm = New GDTACommon.TicketMedia()
            Select Case strMedia
                Case "KEYCARD"
                    tm.Abbreviation = "KC"
                    tm.Name = Localization_GetLocalizedTexts(languageList, "Keycard")
                    tm.Erasable = True
                    tm.EraseIntensity = 50
                    tm.EraseMode = GDTACommon.TicketEraseModeEnum.Standard
                    tm.TicketMediaType = GDTACommon.TicketMediaTypeEnum.Keycard
                Case Else
                    tm.Erasable = False
                    If strMedia = "PAPER" Then
                        tm.TicketMediaType = GDTACommon.TicketMediaTypeEnum.Undefined
                        tm.Abbreviation = "PP"
                        tm.Name = Localization_GetLocalizedTexts(languageList, "Paper")
                    Else
                        tm.TicketMediaType = GDTACommon.TicketMediaTypeEnum.Barcode
                        tm.Abbreviation = "BC"
                        tm.Name = Localization_GetLocalizedTexts(languageList, "Barcode")
                    End If
            End Select
            tm.Id = strMedia
            tm.PrintIntensity = 60   'entier entre 0 = pas besoin d'encodage à 100 (très besoin)
            TicketMedias.Add(tm)
        Next strMedia

        Return True
    End Function

#End Region

#Region "Prepare Catalog Data"

    ''' <summary>
    ''' Reads the referential into the temporary catalogue. It deletes the contract's previously
    ''' published tickets, loads the contract, its cash desk model and the partner company, lists
    ''' the ticket–price-groups, and then prepares each one together with its linked tickets. Stops
    ''' at the first failure.
    ''' </summary>
    Private Function PrepareCatalogTMP(ByRef catalogTMP As GTmpCatalog) As Boolean
        'Read the referencial data and 
        'put the data of the catalog from the referential into the 2 following objects
        '
        '   _catalogTMP
        '       -> Contractor
        '       -> Les impressions 
        '       -> L'ensemble des produits dont les informations sont strictement éssentielles

        Dim bOK As Boolean

        '--PRODUCTS AVAILABLES POUR CE CONTRAT 

        '--Suppression des tickets déjà publiés
        bOK = __pc.DeleteAllPublishedTickets(False)
        ' Published tickets are deleted on every driver, before PrepareProduct_PublishedTicket
        ' adds this run's tickets.
        If bOK = False Then
            Return False
        End If

        catalogTMP.Contract = New GDta.GContract
        bOK = catalogTMP.Contract.Find(__pc.Contract_CompanyCode, __pc.Contract_Code)
        If bOK = False Then
            InitError(EPublishMessages.EContractNotFound, __pc.Contract_CompanyCode.Value & "-" & __pc.Contract_Code.Value, _
                   System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End If

        'Cash desk model
        catalogTMP.CashDeskModel = New GCashDeskModel()
        bOK = GGlobal.GDataGDGlobal_definst.GD.FindCashDeskModel(catalogTMP.Contract.CashDeskModelCompanyCode, _
                                          catalogTMP.Contract.CashDeskModelCode, catalogTMP.CashDeskModel)

        ' Only the error level is set here. The message is whatever FindCashDeskModel left in the
        ' global error.
        If bOK = False Then
            GGlobal.GBasicGBGlobal_definst.GB.Error.Level = GBasic.GDeclaration.EErrorLevel.ELError
            Return False
        End If

        If bOK Then
            ' The partner company, not the contract company, fills catalogTMP.Company. It later
            ' supplies the fallback access location and the company passed to MPricing.
            bOK = __proxy.GetCompany(__pc.Partner_CompanyCode.Value, catalogTMP.Company)
        End If

        Dim tpgList As New GBasic.GGenericCollection(Of GTmpTicketPriceGroup)
        If bOK Then
            bOK = GetTicketPriceGroups(catalogTMP.CashDeskModel, tpgList)
        End If

        If bOK Then
            ' Progress is sized to the number of ticket–price-groups, with one step per group.
            OnBeforePublishing(tpgList.Count)
            For Each tpg As GTmpTicketPriceGroup In tpgList

                OnPublishingStep()

                'Parcours des Produits et de leur informations essentielles 
                bOK = PrepareMainTicketPriceGroup(tpg, catalogTMP)
                If bOK = False Then
                    Return False
                End If
            Next tpg
        End If

        Return bOK
    End Function

    ''' <summary>
    ''' On SQL Server only, records the ticket as published for the contract. For an
    ''' access-controlled ticket it also stores each DTA property from the service as a published
    ''' property row, linked by the ticket's internal reference. Other drivers do nothing and return
    ''' True.
    ''' </summary>
    Private Function PrepareProduct_PublishedTicket(ByVal tpg As GTmpTicketPriceGroup, ByVal pv As GSDControl.GProductView) As Boolean

        Dim bOK As Boolean
        Dim pTicket As GPublishedTicket

        If GGDta.BaseType = GBasic.GDeclaration.EDBDriverType.GDBOSQLServer Then
            'Ajoute le ticket dans la table PublishedTicket 
            pTicket = tpg.GetPublishedTicket(__pc, pv)

            bOK = pTicket.AddNew(False)
            If bOK = False Then
                Return False
            End If

            'Si c'est un produit controlé
            If tpg.Ticket.IsControlled = True Then

                MLog.Log(TraceLevel.Info, "PrepareProduct_PublishedTicket: CurrentAccessControl.Connect")

                ' Connects with the contract company before reading the product's DTA properties,
                ' and reports a failed connection with its own message.
                Dim vv As GSDControl.ValidationView = CurrentAccessControl.Connect(__pc.Contract_CompanyCode.Value)

                If vv.Value = False Then
                    InitError("CurrentAccessControl.GetDTAProductProperties failed", _
                                tpg.Ticket.GetKey(), System.Reflection.MethodBase.GetCurrentMethod.Name)
                    Return False
                End If

                MLog.Log(TraceLevel.Info, "PrepareProduct_PublishedTicket: CurrentAccessControl.GetProductDTAProperties")
                Dim DTAPermissions As GSDControl.GCollectionDTAProperty = CurrentAccessControl.GetProductDTAProperties(tpg.GetProductFilter())

                If DTAPermissions Is Nothing Then
                    InitError("CurrentAccessControl.GetDTAProductProperties failed", _
                            tpg.Ticket.GetKey(), System.Reflection.MethodBase.GetCurrentMethod.Name)
                    Return False
                End If

                MLog.Log(TraceLevel.Verbose, DTAPermissions)

                ' One GPublishedProperty instance is reused for every row. Each AddNew writes the
                ' values set just before it.
                Dim pProp As New GPublishedProperty

                'Mise à jour la table PublishedProperty
                For Each curr As GSDControl.GDTAProperty In DTAPermissions
                    pProp.PublishedTicket_CompanyCode = __pc.Partner_CompanyCode
                    pProp.PublishedTicket_InternalRef.Value = pTicket.InternalRef.Value
                    pProp.PKey.Value = curr.Key
                    pProp.PValue.Value = curr.Value

                    If pProp.AddNew(False) = False Then
                        Return False
                    End If
                Next
            End If 'DATA ACCESS Control
        End If 'ACCESS DATABASE

        Return True
    End Function

    ''' <summary>
    ''' Lists every ticket, usage and price group combination the cash desk model can sell. For each
    ''' allowed price group, it runs one of four queries chosen by whether the price group has a
    ''' group code and whether the model lists group tickets. Each ticket row is expanded into one
    ''' entry per usage from MinUnit to MaxUnit. Fails when there is no allowed price group, when a
    ''' lookup or query fails, or when nothing is found.
    ''' </summary>
    Private Function GetTicketPriceGroups(ByVal cdm As GCashDeskModel, ByRef tpgList As GBasic.GGenericCollection(Of GTmpTicketPriceGroup)) As Boolean
        'Find product group availables for this partner
        'Find product availables to publish for these product group
        'Fill Ticket_TMP for each product to publish
        'Fill Catalog_TMP

        Dim PriceGroupList As GBasic.GCollectionGCodeAndCompany
        Dim bOK, bq As Boolean
        Dim PriceGroup As New GTmpPriceGroup
        Dim pgc As GBasic.GCodeAndCompany
        Dim groupTicketList As GBasic.GCollectionGCodeAndCompany = Nothing
        Dim rs As GBasic.GMDBResultSet
        Dim sQuery As String

        '-- Recherche des PG disponibles
        rs = Nothing

        'Liste des Produit de ventes
        groupTicketList = Nothing
        PriceGroupList = Nothing

        'recuperation des products rattachés au cashdeskModel 
        '(retourne un tuple CompanyCode,Code)
        bOK = cdm.GetGroupTicketList(groupTicketList)
        If bOK = False Then Return False

        bOK = cdm.GetAllowedPGList(PriceGroupList)
        If bOK = False Then Return False

        If bOK AndAlso PriceGroupList.Count = 0 Then
            InitError(EPublishMessages.ENoPublishablePriceGroup, cdm.Code.Value, _
                      System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End If

        For Each _pgc As GBasic.GCodeAndCompany In PriceGroupList
            pgc = _pgc

            bOK = __proxy.GetPriceGroup(New GTmpKey(pgc), PriceGroup)
            If bOK = False Then
                Return False
            End If

            Dim s_products As New GBasic.GBString
            Dim s_tickets As New GBasic.GBString

            ' No group code: with no model group tickets, the query takes every ticket of the
            ' price group's company. Otherwise it takes the distinct tickets in the model's group
            ' tickets of the GEO group type.
            If PriceGroup.Group_Code.Value = "" Then
                If groupTicketList.Count = 0 Then
                    sQuery = "SELECT T.CompanyCode, T.Code, T.MinUnit, T.MaxUnit"
                    sQuery = sQuery & " FROM Ticket as T"
                    sQuery = sQuery & " WHERE T.CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal()
                Else
                    sQuery = "SELECT DISTINCT T.CompanyCode, T.Code, T.MinUnit, T.MaxUnit"
                    sQuery = sQuery & " FROM GroupTicket as GT, Ticket as T"
                    sQuery = sQuery & " WHERE GT.Group_Type" & GGlobal.GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCGEO).VBtoSQLEgal()
                    sQuery = sQuery & groupTicketList.MakeSQLLimitEgal("GT.Group_Code", "GT.CompanyCode", False)
                    sQuery = sQuery & " AND T.Code = GT.Ticket_Code"
                    sQuery = sQuery & " AND T.MinUnit = GT.Ticket_MinUnit"
                End If
            Else
                ' With a group code and no model group tickets, the query takes the tickets in the
                ' price group's own group. Otherwise a ticket must belong both to one of the
                ' model's groups (A, through CashDeskModelGroup) and to the price group's group
                ' (B), matched on ticket code and minimum unit.
                If groupTicketList.Count = 0 Then
                    sQuery = "SELECT T.CompanyCode, T.Code, T.MinUnit, T.MaxUnit"
                    sQuery = sQuery & " FROM GroupTicket as GT, Ticket as T"
                    sQuery = sQuery & " WHERE GT.CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal()
                    sQuery = sQuery & " AND GT.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal()
                    sQuery = sQuery & " AND GT.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal()
                    sQuery = sQuery & " AND T.Code = GT.Ticket_Code"
                    sQuery = sQuery & " AND T.MinUnit = GT.Ticket_MinUnit"
                Else
                    '-- Search for Ticket usable in this PriceGroup
                    sQuery = "SELECT T.CompanyCode, T.Code, T.MinUnit, T.MaxUnit"
                    sQuery = sQuery & " FROM GroupTicket as A, GroupTicket as B, CashDeskModelGroup as CDMG, Ticket as T"
                    sQuery = sQuery & " WHERE CDMG.CashDeskModel_CompanyCode" & cdm.CompanyCode.VBtoSQLEgal()
                    sQuery = sQuery & " AND CDMG.CashDeskModel_Code" & cdm.Code.VBtoSQLEgal()
                    sQuery = sQuery & " AND CDMG.Group_CompanyCode=A.CompanyCode"
                    sQuery = sQuery & " AND CDMG.Group_Type=A.Group_Type"
                    sQuery = sQuery & " AND CDMG.Group_Code=A.Group_Code"

                    sQuery = sQuery & " AND A.CompanyCode=B.CompanyCode"
                    sQuery = sQuery & " AND A.Ticket_Code=B.Ticket_Code"
                    sQuery = sQuery & " AND A.Ticket_MinUnit=B.Ticket_MinUnit"

                    sQuery = sQuery & " AND B.CompanyCode" & PriceGroup.Group_CompanyCode.VBtoSQLEgal()
                    sQuery = sQuery & " AND B.Group_Type" & PriceGroup.Group_Type.VBtoSQLEgal()
                    sQuery = sQuery & " AND B.Group_Code" & PriceGroup.Group_Code.VBtoSQLEgal()
                    sQuery = sQuery & " AND T.Code = A.Ticket_Code"
                    sQuery = sQuery & " AND T.MinUnit = A.Ticket_MinUnit"
                End If
            End If

            ' rs is reused for every price group and closed after its rows have been read. A
            ' failed query stops the whole listing.
            bq = GGlobal.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(sQuery, rs)
            If bq Then

                Dim minU As Short
                Dim maxU As Short
                Do While rs.EOF = False
                    s_products.SQLToVB(rs.rdoColumns("CompanyCode"))
                    s_tickets.SQLToVB(rs.rdoColumns("Code"))
                    minU = CType(rs.rdoColumns("MinUnit").Value, Short)
                    maxU = CType(rs.rdoColumns("MaxUnit").Value, Short)

                    Dim i As Short
                    ' Each usage in the ticket's range becomes its own entry. Example: MinUnit 1
                    ' and MaxUnit 3 give usages 1, 2 and 3, each with MinUnit 1.
                    For i = minU To maxU
                        Dim t As New GTmpTicket
                        t.CompanyCode.Value = s_products.Value
                        t.Code.Value = s_tickets.Value
                        t.MinUnit = minU
                        t.Usage = i

                        Dim tpg As New GTmpTicketPriceGroup(t, PriceGroup)
                        tpgList.Add(tpg, Nothing, Nothing, Nothing)
                    Next i
                    rs.MoveNext()
                Loop
                rs.Close()
            Else
                Return False
            End If

        Next _pgc

        ' bq holds the last query's result. When no entry was produced across all price groups,
        ' the method fails with ENoPublishableProduct.
        If bq And tpgList.Count = 0 Then
            bq = False
            InitError(EPublishMessages.ENoPublishableProduct, cdm.Code.Value, _
                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End If

        Return bq
    End Function
    ''' <summary>
    ''' Loads the full ticket for one entry, prepares it as a product, then walks its linked tickets
    ''' in the same price group. Each linked ticket is prepared as its own product and recorded in
    ''' the entry's LinkedTicketList. A failed main product returns False at once. A missing main
    ''' ticket or a failed linked ticket sets bOK False, which stops any further linked tickets from
    ''' being processed, and the linked ticket's saved error is restored into the global error at
    ''' the end.
    ''' </summary>
    Private Function PrepareMainTicketPriceGroup(ByVal tpg As GTmpTicketPriceGroup, ByRef catalogTMP As GTmpCatalog) As Boolean
        'Init _catalogTMP
        'Init _currentTicket
        '   product libellés, description, montant, taxe, catégorie de produit, de ticket ...
        '   Liste des PriceGroups associés
        '   Liste des produits liés

        Dim _currentTicket As GTmpTicket
        Dim linkedTicket As GTmpLinkedTicket
        Dim bOK, bLinkedTicketFound As Boolean
        Dim linkedType As GData.GDeclaration.ELinkTicketType
        Dim linkedQty As Short
        Dim issueOnSameTicket, free, printable As GBasic.GBBoolean
        Dim moreInfo, linkFlag As GBasic.GBBoolean
        Dim errorTMP As GBasic.GError

        With GGlobal.GDataGDGlobal_definst.GD

            'Attention : dans cette version on ne gère pas 
            'le fait la 1ère VI est mandataire

            bOK = .FindTicketInPG(tpg.PriceGroup.CompanyCode, tpg.PriceGroup.Code, _
                                 tpg.Ticket.CompanyCode, tpg.Ticket.Code, tpg.Ticket.MinUnit, tpg.Ticket)

            If bOK = False Then
                InitError("Ticket not found", _
                           tpg.Ticket.GetKey(), System.Reflection.MethodBase.GetCurrentMethod.Name)
                bOK = False
            End If

            '--Chargement du produit traité 
            If bOK = True Then
                bOK = PrepareProduct(catalogTMP, tpg)
                If bOK = False Then Return False
            End If

            linkedTicket = New GTmpLinkedTicket()
            issueOnSameTicket = New GBasic.GBBoolean()
            free = New GBasic.GBBoolean()
            printable = New GBasic.GBBoolean()
            moreInfo = New GBasic.GBBoolean()
            linkFlag = New GBasic.GBBoolean()

            'Récupération du premier ticket dans la table Linked Ticket 
            _currentTicket = tpg.Ticket
            errorTMP = Nothing
            ' The linked-ticket cursor belongs to _currentTicket. FindNextLinkTicketInPG continues
            ' from this FindFirst call, so the calls must stay in this order.
            bLinkedTicketFound = _currentTicket.FindFirstLinkTicketInPG(tpg.PriceGroup, linkedTicket, _
                                                         linkedType, issueOnSameTicket, free, printable, linkedQty, moreInfo, linkFlag)

            'POUR chaque produits liés
            While bLinkedTicketFound

                'Si le produit de base à été ajouté avec success
                If bOK = True Then

                    'Obtenir un usage valide pour le produit linké
                    If printable.Value = True And _
                                _currentTicket.Usage >= linkedTicket.MinUnit And _
                                _currentTicket.Usage <= linkedTicket.MaxUnit Then

                        ' A printable linked ticket whose range covers the main usage takes that
                        ' usage; otherwise it uses its own minimum. Example: main usage 3 with
                        ' linked range 1..5 gives 3, while linked range 4..6 gives 4.
                        linkedTicket.Usage = _currentTicket.Usage

                    Else
                        linkedTicket.Usage = linkedTicket.MinUnit
                    End If

                    If free.Value = True Then
                        InitWarning(EPublishMessages.EFreeLinkedTicketNotManaged, _
                                _currentTicket.GetKey() & "." & linkedTicket.GetKey(), _
                                System.Reflection.MethodBase.GetCurrentMethod.Name)
                    End If

                    If moreInfo.Value = True Then
                        InitWarning(EPublishMessages.EOptionalLinkedTicketMoreInfoNotManaged, _
                                _currentTicket.GetKey() & "." & linkedTicket.GetKey(), _
                                System.Reflection.MethodBase.GetCurrentMethod.Name)
                    End If

                    linkedTicket.lOptional = linkedType
                    linkedTicket.HasMoreInfo = moreInfo.Value
                    linkedTicket.IssueOnSameTicket = issueOnSameTicket.Value
                    linkedTicket.LinkedQuantity = linkedQty

                    ' The linked ticket is prepared as a product under the same price group as the
                    ' main entry.
                    bOK = PrepareProduct(catalogTMP, New GTmpTicketPriceGroup(linkedTicket, tpg.PriceGroup))

                    If bOK = False Then
                        ' The global error is copied here because later calls in the loop may
                        ' overwrite it before the end.
                        errorTMP = New GBasic.GError
                        With GGlobal.GBasicGBGlobal_definst.GB.Error
                            errorTMP.InitWithString(.message.Message, .Level, .[Class], .Method, .Info, .System, .ErrNumber, .MoreDetails)
                        End With
                    End If

                    ' The linked ticket is added even when its preparation failed.
                    tpg.LinkedTicketList.Add(linkedTicket, linkedTicket.GetKey(), Nothing, Nothing)

                    '--Déclaration des Produits liés de profil consummer 
                    'Dans la collection des produits prinables pour des raisons d'impression (Uniquement pour les formats OPOS)
                    Dim ccc As GTmpKey
                    ' For OPOS only, a printable linked ticket's consumer category is added to the
                    ' main product's consumer categories. The main product exists because
                    ' PrepareProduct already succeeded for it.
                    If IsOposPublishing() And linkedTicket.Printable.Value Then
                        ccc = linkedTicket.GetConsumerCategoryKey()
                        Dim tmpProduct As GTmpProduct = catalogTMP.ProducList.FindItem(tpg.Ticket.GetProductKey().GetKey())
                        AddUniqueItem(ccc, tmpProduct.ConsumerCategoryList)
                    End If
                End If

                ' A new object is needed each time, because the previous one is now held by
                ' LinkedTicketList.
                linkedTicket = New GTmpLinkedTicket()
                bLinkedTicketFound = _currentTicket.FindNextLinkTicketInPG(linkedTicket, linkedType, _
                                                         issueOnSameTicket, free, printable, linkedQty, moreInfo, linkFlag)
            End While

            'Si il y 'a eu un erreur dans les produits liés
            If bOK = False And Not errorTMP Is Nothing Then
                With errorTMP
                    GGlobal.GBasicGBGlobal_definst.GB.Error.InitWithString(.message.Message, .Level, .[Class], .Method, .Info, .System, .ErrNumber, .MoreDetails)
                End With
            End If
        End With

        Return bOK
    End Function

    'Initialisation d'un produit et de toutes ses affiliations
    Private Function PrepareProduct(ByVal catalogTMP As GTmpCatalog, _
                                    ByVal tpg As GTmpTicketPriceGroup) As Boolean

        ' Adds one ticket–price-group to the temporary catalogue, at most once per key. The first
        ' use of a product key creates its GTmpProduct. Later uses must agree with it on tax,
        ' depot, object type, paper ticket, contact requirement and the OPOS calendar, and on the
        ' printable and coding flags for OPOS. It also gathers permissions, published-ticket rows,
        ' more-infos, price periods, and the catalogue-wide categories, taxes and price groups. A
        ' key already present returns True after only the two product flag updates at the top.
        Dim bOK As Boolean = True
        Dim PhotoRequired As GDTACommon.NoOptionalMandatoryEnum
        Dim IsDepotAllowed As Boolean = False
        Dim consumerCategoryKey As GTmpKey
        Dim productCategoryKey As GTmpKeyProductCategory
        Dim validityCategoryKey As GTmpKeyValidityCategory
        Dim taxKey As GTmpKey
        Dim VCKeyTmp As GTmpKey
        Dim ValidityPeriod As GTmpTimePeriod
        Dim validityCalendarId As String

        PhotoRequired = GDTACommon.NoOptionalMandatoryEnum.no

        Dim tmpProduct As GTmpProduct
        tmpProduct = catalogTMP.ProducList.FindItem(tpg.Ticket.GetProductKey.GetKey())

        ' A product first seen through a linked ticket becomes a normal product as soon as one of
        ' its tickets appears as a main ticket.
        If Not tmpProduct Is Nothing AndAlso tmpProduct.IsAdditionalProductOnly And Not tpg.Ticket.IsLinkedTicket Then
            tmpProduct.IsAdditionalProductOnly = False
        End If

        ' AutomaticReceipt is cleared as soon as any ticket of the product has Duplicate False,
        ' and nothing here sets it back.
        If Not tmpProduct Is Nothing AndAlso tpg.Ticket.Duplicate.Value = False Then tmpProduct.AutomaticReceipt = False

        '-- Ajout du produit principal au catalogue


        If Not catalogTMP.TicketPriceGroupList.ExistItem(tpg.GetKey()) Then

            MLog.LogTitle("Prepare product " & tpg.GetKey())

            ' The entry is registered before the work below, so it stays in the list even if a
            ' later step fails.
            catalogTMP.TicketPriceGroupList.Add(tpg, tpg.GetKey(), Nothing, Nothing)

            '-- Get les infos du produit associé
            Dim pv As GSDControl.GProductView = New GSDControl.GProductView

            ' With access control, a product view returned by the service marks the ticket as
            ' controlled. No view means the ticket is not encodable, which only raises a warning.
            ' Without access control, pv stays an empty GProductView and IsControlled keeps its
            ' loaded value.
            If _config.ACType <> GDta.GDeclaration.EControlType.ENone Then
                MLog.Log(TraceLevel.Info, "PrepareProduct: CurrentAccessControl.GetAccessControlProduct")

                bOK = ConnectCurrentAccessControl()
                If bOK = False Then Return False

                pv = CurrentAccessControl.GetAccessControlProduct(tpg.GetProductFilter())
                tpg.Ticket.IsControlled = Not pv Is Nothing
                ' AndAlso keeps pv from being read when it is Nothing.
                IsDepotAllowed = tpg.Ticket.IsControlled AndAlso pv.IsDepotAllowed
                If tpg.Ticket.IsControlled = False Then
                    'On lance un warning si cest un ticket non encodable
                    InitWarning(EPublishMessages.ETicketNotEncodable, tpg.GetKey(), System.Reflection.MethodBase.GetCurrentMethod.Name)
                End If
            End If

            '-- Ajout des categories associées
            productCategoryKey = tpg.Ticket.GetProductCategoryKey(pv)
            validityCategoryKey = tpg.Ticket.GetValidityCategoryKey(pv)
            consumerCategoryKey = tpg.Ticket.GetConsumerCategoryKey()
            taxKey = tpg.Ticket.GetTaxKey()
            validityCalendarId = String.Empty

            'TAX
            If tpg.Ticket.TaxCode.Value = "" Then
                InitError(EPublishMessages.ENoTaxFoundForTicket, tpg.Ticket.GetKey(), _
                      System.Reflection.MethodBase.GetCurrentMethod.Name)
                Return False
            End If

            'ValidityCalendarId
            If IsOposPublishing() AndAlso Not String.IsNullOrEmpty(tpg.Ticket.Calendar_Code.Value) Then
                ' The calendar key identifies the validity period, which is prepared once per key.
                ' A calendar too complex to express only raises a warning and is not stored, so it
                ' is tried again for the next ticket that uses it.
                VCKeyTmp = New GTmpKey(tpg.Ticket.Calendar_CompanyCode, tpg.Ticket.Calendar_Code)
                validityCalendarId = VCKeyTmp.GetKey()

                If Not catalogTMP.ValidityPeriodList.ExistItem(validityCalendarId) Then
                    ValidityPeriod = Nothing
                    If PrepareValidityPeriod(tpg.Ticket, ValidityPeriod) Then
                        catalogTMP.ValidityPeriodList.Add(ValidityPeriod, validityCalendarId, Nothing, Nothing)
                    Else
                        InitWarning(EPublishMessages.EValidityCalendarTooComplex, _
                            tpg.Ticket.GetKey() & ":" & validityCalendarId.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
                    End If
                End If
            End If

            ' Consistency checks between this ticket and the product created by an earlier ticket
            ' with the same product key.
            If Not tmpProduct Is Nothing Then

                '--Controle de la cohérence des données 
                If validityCategoryKey.Duration <> tmpProduct.ValidityCategory.Duration _
                    Or validityCategoryKey.DurationType <> tmpProduct.ValidityCategory.DurationType Then

                    ' A duration mismatch is only a warning. The product keeps the validity
                    ' category of its first ticket.
                    InitWarning(EPublishMessages.EInconsistentDurationData, _
                        tpg.Ticket.GetKey() & ":" & validityCategoryKey.ToString() & " ;Expected:" & tmpProduct.ValidityCategory.ToString(), _
                        System.Reflection.MethodBase.GetCurrentMethod.Name)
                End If

                If taxKey.GetKey() <> tmpProduct.Tax.GetKey() Then
                    InitError(EPublishMessages.ETicketTaxDoNotMatchProductTax, _
                        tpg.Ticket.GetKey() & ": " & taxKey.GetKey() & "<>" & tmpProduct.Tax.GetKey(), _
                        System.Reflection.MethodBase.GetCurrentMethod.Name)
                    Return False
                End If

                '--Controle sur le IsdepotAllowed
                If (IsDepotAllowed And Not tmpProduct.IsDepotAllowed) _
                    Or (Not IsDepotAllowed And tmpProduct.IsDepotAllowed) Then

                    ' The depot permission must match exactly in both directions.
                    InitError(EPublishMessages.ETicketDepotDoNotMatchProductDepot, _
                                tpg.Ticket.GetKey(), System.Reflection.MethodBase.GetCurrentMethod.Name)
                    Return False
                End If

                '--controle sur le type d'objet
                If (tpg.Ticket.GetObjectType() <> tmpProduct.ObjectType) Then
                    InitError(EPublishMessages.ETicketObjectTypeDoNotMatchProductObjectType, _
                            tpg.Ticket.GetKey() & ": " & tpg.Ticket.GetObjectType().ToString() & "<>" & CStr(CInt(tmpProduct.ObjectType)), _
                            System.Reflection.MethodBase.GetCurrentMethod.Name)
                    Return False
                End If

                '--Vérification des PaperTicket
                If (tpg.Ticket.IsPaperTicket <> tmpProduct.IsPaperTicket) Then
                    InitError(EPublishMessages.ENotConstantObjectType, _
                            tpg.Ticket.GetKey() & "(IsPaperTicket)", System.Reflection.MethodBase.GetCurrentMethod.Name)
                    Return False
                End If

                '-- Validation contact required
                If ((tpg.Ticket.B2CRequired.Value = True And tmpProduct.IsContactRequired = False) _
                    OrElse (tpg.Ticket.B2CRequired.Value = False And tmpProduct.IsContactRequired = True)) Then

                    InitError(EPublishMessages.ETicketB2CRequiredDoNotMatchProduct, _
                        tpg.Ticket.GetKey(), System.Reflection.MethodBase.GetCurrentMethod.Name)
                    Return False
                End If

                '-- Validation Validity Calendar
                If IsOposPublishing() AndAlso tmpProduct.ValidityCalendarId <> validityCalendarId Then

                    InitError(EPublishMessages.ETicketValidityCalendarDoNotMatchProduct, _
                            validityCalendarId, System.Reflection.MethodBase.GetCurrentMethod.Name)

                    Return False
                End If

                '-- GESTION DES TICKETS NON PRINTABLE
                If tpg.Ticket.Printable.Value <> tmpProduct.IsPrintable Then
                    ' Printable and coding mismatches are errors when publishing for OPOS and only
                    ' warnings otherwise.
                    If IsOposPublishing() Then
                        InitError(EPublishMessages.EInconstantTicketPrintableValue, _
                            tpg.Ticket.GetKey(), System.Reflection.MethodBase.GetCurrentMethod.Name)
                        Return False
                    Else
                        InitWarning(EPublishMessages.EInconstantTicketPrintableValue, _
                        tpg.Ticket.GetKey(), System.Reflection.MethodBase.GetCurrentMethod.Name)
                    End If
                End If

                '-- validation du codage
                If tmpProduct.IsControlled <> tpg.Ticket.IsControlled Then
                    If IsOposPublishing() Then
                        InitError(EPublishMessages.EInconstantTicketCodingValue, _
                            tpg.Ticket.GetKey(), System.Reflection.MethodBase.GetCurrentMethod.Name)
                        Return False
                    Else
                        InitWarning(EPublishMessages.EInconstantTicketCodingValue, _
                        tpg.Ticket.GetKey(), System.Reflection.MethodBase.GetCurrentMethod.Name)
                    End If
                End If
            End If

            ' Permissions are requested for the configured chip types. For OPOS all of them are
            ' kept; otherwise only those without a category are kept. Each kept permission's type
            ' ID is registered so that PublishAttributeTypeList declares it.
            If tpg.Ticket.IsControlled = True Then
                '--Recupération des Permissions du produit
                Dim permissionlist As GSDControl.GCollectionDTAProperty = Nothing

                MLog.Log(TraceLevel.Info, "PrepareProduct: CurrentAccessControl.GetEncodingProductProperties")
                bOK = ConnectCurrentAccessControl()
                If bOK = False Then Return False

                ' A Nothing result fails without recording an error here.
                permissionlist = CurrentAccessControl.GetEncodingProductProperties(Me.__proxy.GetSupportedChipTypes(_config), tpg.GetProductFilter())
                If permissionlist Is Nothing Then
                    Return False
                End If

                For Each perm As GDTAProperty In permissionlist
                    If IsOposPublishing() OrElse perm.Category = GDTAProperty.CategoryEnum.ENone Then
                        tpg.PermissionProperties.Add(perm, Nothing, Nothing, Nothing)
                    End If
                Next

                For Each perm As GDTAProperty In tpg.PermissionProperties
                    AddUniqueItem(Me.GetAttributeTypeId(perm.Type), catalogTMP.AttributeTypeList)
                Next
            End If

            'contrôle de tous ticketPublished avant manip 
            'AddNew ou Update
            bOK = PrepareProduct_PublishedTicket(tpg, pv)
            ' pv is the access-control product view, or an empty view when access control is off.
            If bOK = False Then Return False

            '-- More infos
            bOK = PrepareProduct_MoreInfo(catalogTMP, tpg, PhotoRequired)
            ' PhotoRequired starts at no and is changed to optional or mandatory only by photo
            ' more-infos.
            If bOK = False Then Return False

            '-- Tarification
            bOK = MPricing.GetPrices(catalogTMP.Company, tpg, __proxy, validityCategoryKey, tpg.PricePeriodList)
            ' MPricing fills tpg.PricePeriodList. At least one period is required, otherwise the
            ' entry fails with ENoPublishablePrice.
            If bOK = False Then Return False

            If tpg.PricePeriodList.Count = 0 Then
                InitError(EPublishMessages.ENoPublishablePrice, tpg.GetKey(), _
                                      System.Reflection.MethodBase.GetCurrentMethod.Name)
                Return False
            End If

            '-- création du Produit tmpProduct et GDTACommon.Product
            '--Tous les produits de la collection catalogTMP.ProducList sont distinct :
            '-- c'est une clé simple
            If tmpProduct Is Nothing Then
                'Ajouter le produit dans le Catalogue
                'Attention il ne peut avoir qu'une seule Validity
                tmpProduct = New GTmpProduct(tpg.Ticket.GetProductKey(), _
                                                tpg.Ticket.GetObjectType(), _
                                                tpg.Ticket.IsPaperTicket, _
                                                tpg.Ticket.IsControlled, _
                                                tpg.Ticket.Printable.Value)

                ' A new product takes its categories, tax, depot and contact flags, sort order and
                ' calendar from this first ticket. Later tickets only add categories and entries.
                With tmpProduct
                    .ProductCategory = productCategoryKey
                    .ValidityCategory = validityCategoryKey
                    .Tax = taxKey
                    .IsAdditionalProductOnly = tpg.Ticket.IsLinkedTicket
                    .IsDepotAllowed = IsDepotAllowed
                    .IsContactRequired = tpg.Ticket.B2CRequired.Value

                    'Computing SortOrder
                    .SortOrder = tpg.Ticket.SortOrder
                    .SortOrderSpecified = .SortOrder > 0
                    If Not String.IsNullOrEmpty(validityCalendarId) Then
                        .ValidityCalendarId = validityCalendarId
                    End If
                End With

                catalogTMP.ProducList.Add(tmpProduct, tmpProduct.GetKey(), Nothing, Nothing)
            End If

            'PhotoRequired > No
            If PhotoRequired <> GDTACommon.NoOptionalMandatoryEnum.no Then
                ' Only a photo requirement overwrites the product's value, so a later ticket
                ' without a photo does not lower it.
                tmpProduct.IsPhotoRequired = PhotoRequired
            End If

            'Création de la liste des ConsumerCategories, PriceCategories liés au produit
            AddUniqueItem(consumerCategoryKey, tmpProduct.ConsumerCategoryList)
            AddUniqueItem(tpg.PriceGroup.GetPriceCategory(), tmpProduct.PriceCategoryList)

            '-- Ajout du coupletTicketGroup au produit 
            tmpProduct.TicketPriceGroupList.Add(tpg, tpg.GetKey(), Nothing, Nothing)

            ' Merchandise products contribute no validity category.
            If tmpProduct.ObjectType <> EProductObjectType.Merchandize Then
                AddUniqueItem(validityCategoryKey, catalogTMP.ValidityCategoryList)
            End If

            AddUniqueItem(productCategoryKey, catalogTMP.ProductCategoryList)
            ' The catalogue-wide lists hold each key once, however many products use it.
            AddUniqueItem(consumerCategoryKey, catalogTMP.ConsumerCategoryList)
            AddUniqueItem(taxKey, catalogTMP.TaxList)
            AddUniqueItem(tpg.PriceGroup, catalogTMP.PriceGroupList)

        End If


        Return True
    End Function

#Region "More Info Extraction Data by PriceGroup"

    ''' <summary>
    ''' Walks the more-infos linked to the ticket in its price group, using the ticket's
    ''' FindFirst/FindNext cursor. Each more-info whose required usage is at most the ticket's usage
    ''' is added to the entry, and once per key to the catalogue, with its sort order. A photo
    ''' more-info sets PhotoRequired to optional when freely editable and to mandatory otherwise.
    ''' Always returns True.
    ''' </summary>
    Private Function PrepareProduct_MoreInfo(ByVal catalogTMP As GTmpCatalog, _
                                             ByVal tpg As GTmpTicketPriceGroup, _
                                             ByRef PhotoRequired As GDTACommon.NoOptionalMandatoryEnum) As Boolean

        Dim bOK As Boolean
        Dim MI As New GTmpMoreInfo
        Dim bUsage As GBasic.GBBoolean
        Dim bFreeEdit As GBasic.GBBoolean
        Dim bLinkMandatory As GBasic.GBBoolean
        Dim descCapture As GBasic.GBDate
        Dim descLink As GBasic.GBDate
        Dim Usage As Short
        Dim sOr As Short

        bLinkMandatory = New GBasic.GBBoolean
        bFreeEdit = New GBasic.GBBoolean
        bUsage = New GBasic.GBBoolean
        descCapture = New GBasic.GBDate
        descLink = New GBasic.GBDate

        MLog.Log(TraceLevel.Info, "PrepareProduct_MoreInfo")

        '--Premier More Info link au produit par la pricegroup 
        bOK = tpg.Ticket.FindFirstLinkMoreInfoInPG(tpg.PriceGroup, MI, bLinkMandatory, bFreeEdit, descCapture, _
                        descLink, Usage, sOr, bUsage)

        '-- Chargement des infos liées au produit
        While bOK

            ' Example: a more-info linked with usage 2 applies to ticket usages 2 and above, but
            ' not to usage 1.
            If tpg.Ticket.Usage >= Usage Then
                '--Photo obligatoire ou optionnelle
                If MI.MIType = GData.GDeclaration.EMoreInfoType.EMITPhoto Then
                    If MI.FreeEdit.Value Then
                        PhotoRequired = GDTACommon.NoOptionalMandatoryEnum.optional
                    Else
                        PhotoRequired = GDTACommon.NoOptionalMandatoryEnum.mandatory
                    End If
                End If

                MI.SortOrder = sOr

                'Récupération des infos links au produit avant de les affiliées à la collection catalogTMP.MoreInfoList
                AddUniqueItem(MI, catalogTMP.MoreInfoList)
                tpg.MoreInfoList.Add(MI, Nothing, Nothing, Nothing)
            End If

            'Récupétation du moreInfo par la pricegroup suivante
            MI = New GTmpMoreInfo
            ' A new object is needed each time, because the previous one may now be held by both
            ' lists.
            bOK = tpg.Ticket.FindNextLinkMoreInfoInPG(MI, bLinkMandatory, bFreeEdit, descCapture, descLink, Usage, _
                                                            sOr, bUsage)
        End While
        Return True
    End Function

#End Region


    ' -------------------------------------------------------------------
    ' Initialisation de la période de validité d'un produit de type ticket
    ' -------------------------------------------------------------------
    Private Function PrepareValidityPeriod(ByVal ticket As GTmpTicket, ByRef period As GTmpTimePeriod) As Boolean
        ' Turns the ticket's calendar into a time period. It collects the periods of every period
        ' type whose end passes the IsInfTo/IsSupTo tests against the configured start and end
        ' dates. One period becomes a TimeRange in local time, several go through
        ' CheckDailyPeriod, and none gives a non-publishable period with True. Returns False when
        ' the calendar is missing or its periods fit no supported pattern.
        Dim c As GCalendar
        Dim bOK As Boolean

        c = GData.GDataProxy.GetCalendar(ticket.Calendar_CompanyCode, _
                                ticket.Calendar_Code, ticket.Calendar_Type.Value)

        bOK = Not c Is Nothing

        Dim key As New GTmpKey(ticket.Calendar_CompanyCode, ticket.Calendar_Code)
        If bOK Then
            Dim pt As New GPeriodType
            Dim pList As New GBasic.GGenericCollection(Of GPeriod)

            bOK = GGlobal.GDataGDGlobal_definst.GD.FindFirstPeriodType(c.CompanyCode, c.[CType], c.Code, pt)

            ' Outer loop over the calendar's period types, inner loop over each type's periods.
            ' Both use FindFirst/FindNext cursors and a new GPeriod for each read.
            While bOK
                Dim ok As Boolean
                Dim p As New GPeriod

                ok = pt.FindFirstPeriod(p)

                While ok
                    If GGlobal.GDataGDGlobal_definst.GD.GDConfig.StartDate.IsInfTo(p.EndDate) AndAlso _
                        GGlobal.GDataGDGlobal_definst.GD.GDConfig.EndDate.IsSupTo(p.EndDate) Then

                        ' The collection key is the period type code followed by the period's
                        ' internal reference.
                        pList.Add(p, pt.Code.Value & p.InternalRef.ToString, Nothing, Nothing)
                    End If

                    p = New GPeriod
                    ok = pt.FindNextPeriod(p)
                End While

                bOK = GGlobal.GDataGDGlobal_definst.GD.FindNextPeriodType(pt)
            End While

            'calendrier non vide
            If pList.Count = 1 Then
                ' With a single period, its start and end are converted with DateTime.ToLocalTime,
                ' whose result depends on each value's Kind.
                Dim tr As New GDTACommon.TimeRange
                tr.Id = key.GetKey
                tr.Start = pList.Item(1).StartDate.Value.ToLocalTime
                tr.End = pList.Item(1).EndDate.Value.ToLocalTime
                period = New GTmpTimePeriod(key, True, tr)
                Return True
            ElseIf pList.Count > 1 Then
                Dim tp As GDTACommon.TimePeriod = Nothing
                Dim res As Boolean
                res = CheckDailyPeriod(pList, tp)

                ' The period is marked publishable only when a daily or weekly pattern was found.
                period = New GTmpTimePeriod(key, res, tp)
                Return res
            Else
                ' An empty calendar succeeds but is not publishable, so PublishTimePeriods skips
                ' it.
                period = New GTmpTimePeriod(key, False, Nothing)
                Return True
            End If
        End If 'Ticket Calendar
        Return False
    End Function

    'determine if the pl could be replaced by a time range or a dailyTimePeriodSeries or a weeklyTimeSeries
    Private Function CheckDailyPeriod(ByVal pers As GGenericCollection(Of GPeriod), ByRef tperiod As GDTACommon.TimePeriod) As Boolean
        ' Every period must last at most 24 hours and share the first period's start and end time
        ' of day. If each start also lies within 24 hours of the previous end, the periods form a
        ' daily series from the first start to the last end. Any larger gap hands the decision to
        ' CheckWeeklyPeriod. Example: 09:00–17:00 on 1, 2 and 3 March gives a daily series, while
        ' adding 9 March creates a larger gap.
        Dim first As New Date(1, 1, 1, pers.Item(1).StartDate.Value.Hour, pers.Item(1).StartDate.Value.Minute, pers.Item(1).StartDate.Value.Second)
        Dim last As New Date(1, 1, 1, pers.Item(1).EndDate.Value.Hour, pers.Item(1).EndDate.Value.Minute, pers.Item(1).EndDate.Value.Second)
        Dim previous As Date = pers.Item(1).StartDate.Value
        Dim isTP As Boolean = False
        tperiod = Nothing

        For Each p As GPeriod In pers

            If Math.Abs(DateDiff(DateInterval.Hour, p.EndDate.Value, p.StartDate.Value)) > 24 Then Return False
            Dim tmp As New Date(1, 1, 1, p.StartDate.Value.Hour, p.StartDate.Value.Minute, p.StartDate.Value.Second)
            If Date.Compare(first, tmp) <> 0 Then Return False
            tmp = New Date(1, 1, 1, p.EndDate.Value.Hour, p.EndDate.Value.Minute, p.EndDate.Value.Second)
            If Date.Compare(last, tmp) <> 0 Then Return False

            If Math.Abs(DateDiff(DateInterval.Hour, p.StartDate.Value, previous)) > 24 Then
                isTP = True
            End If

            previous = p.EndDate.Value
        Next p

        If Not isTP Then
            ' The series times keep only the time of day, on 1 January of year 1. Validity runs
            ' from the first period's start to the last period's end.
            Dim dp As New GDTACommon.DailyTimePeriodSeries()
            dp.EndTime = last
            dp.Id = ""
            dp.StartTime = first
            dp.ValidFrom = pers.Item(1).StartDate.Value
            dp.ValidFromSpecified = True
            dp.ValidTo = pers.Item(pers.Count).EndDate.Value
            dp.ValidToSpecified = True
            tperiod = dp
            Return True
        Else
            Return CheckWeeklyPeriod(pers, tperiod)
        End If
    End Function
    ''' <summary>
    ''' Checks whether the periods fall on a fixed set of weekdays. exist maps each weekday name to
    ''' True when a period starts on it and to False when a gap passed over it. A weekday that is
    ''' both used and skipped fails. Example: periods on Monday and Thursday mark Tuesday and
    ''' Wednesday as skipped and Thursday as used, so a later Tuesday period fails. On success it
    ''' returns a weekday series using the first period's times.
    ''' </summary>
    Private Function CheckWeeklyPeriod(ByVal pers As GGenericCollection(Of GPeriod), ByRef tperiod As GDTACommon.TimePeriod) As Boolean
        Dim delta As Integer = -1
        Dim period As Date = pers.Item(1).StartDate.Value
        Dim hDelta As Integer = 0
        Dim exist As New GGenericCollection(Of GBasic.GBBoolean)
        Dim suiv As Boolean
        Dim g As Date
        Dim ds As Integer
        Dim dw As DayOfWeek

        For Each p As GPeriod In pers
            ' hDelta is the gap in hours between the previous end, or the first start, and this
            ' start. A gap under 24 hours counts as a consecutive day.
            hDelta = CInt(Math.Abs(DateDiff(DateInterval.Hour, p.StartDate.Value, period)))
            If hDelta < 24 Then
                delta += 1
            Else
                If delta > 7 Then Return False
                ' A run of consecutive days plus the gap in whole days must not exceed a week.
                ' Example: delta 3 with a 120-hour gap gives 3 + 5 = 8 and fails.
                If delta + hDelta \ 24 > 7 Then Return False

                suiv = True
                ds = 1
                g = DateAdd(DateInterval.Day, ds, period)

                While suiv
                    dw = g.DayOfWeek

                    If exist.ExistItem(dw.ToString) Then

                        If exist.Item(dw.ToString).Value Then

                            Return False
                        End If
                    Else
                        exist.Add(New GBasic.GBBoolean(False), dw.ToString, Nothing, Nothing)
                    End If

                    ds = ds + 1
                    g = DateAdd(DateInterval.Day, ds, period)

                    If Date.Compare(g, p.StartDate.Value) > 0 Then
                        suiv = False
                    End If
                End While

                delta = 0
            End If

            period = p.EndDate.Value

            ' The start weekday must not have been marked as skipped by an earlier gap.
            dw = p.StartDate.Value.DayOfWeek
            If exist.ExistItem(dw.ToString) Then
                If Not exist.Item(dw.ToString).Value Then
                    Return False
                End If
            Else
                exist.Add(New GBasic.GBBoolean(True), dw.ToString, Nothing, Nothing)
            End If
        Next p

        Dim dp As New GDTACommon.WeekdayTimePeriodSeries
        dp.EndTime = New Date(1, 1, 1, pers.Item(1).EndDate.Value.Hour, pers.Item(1).EndDate.Value.Minute, pers.Item(1).EndDate.Value.Second)
        dp.Id = ""
        dp.StartTime = New Date(1, 1, 1, pers.Item(1).StartDate.Value.Hour, pers.Item(1).StartDate.Value.Minute, pers.Item(1).StartDate.Value.Second)
        dp.ValidFrom = pers.Item(1).StartDate.Value
        dp.ValidFromSpecified = True
        dp.ValidTo = pers.Item(pers.Count).EndDate.Value
        dp.ValidToSpecified = True

        Dim weekD As New List(Of GDTACommon.DayOfWeekEnum)
        ' Weekdays are listed in Sunday-to-Saturday order, and only those marked True are
        ' included.
        If exist.ExistItem(DayOfWeek.Sunday.ToString) AndAlso exist.Item(DayOfWeek.Sunday.ToString).Value Then weekD.Add(GDTACommon.DayOfWeekEnum.Sunday)
        If exist.ExistItem(DayOfWeek.Monday.ToString) AndAlso exist.Item(DayOfWeek.Monday.ToString).Value Then weekD.Add(GDTACommon.DayOfWeekEnum.Monday)
        If exist.ExistItem(DayOfWeek.Tuesday.ToString) AndAlso exist.Item(DayOfWeek.Tuesday.ToString).Value Then weekD.Add(GDTACommon.DayOfWeekEnum.Tuesday)
        If exist.ExistItem(DayOfWeek.Wednesday.ToString) AndAlso exist.Item(DayOfWeek.Wednesday.ToString).Value Then weekD.Add(GDTACommon.DayOfWeekEnum.Wednesday)
        If exist.ExistItem(DayOfWeek.Thursday.ToString) AndAlso exist.Item(DayOfWeek.Thursday.ToString).Value Then weekD.Add(GDTACommon.DayOfWeekEnum.Thursday)
        If exist.ExistItem(DayOfWeek.Friday.ToString) AndAlso exist.Item(DayOfWeek.Friday.ToString).Value Then weekD.Add(GDTACommon.DayOfWeekEnum.Friday)
        If exist.ExistItem(DayOfWeek.Saturday.ToString) AndAlso exist.Item(DayOfWeek.Saturday.ToString).Value Then weekD.Add(GDTACommon.DayOfWeekEnum.Saturday)
        dp.Weekdays = weekD.ToArray
        tperiod = dp
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Connects the current access-control service for the contract company. When the returned
    ''' validation is false, it records EACConnectionFailed and returns False. Callers invoke it
    ''' before each use of the service, and nothing is cached here.
    ''' </summary>
    Private Function ConnectCurrentAccessControl() As Boolean
        Dim validationView As GSDControl.ValidationView

        validationView = CurrentAccessControl.Connect(__pc.Contract_CompanyCode.Value)
        If Not validationView.Value Then
            InitError(EPublishMessages.EACConnectionFailed, _
                        "ConnectCurrentAccessControl failed", _
                        System.Reflection.MethodBase.GetCurrentMethod.Name)
            Return False
        End If

        Return True
    End Function

#Region "Add Item else"

    ''' <summary>
    ''' These overloads add an item only when its key is not yet in the collection, so the first
    ''' item with a given key is kept and later ones are dropped. The String overload uses the
    ''' string itself as the key.
    ''' </summary>
    Private Sub AddUniqueItem(ByVal item As GTmpKeyProductCategory, ByVal list As GBasic.GGenericCollection(Of GTmpKeyProductCategory))
        If Not list.ExistItem(item.GetKey()) Then
            list.Add(item, item.GetKey(), Nothing, Nothing)
        End If
    End Sub

    Private Sub AddUniqueItem(ByVal item As GTmpKeyValidityCategory, ByVal list As GBasic.GGenericCollection(Of GTmpKeyValidityCategory))
        If Not list.ExistItem(item.GetKey()) Then
            list.Add(item, item.GetKey(), Nothing, Nothing)
        End If
    End Sub

    Private Sub AddUniqueItem(ByVal item As GTmpMoreInfo, ByVal list As GBasic.GGenericCollection(Of GTmpMoreInfo))
        If Not list.ExistItem(item.GetKey()) Then
            list.Add(item, item.GetKey(), Nothing, Nothing)
        End If
    End Sub

    Private Sub AddUniqueItem(ByVal item As GTmpPriceGroup, ByVal list As GBasic.GGenericCollection(Of GTmpPriceGroup))
        If Not list.ExistItem(item.GetKey()) Then
            list.Add(item, item.GetKey(), Nothing, Nothing)
        End If
    End Sub

    Private Sub AddUniqueItem(ByVal item As GTmpKey, ByVal list As GBasic.GGenericCollection(Of GTmpKey))
        If Not list.ExistItem(item.GetKey()) Then
            list.Add(item, item.GetKey(), Nothing, Nothing)
        End If
    End Sub

    Private Sub AddUniqueItem(ByVal item As String, ByVal list As GBasic.GGenericCollection(Of String))
        If Not list.ExistItem(item) Then
            list.Add(item, item, Nothing, Nothing)
        End If
    End Sub

#End Region

#Region "Else Functions and Subs"

    '-- Récupération des libellés associés aux objets
    Private Function Localization_FindConsumerCategoryLabel(ByVal publisher As GPublisher, _
                                                             ByVal item As GTmpKey, _
                                                             ByVal ExpectedLanguage As GData.GDeclaration.EListLanguage, _
                                                             ByRef LocalizedLabel As String) As Boolean

        ' The label lookups share one pattern. FindBestLabel returns the best available label, and
        ' if its language differs from the one requested, a localization warning is raised but the
        ' label is still used. Every label then passes through Localization_CleanLabel. This
        ' lookup fails only when the customer type is not found.
        Dim ll As New GData.GLabelView
        Dim ct As GCustomerType = Nothing
        Dim bOK As Boolean


        bOK = __proxy.GetCustomerType(item, ct)
        If bOK = False Then
            Return False
        End If

        ll = GData.GCustomerType.FindBestLabel(ct, ExpectedLanguage)

        'Le libellé recherché n'est pas présent, On prend la langue par défaut et on lance un warning
        If Not ll.Language = ExpectedLanguage Then
            publisher.InitWarning(EPublishMessages.ELocalizedLabelNotFound, item.GetKey() & " " & GGlobal.GDataGDGlobal_definst.GD.MMessage.FindMessage(67, ExpectedLanguage), _
                         System.Reflection.MethodBase.GetCurrentMethod.Name)
        End If
        LocalizedLabel = Localization_CleanLabel(ll.Label)

        Return True
    End Function
    ''' <summary>
    ''' Same pattern for a product type. Fails only when the type cannot be found through the proxy.
    ''' </summary>
    Private Function Localization_FindProductCategoryLabel(ByVal publisher As GPublisher, _
                                                           ByVal item As GTmpKey, _
                                                           ByVal ExpectedLanguage As GData.GDeclaration.EListLanguage, _
                                                           ByRef LocalizedLabel As String) As Boolean

        Dim ll As New GData.GLabelView
        Dim pt As GProductType = Nothing
        Dim bOK As Boolean

        bOK = __proxy.GetProductType(item, pt)
        If bOK = False Then
            Return False
        End If

        ll = GData.GProductType.FindBestLabel(pt, ExpectedLanguage)

        'Le libellé recherché n'est pas présent, On prend la langue par défaut et on lance un warning
        If Not ll.Language = ExpectedLanguage Then
            publisher.InitWarning(EPublishMessages.ELocalizedLabelNotFound, item.GetKey() & " " & GGlobal.GDataGDGlobal_definst.GD.MMessage.FindMessage(67, ExpectedLanguage), _
                         System.Reflection.MethodBase.GetCurrentMethod.Name)
        End If
        LocalizedLabel = Localization_CleanLabel(ll.Label)

        Return True
    End Function
    ''' <summary>
    ''' Uses the validity's label when the validity exists. Otherwise it falls back to the unit's
    ''' label prefixed with the duration. Example: duration 3 with a unit label of "days" gives "3
    ''' days". Fails only when neither the validity nor the unit is found.
    ''' </summary>
    Private Function Localization_FindValidityCategoryLabel(ByVal publisher As GPublisher, _
                                                            ByVal item As GTmpKeyValidityCategory, _
                                                            ByVal ExpectedLanguage As GData.GDeclaration.EListLanguage, _
                                                            ByRef LocalizedLabel As String) As Boolean

        Dim ll As New GData.GLabelView
        Dim val As GValidity = Nothing
        Dim unit As GUnit = Nothing
        Dim bOK As Boolean

        bOK = __proxy.GetValidity(item, val)

        If bOK Then
            ll = GData.GValidity.FindBestLabel(val, ExpectedLanguage)
        Else
            bOK = __proxy.GetUnit(item, unit)

            If bOK = False Then
                Return False
            End If
            ll = GData.GUnit.FindBestLabel(unit, ExpectedLanguage)
            ll.Label = item.Duration.ToString() & " " & ll.Label
        End If

        'Le libellé recherché n'est pas présent, On prend la langue par défaut et on lance un warning
        If Not ll.Language = ExpectedLanguage Then
            publisher.InitWarning(EPublishMessages.ELocalizedLabelNotFound, item.GetKey() & " " & GGlobal.GDataGDGlobal_definst.GD.MMessage.FindMessage(67, ExpectedLanguage), _
                         System.Reflection.MethodBase.GetCurrentMethod.Name)
        End If

        LocalizedLabel = Localization_CleanLabel(ll.Label)

        Return True
    End Function
    ''' <summary>
    ''' The label is taken from the ticket itself. Never fails.
    ''' </summary>
    Private Function Localization_FindProductLabel(ByVal publisher As GPublisher, _
                                                    ByVal TmpTicket As GTmpTicket, _
                                                    ByVal ExpectedLanguage As GData.GDeclaration.EListLanguage, _
                                                    ByRef LocalizedLabel As String) As Boolean

        Dim ll As GData.GLabelView
        ll = GData.GTicket.FindBestLabel(TmpTicket, ExpectedLanguage)

        'Le libellé recherché n'est pas présent, On prend la langue par défaut et on lance un warning
        If Not ll.Language = ExpectedLanguage Then
            publisher.InitWarning(EPublishMessages.ELocalizedLabelNotFound, TmpTicket.GetKey() & " " & GGlobal.GDataGDGlobal_definst.GD.MMessage.FindMessage(67, ExpectedLanguage), _
                         System.Reflection.MethodBase.GetCurrentMethod.Name)
        End If

        LocalizedLabel = Localization_CleanLabel(ll.Label)

        Return True
    End Function
    ''' <summary>
    ''' Looks the company up by code through the proxy. Fails only when the company is not found.
    ''' </summary>
    Private Function Localization_FindCompanyLabel(ByVal publisher As GPublisher, _
                                                    ByVal CompanyCode As GBasic.GBString, _
                                                    ByVal ExpectedLanguage As GData.GDeclaration.EListLanguage, _
                                                    ByRef LocalizedLabel As String) As Boolean

        Dim ll As New GData.GLabelView
        Dim c As GCompany
        Dim bOK As Boolean

        c = New GCompany()
        bOK = __proxy.GetCompany(CompanyCode.Value, c)
        If bOK = False Then
            Return False
        End If

        ll = GData.GCompany.FindBestLabel(c, ExpectedLanguage)

        'Le libellé recherché n'est pas présent, On prend la langue par défaut et on lance un warning
        If Not ll.Language = ExpectedLanguage Then
            publisher.InitWarning(EPublishMessages.ELocalizedLabelNotFound, CompanyCode.Value & " " & GGlobal.GDataGDGlobal_definst.GD.MMessage.FindMessage(67, ExpectedLanguage), _
                         System.Reflection.MethodBase.GetCurrentMethod.Name)
        End If

        LocalizedLabel = Localization_CleanLabel(ll.Label)

        Return True
    End Function
    ''' <summary>
    ''' The label comes from the price group itself. Never fails.
    ''' </summary>
    Private Function Localization_FindPriceCategoryLabel(ByVal publisher As GPublisher, _
                                                         ByVal pg As GTmpPriceGroup, _
                                                         ByVal ExpectedLanguage As GData.GDeclaration.EListLanguage, _
                                                         ByRef LocalizedLabel As String) As Boolean

        Dim ll As New GData.GLabelView
        ll = GData.GPriceGroup.FindBestLabel(pg, ExpectedLanguage)

        'Le libellé recherché n'est pas présent, On prend la langue par défaut et on lance un warning
        If Not ll.Language = ExpectedLanguage Then
            publisher.InitWarning(EPublishMessages.ELocalizedLabelNotFound, pg.GetKey() & " " & GGlobal.GDataGDGlobal_definst.GD.MMessage.FindMessage(67, ExpectedLanguage), _
                         System.Reflection.MethodBase.GetCurrentMethod.Name)
        End If

        LocalizedLabel = Localization_CleanLabel(ll.Label)

        Return True
    End Function
    ''' <summary>
    ''' The label comes from the more-info itself. Never fails.
    ''' </summary>
    Private Function Localization_FindMoreInfoLabel(ByVal publisher As GPublisher, _
                                                    ByVal mi As GTmpMoreInfo, _
                                                    ByVal ExpectedLanguage As GData.GDeclaration.EListLanguage, _
                                                    ByRef LocalizedLabel As String) As Boolean

        Dim ll As New GData.GLabelView
        ll = GData.GMoreInfo.FindBestLabel(mi, ExpectedLanguage)

        'Le libellé recherché n'est pas présent, On prend la langue par défaut et on lance un warning
        If Not ll.Language = ExpectedLanguage Then
            publisher.InitWarning(EPublishMessages.ELocalizedLabelNotFound, mi.GetKey() & " " & GGlobal.GDataGDGlobal_definst.GD.MMessage.FindMessage(67, ExpectedLanguage), _
                         System.Reflection.MethodBase.GetCurrentMethod.Name)
        End If

        LocalizedLabel = Localization_CleanLabel(ll.Label)

        Return True
    End Function
    ''' <summary>
    ''' Never fails. For a fallback label, the warning names the item as company, info list and item
    ''' code joined by hyphens.
    ''' </summary>
    Private Function Localization_FindInfoListItemLabel(ByVal publisher As GPublisher, _
                                                        ByVal ili As GInfoListItem, _
                                                        ByVal ExpectedLanguage As GData.GDeclaration.EListLanguage, _
                                                        ByRef LocalizedLabel As String) As Boolean

        Dim ll As GData.GLabelView
        ll = GData.GInfoListItem.FindBestLabel(ili, ExpectedLanguage)

        'Le libellé recherché n'est pas présent, On prend la langue par défaut et on lance un warning
        If Not ll.Language = ExpectedLanguage Then
            'Identifiant du produit dans le message d'erreur
            Dim errProdId As String = String.Format("{0}-{1}-{2}", ili.CompanyCode.Value, ili.InfoList_Code.Value, ili.Code.Value)

            publisher.InitWarning(EPublishMessages.ELocalizedLabelNotFound, errProdId & " " & GGlobal.GDataGDGlobal_definst.GD.MMessage.FindMessage(67, ExpectedLanguage), _
                         System.Reflection.MethodBase.GetCurrentMethod.Name)
        End If

        LocalizedLabel = Localization_CleanLabel(ll.Label)

        Return True
    End Function
    ''' <summary>
    ''' Returns the same text once per supported language, in list order. It is used for texts with
    ''' no translation, such as IDs, raw service texts and fixed English strings.
    ''' </summary>
    Private Function Localization_GetLocalizedTexts(ByVal LanguageList As List(Of GSupportedLanguage), _
                                                   ByVal Label As String) As GDTACommon.LocalizedText()
        Dim ltjs As List(Of GDTACommon.LocalizedText)
        ltjs = New List(Of GDTACommon.LocalizedText)
        Dim ses As GDTACommon.LocalizedText
        For Each sl As GSupportedLanguage In LanguageList
            ses = New GDTACommon.LocalizedText()
            ses.LanguageCode = GGlobal.GetDTALanguageCode(sl.LanguageCode)
            ses.Text = Label
            ltjs.Add(ses)
        Next
        Return ltjs.ToArray()
    End Function

    ''' <summary>
    ''' Keeps the part before the first '|' unless the label starts with '|', in which case the
    ''' whole label is returned. Example: "Adult|Adulte" gives "Adult", "|x" stays "|x", and a label
    ''' without '|' is unchanged. label must not be Nothing.
    ''' </summary>
    Private Function Localization_CleanLabel(ByVal label As String) As String
        If label.Contains("|") And Not (label.StartsWith("|")) Then
            Return label.Substring(0, label.IndexOf("|"c))
        Else
            Return label
        End If
    End Function

    ''' <summary>
    ''' Both overloads record the error globally with this class name and raise no event. Publish
    ''' raises the error event once at the end of a failed run.
    ''' </summary>
    Private Sub InitError(ByVal errNum As EPublishMessages, _
                       ByVal Info As String, _
                       ByVal MethodName As String)

        GGlobal.InitError(errNum, Info, Me.GetType.Name, MethodName)
    End Sub

    Private Sub InitError(ByVal message As String, _
                          ByVal info As String, ByVal MethodName As String)

        GGlobal.InitError(message, info, Me.GetType.Name, MethodName)
    End Sub

    ''' <summary>
    ''' Warnings for localization, non-encodable tickets, text fields and linked-ticket more-infos
    ''' are raised only when the matching PublishWarning flag is set in the configuration. Every
    ''' other message is always raised. A raised warning is recorded globally and reported at once
    ''' through OnErrorEvent.
    ''' </summary>
    Friend Sub InitWarning(ByVal errNum As EPublishMessages, _
                ByVal Info As String, _
                ByVal methodName As String)
        Dim b As Boolean

        Select Case errNum
            Case EPublishMessages.ELocalizedLabelNotFound
                b = IsWarningAllowed(GDta.GDeclaration.EPublishWarning.ELocalization)

            Case EPublishMessages.ETicketNotEncodable
                b = IsWarningAllowed(GDta.GDeclaration.EPublishWarning.ETicketEncodable)

            Case EPublishMessages.ETextFieldNotManaged
                b = IsWarningAllowed(GDta.GDeclaration.EPublishWarning.EmailCapture)

            Case EPublishMessages.EOptionalLinkedTicketMoreInfoNotManaged
                b = IsWarningAllowed(GDta.GDeclaration.EPublishWarning.IssuePackage)

            Case EPublishMessages.ENoTaxFoundForTicket, _
                  EPublishMessages.ENoPublishablePriceGroup, _
                  EPublishMessages.EContractNotFound, _
                  EPublishMessages.EMissingCurrencyCodeIso, _
                  EPublishMessages.ENoTaxPeriodFound, _
                  EPublishMessages.ENoPublishableChipType, _
                  EPublishMessages.ENoPublishablePrice, _
                  EPublishMessages.EInconsistentDurationData, _
                  EPublishMessages.ESerializationError, _
                  EPublishMessages.ETicketTaxDoNotMatchProductTax, _
                  EPublishMessages.EFreeLinkedTicketNotManaged, _
                  EPublishMessages.ENoPrintingFormat
                b = True

            Case Else
                b = True

        End Select

        If b Then
            GGlobal.InitWarning(errNum, Info, Me.GetType.Name, _
                            methodName)

            OnErrorEvent(GGlobal.GBasicGBGlobal_definst.GB.Error)
        End If

    End Sub

    ''' <summary>
    ''' True only when every bit of level is set in the configured PublishWarning mask. Example:
    ''' mask 5 with level 4 gives 4 = 4, which is True, while level 2 gives 0, which is False.
    ''' </summary>
    Private Function IsWarningAllowed(ByVal level As GDta.GDeclaration.EPublishWarning) As Boolean
        Return (_config.PublishWarning And level) = level
    End Function

    ''' <summary>
    ''' OPOS publishing needs both the contract's OPOS publish type and OPOS support from the
    ''' current access-control service. Either one missing gives False. OrElse skips the feature
    ''' query when the publish type is not OPOS, and the result is worked out again on every call.
    ''' </summary>
    Friend Function IsOposPublishing() As Boolean
        Dim Ret As Boolean

        Ret = True
        If __pc.PublishType <> GDta.GDeclaration.EPublishType.EOPOS OrElse _
                Not GSDControl.GAccessControl.CurrentAccessControl.IsAccessControlFeatureSupported( _
                GSDControl.GAccessControl.AccessControlFeaturesEnum.SupportsOpos) Then
            Ret = False
        End If

        Return Ret

    End Function

#End Region


End Class
