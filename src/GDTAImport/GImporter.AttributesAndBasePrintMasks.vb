' Imports catalogue attributes and print masks into local records, using an external reference
' built from catalogue and item ids to tell whether each record already exists. ImportAttribute
' creates a GMoreInfo only when none matches its reference, and for enum attributes first calls
' ImportReferenceList to build or refresh the linked value list. getAttributeValue turns an
' attribute value into a string plus a type tag, and AttributeManager adds references to the
' variable attributes on matching tickets. ManageBasePrintMasks finds or creates a printing format
' and hands it to ImportBasePrintMasks, which imports the base-mask chain from the deepest base up
' to the mask itself. Failures are traced, raised through ErrorEvent and counted in WarnCpt or
' ErrCpt.
Option Strict Off
Option Explicit On

Imports GACDTA.GAccessControlDTA
Imports GBasic.GGBasic
Imports GData
Imports GData.GDeclaration
Imports GData.GData
Imports GBasic.GBasic
Imports SelraLia
Imports SelraLia.SelraLia
Imports SelraLia.GTrace
Imports SelraLia.GTraceManager
Imports GDevice.GDeclaration
Imports GData.GSDManagement
Imports GDTAImport.GDTAIBasic
Imports System.Data.SqlClient
Imports GSDControl.GSDControlBasic



Partial Public Class GImporter

