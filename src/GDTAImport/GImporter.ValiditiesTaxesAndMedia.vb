' Imports catalogue data into the G data model: tax rates become taxes with dated rate periods,
' ticket media become supports, and each contractor catalogue gets one placeholder validity for
' merchandise. Records are matched to earlier imports by an external reference built from the
' catalogue id and the source id, so a rerun updates the matching record rather than adding
' another. ImportTicketMedias must run before AssignMediaToTicket, because it fills MediaList and
' sets DefaultSupport, and both overloads of AssignMediaToTicket read them. The two Check
' functions narrow ProdsByVal in place and report whether exactly one product is left.
Imports GWSDTACommon
Imports GBasic
Imports GData
Imports EVRILIXControl
Imports SelraLia


Partial Public Class GImporter

    ''' <summary>
    ''' Paired with the catalogue id in FormatId, this gives both the merchandise unit and its
    ''' validity one external reference per catalogue.
    ''' </summary>
    Private Const VALFORMERC As String = "Artificial validity for merchandize"
    ''' <summary>
    ''' Paired with the company code rather than a catalogue id, so one fallback support is shared
    ''' by every catalogue of the company.
    ''' </summary>
    Private Const DEFMEDIUM As String = "Artificial Medium"

    'check for same ProductCategory id
    Private Function CheckProductsForSameProductCategory() As Boolean
        ' A Nothing collection, or one with a single entry, counts as already resolved; an empty
        ' one falls through and ends up returning False, because its count is 0.
        If ProdsByVal Is Nothing OrElse ProdsByVal.Count = 1 Then
            Return True
        End If
        Dim IdsToAdd As New List(Of String)
        ' A product with a category collects the Id of every product that has no category or the
        ' same category, itself included; a product without a category collects only the products
        ' without one.
        For Each idval As String In ProdsByVal.Keys
            Dim prd As TicketProduct = ProdsByVal(idval)
            If Not String.IsNullOrEmpty(prd.ProductCategoryId) Then
                For Each prval As KeyValuePair(Of String, TicketProduct) In ProdsByVal
                    If String.IsNullOrEmpty(prval.Value.ProductCategoryId) OrElse prval.Value.ProductCategoryId = prd.ProductCategoryId Then
                        IdsToAdd.Add(prval.Value.Id)
                    End If
                Next
            Else
                For Each prval As KeyValuePair(Of String, TicketProduct) In ProdsByVal
                    If String.IsNullOrEmpty(prval.Value.ProductCategoryId) Then
                        IdsToAdd.Add(prval.Value.Id)
                    End If
                Next
            End If
        Next
        ' Keys are gathered first and removed in a second pass, so ProdsByVal is not changed while
        ' it is being enumerated.
        Dim IdsToRemove As New List(Of String)
        For Each val As String In ProdsByVal.Keys
            If Not IdsToAdd.Contains(val) Then
                IdsToRemove.Add(val)
            End If
        Next
        If IdsToRemove.Count > 0 Then
            For Each val As String In IdsToRemove
                ProdsByVal.Remove(val)
            Next
        End If
        ' Example: keys A (category X) and B (category Y) each collect only themselves, nothing is
        ' removed, two entries stay, and the result is False.
        If ProdsByVal.Count = 1 Then
            Return True
        End If
        Return False
    End Function
    'check for same ConsumerCategory id
    Private Function CheckProductsForSameConsumerCategory() As Boolean
        ' Same contract as the product-category check: Nothing or a single entry returns True at
        ' once.
        If ProdsByVal Is Nothing OrElse ProdsByVal.Count = 1 Then
            Return True
        End If
        Dim IdsToAdd As New List(Of String)
        ' Products split into two groups, those whose ConsumerCategoryIds is Nothing or empty and
        ' those with at least one id; each product collects the Ids of its own group.
        For Each idval As String In ProdsByVal.Keys
            Dim prd As TicketProduct = ProdsByVal(idval)
            If prd.ConsumerCategoryIds Is Nothing OrElse prd.ConsumerCategoryIds.Length = 0 Then
                For Each prval As KeyValuePair(Of String, TicketProduct) In ProdsByVal
                    If prval.Value.ConsumerCategoryIds Is Nothing OrElse prval.Value.ConsumerCategoryIds.Length = 0 Then
                        IdsToAdd.Add(prval.Value.Id)
                    End If
                Next
            Else
                For Each prval As KeyValuePair(Of String, TicketProduct) In ProdsByVal
                    If prval.Value.ConsumerCategoryIds IsNot Nothing AndAlso prval.Value.ConsumerCategoryIds.Length > 0 Then
                        IdsToAdd.Add(prval.Value.Id)
                    End If
                Next
            End If
        Next
        Dim IdsToRemove As New List(Of String)
        For Each val As String In ProdsByVal.Keys
            If Not IdsToAdd.Contains(val) Then
                IdsToRemove.Add(val)
            End If
        Next
        If IdsToRemove.Count > 0 Then
            For Each val As String In IdsToRemove
                ProdsByVal.Remove(val)
            Next
        End If
        ' Example: A with no consumer ids and B with ids ["1"] collect only themselves, so both
        ' stay and the result is False.
        If ProdsByVal.Count = 1 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Maps the DTA value unit to the G reference unit; any value not listed falls to ERUNone.
    ''' </summary>
    Private Function GetValidityUnit(ByVal DTAunit As ValueUnitEnum) As GData.GDeclaration.ERefUnit
        Select Case DTAunit
            Case ValueUnitEnum.Year
                Return GData.GDeclaration.ERefUnit.ERUYear
            Case ValueUnitEnum.Month
                Return GData.GDeclaration.ERefUnit.ERUMonth
            Case ValueUnitEnum.Day
                Return GData.GDeclaration.ERefUnit.ERUDay
            Case ValueUnitEnum.Hour
                Return GData.GDeclaration.ERefUnit.ERUHour
            Case ValueUnitEnum.Minute
                Return GData.GDeclaration.ERefUnit.ERUNone
            Case ValueUnitEnum.Seconds
                Return GData.GDeclaration.ERefUnit.ERUSecond
            Case ValueUnitEnum.MeasureUnits
                Return GData.GDeclaration.ERefUnit.Meter
            Case Else
                Return GData.GDeclaration.ERefUnit.ERUNone
        End Select

    End Function

    ''' <summary>
    ''' Creates a unit and a validity that share one generated code and one external reference; the
    ''' validity's label is either the supplied ValidityLabel or a message text refined by
    ''' LabelValidity.
    ''' </summary>
    Private Function CreateValidityForMerchandize(ByVal ContCat As ContractorCatalogue, Optional ByVal ValidityLabel As String = "") As Boolean
        Dim unt As New GUnit
        ' The unit code is fetched first, so a failure raises ErrorEvent and returns False before
        ' anything is written.
        If Not GCodeGenerator.GetNextUnitCode(GGlobal.GDTAI.Company, unt.Code.Value) Then
            GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
            RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
            Return False
        End If
        unt.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
        unt.ExternalRef.Value = GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(VALFORMERC))
        unt.Label.Value = GGlobal.MMessage.FindMessage(CInt(MMessageTopic.trace), CInt(MMessageConfirmation.CreateValidityForMerchandise))
        If NumberOfContractors > 1 Then
            ' With several contractors, the catalogue name is added in braces so labels from
            ' different contractors can be told apart.
            unt.Label.Value &= GetBracedText(ContCat.Name)
        End If

        ' A count of 0 in years is what this placeholder unit is stored with.
        unt.NumberOfRefUnit.Value = 0
        unt.RefUnit = GData.GDeclaration.ERefUnit.ERUYear
        Dim ris As Boolean = unt.AddNew(True)
        GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(CInt(MMessageTopic.trace), CInt(MMessageTrace.ValidityForMerchandiseUnit)) & " " & CStr(unt.Label.Value) & " ==> " & ris.ToString)

        ' The validity takes the code just generated for the unit, so no second code is requested.
        Dim val As New GData.GValidity()
        val.Code.Value = unt.Code.Value
        val.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
        val.Usage = GData.GDeclaration.EValidityUsage.Ticket
        val.ExternalRef.Value = GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(VALFORMERC))

        ' The LabelValidity call is made only on the default-label path; a label passed by the
        ' caller gets only the contractor suffix.
        If ValidityLabel = "" Then
            val.Label.Value = GGlobal.MMessage.FindMessage(CInt(MMessageTopic.trace), CInt(MMessageConfirmation.CreateValidityForMerchandise))
            If NumberOfContractors > 1 Then
                val.Label.Value &= GetBracedText(ContCat.Name)
            End If
            LabelValidity(val)
        Else
            val.Label.Value = ValidityLabel
            If NumberOfContractors > 1 Then
                val.Label.Value &= GetBracedText(ContCat.Name)
            End If
        End If

        ' The AddNew results for the unit and the validity are only written to the trace; the
        ' function returns True once a code was obtained.
        ris = val.AddNew(True)

        GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(CInt(MMessageTopic.trace), CInt(MMessageTrace.ValidityForMerchandizeValidity)) & " " & val.Label.Value & " ==> " & ris.ToString)
        Return True
    End Function

    'import taxes of the catalog
    Private Function ImportTax(ByVal ContCat As ContractorCatalogue, ByVal Cat As Catalog) As Boolean
        Dim ris As Boolean, BNum As GBasic.GBDouble, BDate As GBasic.GBDate
        Dim tax As New GData.GTax
        ' A catalogue without tax rates leaves the taxes untouched and returns True.
        If Cat.TaxRates IsNot Nothing AndAlso Cat.TaxRates.Length > 0 Then
            Dim TKcol As GBasic.GGenericCollection(Of GTax)
            For Each Rate As TaxRate In Cat.TaxRates
                ' The external reference is the catalogue id paired with the rate id, which is how
                ' a rerun finds the tax it created before.
                Dim ExtRef As New GBasic.GBString(GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(Rate.Id)))
                TKcol = GData.GTax.FindByExternalRef(ExtRef)
                ' Nothing means the lookup itself failed; the loop stops there, and taxes already
                ' written for earlier rates stay stored.
                If TKcol Is Nothing Then
                    GGlobal.Trace.Print(TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                    Return False
                End If

                ' No match creates a new tax and one match updates it; with two or more matches
                ' the rate is passed over.
                If TKcol.Count = 0 Then
                    tax = New GTax
                    If Not GCodeGenerator.GetNextTaxCode(GGlobal.GDTAI.Company, tax.Code.Value) Then
                        GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                        RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                        Return False
                    End If
                    tax.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                    tax.ExternalRef.Value = ExtRef.Value
                    tax.Label.Value = GetLocText(Rate.Description)
                    ' FiscalId holds the same localized description as the label, but without the
                    ' contractor suffix.
                    tax.FiscalId.Value = GetLocText(Rate.Description)
                    If NumberOfContractors > 1 Then
                        tax.Label.Value &= GetBracedText(ContCat.Name)
                    End If
                    ris = tax.AddNew(True)
                    GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(CInt(MMessageTopic.trace), CInt(MMessageTrace.DiplayTax)) & " " & tax.Label.Value & " [" & Rate.Id & "] ==> " & ris.ToString)

                    For Each RItem As TaxRateItem In Rate.TaxRateItems
                        BDate = New GBasic.GBDate(RItem.ValidFrom)
                        ' Values above 1 are taken as percentages already, and values up to 1 as
                        ' fractions: 19 stays 19, 0.19 becomes 19, and exactly 1 becomes 100.
                        If RItem.TaxRatePercentage > 1 Then
                            BNum = New GBasic.GBDouble(CDbl(RItem.TaxRatePercentage))
                        Else
                            BNum = New GBasic.GBDouble(CDbl(RItem.TaxRatePercentage * 100))
                        End If
                        tax.AddNewPeriod(BDate, BNum, True)
                    Next
                ElseIf TKcol.Count = 1 Then
                    ' The collection is indexed from 1 here, so this is its only element.
                    tax = TKcol(1)
                    ' All existing periods are dropped and rebuilt from the catalogue, so periods
                    ' missing from the new data disappear rather than linger.
                    ris = tax.DeleteAllPeriod(True)
                    For Each RItem As TaxRateItem In Rate.TaxRateItems
                        BDate = New GBasic.GBDate(RItem.ValidFrom)
                        If RItem.TaxRatePercentage > 1 Then
                            BNum = New GBasic.GBDouble(CDbl(RItem.TaxRatePercentage))
                        Else
                            BNum = New GBasic.GBDouble(CDbl(RItem.TaxRatePercentage * 100))
                        End If
                        tax.AddNewPeriod(BDate, BNum, True)
                    Next

                    tax.Label.Value = GetLocText(Rate.Description)
                    tax.FiscalId.Value = GetLocText(Rate.Description)
                    If NumberOfContractors > 1 Then
                        tax.Label.Value &= GetBracedText(ContCat.Name)
                    End If
                    ris = tax.Update(True)
                    GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(CInt(MMessageTopic.trace), CInt(MMessageTrace.UpdateTax)) & " " & tax.Label.Value & " [" & Rate.Id & "] ==> " & ris.ToString)

                End If
            Next
        End If
        Return True
    End Function

    Private Function ImportTicketMedias(ByVal ContCat As ContractorCatalogue, ByVal Cat As Catalog) As Boolean
        ' BlankSup keeps the first empty instance, so after the loop an identity test tells
        ' whether any support was created or loaded.
        Dim sup As New GSupport
        Dim BlankSup As GSupport = sup
        Dim ris As Boolean, ExtRef As New GBasic.GBString
        Dim MedKcol As GBasic.GGenericCollection(Of GSupport)

        ' DefaultSupport is cleared for each catalogue, so a previous catalogue's choice never
        ' carries over.
        DefaultSupport = Nothing

        If Cat.TicketMedias IsNot Nothing AndAlso Cat.TicketMedias.Length > 0 Then
            For Each TMed As TicketMedia In Cat.TicketMedias
                ' The barcode and keycard media ids are recorded even when the support itself is
                ' not imported; every other media type is skipped.
                If TMed.TicketMediaType = TicketMediaTypeEnum.Barcode Then
                    BarCodeMediumId = TMed.Id
                ElseIf TMed.TicketMediaType = TicketMediaTypeEnum.Keycard Then
                    KeycardMediumId = TMed.Id
                Else
                    Continue For
                End If

                ' Keycards are always imported, but barcodes only when the access-control encoding
                ' mode is Barcode.
                If TMed.TicketMediaType <> TicketMediaTypeEnum.Barcode OrElse ACDTAConfig.EncodingMode = GSDControl.GAccessControl.EncodingModeEnum.Barcode Then
                    ExtRef = New GBasic.GBString(GGBasic.FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(TMed.Id)))

                    MedKcol = GData.GSupport.FindByExternalRef(ExtRef)
                    If MedKcol Is Nothing Then
                        GGlobal.Trace.Print(TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                        RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                        Return False
                    End If

                    ' Find or create works as for taxes: no match creates a new support, one match
                    ' relabels and updates it, and more than one changes nothing in the database.
                    If MedKcol.Count = 0 Then
                        sup = New GSupport
                        If Not GCodeGenerator.GetNextSupportCode(GGlobal.GDTAI.Company, sup.Code.Value) Then
                            GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                            RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                            Return False
                        End If
                        ' Each erasable media replaces the previous choice, so the last erasable
                        ' media in the catalogue becomes the default.
                        If TMed.Erasable Then
                            DefaultSupport = sup
                        End If
                        sup.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                        sup.ExternalRef.Value = ExtRef.Value
                        sup.Label.Value = GetLocText(TMed.Name)
                        If NumberOfContractors > 1 Then
                            sup.Label.Value &= GetBracedText(ContCat.Name)
                        End If
                        ris = sup.AddNew(True)
                        GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(CInt(MMessageTopic.trace), CInt(MMessageTrace.DisplayMedium)) & " " & sup.Label.Value & " [" & TMed.Id & "] ==> " & ris.ToString)
                    ElseIf MedKcol.Count = 1 Then
                        sup = MedKcol(1)
                        sup.Label.Value = GetLocText(TMed.Name)
                        If NumberOfContractors > 1 Then
                            sup.Label.Value &= GetBracedText(ContCat.Name)
                        End If

                        If TMed.Erasable Then
                            DefaultSupport = sup
                        End If
                        ris = sup.Update(True)
                    End If
                    ' The media-type link and the MediaList entry are made for a new support and
                    ' an updated one alike, keyed by the DTA media id.
                    linkMediaToMediaType(sup, TMed)
                    MakeMediaList(sup, TMed)
                End If
            Next
            ' With no erasable media, the last support handled becomes the default; the BlankSup
            ' test keeps the unused initial instance out.
            If DefaultSupport Is Nothing AndAlso sup IsNot BlankSup Then
                DefaultSupport = sup
            End If
        End If

        ' If no media produced a default, a company-wide placeholder support is found or created,
        ' so tickets always have a support to fall back on.
        If DefaultSupport Is Nothing Then
            ExtRef = New GBasic.GBString(GGBasic.FormatId(GGlobal.GDTAI.Company.Code, New GBasic.GBString(DEFMEDIUM)))
            MedKcol = GData.GSupport.FindByExternalRef(ExtRef)
            If MedKcol Is Nothing Then
                GGlobal.Trace.Print(TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                Return False
            End If
            If MedKcol.Count = 0 Then
                sup = New GSupport
                If Not GCodeGenerator.GetNextSupportCode(GGlobal.GDTAI.Company, sup.Code.Value) Then
                    GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                    Return False
                End If
                sup.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                sup.ExternalRef.Value = ExtRef.Value
                sup.Label.Value = DEFMEDIUM
                ris = sup.AddNew(True)
                DefaultSupport = sup
                GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(CInt(MMessageTopic.trace), CInt(MMessageTrace.DisplayMedium)) & " " & sup.Label.Value & " ==> " & ris.ToString)
            ElseIf MedKcol.Count = 1 Then
                ' With more than one placeholder match, DefaultSupport stays Nothing while the
                ' function still returns True.
                DefaultSupport = MedKcol(1)
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Records the support's code, company and support type under the DTA media id, which both
    ''' AssignMediaToTicket overloads use to turn product media ids into supports.
    ''' </summary>
    Private Sub MakeMediaList(ByVal sup As GData.GSupport, ByVal tikmed As TicketMedia)
        Dim med As New MediaLink
        With med
            .Code = sup.Code.Value
            .CompanyCode = sup.CompanyCode.Value
            .DTA_Id = tikmed.Id
            .MediaType = tikmed.TicketMediaType
            .SupportTypeCode = sup.SupportType_Code.Value
            .SupportTypeCompanyCode = sup.SupportType_CompanyCode.Value
        End With
        MediaList.Add(tikmed.Id, med)
    End Sub

    ''' <summary>
    ''' Links the product's default-usage media to the ticket as Simple supports and its renewal
    ''' media as Concession supports, then picks the main support of each kind and sets the
    ''' variable-support flags.
    ''' </summary>
    Private Function AssignMediaToTicket(ByVal prod As Product, ByVal ConsumerId As String, ByVal PriceId As String, ByRef Tick As GData.GTicket) As Boolean
        Dim ris As Boolean
        Dim mediatype As TicketMediaTypeEnum = TicketMediaTypeEnum.Undefined
        Dim mdl As MediaLink = Nothing

        ' Only ticket products carry a preferred media type; for any other product it stays
        ' Undefined, and the choice among several supports falls back to DefaultSupport.
        If TypeOf (prod) Is TicketProduct Then
            Dim TickeProd As TicketProduct = CType(prod, TicketProduct)
            mediatype = MediaTypeFromString(GetDefaultMediaTypeId(TickeProd, ConsumerId, PriceId))
        End If

        Dim mdsupid As List(Of String) = GetProductMediaList(prod, ConsumerId, PriceId, PrintMaskUsageEnum.[Default])
        CheckMediaConsistency(mdsupid, mediatype, Tick.Label.Value)
        ' Ids not present in MediaList are skipped, but they still count in mdsupid.Count, which
        ' the branches below test.
        For Each sid As String In mdsupid
            If MediaList.ContainsKey(sid) Then
                Dim m As MediaLink = MediaList(sid)

                ris = Tick.LinkSupport(GData.GDeclaration.ETicketSupportType.Simple, New GBasic.GBString(m.CompanyCode), New GBasic.GBString(m.Code), False)

                ' With several ids, the main support is the one whose type matches the preferred
                ' type, or, with no preferred type, the one that is DefaultSupport; if none
                ' matches, Support_Code is left as it was.
                If mdsupid.Count > 1 Then
                    If mediatype <> TicketMediaTypeEnum.Undefined Then
                        If mediatype = m.MediaType Then
                            Tick.Support_Code.Value = m.Code
                            Tick.Support_CompanyCode.Value = m.CompanyCode
                        End If
                    ElseIf DefaultSupport IsNot Nothing AndAlso DefaultSupport.Code.Value = m.Code Then
                        Tick.Support_Code.Value = DefaultSupport.Code.Value
                        Tick.Support_CompanyCode.Value = DefaultSupport.CompanyCode.Value
                    End If
                Else
                    ' With a single id, it becomes the main support directly, and mdl remembers it
                    ' for the barcode test below.
                    Tick.Support_Code.Value = m.Code
                    Tick.Support_CompanyCode.Value = m.CompanyCode
                    mdl = m
                End If
            End If
        Next
        If mdsupid.Count > 0 Then
            ' A single barcode support skips this block, so VariableSupport is not set by this
            ' method in that case.
            If mdl Is Nothing OrElse mdl.MediaType <> TicketMediaTypeEnum.Barcode Then
                If IsReloadMedia Then
                    ' When reloading, every MediaList entry whose key equals its support code is
                    ' also linked as a Simple support.
                    For Each curm As KeyValuePair(Of String, MediaLink) In MediaList
                        If curm.Key = curm.Value.Code Then
                            ris = Tick.LinkSupport(GData.GDeclaration.ETicketSupportType.Simple, New GBasic.GBString(curm.Value.CompanyCode), New GBasic.GBString(curm.Value.Code), False)
                        End If
                    Next
                End If
                ' Example: one keycard id without reload gives False; two ids, or any reload, give
                ' True.
                If mdsupid.Count = 1 And Not IsReloadMedia Then
                    Tick.VariableSupport.Value = False
                Else
                    Tick.VariableSupport.Value = True
                End If
            End If
        End If

        ' Renewal media are linked as Concession supports; unlike the default list, even a single
        ' id becomes CSupport only when it matches the preferred type or DefaultSupport.
        mdsupid = GetProductMediaList(prod, ConsumerId, PriceId, PrintMaskUsageEnum.Renewal)
        For Each sid As String In mdsupid
            If MediaList.ContainsKey(sid) Then
                Dim m As MediaLink = MediaList(sid)
                ris = Tick.LinkSupport(GData.GDeclaration.ETicketSupportType.Concession, New GBasic.GBString(m.CompanyCode), New GBasic.GBString(m.Code), False)
                If mediatype <> TicketMediaTypeEnum.Undefined Then
                    If mediatype = m.MediaType Then
                        Tick.CSupport_Code.Value = m.Code
                        Tick.CSupport_CompanyCode.Value = m.CompanyCode
                    End If
                ElseIf DefaultSupport IsNot Nothing AndAlso DefaultSupport.Code.Value = m.Code Then
                    Tick.CSupport_Code.Value = DefaultSupport.Code.Value
                    Tick.CSupport_CompanyCode.Value = DefaultSupport.CompanyCode.Value
                End If
            End If
        Next
        ' Any renewal media switch retraining on with an Undefined type, and CVariableSupport is
        ' False only for exactly one id; with none, CRetraining is False.
        If mdsupid.Count > 0 Then
            Tick.CRetraining.Value = True
            Tick.CRetrainingType = GData.GDeclaration.ERetrainingType.Undefined
            If mdsupid.Count = 1 Then
                Tick.CVariableSupport.Value = False
            Else
                Tick.CVariableSupport.Value = True
            End If
        Else
            Tick.CRetraining.Value = False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Same rules as the GTicket overload, applied to a parameter ticket.
    ''' </summary>
    Private Function AssignMediaToTicket(ByVal prod As Product, ByVal ConsumerId As String, ByVal PriceId As String, ByRef Tick As GData.GParamTicket) As Boolean
        Dim ris As Boolean
        Dim mediatype As TicketMediaTypeEnum = TicketMediaTypeEnum.Undefined
        Dim mdl As MediaLink = Nothing

        If TypeOf (prod) Is TicketProduct Then
            Dim TickeProd As TicketProduct = CType(prod, TicketProduct)
            mediatype = MediaTypeFromString(GetDefaultMediaTypeId(TickeProd, ConsumerId, PriceId))
        End If

        Dim mdsupid As List(Of String) = GetProductMediaList(prod, ConsumerId, PriceId, PrintMaskUsageEnum.[Default])
        Dim gticket As New GData.GTicket
        ' The label for the consistency check comes from the GTicket found by the parameter
        ' ticket's company code, code and min unit.
        GGlobal.MyGdata.GD.FindTicket(Tick.Ticket_CompanyCode, Tick.Ticket_Code, Tick.Ticket_MinUnit, gticket)

        CheckMediaConsistency(mdsupid, mediatype, gticket.Label.Value)
        For Each sid As String In mdsupid
            If MediaList.ContainsKey(sid) Then
                Dim m As MediaLink = MediaList(sid)

                ris = Tick.LinkSupport(GData.GDeclaration.ETicketSupportType.Simple, New GBasic.GBString(m.CompanyCode), New GBasic.GBString(m.Code), False)

                If mdsupid.Count > 1 Then
                    If mediatype <> TicketMediaTypeEnum.Undefined Then
                        If mediatype = m.MediaType Then
                            Tick.Support_Code.Value = m.Code
                            Tick.Support_CompanyCode.Value = m.CompanyCode
                        End If
                    ElseIf DefaultSupport IsNot Nothing AndAlso DefaultSupport.Code.Value = m.Code Then
                        Tick.Support_Code.Value = DefaultSupport.Code.Value
                        Tick.Support_CompanyCode.Value = DefaultSupport.CompanyCode.Value
                    End If
                Else
                    Tick.Support_Code.Value = m.Code
                    Tick.Support_CompanyCode.Value = m.CompanyCode
                    mdl = m
                End If
            End If
        Next
        If mdsupid.Count > 0 Then
            ' As in the GTicket overload, a single barcode support leaves VariableSupport
            ' unchanged.
            If mdl Is Nothing OrElse mdl.MediaType <> TicketMediaTypeEnum.Barcode Then
                If IsReloadMedia Then
                    For Each curm As KeyValuePair(Of String, MediaLink) In MediaList
                        If curm.Key = curm.Value.Code Then
                            ris = Tick.LinkSupport(GData.GDeclaration.ETicketSupportType.Simple, New GBasic.GBString(curm.Value.CompanyCode), New GBasic.GBString(curm.Value.Code), False)
                        End If
                    Next
                End If
                If mdsupid.Count = 1 And Not IsReloadMedia Then
                    Tick.VariableSupport.Value = False
                Else
                    Tick.VariableSupport.Value = True
                End If
            End If
        End If

        mdsupid = GetProductMediaList(prod, ConsumerId, PriceId, PrintMaskUsageEnum.Renewal)
        For Each sid As String In mdsupid
            If MediaList.ContainsKey(sid) Then
                Dim m As MediaLink = MediaList(sid)
                ris = Tick.LinkSupport(GData.GDeclaration.ETicketSupportType.Concession, New GBasic.GBString(m.CompanyCode), New GBasic.GBString(m.Code), False)
                If mediatype <> TicketMediaTypeEnum.Undefined Then
                    If mediatype = m.MediaType Then
                        Tick.CSupport_Code.Value = m.Code
                        Tick.CSupport_CompanyCode.Value = m.CompanyCode
                    End If
                ElseIf DefaultSupport IsNot Nothing AndAlso DefaultSupport.Code.Value = m.Code Then
                    Tick.CSupport_Code.Value = DefaultSupport.Code.Value
                    Tick.CSupport_CompanyCode.Value = DefaultSupport.CompanyCode.Value
                End If
            End If
        Next
        ' Concession flags follow the same rule as for GTicket: on when any renewal media exist,
        ' variable only when there are two or more.
        If mdsupid.Count > 0 Then
            Tick.CRetraining.Value = True
            Tick.CRetrainingType = GData.GDeclaration.ERetrainingType.Undefined
            If mdsupid.Count = 1 Then
                Tick.CVariableSupport.Value = False
            Else
                Tick.CVariableSupport.Value = True
            End If
        Else
            Tick.CRetraining.Value = False
        End If

        Return True
    End Function
End Class
