' Synchronises a contractor's DTA catalogue into the company's local reference tables. Product
' categories and merchandise products become product types, consumer categories become customer
' types, and validity categories become units with their validities. Each importer keys its
' records by an external reference built from the contractor catalogue id and the source id, looks
' them up with FindByExternalRef, creates a record when none matches and updates it when exactly
' one does. A failed lookup or code generation is traced, raised through ErrorEvent and ends the
' import with False, while AddNew and Update results are only traced. ImportValidityCategories
' relies on CheckProductValidity refilling the shared ProdsByVal dictionary just before reading
' it.
Imports System.ComponentModel
Imports GWSDTACommon
Imports GBasic.GBasicError
Imports GDTAImport.GDCDeclaration
Imports GDevice.GDeviceError
Imports GDTAImport.CDICatalog

Partial Public Class GImporter

#Region "Attributes Private"
    ''' <summary>
    ''' Stands in for a source category id when the catalogue has no product categories, so the
    ''' default product type gets an external reference that stays the same from one import to the
    ''' next and is distinct per contractor catalogue.
    ''' </summary>
    Private Const DEFPROCAT As String = "Artificial Product category"
    ''' <summary>
    ''' Same role as DEFPROCAT for the default customer type, built into its external reference both
    ''' when it is looked up and when CreateCustomerType creates it.
    ''' </summary>
    Private Const CONSCAT As String = "Artificial Consumer category"

#End Region

#Region "Private Methods"


#Region "ProductCategories"
    ''' <summary>
    ''' Sur la base des catégories de produits de la DTA du contractor,
    ''' création ou mise à jour de la table des types de produits
    ''' </summary>
    ''' <param name="ContCat">Catalogue</param>
    ''' <param name="Cat">DTA INterface catalogue à synchroniser</param>
    ''' <returns>True si aucune erreur</returns>
    ''' ----------------------------------------------------------------------------------------------------
    Private Function ImportProductCategories(ByVal ContCat As ContractorCatalogue, ByVal Cat As GWSDTACommon.Catalog) As Boolean
        ' Holds the result of the last AddNew or Update; it only feeds the trace messages and
        ' never changes the returned value.
        Dim mRet As Boolean

        ' This initial instance is the one filled and saved by the default-category branch, which
        ' does not allocate a new object before generating its code.
        Dim Proto As New GData.GProductType
        Dim ProtoC As GBasic.GGenericCollection(Of GData.GProductType)

        ' Loaded only when product categories exist; it is switched to custom sort order as soon
        ' as one category brings a usable sort order.
        Dim Dp As GData.GDataPresentation
        Dim ExtRef As GBasic.GBString

        ' With source categories each one is synchronised; without them a single default product
        ' type is ensured instead.
        If Cat.ProductCategories IsNot Nothing AndAlso Cat.ProductCategories.Length > 0 Then
            ' Il y a des catégories de produits
            Dp = New GData.GDataPresentation
            ' The presentation record is looked up by company code and data type before any
            ' category is written, so a failure here aborts the import with nothing changed.
            If Not Dp.Find(GGlobal.GDTAI.Company.Code.Value, GData.GDeclaration.EDataType.EDTProductCategory) Then
                ' Lookup errors are read from the data layer's error object, while code generation
                ' errors come from GGlobal.GDTAI.Error.
                GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                Return False
            End If

            ' Parcours des catégories
            For Each mCat As GWSDTACommon.Category In Cat.ProductCategories
                ' Test si la catégorie existe ou pas pour le catalogue donné. Utilisation d'un ExternalRef composé de {CatalogId}-{ProdCatId}
                ExtRef = New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(mCat.Id)))
                ' A Nothing result means the lookup itself failed; an empty collection means no
                ' matching product type exists yet.
                ProtoC = GData.GProductType.FindByExternalRef(ExtRef)

                ' Leaving here stops the remaining categories and the product pass, but types
                ' already saved for earlier categories stay saved.
                If ProtoC Is Nothing Then
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                    Return False
                End If

                ' Count 0 creates, Count 1 updates, and two or more matches fall through both
                ' branches, so that category is left untouched.
                If ProtoC.Count = 0 Then
                    ' La catégorie de produit n'existe pas. Création
                    Proto = New GData.GProductType

                    ' The generator receives the new type's Code value and returns False on
                    ' failure, which aborts the whole import.
                    If Not GData.GCodeGenerator.GetNextProductTypeCode(GGlobal.GDTAI.Company, Proto.Code.Value) Then
                        GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                        RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                        Return False
                    End If

                    Proto.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                    ' Storing the same reference used for the lookup is what lets the next import
                    ' find this record and take the update branch instead of creating a duplicate.
                    Proto.ExternalRef.Value = ExtRef.Value

                    Proto.Label.Value = GetLocText(mCat.Name)
                    ' The contractor's braced name is appended only when several contractors are
                    ' imported, so labels stay distinguishable; with one contractor the label is
                    ' just the localized name.
                    If NumberOfContractors > 1 Then
                        Proto.Label.Value &= GetBracedText(ContCat.Name)
                    End If
                    ' Int32.MaxValue is treated as "no order": a category with SortOrder 5
                    ' switches presentation to custom and stores 5, while one with Int32.MaxValue
                    ' keeps the default order and sort value.
                    If mCat.SortOrderSpecified AndAlso mCat.SortOrder < Int32.MaxValue Then
                        ' Mise ) jour du Categories Data Presentation
                        If Dp.SortOrder <> GData.GDeclaration.ESortOrder.ESOCustom Then
                            Dp.SortOrder = GData.GDeclaration.ESortOrder.ESOCustom
                            ' The presentation is saved once, on the first category that needs it;
                            ' later categories see ESOCustom already set and skip the update.
                            Dp.Update(True)
                        End If
                        Proto.SortOrder = mCat.SortOrder
                    End If
                    ' A failed AddNew is only traced; the loop goes on to the next category.
                    mRet = Proto.AddNew(True)
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(GBasic.GGBasic.EError.M_Catalogue, 38) & " " & Proto.Label.Value & " [" & mCat.Id & "] ==> " & mRet.ToString)

                    ' Called after saving with the source name so the label handling can use the
                    ' category's own names, not just the composed label.
                    LabelProductType(Proto, mCat.Name)
                ElseIf ProtoC.Count = 1 Then
                    ' La catégorie de produit existe
                    Proto = ProtoC.Item(1)
                    ' The label is rebuilt from the source on every import, so any local edit to
                    ' it is overwritten.
                    Proto.Label.Value = GetLocText(mCat.Name)
                    If NumberOfContractors > 1 Then
                        Proto.Label.Value &= GetBracedText(ContCat.Name)
                    End If
                    ' When no usable order is given, the stored SortOrder of the existing type is
                    ' kept as it is.
                    If mCat.SortOrderSpecified AndAlso mCat.SortOrder < Int32.MaxValue Then
                        ' Validate Categories Data Presentation
                        If Dp.SortOrder <> GData.GDeclaration.ESortOrder.ESOCustom Then
                            Dp.SortOrder = GData.GDeclaration.ESortOrder.ESOCustom
                            Dp.Update(True)
                        End If
                        Proto.SortOrder = mCat.SortOrder
                    End If
                    ' As with creation, a failed Update is traced and does not stop the import.
                    mRet = Proto.Update(True)
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(GBasic.GGBasic.EError.M_Catalogue, 46) & " " & Proto.Label.Value & " [" & mCat.Id & "] ==> " & mRet.ToString)

                    LabelProductType(Proto, mCat.Name)
                End If
            Next
        Else
            ' On crée uen catégorie par défaut mais on a pas de catégories
            ExtRef = New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(DEFPROCAT)))
            ' The reference combines the catalogue id with the DEFPROCAT constant, so each
            ' contractor catalogue gets at most one default product type.
            ProtoC = GData.GProductType.FindByExternalRef(ExtRef)

            ' Same failure handling as for real categories: trace, raise ErrorEvent and return
            ' False.
            If ProtoC Is Nothing Then
                GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                Return False
            End If

            If ProtoC.Count = 0 Then
                ' La catégorie de produit n'existe pas. Création
                If Not GData.GCodeGenerator.GetNextProductTypeCode(GGlobal.GDTAI.Company, Proto.Code.Value) Then
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                    Return False
                End If

                Proto.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                ' Rebuilds the same reference already held in ExtRef, so the lookup above matches
                ' this record on later imports.
                Proto.ExternalRef.Value = GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(DEFPROCAT))

                ' The label comes from the catalogue message table rather than from the source,
                ' because there is no source category to name it.
                Proto.Label.Value = GGlobal.MMessage.FindMessage(GBasic.GGBasic.EError.M_Catalogue, 17) ' La valeur par defaut "Produits"

                If NumberOfContractors > 1 Then
                    Proto.Label.Value &= GetBracedText(ContCat.Name)
                End If
                ' The default type always gets sort order 0, and the presentation record is
                ' neither loaded nor changed in this branch.
                Proto.SortOrder = 0
                mRet = Proto.AddNew(True)
                GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(GBasic.GGBasic.EError.M_Catalogue, 38) & " " & Proto.Label.Value & " ==> " & mRet.ToString)

                ' Called without a source name, since the default type has no localized names of
                ' its own.
                LabelProductType(Proto)
            ElseIf ProtoC.Count = 1 Then
                ' La catégorie de produit existe
                Proto = ProtoC.Item(1)
                ' On an existing default type only the label is refreshed; its sort order and code
                ' stay as stored.
                Proto.Label.Value = GGlobal.MMessage.FindMessage(GBasic.GGBasic.EError.M_Catalogue, 17) ' La valeur par defaut "Produits"
                If NumberOfContractors > 1 Then
                    Proto.Label.Value &= GetBracedText(ContCat.Name)
                End If

                mRet = Proto.Update(True)
                GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(GBasic.GGBasic.EError.M_Catalogue, 46) & " " & Proto.Label.Value & " ==> " & mRet.ToString)

                LabelProductType(Proto)
            End If

        End If

        ' Products are processed after the categories whichever branch ran above, and each
        ' merchandise product gets its own product type.
        If Not Cat.Products Is Nothing AndAlso Cat.Products.Length > 0 Then
            ' Il y a des produits, on va créer les produits qui n'existent pas avec une catégorie par défaut
            Dim cartCat As Category
            ' Kept separate from ProtoC so that the category lookups above and the product lookups
            ' here do not share a collection.
            Dim Artifactcollection As GBasic.GGenericCollection(Of GData.GProductType)
            Dim ExtRef2 As GBasic.GBString

            For Each mProd As Product In Cat.Products
                ' Reset on every product so that a category found for an earlier package cannot
                ' reach the label call of a later product.
                cartCat = Nothing

                ' Se sont pas des produits ticket (Non servis, training, marketing etc...) donc on traite que les produits merchandise
                If TypeOf mProd Is TicketProduct Then
                ElseIf TypeOf mProd Is MerchandizeProduct Then

                    ' The product id takes the place of the category id in the reference, so
                    ' products and categories are found with the same lookup.
                    ExtRef2 = New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(mProd.Id)))
                    Artifactcollection = GData.GProductType.FindByExternalRef(ExtRef2)

                    ' A failed lookup ends the import here, after all categories have already been
                    ' written.
                    If Artifactcollection Is Nothing Then
                        GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                        RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                        Return False
                    End If

                    ' As with categories, only zero or exactly one match is handled; more matches
                    ' leave the product without changes.
                    If Artifactcollection.Count = 0 Then
                        ' Les produits artificiels n'existent pas. Création
                        Proto = New GData.GProductType
                        ' Création du code Produit artificiel
                        If Not GData.GCodeGenerator.GetNextProductTypeCode(GGlobal.GDTAI.Company, Proto.Code.Value) Then
                            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                            RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                            Return False
                        End If

                        Proto.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value

                        Proto.ExternalRef.Value = ExtRef2.Value

                        ' Cleared so the optional category prefix and then the product name are
                        ' appended onto an empty label.
                        Proto.Label.Value = String.Empty

                        ' Si le product est un Product Package, on récupère sa catégorie de produit
                        If TypeOf mProd Is PackageProduct AndAlso Not String.IsNullOrEmpty(mProd.ProductCategoryId) Then
                            ' Only package products that name a category get a prefix; if
                            ' GetProductCategory returns Nothing the label is just the product
                            ' name.
                            cartCat = GetProductCategory(Cat, mProd.ProductCategoryId)

                            ' Si il ya une Cat et que c'est un Package, Le nom du Produit sera "Cat - Name"
                            If cartCat IsNot Nothing Then
                                ' For example, a category localized as "Pass" and a product
                                ' localized as "Day" give the label "Pass - Day".
                                Proto.Label.Value = GetLocText(cartCat.Name) & " - "
                            End If
                        End If

                        Proto.Label.Value &= GetLocText(mProd.Name)

                        If NumberOfContractors > 1 Then
                            Proto.Label.Value &= GetBracedText(ContCat.Name)
                        End If
                        ' Product-derived types always take sort order 0, whatever the source
                        ' order.
                        Proto.SortOrder = 0

                        mRet = Proto.AddNew(True)
                        GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(GBasic.GGBasic.EError.M_Catalogue, 38) & " " & Proto.Label.Value & " [" & mProd.Id & "] ==> " & mRet.ToString)

                        ' The category names are passed on only when a category was found,
                        ' matching the prefix choice made for the label.
                        If cartCat Is Nothing Then
                            LabelProductType(Proto, mProd.Name)
                        Else
                            LabelProductType(Proto, mProd.Name, cartCat.Name)
                        End If

                    ElseIf Artifactcollection.Count = 1 Then
                        ' L'Artifact existe
                        Proto = Artifactcollection.Item(1)
                        ' An update sets the label from the product name alone, with no category
                        ' prefix, and leaves the stored sort order alone.
                        Proto.Label.Value = GetLocText(mProd.Name)
                        If NumberOfContractors > 1 Then
                            Proto.Label.Value &= GetBracedText(ContCat.Name)
                        End If

                        mRet = Proto.Update(True)
                        GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(GBasic.GGBasic.EError.M_Catalogue, 46) & " " & Proto.Label.Value & " [" & mProd.Id & "] ==> " & mRet.ToString)

                        ' Called with the product name only, even for packages that have a
                        ' category.
                        LabelProductType(Proto, mProd.Name)
                    End If

                End If


            Next
        End If

        ' Reaching the end returns True even if some AddNew or Update calls failed, since those
        ' results were only traced.
        Return True
    End Function

#End Region


#Region "CustomerTypes"

    ''' <summary>
    ''' Importe les catégories de consommateurs de la DTA
    ''' </summary>
    ''' <param name="ContCat">Catalogue</param>
    ''' <param name="Cat">DTA Catalogue origine</param>
    ''' <returns>True si aucune erreur</returns>
    ''' ----------------------------------------------------------------------------------------------------
    Private Function ImportConsumerCategories(ByVal ContCat As ContractorCatalogue, ByVal Cat As GWSDTACommon.Catalog) As Boolean
        ' Holds the last AddNew or Update result for tracing only.
        Dim mRet As Boolean

        Dim Proto As New GData.GCustomerType
        Dim ProtoC As GBasic.GGenericCollection(Of GData.GCustomerType)

        Dim Dp As GData.GDataPresentation
        Dim ExtRef As GBasic.GBString

        ' Mirrors the product import: synchronise each consumer category, or ensure one default
        ' customer type when there are none.
        If Cat.ConsumerCategories IsNot Nothing AndAlso Cat.ConsumerCategories.Length > 0 Then
            ' Il y a des catégories de consommateurs
            Dp = New GData.GDataPresentation
            ' The presentation record is located with the consumer-category data type; failing to
            ' find it aborts before any customer type is written.
            If Not Dp.Find(GGlobal.GDTAI.Company.Code.Value, GData.GDeclaration.EDataType.EDTConsumerCategory) Then
                GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                Return False
            End If

            For Each mCat As GWSDTACommon.Category In Cat.ConsumerCategories
                ExtRef = New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(mCat.Id)))
                ' Nothing signals a failed lookup, while an empty collection means the category is
                ' new.
                ProtoC = GData.GCustomerType.FindByExternalRef(ExtRef)

                If ProtoC Is Nothing Then
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                    Return False
                End If

                If ProtoC.Count = 0 Then
                    ' La catégorie n'existe pas. Création
                    Proto = New GData.GCustomerType

                    ' The customer type code is generated before any field is filled; failure
                    ' aborts the import.
                    If Not GData.GCodeGenerator.GetNextCustomerTypeCode(GGlobal.GDTAI.Company, Proto.Code.Value) Then
                        GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                        RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                        Return False
                    End If

                    Proto.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                    Proto.ExternalRef.Value = ExtRef.Value

                    Proto.Label.Value = GetLocText(mCat.Name)
                    If NumberOfContractors > 1 Then
                        Proto.Label.Value &= GetBracedText(ContCat.Name)
                    End If
                    ' Only age categories carry age bounds; other consumer categories leave AgeMin
                    ' and AgeMax at the new object's values.
                    If TypeOf mCat Is AgeCategory Then
                        Dim myAgeCat As AgeCategory = CType(mCat, AgeCategory)

                        ' A bound of 0 is treated as unset, so a category with minimum 0 and
                        ' maximum 11 stores only AgeMax = 11.
                        If myAgeCat.MinAgeIncluded > 0 Then
                            Proto.AgeMin = myAgeCat.MinAgeIncluded
                        End If

                        If myAgeCat.MaxAgeIncluded > 0 Then
                            Proto.AgeMax = myAgeCat.MaxAgeIncluded
                        End If
                    End If

                    ' Set to 0 first so a category without a usable order still gets a defined
                    ' value.
                    Proto.SortOrder = 0
                    ' SortOrder 3 gives presentation ESOCustom and Proto.SortOrder 3, while
                    ' Int32.MaxValue or an unspecified order leaves it at 0.
                    If mCat.SortOrderSpecified AndAlso mCat.SortOrder < Int32.MaxValue Then
                        ' Mise ) jour du Categories Data Presentation
                        If Dp.SortOrder <> GData.GDeclaration.ESortOrder.ESOCustom Then
                            Dp.SortOrder = GData.GDeclaration.ESortOrder.ESOCustom
                            Dp.Update(True)
                        End If
                        Proto.SortOrder = mCat.SortOrder
                    End If

                    mRet = Proto.AddNew(True)
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(GBasic.GGBasic.EError.M_Catalogue, 35) & " " & Proto.Label.Value & " [" & mCat.Id & "] ==> " & mRet.ToString)

                    ' Labels are applied after saving, using the source category's names.
                    LabelCustomer(Proto, mCat.Name)
                ElseIf ProtoC.Count = 1 Then
                    ' La catégories existe
                    Proto = ProtoC.Item(1)
                    ' Updating an existing customer type rewrites its label and sort order but
                    ' leaves its age bounds as stored.
                    Proto.Label.Value = GetLocText(mCat.Name)
                    If NumberOfContractors > 1 Then
                        Proto.Label.Value &= GetBracedText(ContCat.Name)
                    End If
                    ' Unlike product types, an existing customer type is reset to 0 when the
                    ' source gives no usable order.
                    Proto.SortOrder = 0
                    If mCat.SortOrderSpecified AndAlso mCat.SortOrder < Int32.MaxValue Then
                        ' Update Categories Data Presentation
                        If Dp.SortOrder <> GData.GDeclaration.ESortOrder.ESOCustom Then
                            Dp.SortOrder = GData.GDeclaration.ESortOrder.ESOCustom
                            Dp.Update(True)
                        End If
                        Proto.SortOrder = mCat.SortOrder
                    End If

                    ' A failed Update is only traced; the loop continues.
                    mRet = Proto.Update(True)
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(GBasic.GGBasic.EError.M_Catalogue, 45) & " " & Proto.Label.Value & " [" & mCat.Id & "] ==> " & mRet.ToString)

                    LabelCustomer(Proto, mCat.Name)
                End If
            Next


        Else
            ' No Consumer Categories, voir si il en faut une par défaut
            ' (Crée qu'une fois pour le moment, ie qd il n'y en a vraiment aucune)
            ExtRef = New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(CONSCAT)))
            ' The lookup uses CONSCAT, the same reference CreateCustomerType stores, so the
            ' default is created once per contractor catalogue.
            ProtoC = GData.GCustomerType.FindByExternalRef(ExtRef)

            If ProtoC Is Nothing Then
                GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                Return False
            End If

            ' An existing default is left as it is: no label or sort order refresh happens here.
            If ProtoC.Count = 0 Then
                ' La catégorie n'existe pas. Création
                mRet = CreateCustomerType(ContCat)
                If Not mRet Then
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' ajoute une categorie client pour la cat Consumer par défaut
    ''' </summary>
    ''' <param name="ContCat"></param>
    ''' <returns></returns>
    ''' ----------------------------------------------------------------------------------------------------
    Private Function CreateCustomerType(ByVal ContCat As ContractorCatalogue) As Boolean
        ' Unlike the importers, the result of AddNew is returned, so a failed save propagates to
        ' ImportConsumerCategories.
        Dim mRet As Boolean
        ' A fresh instance per call; the caller is expected to have checked that no default exists
        ' yet.
        Dim Proto As New GData.GCustomerType

        ' La catégorie n'existe pas. Création
        If Not GData.GCodeGenerator.GetNextCustomerTypeCode(GGlobal.GDTAI.Company, Proto.Code.Value) Then
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
            RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
            Return False
        End If

        Proto.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
        ' Must match the reference built in ImportConsumerCategories, otherwise the default would
        ' be created again on each import.
        Proto.ExternalRef.Value = GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(CONSCAT))
        ' The label comes from the catalogue message table, since there is no source category to
        ' name it.
        Proto.Label.Value = GGlobal.MMessage.FindMessage(GBasic.GGBasic.EError.M_Catalogue, 48)
        If NumberOfContractors > 1 Then
            Proto.Label.Value &= GetBracedText(ContCat.Name)
        End If
        Proto.SortOrder = 0
        mRet = Proto.AddNew(True)
        ' Labels are applied right after AddNew, whether or not it succeeded, and before the trace
        ' line.
        LabelCustomer(Proto)
        GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(GBasic.GGBasic.EError.M_Catalogue, 35) & " " & Proto.Label.Value & " ==> " & mRet.ToString)

        Return mRet
    End Function