#Region "Managers"

    ''' <summary>
    ''' Returns True when nothing has to be created and when a new record was attempted. Only a
    ''' failed lookup, a failed code allocation, a failed value-list import or an unknown type
    ''' returns False.
    ''' </summary>
    Private Function ImportAttribute(ByVal ContCat As ContractorCatalogue, ByVal Cat As GWSDTACommon.Catalog, ByVal Attr As GWSDTACommon.Attribute) As Boolean
        Dim result As Boolean
        Dim ExternalRef As New GBasic.GBString
        Dim Attrtype As GWSDTACommon.AttributeType
        Dim attr_str As GWSDTACommon.StringAttributeType
        Dim reflist As GInfoList
        Dim attr_enum As GWSDTACommon.EnumAttributeType
        Dim attr_int As GWSDTACommon.IntAttributeType
        Dim attr_long As GWSDTACommon.LongAttributeType
        Dim attr_ulong As GWSDTACommon.UnsignedLongAttributeType
        Dim attr_boolean As GWSDTACommon.BooleanAttributeType
        Dim attr_date As GWSDTACommon.DateAttributeType
        Dim attr_datetime As GWSDTACommon.DateTimeAttributeType
        Dim attrv_decimal As GWSDTACommon.DecimalAttributeValue
        Dim MoreInfo As New GData.GMoreInfo
        Dim MoreInfos As New GBasic.GGenericCollection(Of GData.GMoreInfo)
        Dim key As String
        ' A missing attribute counts as success, so the caller can carry on with the next one.
        If Attr Is Nothing Then
            Return True
        End If

        ' Same key rule as in AttributeManager: the key is used if present, otherwise the
        ' localized name. Both sides must build matching references for tickets to point at this
        ' record.
        If String.IsNullOrEmpty(Attr.Key) = True Then
            key = GetLocText(Attr.Name)
        Else
            key = Attr.Key
        End If

        ' Catalogue id, attribute type id and key form the identity of the record, so a re-import
        ' finds it instead of adding a duplicate.
        ExternalRef = CreateExternalRefForMoreInfo(ContCat.CatalogId, Attr.AttributeTypeId, key)
        MoreInfos = GData.GMoreInfo.FindByExternalRef(ExternalRef)
        ' Nothing means the lookup itself failed and the error sits in MyGdata.GD.Error. An empty
        ' collection just means no match.
        If MoreInfos Is Nothing Then
            Trace.Print(TraceLevel.Error, MyGdata.GD.Error.message.Message)
            RaiseEvent ErrorEvent(MyGdata.GD.Error)
            Return False
        End If

        ' Only a missing record is created. When one or more already match, nothing is changed and
        ' the function returns True.
        If MoreInfos.Count = 0 Then
            ' The code is taken before any field is set, so a failed allocation stores nothing.
            If GCodeGenerator.GetNextMoreInfoCode(GDTAI.Company, MoreInfo.Code.Value) = False Then
                Trace.Print(TraceLevel.Error, GDTAI.Error.message.Message)
                RaiseEvent ErrorEvent(GDTAI.Error)
                Return False
            End If
            MoreInfo.CompanyCode.Value = GDTAI.Company.Code.Value
            MoreInfo.ExternalRef.Value = ExternalRef.Value
            If Attr.Name IsNot Nothing Then
                MoreInfo.Label.Value = GetLocText(Attr.Name)
                ' With several contractors the braced catalogue name is appended, so identical
                ' attribute names from different catalogues stay apart in labels.
                If NumberOfContractors > 1 Then MoreInfo.Label.Value = MoreInfo.Label.Value & GetBracedText(ContCat.Name)
            End If
            ' These defaults apply to every type. The branches below override only what their type
            ' defines, and if Attrtype is Nothing the record is stored with just these defaults.
            MoreInfo.DefaultValue.Value = ""
            MoreInfo.MultiLine.Value = False
            MoreInfo.FreeEdit.Value = False
            MoreInfo.ProcessType = EMoreInfoProcess.EMIPSingle
            MoreInfo.Visible.Value = True

            Attrtype = GetAttributeType(Cat, Attr.AttributeTypeId)

            If Not Attrtype Is Nothing Then
                If TypeOf Attrtype Is GWSDTACommon.StringAttributeType Then
                    ' Implicit downcast allowed by Option Strict Off. The TypeOf test above
                    ' guarantees it succeeds.
                    attr_str = Attrtype
                    MoreInfo.MIType = EMoreInfoType.EMITText
                    MoreInfo.RegExp.Value = attr_str.RegularExpression
                    If Not (Attr.Value Is Nothing) Then
                        MoreInfo.DefaultValue.Value = CType(Attr.Value, GWSDTACommon.StringAttributeValue).Value
                    End If
                ElseIf TypeOf Attrtype Is GWSDTACommon.ImageAttributeType Then
                    ' Image and binary attribute types both map to a photo field.
                    MoreInfo.MIType = EMoreInfoType.EMITPhoto

                ElseIf TypeOf Attrtype Is GWSDTACommon.BinaryAttributeType Then
                    MoreInfo.MIType = EMoreInfoType.EMITPhoto
                ElseIf TypeOf Attrtype Is GWSDTACommon.EnumAttributeType Then
                    attr_enum = Attrtype
                    MoreInfo.MIType = EMoreInfoType.EMITList
                    reflist = New GInfoList
                    ' The value list must exist before its company and code can be linked here. If
                    ' importing it fails, no MoreInfo is stored.
                    If ImportReferenceList(ContCat, attr_enum, reflist) = False Then
                        Return False
                    End If

                    MoreInfo.InfoList_CompanyCode.Value = reflist.CompanyCode.Value
                    MoreInfo.InfoListCode.Value = reflist.Code.Value
                    MoreInfo.FreeEdit.Value = False
                ElseIf TypeOf Attrtype Is GWSDTACommon.IntAttributeType Then
                    attr_int = Attrtype
                    MoreInfo.MIType = EMoreInfoType.EMITInteger
                    ' Bounds are copied only when the catalogue flags them as specified, and are
                    ' stored as strings. Unset bounds leave MinValue/MaxValue at their defaults.
                    If attr_int.MinIncludedSpecified Then MoreInfo.MinValue.Value = GMoreInfo.GetStringValue(attr_int.MinIncluded)
                    If attr_int.MaxIncludedSpecified Then MoreInfo.MaxValue.Value = GMoreInfo.GetStringValue(attr_int.MaxIncluded)
                    If Not Attr.Value Is Nothing Then
                        MoreInfo.DefaultValue.Value = GMoreInfo.GetStringValue(CType(Attr.Value, GWSDTACommon.IntAttributeValue).Value)
                    End If
                ElseIf TypeOf Attrtype Is GWSDTACommon.LongAttributeType Then
                    attr_long = Attrtype
                    MoreInfo.MIType = EMoreInfoType.EMITLong
                    If attr_long.MinIncludedSpecified Then MoreInfo.MinValue.Value = GMoreInfo.GetStringValue(attr_long.MinIncluded)
                    If attr_long.MaxIncludedSpecified Then MoreInfo.MaxValue.Value = GMoreInfo.GetStringValue(attr_long.MaxIncluded)
                    If Not Attr.Value Is Nothing Then
                        MoreInfo.DefaultValue.Value = GMoreInfo.GetStringValue(CType(Attr.Value, GWSDTACommon.LongAttributeValue).Value)
                    End If
                ElseIf TypeOf Attrtype Is GWSDTACommon.UnsignedLongAttributeType Then
                    attr_ulong = Attrtype
                    MoreInfo.MIType = EMoreInfoType.EMITUlong
                    If attr_ulong.MinIncludedSpecified Then MoreInfo.MinValue.Value = GMoreInfo.GetStringValue(attr_ulong.MinIncluded)
                    If attr_ulong.MaxIncludedSpecified Then MoreInfo.MaxValue.Value = GMoreInfo.GetStringValue(attr_ulong.MaxIncluded)
                    If Not Attr.Value Is Nothing Then
                        MoreInfo.DefaultValue.Value = GMoreInfo.GetStringValue(CType(Attr.Value, GWSDTACommon.UnsignedLongAttributeValue).Value)
                    End If
                ElseIf TypeOf Attrtype Is GWSDTACommon.BooleanAttributeType Then
                    attr_boolean = Attrtype
                    MoreInfo.MIType = EMoreInfoType.EMITBoolean
                    If Not Attr.Value Is Nothing Then
                        MoreInfo.DefaultValue.Value = GMoreInfo.GetStringValue(CType(Attr.Value, GWSDTACommon.BooleanAttributeValue).Value)
                    End If
                ElseIf TypeOf Attrtype Is GWSDTACommon.DateAttributeType Then
                    attr_date = Attrtype
                    MoreInfo.MIType = EMoreInfoType.EMITDate
                    If Not Attr.Value Is Nothing Then
                        ' The target type is passed so GetStringValue can format dates and
                        ' date-times differently.
                        MoreInfo.DefaultValue.Value = GMoreInfo.GetStringValue(CType(Attr.Value, GWSDTACommon.DateAttributeValue).Value, EMoreInfoType.EMITDate)
                    End If
                ElseIf TypeOf Attrtype Is GWSDTACommon.DateTimeAttributeType Then
                    attr_datetime = Attrtype
                    MoreInfo.MIType = EMoreInfoType.EMITDateTime
                    If Not Attr.Value Is Nothing Then
                        MoreInfo.DefaultValue.Value = GMoreInfo.GetStringValue(CType(Attr.Value, GWSDTACommon.DateTimeAttributeValue).Value, EMoreInfoType.EMITDateTime)
                    End If
                ElseIf TypeOf Attrtype Is GWSDTACommon.DecimalAttributeType Then
                    ' Decimals have no dedicated field type and are kept as text. Decimal.ToString
                    ' uses the current culture's decimal separator.
                    MoreInfo.MIType = EMoreInfoType.EMITText
                    If Not Attr.Value Is Nothing Then
                        attrv_decimal = Attr.Value
                        MoreInfo.DefaultValue.Value = attrv_decimal.Value.ToString
                    End If
                Else
                    ' An unsupported type is reported with warning level but still aborts, so no
                    ' MoreInfo is added for it.
                    GDTAI.Error.InitWithString(MMessage.FindMessage(4, 56), GBasic.GDeclaration.EErrorLevel.EHSmallWarning, Me.GetType.Name, Reflection.MethodBase.GetCurrentMethod.Name, GetLocText(Attrtype.Name))
                    Trace.Print(TraceLevel.Error, GDTAI.Error.message.Message)
                    RaiseEvent ErrorEvent(GDTAI.Error)
                    Return False
                End If
            End If
            ' When the attribute has no name of its own, the label comes from its type, again with
            ' the catalogue suffix when there are several contractors.
            If Attr.Name Is Nothing AndAlso Attrtype IsNot Nothing Then
                MoreInfo.Label.Value = GetLocText(Attrtype.Name)
                If NumberOfContractors > 1 Then MoreInfo.Label.Value = MoreInfo.Label.Value & GetBracedText(ContCat.Name)
            End If

            ' Only a failed lookup, code allocation, value-list import or an unknown type returns
            ' False; the outcome of AddNew goes to the trace only.
            result = MoreInfo.AddNew(True)

            ' The log records label, attribute type id and the AddNew outcome.
            Trace.Print(TraceLevel.Verbose, MMessage.FindMessage(4, 28) & " " & MoreInfo.Label.Value & " [" & Attr.AttributeTypeId & "] ==> " & result.ToString)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns False only for an unknown type. With no type found or no value, it returns True with
    ''' type EMITNone and an empty string, because both out parameters are reset first.
    ''' </summary>
    Private Function getAttributeValue(ByVal Cat As GWSDTACommon.Catalog, ByVal attr As GWSDTACommon.Attribute, ByRef atval As String, ByRef type As GData.GDeclaration.EMoreInfoType) As Boolean
        Dim Attrtype As GWSDTACommon.AttributeType
        Dim ok As Boolean

        Attrtype = GetAttributeType(Cat, attr.AttributeTypeId)
        type = GData.GDeclaration.EMoreInfoType.EMITNone
        atval = String.Empty

        ok = True
        If Not Attrtype Is Nothing Then
            If Not attr.Value Is Nothing Then
                If TypeOf Attrtype Is GWSDTACommon.StringAttributeType Then
                    type = GData.GDeclaration.EMoreInfoType.EMITText
                    ' Each branch casts Value to the value class matching the type; a value of
                    ' another class would make CType throw.
                    atval = CType(attr.Value, GWSDTACommon.StringAttributeValue).Value
                ElseIf TypeOf Attrtype Is GWSDTACommon.IntAttributeType Then
                    type = GData.GDeclaration.EMoreInfoType.EMITInteger
                    atval = GData.GMoreInfo.GetStringValue(CType(attr.Value, GWSDTACommon.IntAttributeValue).Value)
                ElseIf TypeOf Attrtype Is GWSDTACommon.LongAttributeType Then
                    type = GData.GDeclaration.EMoreInfoType.EMITLong
                    atval = GData.GMoreInfo.GetStringValue(CType(attr.Value, GWSDTACommon.LongAttributeValue).Value)
                ElseIf TypeOf Attrtype Is GWSDTACommon.UnsignedLongAttributeType Then
                    type = GData.GDeclaration.EMoreInfoType.EMITUlong
                    atval = GData.GMoreInfo.GetStringValue(CType(attr.Value, GWSDTACommon.UnsignedLongAttributeValue).Value)
                ElseIf TypeOf Attrtype Is GWSDTACommon.BooleanAttributeType Then
                    type = GData.GDeclaration.EMoreInfoType.EMITBoolean
                    atval = GData.GMoreInfo.GetStringValue(CType(attr.Value, GWSDTACommon.BooleanAttributeValue).Value)
                ElseIf TypeOf Attrtype Is GWSDTACommon.DateAttributeType Then
                    type = GData.GDeclaration.EMoreInfoType.EMITDate
                    atval = GData.GMoreInfo.GetStringValue(CType(attr.Value, GWSDTACommon.DateAttributeValue).Value, EMoreInfoType.EMITDate)
                ElseIf TypeOf Attrtype Is GWSDTACommon.DateTimeAttributeType Then
                    type = GData.GDeclaration.EMoreInfoType.EMITDateTime
                    atval = GData.GMoreInfo.GetStringValue(CType(attr.Value, GWSDTACommon.DateTimeAttributeValue).Value, EMoreInfoType.EMITDateTime)
                ElseIf TypeOf Attrtype Is GWSDTACommon.EnumAttributeType Then
                    type = GData.GDeclaration.EMoreInfoType.EMITList
                    ' Enum values arrive as string values. That string is what ImportReferenceList
                    ' stores as the ExternalRef of each list item.
                    atval = CType(attr.Value, GWSDTACommon.StringAttributeValue).Value
                ElseIf TypeOf Attrtype Is GWSDTACommon.DecimalAttributeType Then
                    type = GData.GDeclaration.EMoreInfoType.EMITText
                    ' Decimals are reported as text, matching how ImportAttribute stores them.
                    atval = CType(attr.Value, GWSDTACommon.DecimalAttributeValue).Value.ToString
                Else
                    ' unknwon datatype add an error message in the error container
                    GDTAI.Error.InitWithString(MMessage.FindMessage(4, 56), GBasic.GDeclaration.EErrorLevel.EHSmallWarning, Me.GetType.Name, Reflection.MethodBase.GetCurrentMethod.Name, GetLocText(Attrtype.Name) & attr.Value.ToString)
                    Trace.Print(TraceLevel.Error, GDTAI.Error.message.Message)

                    RaiseEvent ErrorEvent(GDTAI.Error)
                    ok = False
                End If
            End If
        End If
        ' Assigning to the function name sets the return value; VB matches the name without regard
        ' to case.
        Getattributevalue = ok
    End Function

    ''' <summary>
    ''' For each variable attribute, adds a ProductAttribute pointing at the attribute's MoreInfo to
    ''' every ticket whose consumer and price group match the attribute's map key.
    ''' </summary>
    Private Sub AttributeManager(ByVal contractorId As String, ByVal prod As GWSDTACommon.Product, ByVal tickcol As GBasic.GGenericCollection(Of DTicket))
        Dim tick As DTicket
        Dim attrName As String
        Dim ProdAttr As ProductAttribute

        If Not (prod.Attributes Is Nothing) Then
            If prod.Attributes.Length > 0 Then
                For Each att As GWSDTACommon.AttributeMapItem In prod.Attributes
                    If Me.AttributeToTake(att.Value.Attribute) Then
                        For Each tick In tickcol
                            ' An empty consumer category id matches every ticket. Otherwise the
                            ' ticket's consumer reference must end with it, e.g. a reference
                            ' ending in ADULT matches the id ADULT.
                            If String.IsNullOrEmpty(att.Key.ConsumerCategoryId) OrElse tick.Consumer_ExternalRef.EndsWith(att.Key.ConsumerCategoryId) Then
                                ' Price categories match the same way, but additional-product-only
                                ' products ignore the price category entirely.
                                If String.IsNullOrEmpty(att.Key.PriceCategoryId) OrElse tick.PriceGroup_ExternalRef.EndsWith(att.Key.PriceCategoryId) OrElse prod.IsAdditionalProductOnly = True Then
                                    If att.Value.Attribute.IsVariable = True Then
                                        If String.IsNullOrEmpty(CType(att.Value.Attribute, GWSDTACommon.Attribute).Key) Then
                                            attrName = GetLocText(att.Value.Attribute.Name)
                                        Else
                                            attrName = CType(att.Value.Attribute, GWSDTACommon.Attribute).Key
                                        End If
                                        ProdAttr = New ProductAttribute
                                        ' Uses the same type id and key rule as ImportAttribute,
                                        ' so the reference finds the MoreInfo created there.
                                        ProdAttr.Reference = CreateExternalRefForMoreInfo(contractorId, att.Value.Attribute.AttributeTypeId, attrName)
                                        ' Attributes without a sort order get 0.
                                        If att.Value.Attribute.SortOrderSpecified Then
                                            ProdAttr.Order = att.Value.Attribute.SortOrder
                                        Else
                                            ProdAttr.Order = 0
                                        End If
                                        ' A ticket matching several map items gets one entry per
                                        ' item.
                                        tick.MI_ExternalRefs.Add(ProdAttr)
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only variable attributes are imported onto tickets; fixed ones are skipped.
    ''' </summary>
    Private Function AttributeToTake(ByVal attr As GWSDTACommon.Attribute) As Boolean
        If attr.IsVariable = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Finds or creates the value list for an enum type and rebuilds its items from the catalogue.
    ''' Returns False when a lookup or a code allocation fails, or when no single list can be
    ''' settled on. Skipped items only add to WarnCpt.
    ''' </summary>
    Private Function ImportReferenceList(ByVal ContCat As ContractorCatalogue, ByVal attr As GWSDTACommon.EnumAttributeType, ByRef Reflist As GInfoList) As Boolean
        Dim result As Boolean = False
        Dim ExternalRef As GBasic.GBString
        Dim RefLstItm As GInfoListItem
        Dim RefLstItms As GBasic.GGenericCollection(Of GInfoListItem)
        Dim RefLsts As GBasic.GGenericCollection(Of GInfoList)
        Dim reflistfound As Boolean = False
        ' Identity is catalogue id plus enum type id, so every attribute using the same enum
        ' shares one list.
        ExternalRef = New GBasic.GBString(FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(attr.Id)))
        RefLsts = GInfoList.FindByExternalRef(ExternalRef)
        If RefLsts Is Nothing Then
            Trace.Print(TraceLevel.Error, MyGdata.GD.Error.message.Message)
            RaiseEvent ErrorEvent(MyGdata.GD.Error)
            Return False
        End If
        ' When more than one list matches, neither branch runs and result stays False, so the
        ' function returns below.
        If RefLsts.Count = 0 Then
            Reflist = New GInfoList
            If GCodeGenerator.GetNextInfoListCode(GDTAI.Company, Reflist.Code.Value) = False Then
                Trace.Print(TraceLevel.Error, GDTAI.Error.message.Message)
                RaiseEvent ErrorEvent(GDTAI.Error)
                Return False
            End If
            Reflist.CompanyCode.Value = GDTAI.Company.Code.Value
            Reflist.ExternalRef.Value = ExternalRef.Value
            Reflist.Label.Value = GetLocText(attr.Name)
            If NumberOfContractors > 1 Then Reflist.Label.Value = Reflist.Label.Value & GetBracedText(ContCat.Name)

            Reflist.Type = GData.GDeclaration.EInfoListType.EDefault

            ' A failed AddNew leaves result False and the function stops before adding any items.
            result = Reflist.AddNew(True)

            Trace.Print(TraceLevel.Verbose, MMessage.FindMessage(4, 29) & " " & Reflist.Label.Value & " ==> " & result.ToString)

        ElseIf RefLsts.Count = 1 Then
            ' The collection is 1-based.
            Reflist = RefLsts.Item(1)
            Trace.Print(TraceLevel.Verbose, MMessage.FindMessage(4, 30) & " " & Reflist.Label.Value & " ==> True")
            reflistfound = True
            result = True
        End If

        If result = False Then Return False

        ' Only a reused list is cleared. The old items are collected first and deleted afterwards,
        ' so deleting does not disturb the FindFirst/FindNext walk.
        If reflistfound Then
            RefLstItms = New GBasic.GGenericCollection(Of GInfoListItem)
            RefLstItm = New GInfoListItem
            result = Reflist.FindFirstInfoListItem(RefLstItm)

            While result
                RefLstItms.Add(RefLstItm)
                ' A fresh instance each time, so every collected entry is its own object and is
                ' not overwritten by the next fetch.
                RefLstItm = New GInfoListItem
                result = Reflist.FindNextInfoListItem(RefLstItm)
            End While

            For Each RefLstItm In RefLstItms
                RefLstItm.Delete(True)
            Next
        End If

        If Not (attr.EnumAttributeItems Is Nothing) Then
            If (attr.EnumAttributeItems.Length > 0) Then
                For Each itm As GWSDTACommon.EnumAttributeItem In attr.EnumAttributeItems
                    RefLstItm = New GInfoListItem
                    RefLstItm.CompanyCode.Value = GDTAI.Company.Code.Value
                    RefLstItm.InfoList_Code.Value = Reflist.Code.Value
                    RefLstItm.Label.Value = GetLocText(itm.Name)

                    ' Item codes are allocated per list. A failure returns False and leaves the
                    ' items added so far in place.
                    If GCodeGenerator.GetNextInfoListItemCode(GDTAI.Company, Reflist.Code.Value, RefLstItm.Code.Value) = False Then
                        Trace.Print(TraceLevel.Error, GDTAI.Error.message.Message)
                        RaiseEvent ErrorEvent(GDTAI.Error)
                        Return False
                    End If

                    ' Only string values can become items; their string is the ExternalRef that
                    ' ticket values are matched on. Other value kinds are logged, counted in
                    ' WarnCpt and skipped without failing the import.
                    If TypeOf itm.Value Is GWSDTACommon.StringAttributeValue Then
                        RefLstItm.ExternalRef.Value = CType(itm.Value, GWSDTACommon.StringAttributeValue).Value
                        RefLstItm.AddNew(True)

                    Else
                        GDTAI.Error.InitWithString(MMessage.FindMessage(4, 56), GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, Reflection.MethodBase.GetCurrentMethod.Name, itm.Value.GetType().ToString())
                        Trace.Print(TraceLevel.Warning, GDTAI.Error.message.Message)
                        WarnCpt += 1

                    End If

                Next
            End If
        End If

        Return True


    End Function

    ''' <summary>
    ''' Code is input and output. Its incoming value is part of the lookup identity, and on return
    ''' it holds the code of the printing format used. The result is False on a lookup or code
    ''' failure, an unknown printer type or a missing medium; otherwise it is whatever
    ''' ImportBasePrintMasks returns.
    ''' </summary>
    Private Function ManageBasePrintMasks(ByVal ContCat As ContractorCatalogue, ByVal Cat As GWSDTACommon.Catalog, ByVal pmid As String, ByVal product As GWSDTACommon.Product, ByVal ConsumerId As String, ByVal PriceCatId As String, ByVal TicketMediaId As String, ByVal Use As GWSDTACommon.PrintMaskUsageEnum, ByRef Code As String, ByVal Tick As GData.GTicket) As Boolean
        Dim result As Boolean
        Dim printfmt As New GData.GPrintingFormat
        Dim printfmts As New GBasic.GGenericCollection(Of GData.GPrintingFormat)
        Dim printmask As GWSDTACommon.PrintMask
        Dim tickmedia As GWSDTACommon.Category
        Dim tickSupport As GSupport

        Dim ExternalRef As GBasic.GBString

        result = True

        ' The identity is catalogue id plus pmid concatenated with the incoming Code, so the same
        ' mask id with different Code values yields different formats.
        ExternalRef = New GBasic.GBString(FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(pmid & Code)))
        ' The mask is fetched once and used both for the new format's properties and for the field
        ' import at the end.
        printmask = GetPrintMask(Cat, pmid)

        printfmts = GData.GPrintingFormat.FindByExternalRef(ExternalRef)

        ' Nothing means the lookup failed, which counts as an error rather than a warning.
        If printfmts Is Nothing Then
            Trace.Print(TraceLevel.Error, MyGdata.GD.Error.message.Message)
            RaiseEvent ErrorEvent(MyGdata.GD.Error)
            ErrCpt += 1
            Return False
        End If

        If printfmts.Count = 0 Then
            printfmt.CompanyCode.Value = GDTAI.Company.Code.Value
            printfmt.ExternalRef.Value = ExternalRef.Value
            printfmt.OPOSUsage = GData.GDeclaration.EOPOSUsage.ENone
            ' A mask without a printer type defaults to the generic virtual printer. A type that
            ' GetPrinterType cannot map is skipped as a warning before any code is allocated.
            If String.IsNullOrEmpty(printmask.PrinterType) Then
                printfmt.PrinterType_Code = GDevice.GDeclaration.EPrinterType.PTYP_GenericPrinter_OESC_Virtual
            Else
                printfmt.PrinterType_Code = GetPrinterType(printmask.PrinterType)
                If printfmt.PrinterType_Code = EPrinterType.EPTNone Then
                    Trace.Print(TraceLevel.Warning, "WARNING: Printing Layout for " & printmask.PrinterType & " NOT IMPORTED")
                    WarnCpt += 1
                    Return False
                End If
            End If

            If GCodeGenerator.GetNextPrintingFormatCode(GDTAI.Company, printfmt.Code.Value) = False Then
                Trace.Print(TraceLevel.Error, GDTAI.Error.message.Message)
                RaiseEvent ErrorEvent(GDTAI.Error)
                ErrCpt += 1
                Return False
            End If
            ' The new code is handed back to the caller even if later steps return False.
            Code = printfmt.Code.Value

            ' The consumer category is used only for the label; the medium decides the support the
            ' format belongs to.
            tickmedia = GetConsumer(Cat, ConsumerId)
            tickSupport = GetMedium(New GBasic.GBString(FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(TicketMediaId))))

            ' Without a known medium the layout is skipped with a warning. The barcode medium only
            ' gets its own message.
            If tickSupport Is Nothing Then
                If TicketMediaId = BarCodeMediumId Then
                    Trace.Print(TraceLevel.Warning, "WARNING: Printing Layout for barcode support NOT IMPORTED")
                Else
                    Trace.Print(TraceLevel.Warning, "WARNING: Printing Layout for unknown support NOT IMPORTED")
                End If
                WarnCpt += 1
                Return False
            End If

            printfmt.Support_Code.Value = tickSupport.Code.Value
            printfmt.Support_CompanyCode.Value = tickSupport.CompanyCode.Value

            ' The consumer name goes into the label only when the product has more than one
            ' consumer category, e.g. "Day pass Adult-Paper" instead of "Day pass-Paper".
            If product.ConsumerCategoryIds IsNot Nothing AndAlso product.ConsumerCategoryIds.Length > 1 AndAlso tickmedia IsNot Nothing Then
                printfmt.Label.Value = GetLocText(product.Name) & " " & GetLocText(tickmedia.Name) & "-" & tickSupport.Label.Value
            Else
                printfmt.Label.Value = GetLocText(product.Name) & "-" & tickSupport.Label.Value
            End If

            ' XDim takes the mask height and YDim its width. Convert.ToInt16 throws if the value
            ' does not fit in 16 bits.
            printfmt.XDim = Convert.ToInt16(printmask.Height)
            printfmt.YDim = Convert.ToInt16(printmask.Width)

            ' The AddNew result only goes to the trace; field import continues regardless.
            result = printfmt.AddNew(True)

            Trace.Print(TraceLevel.Verbose, MMessage.FindMessage(4, 32) & " " & printfmt.Label.Value & "[" & printfmt.Code.Value & "] ==> " & result.ToString)

        ElseIf printfmts.Count = 1 Then
            printfmt = printfmts.Item(1)
            Code = printfmt.Code.Value

            tickmedia = GetConsumer(Cat, ConsumerId)
            tickSupport = GetMedium(New GBasic.GBString(FormatId(New GBasic.GBString(ContCat.CatalogId), New GBasic.GBString(TicketMediaId))))

            If tickSupport Is Nothing Then
                ' Unlike the create path, a missing medium here returns False without a trace or
                ' WarnCpt.
                Return False
            End If

            printfmt.Support_Code.Value = tickSupport.Code.Value
            printfmt.Support_CompanyCode.Value = tickSupport.CompanyCode.Value

            If product.ConsumerCategoryIds IsNot Nothing AndAlso product.ConsumerCategoryIds.Length > 1 AndAlso tickmedia IsNot Nothing Then
                printfmt.Label.Value = GetLocText(product.Name) & " " & GetLocText(tickmedia.Name) & "-" & tickSupport.Label.Value
            Else
                printfmt.Label.Value = GetLocText(product.Name) & "-" & tickSupport.Label.Value
            End If

            result = printfmt.Update(True)
            ' All background, barcode, picture and text fields are cleared so the import rebuilds
            ' the layout from scratch. Each delete runs only if the previous one succeeded, and
            ' these results do not change the return value.
            result = printfmt.DeleteAllBackground(True)
            If result = True Then
                result = printfmt.DeleteAllBarCodeField(True)
            End If
            If result = True Then
                result = printfmt.DeleteAllPictureField(True)
            End If
            If result = True Then
                result = printfmt.DeleteAllTextField(True)
            End If

            Trace.Print(TraceLevel.Verbose, "Printing layout already exists " & printfmt.Label.Value & "[" & printfmt.Code.Value & "]")

        End If

        ' When more than one format matches, neither branch runs, and the empty GPrintingFormat
        ' created at declaration is passed on with Code unchanged.
        Return ImportBasePrintMasks(ContCat, Cat, printmask, product, ConsumerId, PriceCatId, TicketMediaId, Use, Tick, printfmt)

    End Function

    ''' <summary>
    ''' Imports a mask and all its bases into the same printing format, deepest base first, so each
    ''' derived mask's fields are added after those it builds on. For a chain A based on B based on
    ''' C, the order is C, B, A.
    ''' </summary>
    Private Function ImportBasePrintMasks(ByVal ContCat As ContractorCatalogue, ByVal Cat As GWSDTACommon.Catalog, ByVal pm As GWSDTACommon.PrintMask, ByVal product As GWSDTACommon.Product, ByVal ConsumerId As String, ByVal PriceCatId As String, ByVal TicketMediaId As String, ByVal Use As GWSDTACommon.PrintMaskUsageEnum, ByVal Tick As GData.GTicket, ByVal pf As GData.GPrintingFormat) As Boolean
        Dim basepm As GWSDTACommon.PrintMask

        ' The recursion ends at a mask with no base, so the chain of BasePrintMask references must
        ' not form a cycle.
        If String.IsNullOrEmpty(pm.BasePrintMask) = False Then
            basepm = GetPrintMask(Cat, pm.BasePrintMask)
            ' The base import's result is not checked; only the mask passed in decides the return
            ' value.
            ImportBasePrintMasks(ContCat, Cat, basepm, product, ConsumerId, PriceCatId, TicketMediaId, Use, Tick, pf)
        End If

        Return ImportPrintMasks(ContCat, Cat, pm, product, ConsumerId, PriceCatId, TicketMediaId, Use, Tick, pf)
    End Function


#End Region

End Class
