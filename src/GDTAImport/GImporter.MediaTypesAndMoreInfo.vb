' Checks and maps the ticket media declared in an imported catalog, links extra-information items
' such as a photo to imported tickets, and imports product attributes. ImportMediaTypes keeps one
' GSupportType per media kind for the current company, using GetKind to translate catalog media
' types. GetProductMediaList and GetDefaultMediaTypeId read a ticket product's print-mask map and
' attributes, and CheckMediaConsistency checks media ids against the shared MediaList dictionary,
' adding to the shared WarnCpt counter. The two SaveMoreInfo overloads link MoreInfo records to a
' GTicket or GParamTicket, falling back to the company's PHOTO record that CreatePhotoAttribute
' ensures exists. ImportAttributes sends each product attribute to an ImportAttribute overload and
' stops at the first failure.
Imports System.Collections.Generic
Imports System.IO.Path


Imports GBasic
Imports SelraLia
Imports GData
Imports GACDTA
Imports GWSDTACommon
Imports GDevice
Imports GSDControl
Imports System.Drawing


Partial Public Class GImporter

#Region "Check Media consistency"
    ''' <summary>
    ''' Reports problems only as trace warnings, adding one to WarnCpt per warning, so a product
    ''' with three unknown media ids adds three. It never throws and never changes the list.
    ''' </summary>
    Private Sub CheckMediaConsistency(ByVal medList As List(Of String), ByVal defMedType As TicketMediaTypeEnum, ByVal ProductLabel As String)

        Dim OneSupportOK As Boolean = False

        ' With no media at all, one warning is enough; returning here also skips the default-media
        ' check below.
        If medList.Count = 0 Then
            WarnCpt += 1
            Trace.Print(SelraLia.TraceLevel.Warning, "MEDIUM INCONSISTENT")
            Trace.Print(SelraLia.TraceLevel.Warning, "No media for product " + ProductLabel)
            Return
        End If

        For Each medID As String In medList
            ' MediaList is the class-level dictionary of MediaLink keyed by media id. An id
            ' missing from it gets its own warning but does not stop the scan.
            If MediaList.ContainsKey(medID) Then
                Dim med As MediaLink = MediaList(medID)
                If defMedType = med.MediaType Then
                    OneSupportOK = True
                End If
            Else
                WarnCpt += 1
                Trace.Print(SelraLia.TraceLevel.Warning, "MEDIUM INCONSISTENT")
                Trace.Print(SelraLia.TraceLevel.Warning, "Unknow media for product " + ProductLabel)
            End If
        Next

        ' Comparing an enum with Nothing in VB compares it with zero, so the missing-default
        ' warning is raised only when the default type's underlying value is non-zero and none of
        ' the known media matched it.
        If OneSupportOK = False AndAlso defMedType <> Nothing Then
            WarnCpt += 1
            Trace.Print(SelraLia.TraceLevel.Warning, "MEDIUM INCONSISTENT")
            Trace.Print(SelraLia.TraceLevel.Warning, "Default media not available for product " + ProductLabel)
        End If

    End Sub


    ''' <summary>
    ''' Returns an empty list, not Nothing, when the product is Nothing, is not a TicketProduct, or
    ''' has no print-mask map. Callers can therefore pass the result straight to
    ''' CheckMediaConsistency, which warns on an empty list. Duplicate media ids are kept.
    ''' </summary>
    Private Function GetProductMediaList(prod As Product, ConsumerId As String, PriceId As String, Usage As PrintMaskUsageEnum) As List(Of String)
        Dim MediaTypeIdList As New List(Of String)

        If prod Is Nothing Then
            Return MediaTypeIdList
        End If
        If TypeOf (prod) Is TicketProduct Then

            Dim ticketProd As TicketProduct = CType(prod, TicketProduct)

            If ticketProd.PrintMaskMap Is Nothing Then
                Return MediaTypeIdList
            End If

            'First get the default TicketMediaTypeId
            Dim defMedType As String
            defMedType = GetDefaultMediaTypeId(ticketProd, ConsumerId, PriceId)

            'Loop on the PrintmaskMap and keep only Media corresponding to the specified Usage, ConsumerId and PriceId
            For Each mk As PrintMaskMapItem In ticketProd.PrintMaskMap
                ' An empty consumer or price category on the map key acts as a wildcard. For
                ' example, a key with no consumer category and price category P1 is kept for any
                ' consumer when PriceId compares equal to P1.
                If (String.IsNullOrEmpty(mk.Key.ConsumerCategoryId) OrElse TestStringEqualWithNothing(ConsumerId, mk.Key.ConsumerCategoryId)) Then
                    If (String.IsNullOrEmpty(mk.Key.PriceCategoryId) OrElse TestStringEqualWithNothing(PriceId, mk.Key.PriceCategoryId)) Then
                        ' Usage is not a wildcard: only entries with exactly the requested usage
                        ' are added.
                        If mk.Key.PrintMaskUsage = Usage Then
                            Dim MediaTypeId As String = mk.Value.TicketMediaId
                            MediaTypeIdList.Add(MediaTypeId)
                        End If
                    End If
                End If
            Next

        End If

        Return MediaTypeIdList
    End Function


    ''' <summary>
    ''' Returns String.Empty when the product has no attributes or none applies. The loop does not
    ''' break, so when several applicable attributes name a default media type, the last one in the
    ''' array wins.
    ''' </summary>
    Private Function GetDefaultMediaTypeId(prod As TicketProduct, ConsumerId As String, PriceId As String) As String

        If prod.Attributes Is Nothing Then
            Return String.Empty
        End If
        If prod.Attributes.Length = 0 Then
            Return String.Empty
        End If

        Dim defaultMediaTypeId As String = String.Empty

        For Each att As AttributeMapItem In prod.Attributes
            If (String.IsNullOrEmpty(att.Key.ConsumerCategoryId) OrElse TestStringEqualWithNothing(ConsumerId, att.Key.ConsumerCategoryId)) Then
                If (String.IsNullOrEmpty(att.Key.PriceCategoryId) OrElse TestStringEqualWithNothing(PriceId, att.Key.PriceCategoryId)) Then
                    ' The key is matched case-insensitively, and a value that is not a
                    ' StringAttributeValue is ignored rather than cast.
                    If att.Value.Attribute.Key.ToLower() = "defaultticketmediatype" Then
                        If TypeOf att.Value.Attribute.Value Is StringAttributeValue Then
                            Dim sav As StringAttributeValue = CType(att.Value.Attribute.Value, StringAttributeValue)
                            defaultMediaTypeId = sav.Value
                        End If
                    End If
                End If
            End If
        Next

        Return defaultMediaTypeId

    End Function


    ''' <summary>
    ''' Matching is case-insensitive, so "KeyCard" and "KEYCARD" both give KeyCard. Anything else
    ''' gives undefined. Value must not be Nothing, since ToLower is called on it.
    ''' </summary>
    Private Function MediaTypeFromString(ByVal Value As String) As TicketMediaTypeEnum

        If Value.ToLower() = "keycard" Then
            Return TicketMediaTypeEnum.KeyCard
        ElseIf Value.ToLower() = "barcode" Then
            Return TicketMediaTypeEnum.Barcode
        ElseIf Value.ToLower() = "swatch" Then
            Return TicketMediaTypeEnum.Swatch
        Else
            Return TicketMediaTypeEnum.undefined
        End If

    End Function