#End Region


#Region "ValidityCategories"
    ''' <summary>
    ''' Sur la base des catégories de validité de la DTA du contractor,
    ''' création ou mise à jour de la table des types de validité
    ''' </summary>
    ''' <param name="ContCat">Catalogue Contractor</param>
    ''' <param name="Cat">Catalogue DTA</param>
    ''' <returns>True si aucune erreur</returns>
    ''' ----------------------------------------------------------------------------------------------------
    Private Function ImportValidityCategories(ByVal ContCat As ContractorCatalogue, ByVal Cat As GWSDTACommon.Catalog) As Boolean
        ' Holds the last save result for tracing only.
        Dim mRet As Boolean

        ' Each validity category becomes one unit, and Proto2 holds the validity records created
        ' or updated under it.
        Dim Proto As New GData.GUnit
        Dim ProtoC As GBasic.GGenericCollection(Of GData.GUnit)

        Dim Proto2 As New GData.GValidity
        ' Replaced by the FindByExternalRef result in the update branch; the initial empty
        ' collection is not read.
        Dim ProtoC2 As New GBasic.GGenericCollection(Of GData.GValidity)

        Dim Dp As GData.GDataPresentation
        Dim ExtRef As GBasic.GBString

        ' Without validity categories nothing is created: there is no default validity, unlike
        ' products and consumers.
        If Cat.ValidityCategories IsNot Nothing AndAlso Cat.ValidityCategories.Length > 0 Then
            ' Il y a des catégories de validité
            Dp = New GData.GDataPresentation
            ' Same guard as the other importers, with the validity-category data type.
            If Not Dp.Find(GGlobal.GDTAI.Company.Code.Value, GData.GDeclaration.EDataType.EDTValidityCategory) Then
                GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                Return False
            End If

            Dim mVCat As GWSDTACommon.ValidityCategory

            For Each mCat As GWSDTACommon.Category In Cat.ValidityCategories
                ' Each entry must be a ValidityCategory; any other Category type makes CType throw
                ' instead of returning False.
                mVCat = CType(mCat, GWSDTACommon.ValidityCategory)
                ExtRef = New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(mVCat.Id)))
                ' Units are matched by the category's reference; an empty collection means the
                ' category is new.
                ProtoC = GData.GUnit.FindByExternalRef(ExtRef)

                If ProtoC Is Nothing Then
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                    Return False
                End If

                If ProtoC.Count = 0 Then
                    ' La catégorie n'existe pas. Création
                    Proto = New GData.GUnit
                    ' Unit codes come from their own generator, and a failure aborts the import.
                    If Not GData.GCodeGenerator.GetNextUnitCode(GGlobal.GDTAI.Company, Proto.Code.Value) Then
                        GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                        RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                        Return False
                    End If

                    Proto.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                    Proto.ExternalRef.Value = ExtRef.Value

                    Proto.Label.Value = GetLocText(mVCat.Name)
                    If NumberOfContractors > 1 Then
                        Proto.Label.Value &= GetBracedText(ContCat.Name)
                    End If
                    ' The numeric validity value and its unit together give the unit's length, for
                    ' example a value of 3 with a unit mapped by GetValidityUnit.
                    Proto.NumberOfRefUnit.Value = Convert.ToDouble(mVCat.ValidityValue)
                    Proto.RefUnit = GetValidityUnit(mVCat.ValueUnit)

                    ' The unit is saved before its validities, which reuse its Code below.
                    mRet = Proto.AddNew(True)
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(GBasic.GGBasic.EError.M_Catalogue, 33) & " " & Proto.Label.Value & " ==> " & mRet.ToString)

                    ' Alimente le ProdsByVal (product ayant la méme validity Cat)
                    If CheckProductValidity(Cat, mVCat.Id) > 0 Then
                        ' Des produits existent, on sauvegarde une validité par ProdsByVal
                        Dim usage As Short = 1
                        ' ProdsByVal was just refilled by CheckProductValidity for this category,
                        ' so one validity is created per ticket product that uses it.
                        For Each ProdVal As KeyValuePair(Of String, TicketProduct) In ProdsByVal
                            Dim ExtRef2 As New GBasic.GBString(GBasic.GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(ProdVal.Value.Id)))

                            ' Each product gets a fresh instance so the records saved in earlier
                            ' passes are not altered.
                            Proto2 = New GData.GValidity
                            ' All validities of a category share the unit's code and differ by
                            ' Usage, so three matching products give usages 1, 2 and 3.
                            Proto2.Code.Value = Proto.Code.Value
                            Proto2.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                            Proto2.Usage = usage
                            ' The reference uses the product id, not the category id, so these
                            ' validities are not found by the category lookup in the update
                            ' branch.
                            Proto2.ExternalRef.Value = ExtRef2.Value

                            ' The validity takes the product's name, so each product's validity
                            ' carries a label of its own.
                            Proto2.Label.Value = GetLocText(ProdVal.Value.Name)
                            If NumberOfContractors > 1 Then
                                Proto2.Label.Value &= GetBracedText(ContCat.Name)
                            End If

                            ' Saved with False, unlike the units, which are saved with True.
                            mRet = Proto2.AddNew(False)
                            GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(GBasic.GGBasic.EError.M_Catalogue, 34) & " " & Proto2.Label.Value & " [" & mVCat.Id & "] ==> " & mRet.ToString)

                            LabelValidity(Proto2, ProdVal.Value.Name)
                            ' Short counter; each product in this category adds one to the next
                            ' usage number.
                            usage += 1
                        Next
                    Else
                        ' Aucun produit n'existe donc pas "Absolute Validity" , Creation d'une validity >> Rien
                        Proto2 = New GData.GValidity
                        Proto2.Code.Value = Proto.Code.Value
                        Proto2.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                        Proto2.Usage = 1
                        ' This validity reuses the category's own reference, the one the update
                        ' branch looks up.
                        Proto2.ExternalRef.Value = ExtRef.Value

                        Proto2.Label.Value = GetLocText(mVCat.Name)
                        If NumberOfContractors > 1 Then
                            Proto2.Label.Value &= GetBracedText(ContCat.Name)
                        End If

                        mRet = Proto2.AddNew(False)
                        GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(GBasic.GGBasic.EError.M_Catalogue, 34) & " " & Proto2.Label.Value & " [" & mVCat.Id & "] ==> " & mRet.ToString)

                        ' Labelled from the category's names because there is no product to name
                        ' it after.
                        LabelValidity(Proto2, mCat.Name)
                    End If

                ElseIf ProtoC.Count = 1 Then
                    ' Maj de la catégorie
                    Proto = ProtoC.Item(1)
                    ' On update the unit's label, value and unit are all rebuilt from the source,
                    ' overwriting local changes.
                    Proto.Label.Value = GetLocText(mVCat.Name)
                    If NumberOfContractors > 1 Then
                        Proto.Label.Value &= GetBracedText(ContCat.Name)
                    End If
                    Proto.NumberOfRefUnit.Value = Convert.ToDouble(mVCat.ValidityValue)
                    Proto.RefUnit = GetValidityUnit(mVCat.ValueUnit)

                    ' The unit's save result is not checked or traced; the validity refresh
                    ' follows regardless.
                    Proto.Update(True)
                    ' Only a validity carrying the category's own reference is found, i.e. the one
                    ' from the no-product case.
                    ProtoC2 = GData.GValidity.FindByExternalRef(ExtRef)

                    ' A failed lookup stops the import, leaving the unit above already updated.
                    If ProtoC2 Is Nothing Then
                        GGlobal.Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                        RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                        Return False
                    End If

                    ' Zero or several matches leave the validities untouched; per-product
                    ' validities are not refreshed or extended here.
                    If ProtoC2.Count = 1 Then
                        Proto2 = ProtoC2.Item(1)
                        Proto2.Label.Value = GetLocText(mVCat.Name)
                        If NumberOfContractors > 1 Then
                            Proto2.Label.Value &= GetBracedText(ContCat.Name)
                        End If
                        ' Only the label is refreshed; code, usage and reference stay as stored.
                        mRet = Proto2.Update(False)
                        GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(GBasic.GGBasic.EError.M_Catalogue, 44) & " " & Proto2.Label.Value & " [" & mVCat.Id & "] ==> " & mRet.ToString)

                        LabelValidity(Proto2, mCat.Name)
                    End If
                End If
            Next
        End If

        ' Returns True once every category is handled, even if individual saves failed.
        Return True
    End Function

    ''' <summary>
    ''' Retourne un dictionary contenant les produits ayant la méme validity Cat que la validity passée en paramétre
    ''' </summary>
    ''' <param name="Cat">Catalog dont on retourne les validité</param>
    ''' <param name="ValCatId">Id de la validity Cat dont on retourne la validité </param>
    ''' <returns>ProudsbyVal.Count</returns>
    ''' EX : ValCatId : Access 
    '''      * Tout accès
    '''      * Bureau
    ''' ----------------------------------------------------------------------------------------------------
    Private Function CheckProductValidity(ByVal Cat As GWSDTACommon.Catalog, ByVal ValCatId As String) As Integer
        ' Creation du ProdsByVal (Valeurs existantes en BD
        ProdsByVal = New Dictionary(Of String, GWSDTACommon.TicketProduct)

        ' Used to read ValidityCategoryId, which is checked only on ticket products.
        Dim myTicketProd As GWSDTACommon.TicketProduct

        ' With no products the dictionary stays empty, unless the calls below change it, and the
        ' caller takes its no-product branch.
        If Cat.Products IsNot Nothing AndAlso Cat.Products.Length > 0 Then
            For Each MyProd As GWSDTACommon.Product In Cat.Products
                ' Only ticket products are considered; merchandise products never get a validity
                ' of their own.
                If TypeOf (MyProd) Is GWSDTACommon.TicketProduct Then
                    myTicketProd = CType(MyProd, TicketProduct)
                    ' Si la Category existe dans la liste de produit (cad ce n'est pas "absolute validity"
                    If String.IsNullOrEmpty(ValCatId) Then
                        ' Si la ValCat n'existe pas et que le Product n'a pas de ValCat (ie ) "absolute validity"
                        ' La valeur lui est donnée ie DZB : Si pas de ValCat alors mIs Au Produit , si ValCat mis DANS validity
                        If String.IsNullOrEmpty(myTicketProd.ValidityCategoryId) Then
                            ' With an empty ValCatId only products without a validity category are
                            ' collected.
                            ProdsByVal(MyProd.Id) = myTicketProd
                        End If
                    Else
                        ' Otherwise only products whose ValidityCategoryId equals ValCatId are
                        ' kept, for example every product pointing at category "Access".
                        If Not String.IsNullOrEmpty(myTicketProd.ValidityCategoryId) AndAlso myTicketProd.ValidityCategoryId = ValCatId Then
                            ' Keyed by product id, so a repeated id overwrites the earlier entry
                            ' and is counted once.
                            ProdsByVal(MyProd.Id) = myTicketProd
                        End If
                    End If

                End If
            Next

        End If

        ' Si tous les produits ont la méme ProductCategory
        If Not CheckProductsForSameProductCategory() Then
            ' Called only when CheckProductsForSameProductCategory returns False; neither call's
            ' result affects the count directly.
            CheckProductsForSameConsumerCategory()
        End If

        ' The count is read after both checks have run, and the caller uses only whether it is
        ' above zero.
        Return ProdsByVal.Count
    End Function

#End Region

#End Region

End Class
