' Turns one product of an imported contractor catalogue into DTicket records and checks
' contractors and catalogues before an import. MakeTicketCodes looks up the product type, customer
' types, validity, support and price groups by external references made of the catalogue id plus
' an item id. It then clones one ticket per customer type and price group, links the tickets into
' groups when persisted, and attaches attributes and additional products. CheckContractors walks
' GGlobal.catalogInfoList and can skip catalogues whose version test passes. For the others it
' fetches the catalogue and runs CheckContractor and CheckCatalog. Problems are traced and raised
' as ErrorEvent or MessageEvent, and most of them also raise ErrCpt.
Imports GData
Imports GACDTA
Imports GSD
Imports GSDJ
Imports GBasic
Imports SelraLia
Imports GDevice

Partial Public Class GImporter

    ''' <summary>
    ''' Returns the finished tickets, or an empty collection as soon as a lookup fails. Each ticket
    ''' is first built per customer type in StTemp, then cloned once per price group into St.
    ''' PersistanceDone decides whether the tickets are linked to GGroup objects or only returned.
    ''' </summary>
    Private Function MakeTicketCodes(ByVal ContCat As ContractorCatalogue, ByVal cat As GWSDTACommon.Catalog, ByVal Prod As GWSDTACommon.Product, ByVal PersistanceDone As Boolean) As GGenericCollection(Of DTicket)
        Dim St As New GGenericCollection(Of DTicket)
        Dim StTemp As New GGenericCollection(Of DTicket)
        Dim CodeStr As New GBasic.GBString
        Dim ColProdType As New GGenericCollection(Of GProductType)
        Dim found As Boolean = False
        Dim ProcatId As String = String.Empty
        Dim sError As String
        Dim x As GCustomerType
        Dim GCT As GGenericCollection(Of GCustomerType)
        Dim T As DTicket
        Dim G As GGroup
        Dim JustManual As Boolean
        Dim Fee As Boolean
        Dim Val As GGenericCollection(Of GValidity)
        Dim V As GValidity
        Dim mDTicketValid As String
        Dim supp As GSupport
        Dim NoCoding As Boolean
        Dim Pap As Boolean

        Dim PriceGrCollection As GPriceGroup
        Dim PG As GGenericCollection(Of GPriceGroup)
        Dim T1 As DTicket
        Dim PT As GProductType
        Dim DTicket2 As DTicket

        Dim Pack As GWSDTACommon.PackageProduct
        Dim ticket As GWSDTACommon.TicketProduct
        Dim merch As GWSDTACommon.MerchandizeProduct

        ' A ticket product with its own ProductCategoryId uses that category as its product type
        ' reference, and found stays False. A ticket product without one falls back to DEFPROCAT.
        ' Packages and merchandise use their own product Id as the product type reference, and any
        ' other product type is rejected.
        If Not String.IsNullOrEmpty(Prod.ProductCategoryId) And TypeOf Prod Is GWSDTACommon.TicketProduct Then    ' Ticketproduct, take from Product product category
            CodeStr = New GBasic.GBString(GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(Prod.ProductCategoryId)))
            ColProdType = GProductType.FindByExternalRef(CodeStr)
        Else
            If TypeOf Prod Is GWSDTACommon.TicketProduct Then    ' Ticketproduct, take default product category
                CodeStr = New GBasic.GBString(GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(DEFPROCAT)))
            ElseIf TypeOf Prod Is GWSDTACommon.PackageProduct Then
                Pack = Prod
                ' A package must pass CheckPackage before its Id is trusted as a product type
                ' reference. A failing package is counted and produces no tickets.
                If Not CheckPackage(ContCat, cat, Pack, True) Then
                    Dim errmsg As String = GGlobal.MMessage.FindMessage(MsgNumber.ImportMsg, 57) + " (" + Prod.GetType.FullName + ")" + " : " + Me.GetLocText(Prod.Name)
                    GGlobal.GDTAI.Error.InitWithString(errmsg, GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.GetLocText(Prod.Name), "", 0)
                    RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Error, errmsg)
                    RaiseEvent MessageEvent(errmsg)
                    ErrCpt = ErrCpt + 1
                    Return New GGenericCollection(Of DTicket)
                End If
                CodeStr = New GBasic.GBString(GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(Prod.Id)))
            ElseIf TypeOf Prod Is GWSDTACommon.MerchandizeProduct Then
                CodeStr = New GBasic.GBString(GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(Prod.Id)))
            Else
                Dim errmsg As String = GGlobal.MMessage.FindMessage(MsgNumber.ImportMsg, 57) + " (" + Prod.GetType.FullName + ")" + " : " + Me.GetLocText(Prod.Name)
                GGlobal.GDTAI.Error.InitWithString(errmsg, GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.GetLocText(Prod.Name), "", 0)
                RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                GGlobal.Trace.Print(SelraLia.TraceLevel.Error, errmsg)
                RaiseEvent MessageEvent(errmsg)
                ErrCpt = ErrCpt + 1
                Return New GGenericCollection(Of DTicket)

            End If
            ColProdType = GProductType.FindByExternalRef(CodeStr)
            found = True
        End If

        ' A Nothing result means the lookup itself failed and its error sits on
        ' GGlobal.MyGdata.GD.Error. This path reports it but, unlike the others, does not raise
        ' ErrCpt.
        If ColProdType Is Nothing Then
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
            RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
            Return New GGenericCollection(Of DTicket)
        End If
        ' Zero matches and several matches are both rejected, because exactly one product type
        ' must own the tickets.
        If ColProdType.Count <> 1 Then
            GGlobal.GDTAI.Error.InitWithString(MMessage.FindMessage(MsgNumber.ImportMsg, 4), GBasic.GDeclaration.EErrorLevel.EHSmallWarning, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.GetLocText(Prod.Name), "", 0)
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
            RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
            ErrCpt = ErrCpt + 1
            Return New GGenericCollection(Of DTicket)
        End If
        ' The generic collection is indexed from 1 here, as with every FindByExternalRef result
        ' used below.
        PT = ColProdType(1)

        x = New GCustomerType
        GCT = New GGenericCollection(Of GCustomerType)
        ' One provisional ticket is made per consumer category that some price map covers, and a
        ' price map with an empty ConsumerCategoryId covers every category. For example,
        ' categories A and B with a single map for A give one ticket for A. A single map with an
        ' empty category gives tickets for both A and B.
        If Not Prod.ConsumerCategoryIds Is Nothing AndAlso Prod.ConsumerCategoryIds.Length > 0 Then
            found = False
            For Each consCat As String In Prod.ConsumerCategoryIds
                Dim ok As Boolean = False
                ' Without price maps every category is skipped, so StTemp stays empty. The
                ' validity and group steps still run, and the method returns an empty St.
                If Prod.PriceMaps Is Nothing Then
                    Dim msg As String = String.Format("Product <{0}> has no PriceMap", Me.GetLocText(Prod.Name))
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Error, msg)
                    RaiseEvent MessageEvent(msg)
                    Continue For
                End If
                For Each pmap In Prod.PriceMaps
                    If String.IsNullOrEmpty(pmap.ConsumerCategoryId) OrElse pmap.ConsumerCategoryId = consCat Then
                        ok = True
                    End If
                Next
                If Not ok Then
                    Continue For
                End If
                CodeStr = New GBasic.GBString(GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(consCat)))
                GCT = GCustomerType.FindByExternalRef(CodeStr)
                If GCT Is Nothing Then
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                    ErrCpt = ErrCpt + 1
                    Return New GGenericCollection(Of DTicket)
                End If
                T = New DTicket
                If GCT.Count = 0 Then
                    GGlobal.GDTAI.Error.InitWithString(MMessage.FindMessage(MsgNumber.ImportMsg, 5), GBasic.GDeclaration.EErrorLevel.EHSmallWarning, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.GetLocText(Prod.Name), "", 0)
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                    ErrCpt = ErrCpt + 1
                    Return New GGenericCollection(Of DTicket)
                End If
                x = GCT(1)
                ' This code joins the product type code and the customer type code. It is only
                ' provisional, because the validity loop below replaces it with the code from
                ' GCodeGenerator.GetTicketCode.
                T.Code.Value = PT.Code.Value & x.Code.Value
                T.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                T.CustomerType_Code.Value = x.Code.Value
                T.Consumer_ExternalRef = consCat
                T.CustomerType_CompanyCode.Value = x.CompanyCode.Value
                T.ProductType_Code.Value = PT.Code.Value
                T.ProductType_CompanyCode.Value = PT.CompanyCode.Value
                T.Product_ExternalRef = PT.ExternalRef.Value
                StTemp.Add(T)
            Next
        Else
            ' A product with no consumer categories gets a single ticket for the default CONSCAT
            ' customer type. If that type is missing, CreateCustomerType is tried once and the
            ' lookup is repeated.
            CodeStr = New GBasic.GBString(GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(CONSCAT)))
            GCT = GCustomerType.FindByExternalRef(CodeStr)
            If GCT Is Nothing Then
                GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                ErrCpt = ErrCpt + 1
                Return New GGenericCollection(Of DTicket)
            End If
            If GCT.Count = 0 Then    ' test if artificial existe
                If CreateCustomerType(ContCat) Then
                    GCT = GCustomerType.FindByExternalRef(CodeStr)
                End If
            End If
            If GCT.Count = 0 Then
                GGlobal.GDTAI.Error.InitWithString(MMessage.FindMessage(MsgNumber.ImportMsg, 5), GBasic.GDeclaration.EErrorLevel.EHSmallWarning, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.GetLocText(Prod.Name), "", 0)
                GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                ErrCpt = ErrCpt + 1
                Return New GGenericCollection(Of DTicket)
            End If
            x = GCT(1)
            T = New DTicket
            T.Code.Value = PT.Code.Value & x.Code.Value
            T.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
            T.CustomerType_Code.Value = x.Code.Value
            T.Consumer_ExternalRef = CONSCAT
            T.CustomerType_CompanyCode.Value = x.CompanyCode.Value
            T.ProductType_Code.Value = PT.Code.Value
            T.ProductType_CompanyCode.Value = PT.CompanyCode.Value
            T.Product_ExternalRef = PT.ExternalRef.Value
            StTemp.Add(T)
        End If

        ' Calculate validity
        Val = Nothing
        ' Fee marks non-ticket products, which are not printable and get no support. JustManual is
        ' True only for merchandise flagged IsAdditionalProductOnly.
        Fee = False
        JustManual = False
        If TypeOf Prod Is GWSDTACommon.MerchandizeProduct Then
            merch = Prod
            JustManual = merch.IsAdditionalProductOnly
        End If
        supp = Nothing
        ' The validity of a ticket product is looked up by the product Id, and only when
        ' ValidityCategoryId is set. A ticket product without one leaves Val as Nothing and is
        ' rejected just below. A DefaultTicketMediaId selects the support through GetMedium.
        If TypeOf Prod Is GWSDTACommon.TicketProduct Then
            ticket = Prod
            If Not String.IsNullOrEmpty(ticket.ValidityCategoryId) Then
                CodeStr = New GBasic.GBString(GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(Prod.Id)))
                Val = GValidity.FindByExternalRef(CodeStr)
            End If
            If Not String.IsNullOrEmpty(ticket.DefaultTicketMediaId) Then
                CodeStr = New GBasic.GBString(GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(ticket.DefaultTicketMediaId)))
                supp = GetMedium(CodeStr)
            End If
        Else
            ' Packages and merchandise share the single VALFORMERC validity of the catalogue. When
            ' it does not exist yet, CreateValidityForMerchandize makes it and the lookup is
            ' repeated.
            Fee = True
            CodeStr = New GBasic.GBString(GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(VALFORMERC)))
            Val = GValidity.FindByExternalRef(CodeStr)
            If Val Is Nothing Then
                GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                ErrCpt = ErrCpt + 1
                Return New GGenericCollection(Of DTicket)
            End If
            If Val.Count = 0 Then
                If CreateValidityForMerchandize(ContCat, String.Empty) Then
                    Val = GValidity.FindByExternalRef(CodeStr)
                End If
            ElseIf Val.Count = 1 Then
                V = Val(1)
            End If
        End If

        If Val Is Nothing Then
            GGlobal.GDTAI.Error.InitWithString(MMessage.FindMessage(MsgNumber.ImportMsg, 55), GBasic.GDeclaration.EErrorLevel.EHSmallWarning, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.GetLocText(Prod.Name), "", 0)
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message + " (" + Me.GetLocText(Prod.Name) + ")")
            RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
            ErrCpt = ErrCpt + 1
            Return New GGenericCollection(Of DTicket)
        End If
        ' Exactly one validity is required, and the same V is applied to every provisional ticket.
        If Val.Count <> 1 Then
            GGlobal.GDTAI.Error.InitWithString(MMessage.FindMessage(MsgNumber.ImportMsg, 6), GBasic.GDeclaration.EErrorLevel.EHSmallWarning, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.GetLocText(Prod.Name), "", 0)
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
            RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
            ErrCpt = ErrCpt + 1
            Return New GGenericCollection(Of DTicket)
        Else
            V = Val(1)
            ' DefaultSupport is used for non-ticket products and for tickets whose media lookup
            ' gave nothing.
            If supp Is Nothing Then
                supp = DefaultSupport
            End If

            ' PT and x serve as scratch keys. Their code fields are overwritten with each ticket's
            ' values before GetTicketCode builds the final code, so after the loop they hold the
            ' last ticket's values. One generator failure discards the whole product.
            For Each T In StTemp
                mDTicketValid = String.Empty
                PT.CompanyCode.Value = T.ProductType_CompanyCode.Value
                PT.Code.Value = T.ProductType_Code.Value
                x.CompanyCode.Value = T.CustomerType_CompanyCode.Value
                x.Code.Value = T.CustomerType_Code.Value

                If GCodeGenerator.GetTicketCode(GGlobal.GDTAI.Company, PT, x, V, mDTicketValid) Then
                    T.Code.Value = mDTicketValid
                Else
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                    ErrCpt = ErrCpt + 1
                    Return New GGenericCollection(Of DTicket)
                End If
                T.Validity_ExternalRef = CodeStr.Value
                T.Unit_Code.Value = V.Code.Value
                T.Unit_CompanyCode.Value = V.CompanyCode.Value
                ' MinUnit and MaxUnit are both set to the validity's Usage, which gives a fixed
                ' unit count.
                T.MinUnit = V.Usage
                T.MaxUnit = V.Usage
                If Fee Then
                    T.Printable.Value = False
                Else
                    T.Support_Code.Value = supp.Code.Value
                    T.Support_CompanyCode.Value = supp.CompanyCode.Value
                    T.Printable.Value = True
                End If
            Next
        End If

        PriceGrCollection = New GPriceGroup
        PG = New GGenericCollection(Of GPriceGroup)
        G = New GGroup

        ' Every price category yields a clone of every provisional ticket. For example, 2 customer
        ' types and 3 price categories give 6 tickets in St. PriceGroup_ExternalRef keeps the raw
        ' category id, which the additional-product matching below relies on.
        If Not JustManual Then
            If Not Prod.PriceCategoryIds Is Nothing AndAlso Prod.PriceCategoryIds.Length > 0 Then
                For Each PriceCats In Prod.PriceCategoryIds
                    CodeStr = New GBasic.GBString(GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(PriceCats)))
                    PG = GPriceGroup.FindByExternalRef(CodeStr)
                    If PG Is Nothing Then
                        GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                        RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                        ErrCpt = ErrCpt + 1
                        Return New GGenericCollection(Of DTicket)
                    End If
                    If PG.Count = 0 Then
                        GGlobal.GDTAI.Error.InitWithString(MMessage.FindMessage(MsgNumber.ImportMsg, 7), GBasic.GDeclaration.EErrorLevel.EHSmallWarning, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.GetLocText(Prod.Name), "", 0)
                        GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                        RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                        ErrCpt = ErrCpt + 1
                        Return New GGenericCollection(Of DTicket)
                    End If
                    PriceGrCollection = PG(1)
                    For Each T1 In StTemp
                        DTicket2 = T1.Clone
                        DTicket2.PriceGroup_Code = PriceGrCollection.Code.Value
                        DTicket2.PriceGroup_CompanyCode = PriceGrCollection.CompanyCode.Value
                        DTicket2.PriceGroup_ExternalRef = PriceCats
                        St.Add(DTicket2)
                    Next
                Next
            Else
                ' A product with no price categories gets a single price group, the default
                ' DEFPRICAT.
                CodeStr = New GBasic.GBString(GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(DEFPRICAT)))
                PG = GPriceGroup.FindByExternalRef(CodeStr)
                If PG Is Nothing Then
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                    ErrCpt = ErrCpt + 1
                    Return New GGenericCollection(Of DTicket)
                End If
                If PG.Count = 0 Then
                    GGlobal.GDTAI.Error.InitWithString(MMessage.FindMessage(MsgNumber.ImportMsg, 7), GBasic.GDeclaration.EErrorLevel.EHSmallWarning, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.GetLocText(Prod.Name), "", 0)
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                    ErrCpt = ErrCpt + 1
                    Return New GGenericCollection(Of DTicket)
                End If
                PriceGrCollection = PG(1)
                For Each T1 In StTemp
                    DTicket2 = T1.Clone
                    DTicket2.PriceGroup_Code = PriceGrCollection.Code.Value
                    DTicket2.PriceGroup_CompanyCode = PriceGrCollection.CompanyCode.Value
                    DTicket2.PriceGroup_ExternalRef = DEFPRICAT
                    St.Add(DTicket2)
                Next

            End If
        Else
            ' Additional-only merchandise uses the company's own price group and an empty price
            ' reference. If GetMainProductGroup fails, no clones are made and St stays empty.
            If (GetMainProductGroup(ContCat, G)) Then
                GGlobal.MyGdata.GD.FindPriceGroup(GGlobal.GDTAI.Company.PriceGroup_CompanyCode, GGlobal.GDTAI.Company.PriceGroup_Code, PriceGrCollection)
                For Each T1 In StTemp
                    DTicket2 = T1.Clone
                    DTicket2.PriceGroup_Code = PriceGrCollection.Code.Value
                    DTicket2.PriceGroup_CompanyCode = PriceGrCollection.CompanyCode.Value
                    DTicket2.PriceGroup_ExternalRef = String.Empty
                    St.Add(DTicket2)
                Next
            End If

        End If
        ' Tickets are linked to per-price-category groups only for persisted, active products that
        ' are not additional-only. A missing group returns an empty collection without an error
        ' event, even though earlier categories may already have linked the tickets.
        If PersistanceDone AndAlso Prod.Active And Not JustManual Then
            If Not Prod.PriceCategoryIds Is Nothing AndAlso Prod.PriceCategoryIds.Length > 0 Then
                For Each PriceCats As String In Prod.PriceCategoryIds
                    G = GetGdataGroup(ContCat.CatalogId, PriceCats)
                    If G Is Nothing Then
                        Return New GGenericCollection(Of DTicket)
                    End If
                    ' Every ticket in St is linked to each price category's group, not only the
                    ' tickets cloned for that category.
                    For Each T In St
                        G.LinkTicket(T, True)
                    Next
                Next
            Else
                If (GetMainProductGroup(ContCat, G)) Then
                    For Each T1 In St
                        G.LinkTicket(T1, True)
                    Next
                End If
            End If
        End If


        ' AttributeManager receives the final cloned tickets, so attributes land on every
        ' price-group variant.
        AttributeManager(ContCat.CatalogId, Prod, St)

        If TypeOf Prod Is GWSDTACommon.TicketProduct Then
            ticket = Prod
            If Not ticket.AdditionalProductItems Is Nothing AndAlso ticket.AdditionalProductItems.Length > 0 Then
                For Each ap In ticket.AdditionalProductItems
                    For Each dt In St
                        ' Additional products are attached by suffix match against the stored
                        ' consumer and price references, and an empty key field matches every
                        ' ticket. For example, a key with consumer "B" and no price category links
                        ' to every ticket for consumer B, whatever its price group.
                        If String.IsNullOrEmpty(ap.Key.ConsumerCategoryId) OrElse dt.Consumer_ExternalRef.EndsWith(ap.Key.ConsumerCategoryId) Then
                            If String.IsNullOrEmpty(ap.Key.PriceCategoryId) OrElse dt.PriceGroup_ExternalRef.EndsWith(ap.Key.PriceCategoryId) Then
                                dt.LinkedTickets.Add(ap.Value.AdditionalProductItem)
                            End If
                        End If

                    Next
                Next
            End If


        End If


        ' Fee is set again here, so every non-ticket product starts as a fee product. Packages are
        ' switched back to non-fee below, and this choice selects the access-control group.
        NoCoding = False
        Pap = False
        Fee = True
        If TypeOf Prod Is GWSDTACommon.TicketProduct Then
            Fee = False
        End If

        'PaperTicket
        If Not Prod.Attributes Is Nothing AndAlso Prod.Attributes.Length > 0 Then
            ' When attributes exist, a PaperTicket or NoCoding key marks the product as uncoded
            ' and ticket.Coding is not consulted. Only a product without attributes falls back to
            ' the Coding flag of a ticket product.
            For Each attr In Prod.Attributes
                If attr.Value.Attribute.Key = "PaperTicket" OrElse attr.Value.Attribute.Key = "NoCoding" Then
                    NoCoding = True
                    Exit For
                End If
            Next
        Else
            If TypeOf Prod Is GWSDTACommon.TicketProduct Then
                ticket = Prod
                If Not ticket.Coding Then
                    NoCoding = True
                End If
            End If
        End If
        If TypeOf Prod Is GWSDTACommon.PackageProduct Then
            Pap = True
            Fee = False

        End If
        ' Merchandise goes first to Merchandize_Group. Otherwise an uncoded product goes to
        ' PaperTicket_Group, then packages to Package_Group, and the rest to Controlled_Group. For
        ' example, a package with a PaperTicket attribute lands in PaperTicket_Group.
        If Fee Then
            sError = GAccessControlDTA.Merchandize_Group
        ElseIf NoCoding Then
            sError = GAccessControlDTA.PaperTicket_Group
        ElseIf Pap Then
            sError = GAccessControlDTA.Package_Group
        Else
            sError = GAccessControlDTA.Controlled_Group
        End If
        ' sError holds the name of the group, looked up under the company code. A missing group
        ' counts as an error and discards the tickets.
        G = GetGdataGroup(GGlobal.GDTAI.Company.Code.Value, sError)
        If G Is Nothing Then
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, "no group: " + sError)
            ErrCpt = ErrCpt + 1
            Return New GGenericCollection(Of DTicket)
        End If

        ' Without persistence the tickets are returned unlinked to the access-control group as
        ' well.
        If PersistanceDone Then
            For Each T1 In St
                G.LinkTicket(T1, True)
            Next
        End If
        Return St
    End Function

    ''' <summary>
    ''' NothingToDo starts equal to WithVersionCheck, and any catalogue failing TestVersion clears
    ''' it. With version checking, a run where every catalogue is current returns False with
    ''' NothingToDo True, and so does an empty or missing list. The first catalogue that cannot be
    ''' fetched or fails a check returns False at once.
    ''' </summary>
    Public Function CheckContractors(ByVal WithVersionCheck As Boolean, ByRef NothingToDo As Boolean) As Boolean
        Dim cat As GWSDTACommon.Catalog
        NothingToDo = WithVersionCheck
        If Not GGlobal.catalogInfoList Is Nothing Then
            For Each contractCat In GGlobal.catalogInfoList
                ' The counter is raised for every catalogue, including the ones skipped as up to
                ' date, and it is not reset here.
                NumberOfContractors = NumberOfContractors + 1
                If WithVersionCheck Then
                    If Me.TestVersion(contractCat.CatalogId) Then
                        'ok do nothing
                        GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(MsgNumber.ImportMsg, 49) & " " & contractCat.Name)
                        RaiseEvent MessageEvent(GGlobal.MMessage.FindMessage(MsgNumber.ImportMsg, 49) & " " & contractCat.Name)
                        Continue For
                    Else
                        NothingToDo = False
                    End If
                End If
                ' The contractor's default language is set before the catalogue is fetched and
                ' checked, and it stays at the last processed contractor's value.
                GGlobal.ContractorLanguage = contractCat.contractor.DefaultLanguageCode
                RaiseEvent MessageEvent(GGlobal.MMessage.FindMessage(MsgNumber.ImportMsg, 47) & " " & contractCat.Name)
                GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(MsgNumber.ImportMsg, 47) & " " & contractCat.Name)
                cat = Me.GetCatalog(contractCat.CatalogId)
                If cat Is Nothing Then
                    Return False
                End If

                If Not CheckContractor(contractCat.contractor, cat) Then
                    Return False
                End If
                If Not CheckCatalog(contractCat.CatalogId, cat) Then
                    Return False
                End If
            Next
        End If
        Return Not NothingToDo
    End Function

    ''' <summary>
    ''' Only a Nothing catalogue fails the check. A catalogue that has ticket products but no print
    ''' masks only raises a warning and still returns True.
    ''' </summary>
    Private Function CheckCatalog(ByVal ContractorId As String, ByVal Cat As GWSDTACommon.Catalog) As Boolean

        If Cat Is Nothing Then
            GGlobal.GDTAI.Error.InitWithString(MMessage.FindMessage(MsgNumber.ImportMsg, 9), GBasic.GDeclaration.EErrorLevel.EHSmallWarning, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, MMessage.FindMessage(MsgNumber.ImportMsg, 9))
            RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
            Return False
        End If
        Dim hasticket As Boolean = False
        If Cat.PrintMasks Is Nothing OrElse Cat.PrintMasks.Length = 0 Then
            If Not Cat.Products Is Nothing Then
                For Each prod In Cat.Products
                    If TypeOf prod Is GWSDTACommon.TicketProduct Then
                        hasticket = True
                    End If
                Next
            End If
        End If
        If hasticket Then
            GGlobal.Trace.Print(SelraLia.TraceLevel.Warning, MMessage.FindMessage(MsgNumber.ImportMsg, 51))
            RaiseEvent MessageEvent(MMessage.FindMessage(MsgNumber.ImportMsg, 51))
        End If
        Return True

    End Function

End Class