#End Region

#Region "Create / update mediatypes "

    ''' <summary>
    ''' Points the support at the first existing support type of the company whose kind matches the
    ''' media's type, then saves the support. Returns False without touching the support when no
    ''' such type exists. Otherwise it returns the result of Update.
    ''' </summary>
    Private Function linkMediaToMediaType(ByVal sup As GSupport, ByVal tm As TicketMedia) As Boolean


        Dim kind As MediaKind
        Dim suptype As New GSupportType

        kind = GetKind(tm.TicketMediaType)

        Dim lSupType As GGenericCollection(Of GSupportType) = GSupportType.Find(GGlobal.GDTAI.Company.Code.Value, kind)

        If lSupType Is Nothing OrElse lSupType.Count = 0 Then
            Return False
        End If
        ' The collection is read from index 1, as ImportMediaTypes also does in its Count = 1
        ' branch.
        suptype = lSupType.Item(1)

        sup.SupportType_Code.Value = suptype.Code
        sup.SupportType_CompanyCode.Value = suptype.CompanyCode

        Return sup.Update(False)

    End Function


    ''' <summary>
    ''' Keeps one support type per media kind for the company. It creates one when none exists,
    ''' relabels it when exactly one exists, and leaves them alone when several exist. It returns
    ''' False only when a new type code cannot be generated; AddNew and Update results are only
    ''' traced or kept in r.
    ''' </summary>
    Private Function ImportMediaTypes(ByVal ContCat As ContractorCatalogue, ByVal Cat As Catalog) As Boolean
        Dim r As Boolean
        Dim sType As New GSupportType
        Dim codeNum As GBString = New GBString()
        ' DefaultSupport is a class-level field and is reset on every call before any media is
        ' processed.
        DefaultSupport = Nothing

        If Not Cat.TicketMedias Is Nothing AndAlso Cat.TicketMedias.Length > 0 Then

            Dim kind As MediaKind
            Dim lSupType As GGenericCollection(Of GSupportType)

            For Each tmedia As TicketMedia In Cat.TicketMedias

                kind = GetKind(tmedia.TicketMediaType)

                ' Media whose type GetKind cannot map (undefined or any other value) are skipped
                ' instead of being looked up with a Nothing kind.
                If kind Is Nothing Then
                    Continue For
                End If
                lSupType = GSupportType.Find(GGlobal.GDTAI.Company.Code.Value, kind)

                If lSupType Is Nothing Then
                    lSupType = New GGenericCollection(Of GSupportType)
                End If


                If lSupType.Count = 0 Then

                    sType = New GSupportType()

                    ' The generator writes the new code into sType.Code. On failure the error is
                    ' traced and raised through ErrorEvent, and the whole import stops, while
                    ' support types added earlier in the loop stay saved.
                    If Not GCodeGenerator.GetNextSupportTypeCode(GGlobal.GDTAI.Company, sType.Code) Then
                        Trace.Print(TraceLevel.Warning, GGlobal.GDTAI.Error.message.Message)
                        RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                        Return False
                    End If

                    sType.CompanyCode = GGlobal.GDTAI.Company.Code.Value
                    sType.Label = GetLocText(tmedia.Name)

                    sType.Kind = kind
                    ' With more than one contractor, the contractor catalogue name is appended
                    ' through GetBracedText, so labels from different contractors can be told
                    ' apart.
                    If NumberOfContractors > 1 Then sType.Label &= GetBracedText(ContCat.Name)

                    r = sType.AddNew(Nothing, False)
                    Trace.Print(TraceLevel.Verbose, MMessage.FindMessage(4, 31) & " " & sType.Label & " [" & tmedia.Id & "] ==> " & r.ToString())

                ElseIf lSupType.Count = 1 Then

                    ' The existing type keeps its code and kind; only its label is replaced by the
                    ' catalog name, with the same contractor suffix rule as on creation.
                    sType = lSupType.Item(1)
                    sType.Label = GetLocText(tmedia.Name)
                    If NumberOfContractors > 1 Then sType.Label &= GetBracedText(ContCat.Name)

                    r = sType.Update(Nothing, False)
                End If

            Next
        End If

        Return True

    End Function

    ''' <summary>
    ''' Swatch media map to the RF kind. Callers must handle the Nothing returned for undefined or
    ''' other types, as ImportMediaTypes does.
    ''' </summary>
    Private Function GetKind(ByVal DtaType As TicketMediaTypeEnum) As MediaKind

        Select Case DtaType
            Case TicketMediaTypeEnum.Barcode
                Return New MediaKind(GDevice.GDeclaration.MediaKindEnum.Barcode)
            Case TicketMediaTypeEnum.KeyCard
                Return New MediaKind(GDevice.GDeclaration.MediaKindEnum.Keycard)
            Case TicketMediaTypeEnum.Swatch
                Return New MediaKind(GDevice.GDeclaration.MediaKindEnum.RF)
            Case Else
                Return Nothing
        End Select


    End Function


    ''' <summary>
    ''' The reverse of GetKind. For example, RF gives Swatch, and GetKind(Swatch) gives RF again.
    ''' Kinds with no ticket media type give undefined.
    ''' </summary>
    Private Function GetMediaKind(ByVal Gtype As GDevice.GDeclaration.MediaKindEnum) As TicketMediaTypeEnum

        Select Case Gtype
            Case GDevice.GDeclaration.MediaKindEnum.Keycard
                Return TicketMediaTypeEnum.KeyCard
            Case GDevice.GDeclaration.MediaKindEnum.Barcode
                Return TicketMediaTypeEnum.Barcode
            Case GDevice.GDeclaration.MediaKindEnum.RF
                Return TicketMediaTypeEnum.Swatch
            Case Else
                Return TicketMediaTypeEnum.undefined
        End Select


    End Function


#End Region

#Region "Save MoreInfo"


    ''' <summary>
    ''' Writes MoreInfo associated to a GTicket. Also writes "Photo" value
    ''' </summary>
    Private Sub SaveMoreInfo(ByVal prod As Product, dt As DTicket, ByVal Tick As GTicket)

        ' Each external MoreInfo reference that GetMoreInfo resolves is linked in turn; unresolved
        ' references are skipped silently. Links run from today to the configured end date.
        Dim mi As GMoreInfo
        Dim ListOrder As Int16 = 0
        Dim photoFound As Boolean = False
        'Map attributes
        Dim mandatoryMerch As GBBoolean = New GBBoolean()
        Dim pa As ProductAttribute

        For Each pa In dt.MI_ExternalRefs
            mi = GetMoreInfo(pa.Reference)
            If Not mi Is Nothing Then
                ' The flag is reset to True on each pass because a photo item in an earlier pass
                ' set it to False. Non-photo items are linked as mandatory and photo items as not
                ' mandatory.
                mandatoryMerch.Value = True
                If mi.MIType = GData.GDeclaration.EMoreInfoType.EMITPhoto Then
                    photoFound = True
                    mandatoryMerch.Value = False
                End If
                ' A positive Order is used as given, and otherwise the previous order is
                ' incremented. For example, orders 0, 5, 0 give list orders 1, 5, 6.
                If pa.Order > 0 Then
                    ListOrder = pa.Order
                Else
                    ListOrder += 1
                End If
                Tick.LinkMoreInfo(New GCodeAndCompany(mi.Code.Value, mi.CompanyCode.Value), mandatoryMerch, New GBBoolean(True), New GBDate(Today), GGlobal.MyGdata.GD.GDConfig.EndDate, dt.MinUnit, ListOrder, New GBBoolean(True), False)
            End If


        Next

        ' The company PHOTO record is linked only when no photo item came through the references,
        ' which prevents a second photo link. It reuses the last ListOrder without incrementing,
        ' or 0 when nothing was linked.
        If TypeOf prod Is TicketProduct AndAlso photoFound = False Then
                Dim tpr = CType(prod, TicketProduct)
                Dim bMand As Boolean = False
                If checkAttributePhoto(tpr, dt, bMand) Then
                    mi = New GMoreInfo
                    If GGlobal.MyGdata.GD.FindMoreInfo(GGlobal.GDTAI.Company.Code, New GBString("PHOTO"), mi) Then
                        Tick.LinkMoreInfo(New GCodeAndCompany(mi.Code.Value, mi.CompanyCode.Value), New GBBoolean(False), New GBBoolean(bMand), New GBDate(Today), GGlobal.MyGdata.GD.GDConfig.EndDate, dt.MinUnit, ListOrder, New GBBoolean(True), False)
                    End If
                End If

        End If


    End Sub

    ''' <summary>
    ''' Returns True as soon as the product's ContactRequired flag is set, or an applicable
    ''' attribute keyed exactly "ContactRequired" (case-sensitive) holds True. Otherwise it returns
    ''' False.
    ''' </summary>
    Private Function IsContactRequired(tpr As TicketProduct, dt As DTicket) As Boolean
        'first check the Contact Merchandise attribute
        If tpr.ContactRequired Then
            Return True
        End If
        'then check attributes
        If Not tpr.Attributes Is Nothing AndAlso tpr.Attributes.Length > 0 Then
            For Each att As AttributeMapItem In tpr.Attributes
                Dim isOk As Boolean = False
                ' A non-empty category id applies when the ticket's external reference ends with
                ' it. For example, a consumer reference ending in ADULT matches the id ADULT.
                If String.IsNullOrEmpty(att.Key.ConsumerCategoryId) OrElse dt.Consumer_ExternalRef.EndsWith(att.Key.ConsumerCategoryId) Then
                    isOk = True
                End If
                If String.IsNullOrEmpty(att.Key.PriceCategoryId) OrElse dt.PriceGroup_ExternalRef.EndsWith(att.Key.PriceCategoryId) Then
                    ' The price check is combined with the consumer check, so an attribute applies
                    ' only when both categories pass.
                    isOk = True And isOK
                Else
                    isOk = False
                End If
                If isOK AndAlso att.Value.Attribute.Key = "ContactRequired" Then
                    Dim sav As BooleanAttributeValue = CType(att.Value.Attribute.Value, BooleanAttributeValue)
                    If sav.Value Then
                        Return True
                    End If
                End If
            Next
        End If
        Return False
    End Function


    ''' <summary>
    ''' Returns True when a photo is wanted and sets mandatory when it must be given. The
    ''' PhotoRequired property takes precedence, and attributes are consulted only when it is no.
    ''' </summary>
    Private Function checkAttributePhoto(tpr As TicketProduct, dt As DTicket, ByRef mandatory As Boolean) As Boolean
        ' Cleared first so that every False result, and every optional result, leaves mandatory at
        ' False.
        mandatory = False

        'first check the PhotoRequired value
        If tpr.PhotoRequired <> NoOptionalMandatoryEnum.no Then
            If tpr.PhotoRequired = NoOptionalMandatoryEnum.Mandatory Then
                mandatory = True
            End If
            Return True
        End If

        'then check attributes
        If Not tpr.Attributes Is Nothing AndAlso tpr.Attributes.Length > 0 Then
            For Each att As AttributeMapItem In tpr.Attributes
                Dim isOk As Boolean = False
                If String.IsNullOrEmpty(att.Key.ConsumerCategoryId) OrElse dt.Consumer_ExternalRef.EndsWith(att.Key.ConsumerCategoryId) Then
                    isOk = True
                End If
                If String.IsNullOrEmpty(att.Key.PriceCategoryId) OrElse dt.PriceGroup_ExternalRef.EndsWith(att.Key.PriceCategoryId) Then
                    isOk = True And isOK
                Else
                    isOk = False
                End If
                If isOK AndAlso att.Value.Attribute.Key = "PhotoRequired" Then
                    Dim sav As StringAttributeValue = CType(att.Value.Attribute.Value, StringAttributeValue)
                    ' Values are compared case-insensitively. A value other than mandatory or
                    ' optional does not end the scan, so a later applicable attribute can still
                    ' decide.
                    If sav.Value.ToLower() = "mandatory" Then
                        mandatory = True
                        Return True
                    ElseIf sav.Value.ToLower() = "optional" Then
                        Return True
                    End If
                End If
            Next
        End If

        Return False

    End Function
    ''' <summary>
    ''' Same steps as the GTicket overload, applied to a GParamTicket: referenced items first, then
    ''' the PHOTO fallback with the last list order.
    ''' </summary>
    Private Sub SaveMoreInfo(ByVal prod As Product, dt As DTicket, ByVal Tick As GParamTicket)

        Dim mi As GMoreInfo
        Dim ListOrder As Int16 = 0
        Dim photoFound As Boolean = False
        'Map attributes
        Dim mandatoryMerch As GBBoolean = New GBBoolean()
        Dim pa As ProductAttribute

        For Each pa In dt.MI_ExternalRefs
            mi = GetMoreInfo(pa.Reference)
            If Not mi Is Nothing Then
                mandatoryMerch.Value = True
                If mi.MIType = GData.GDeclaration.EMoreInfoType.EMITPhoto Then
                    photoFound = True
                    mandatoryMerch.Value = False
                End If
                If pa.Order > 0 Then
                    ListOrder = pa.Order
                Else
                    ListOrder += 1
                End If
                Tick.LinkMoreInfo(New GCodeAndCompany(mi.Code.Value, mi.CompanyCode.Value), mandatoryMerch, New GBBoolean(True), New GBDate(Today), GGlobal.MyGdata.GD.GDConfig.EndDate, dt.MinUnit, ListOrder, New GBBoolean(True), False)
            End If
        Next

       

        If TypeOf prod Is TicketProduct AndAlso photoFound = False Then
            Dim tpr = CType(prod, TicketProduct)
            Dim bMand As Boolean = False
            If checkAttributePhoto(tpr, dt, bMand) Then
                mi = New GMoreInfo
                If GGlobal.MyGdata.GD.FindMoreInfo(GGlobal.GDTAI.Company.Code, New GBString("PHOTO"), mi) Then
                    Tick.LinkMoreInfo(New GCodeAndCompany(mi.Code.Value, mi.CompanyCode.Value), New GBBoolean(False), New GBBoolean(bMand), New GBDate(Today), GGlobal.MyGdata.GD.GDConfig.EndDate, dt.MinUnit, ListOrder, New GBBoolean(True), False)
                End If
            End If
        End If

    End Sub

#End Region


#Region "Import Attributes"

    'Loop on all products in a catalog and call ImportAttribute function for each attribute
    Private Function ImportAttributes(ByVal ContCat As ContractorCatalogue, ByVal Cat As Catalog) As Boolean
        ' Variable attributes go to the overload that takes only the catalog and attribute. Fixed
        ' attributes go to the overload keyed by product id and attribute map item. The first
        ' False ends the whole import.
        If Not Cat.Products Is Nothing AndAlso Cat.Products.Length > 0 Then
            For Each prd As Product In Cat.Products
                If Not prd.Attributes Is Nothing AndAlso prd.Attributes.Length > 0 Then
                    For Each att As AttributeMapItem In prd.Attributes
                        If att.Value.Attribute.IsVariable Then
                            If Not ImportAttribute(ContCat, Cat, att.Value.Attribute) Then
                                Return False
                            End If
                        Else
                            If Not ImportAttribute(ContCat, Cat, prd.Id, att) Then
                                Return False
                            End If
                        End If

                    Next
                End If
            Next
        End If

        Return True

    End Function

    ''' <summary>
    ''' Idempotent: when the company already has a PHOTO MoreInfo, it returns True without changes.
    ''' Otherwise it creates a single-process, visible, non-editable photo item, which is the record
    ''' SaveMoreInfo later looks up by the PHOTO code.
    ''' </summary>
    Private Function CreatePhotoAttribute() As Boolean
        Dim mi As New GMoreInfo()
        Dim r As Boolean = GGlobal.MyGdata.GD.FindMoreInfo(GGlobal.GDTAI.Company.Code, New GBString("PHOTO"), mi)
        If r = True Then Return r
        mi.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
        mi.Code.Value = "PHOTO"
        mi.Label.Value = "Photo"
        mi.MultiLine.Value = False
        mi.FreeEdit.Value = False
        mi.ProcessType = GData.GDeclaration.EMoreInfoProcess.EMIPSingle
        mi.Visible.Value = True
        mi.MIType = GData.GDeclaration.EMoreInfoType.EMITPhoto
        r = mi.AddNew(False)
        Trace.Print(TraceLevel.Verbose, MMessage.FindMessage(4, 28) & " " & mi.Label.Value & " ==> " & r.ToString())
        Return r
    End Function

    'Manage only fixed attributes today
    Private Function ImportAttribute(ContCat As ContractorCatalogue, ByVal Cat As Catalog, ProdId As String, att As AttributeMapItem) As Boolean
        ' The record is identified by catalog id, product id, attribute key, and consumer and
        ' price category ids, so the same key under different categories gives separate records.
        Dim ma As New GTicketAttributes(ContCat.CatalogId, ProdId, att.Value.Attribute.Key, att.Key.ConsumerCategoryId, att.Key.PriceCategoryId)
        ma.AttributeTypeId.Value = att.Value.Attribute.AttributeTypeId
        
        Dim outstr As String = String.Empty
        Dim mitype As GData.GDeclaration.EMoreInfoType
        ' A value that getAttributeValue cannot convert fails the whole import, through
        ' ImportAttributes.
        If getAttributeValue(Cat, att.Value.Attribute, outstr, mitype) Then
            ma.StrValue.Value = outstr
            ma.type = mitype
        Else
            Return False
        End If

        ' An empty converted value is treated as success without saving anything.
        If String.IsNullOrEmpty(outstr) Then Return True

        ' If inserting fails, an existing record with the same key also counts as success, so
        ' re-importing a catalog does not fail on attributes already stored.
        If ma.AddNew Then
            Return True
        ElseIf ma.Find Then
            Return True
        End If

        Return False

    End Function

   

#End Region
End Class
