' Builds printing-format data for an imported contractor catalogue: it turns inventory text print
' items into text fields and makes sure a default printing format exists.
' TranslateTextPrintMaskItem starts from the geometry that GetFieldProperties returns, picks the
' print item at the given index and fills the field's info, more-info, ticket and display-format
' properties according to the item's kind. As a side effect it sets the class-level TakenSize,
' using GiveWidth to measure either the real value or a sample string through PrintContext.
' ImportPrintMasks finds or creates a printing format keyed on the catalogue id and stores it in
' DefaultPrintingFormat.
Imports GACDTA
Imports GWSDTACommon
Imports GBasic
Imports SelraLia
Imports GData
Imports GDevice
Imports System.Drawing

Partial Public Class GImporter

    ''' <summary>
    ''' Second half of the external reference built in ImportPrintMasks; combined with the catalogue
    ''' id, it gives each catalogue its own lookup key for the default printing format.
    ''' </summary>
    Private Const DEFPRIMAS As String = "Artificial PrintMask"

    #Region "Print format"

    ''' <summary>
    ''' Returns the configured field, or Nothing when a placeholder maps to no info code. Each
    ''' branch resets the more-info and ticket properties it does not use, so nothing carries over
    ''' from GetFieldProperties. TakenSize is only overwritten on paths that call GiveWidth; on
    ''' other paths it keeps the value from an earlier call.
    ''' </summary>
    Private Function TranslateTextPrintMaskItem(
        ByVal ContCat As ContractorCatalogue,
        ByVal Cat As InventoryService.Catalog,
        ByVal pit As InventoryService.TextPrintMaskItem,
        ByVal index As Integer,
        ByVal maxZone As Integer,
        ByVal product As InventoryService.Product,
        ByVal ConsumerId As String,
        ByVal PriceCatId As String,
        ByVal OrX As Integer,
        ByVal OrY As Integer
        ) As GData.GTextField

        ' Position, size, font and style come from the mask item; the code below only sets content
        ' properties, and GiveWidth reads the font, height and style set here.
        Dim tf As GData.GTextField = GetFieldProperties(pit, index, maxZone, OrX, OrY)
        tf.Advert_CompanyCode.Value = ""
        tf.Advert_Code.Value = ""
        tf.Editable.Value = False

        ' With no print items, the field keeps only its geometry and the cleared advert and
        ' editable values. Otherwise index must be a valid position in TextPrintItems.
        If pit.TextPrintItems IsNot Nothing AndAlso pit.TextPrintItems.Length > 0 Then

            Dim pi As InventoryService.TextPrintItem = pit.TextPrintItems(index)

            If TypeOf pi Is InventoryService.TextPrintItemFixText Then

                Dim pif As InventoryService.TextPrintItemFixText = pi
                ' An empty fixed text leaves Info as GetFieldProperties set it and does not update
                ' TakenSize.
                If Not String.IsNullOrEmpty(pif.Text) Then
                    tf.Info.Value = pif.Text
                    tf.InfoCode = 0
                    tf.InfoType = 0
                    tf.MoreInfo_CompanyCode.Value = ""
                    tf.MoreInfo_Code.Value = ""
                    tf.Ticket_CompanyCode.Value = ""
                    tf.Ticket_Code.Value = ""
                    tf.Ticket_MinUnit.Value = 0
                    tf.TicketInfoType = 0
                    tf.DisplayFormat = 0

                    TakenSize = GiveWidth(tf, tf.Info.Value)
                End If
            End If

            If TypeOf pi Is InventoryService.TextPrintItemAttributeName Then
                Dim pian As InventoryService.TextPrintItemAttributeName = pi

                Dim relativeToPriceCat As Boolean
                ' getAttributeValue also reports, through relativeToPriceCat, whether the value
                ' depends on the consumer and price catalogue passed in.
                tf.Info.Value = getAttributeValue(product, pian.AttributeKey, ConsumerId, PriceCatId, relativeToPriceCat)

                tf.InfoCode = 0
                tf.InfoType = 0
                ' A price-dependent value links the field to a more-info record and is measured
                ' with a generic sample, since the printed text varies. If no record is found, the
                ' MoreInfo properties and TakenSize are left untouched.
                If relativeToPriceCat Then
                    Dim moreInfo As GData.GMoreInfo = GetMoreInfoFromAttributeKey(ContCat, Cat, pian.AttributeKey)
                    If moreInfo IsNot Nothing Then
                        tf.MoreInfo_CompanyCode.Value = moreInfo.CompanyCode.Value
                        tf.MoreInfo_Code.Value = moreInfo.Code.Value
                        TakenSize = GiveWidth(tf, "Example of string")
                    End If
                Else
                    ' Attribute keys ending in CTNUM are linked to the company's CTNUM more-info
                    ' and sized with a fixed long sample, not with the fetched value.
                    If pian.AttributeKey.EndsWith("CTNUM") Then
                        tf.MoreInfo_CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                        tf.MoreInfo_Code.Value = "CTNUM"
                        TakenSize = GiveWidth(tf, "30-16147115512941207778-3")
                    Else
                        tf.MoreInfo_CompanyCode.Value = ""
                        tf.MoreInfo_Code.Value = ""
                        TakenSize = GiveWidth(tf, tf.Info.Value)
                    End If
                End If
                tf.Ticket_CompanyCode.Value = ""
                tf.Ticket_Code.Value = ""
                tf.Ticket_MinUnit.Value = 0
                tf.TicketInfoType = 0
                tf.DisplayFormat = 0
                ' The part after the first '#' holds a character range that GetCharNumber turns
                ' into FirstChar and NumberOfChar; for a format "xx#2.5" it receives "2.5".
                If Not String.IsNullOrEmpty(pian.FormatString) AndAlso pian.FormatString.Contains("#") Then
                    Dim carChanges As String = pian.FormatString.Substring(pian.FormatString.IndexOf("#"c) + 1)
                    GetCharNumber(carChanges, tf.FirstChar, tf.NumberOfChar)
                End If
            End If

            If TypeOf pi Is InventoryService.TextPrintItemPlaceHolder Then
                Dim pph As InventoryService.TextPrintItemPlaceHolder = pi
                ' In read-only coder mode, key-card placeholders are remapped before the checks
                ' below. The remapped value is written back into the caller's pph object.
                If GGlobal.MyGSDControl.GGSDC.CommonConfig.ReadOnlyModeForCoder Then
                    pph.PlaceHolder = CleanKeyCardFormat(pph.PlaceHolder)
                End If

                If pph.PlaceHolder = TextPlaceHolderEnum.DeliveryDate Or
                    pph.PlaceHolder = TextPlaceHolderEnum.DeliveryEndDate Then
                    tf.Info.Value = GetPlaceHolderValue(pph)
                    tf.InfoCode = 0
                    tf.InfoType = 0
                    tf.MoreInfo_CompanyCode.Value = ""
                    tf.MoreInfo_Code.Value = ""
                    tf.Ticket_CompanyCode.Value = ""
                    tf.Ticket_Code.Value = ""
                    tf.Ticket_MinUnit.Value = 0
                    tf.TicketInfoType = 0
                    tf.DisplayFormat = 0
                    TakenSize = GiveWidth(tf, tf.Info.Value)
                ElseIf pph.PlaceHolder = TextPlaceHolderEnum.KeyCardFormat Then
                    tf.Info.Value = ""
                    tf.InfoCode = 0
                    tf.InfoType = 0
                    tf.MoreInfo_CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                    tf.MoreInfo_Code.Value = "CTNUM"
                    tf.Ticket_CompanyCode.Value = ""
                    tf.Ticket_Code.Value = ""
                    tf.Ticket_MinUnit.Value = 0
                    tf.TicketInfoType = 0
                    tf.DisplayFormat = 0
                    TakenSize = GiveWidth(tf, "30-16147115512941207778-3")
                ElseIf pph.PlaceHolder = TextPlaceHolderEnum.KeyCardFormatCodeSupplier Then
                    tf.Info.Value = ""
                    tf.InfoCode = 0
                    tf.InfoType = 0
                    tf.MoreInfo_CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                    tf.MoreInfo_Code.Value = "CTNUM"
                    tf.Ticket_CompanyCode.Value = ""
                    tf.Ticket_Code.Value = ""
                    tf.Ticket_MinUnit.Value = 0
                    tf.TicketInfoType = GData.GDeclaration.ETicketInfoType.InfoCode
                    tf.DisplayFormat = 0
                    TakenSize = GiveWidth(tf, "30")

                ElseIf pph.PlaceHolder = TextPlaceHolderEnum.KeyCardFormatCodeUMR Then
                    tf.Info.Value = ""
                    tf.InfoCode = 0
                    tf.InfoType = 0
                    tf.MoreInfo_CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                    tf.MoreInfo_Code.Value = "CTNUM"
                    tf.Ticket_CompanyCode.Value = ""
                    tf.Ticket_Code.Value = ""
                    tf.Ticket_MinUnit.Value = 0
                    tf.TicketInfoType = GData.GDeclaration.ETicketInfoType.QualifierCode
                    tf.DisplayFormat = 0
                    TakenSize = GiveWidth(tf, "3")

                ElseIf pph.PlaceHolder = TextPlaceHolderEnum.KeyCardFormatCodeItem OrElse pph.PlaceHolder = TextPlaceHolderEnum.GenericUssCode3 Then
                    tf.Info.Value = ""
                    tf.InfoCode = 0
                    tf.InfoType = 0
                    tf.MoreInfo_CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                    tf.MoreInfo_Code.Value = "CTNUM"
                    tf.Ticket_CompanyCode.Value = ""
                    tf.Ticket_Code.Value = ""
                    tf.Ticket_MinUnit.Value = 0
                    tf.TicketInfoType = GData.GDeclaration.ETicketInfoType.UssCode3
                    tf.DisplayFormat = 0
                    TakenSize = GiveWidth(tf, "16147115512941207778")
                Else
                    Dim isDate As Boolean = False
                    tf.Info.Value = ""

                    ' GetPlaceHolder maps the remaining placeholders to an info code and sets
                    ' isDate when the code prints a date.
                    Dim infoCode As GData.GDeclaration.EInfoCode = GetPlaceHolder(pph.PlaceHolder, isDate)

                    ' A zero code means the placeholder has no mapping, so no field is produced
                    ' for this item.
                    If infoCode = 0 Then
                        Return Nothing

                    ElseIf infoCode = GData.GDeclaration.EInfoCode.GCX_ValueDate Then
                        tf.InfoCode = infoCode
                        tf.InfoType = 0
                        tf.MoreInfo_CompanyCode.Value = ""
                        tf.MoreInfo_Code.Value = ""
                        tf.Ticket_CompanyCode.Value = ""
                        tf.Ticket_Code.Value = ""
                        tf.Ticket_MinUnit.Value = 0
                        tf.TicketInfoType = 0
                        ' A null format is replaced by an empty string so that Length and Contains
                        ' work. The width is then measured on as many '8' characters as the format
                        ' has, for example ten for "dd/MM/yyyy".
                        If String.IsNullOrEmpty(pph.FormatString) Then pph.FormatString = ""
                        TakenSize = GiveWidth(tf, New String("8"c, pph.FormatString.Length))

                        ' A format with a space before 'H' is split on spaces. Only when there are
                        ' exactly two parts is the first part used as the date format; more parts
                        ' give DisplayFormat 0.
                        If pph.FormatString.Contains(" H") Then
                            Dim tabChars() As String = pph.FormatString.Split(" "c)
                            If tabChars.Length = 2 Then
                                tf.DisplayFormat = GetDateFormat(tabChars(0))
                            Else
                                tf.DisplayFormat = 0
                            End If
                        Else
                            tf.DisplayFormat = GetDateFormat(pph.FormatString)
                        End If
                    Else
                        tf.InfoCode = infoCode
                        tf.InfoType = 0
                        tf.MoreInfo_CompanyCode.Value = ""
                        tf.MoreInfo_Code.Value = ""
                        tf.Ticket_CompanyCode.Value = ""
                        tf.Ticket_Code.Value = ""
                        tf.Ticket_MinUnit.Value = 0
                        tf.TicketInfoType = 0
                        ' Date codes go through the same width rule as ValueDate. Non-date codes
                        ' are measured on a generic sample and keep DisplayFormat 0.
                        If isDate Then
                            If String.IsNullOrEmpty(pph.FormatString) Then pph.FormatString = ""
                            TakenSize = GiveWidth(tf, New String("8"c, pph.FormatString.Length))

                            If pph.FormatString.Contains(" H") Then
                                Dim tabChars() As String = pph.FormatString.Split(" "c)
                                ' With two parts, Info becomes a macro for the first format, a
                                ' fixed space and a macro for the second. InfoCode is then cleared
                                ' so that the composed Info drives the field. DisplayFormat ends
                                ' up holding the second part's format, and FirstChar 1 with
                                ' NumberOfChar 0 reset any range.
                                If tabChars.Length = 2 Then
                                    'POUR GERER FROM DISTRIB DISTRIB |, FROM TO TO, ...
                                    tf.DisplayFormat = GetDateFormat(tabChars(0))
                                    Dim tfInfo As String = GData.GTextField.MakeMacro(tf.InfoCode, tf.DisplayFormat)
                                    tfInfo &= GData.GTextField.MakeFixedText(" ")
                                    tf.DisplayFormat = GetDateFormat(tabChars(1))
                                    tfInfo &= GData.GTextField.MakeMacro(tf.InfoCode, tf.DisplayFormat)
                                    tf.Info.Value = tfInfo
                                    tf.InfoCode = 0
                                    tf.FirstChar = 1
                                    tf.NumberOfChar = 0
                                Else
                                    tf.DisplayFormat = 0
                                End If
                            Else
                                tf.DisplayFormat = GetDateFormat(pph.FormatString)
                            End If
                        Else
                            TakenSize = GiveWidth(tf, "Example of string")
                            tf.DisplayFormat = 0
                        End If
                    End If
                End If

                ' A "#first.last" suffix overrides the character range only when both parts parse,
                ' first is greater than 0 and last is greater than first. "#3.7" gives FirstChar 3
                ' and NumberOfChar 4, while "#3.3" or "#0.4" leave the earlier values in place.
                ' Overflowing numbers fail TryParse and are ignored.
                If Not String.IsNullOrEmpty(pph.FormatString) AndAlso pph.FormatString.Contains("#") Then


                    Dim carChanges As String = pph.FormatString.Substring(pph.FormatString.IndexOf("#"c) + 1)
                    If carChanges.Length > 2 AndAlso carChanges.Contains(".") Then
                        Dim tabChars() As String = carChanges.Split("."c)
                        Dim iFirst As Integer = 0
                        Dim ilast As Integer = 0
                        If tabChars.Length = 2 AndAlso Integer.TryParse(tabChars(0), iFirst) AndAlso Integer.TryParse(tabChars(1), ilast) AndAlso (iFirst > 0 And ilast > iFirst) Then
                            tf.FirstChar = CShort(iFirst)
                            tf.NumberOfChar = CShort(ilast - iFirst)
                        End If
                    End If
                End If
            End If
        End If
        Return tf
    End Function

    ''' <summary>
    ''' In read-only coder mode, the supplier and UMR variants both become SupplierCode and plain
    ''' KeyCardFormat becomes KeyCardFormatCodeItem. Every other placeholder passes through
    ''' unchanged.
    ''' </summary>
    Private Function CleanKeyCardFormat(ByVal placeHolder As TextPlaceHolderEnum) As TextPlaceHolderEnum
        If placeHolder = TextPlaceHolderEnum.KeyCardFormatCodeSupplier Then
            Return TextPlaceHolderEnum.SupplierCode

        ElseIf placeHolder = TextPlaceHolderEnum.KeyCardFormatCodeUMR Then
            Return TextPlaceHolderEnum.SupplierCode
        ElseIf placeHolder = TextPlaceHolderEnum.KeyCardFormat Then
            Return TextPlaceHolderEnum.KeyCardFormatCodeItem
        Else
            Return placeHolder
        End If
    End Function

    ''' <summary>
    ''' Null or empty text returns 0 without calling PrintContext. Otherwise the result is the width
    ''' of the text at the field's YDim height, with its font and with its device style converted to
    ''' a font style.
    ''' </summary>
    Private Function GiveWidth(ByVal tf As GData.GTextField, ByVal chaine As String) As Single
        If String.IsNullOrEmpty(chaine) Then Return 0
        Dim taille As SizeF = PrintContext.GetTextExtent(chaine, tf.YDim, 0, tf.Font.Value, GGDevice.ConvertGDevStyleToFontStyle(tf.Style))
        Return taille.Width
    End Function

    ''' <summary>
    ''' Returns False only when the lookup or the code generation fails, after tracing the error and
    ''' raising ErrorEvent. Otherwise DefaultPrintingFormat is set and True is returned.
    ''' </summary>
    Private Function ImportPrintMasks(ByVal ContCat As ContractorCatalogue, ByVal Cat As InventoryService.Catalog) As Boolean

        Dim pf As New GData.GPrintingFormat

        Dim col As New GGenericCollection(Of GData.GPrintingFormat)
        Dim extRef As New GBString(GGBasic.FormatId(New GBString(ContCat.CatalogId), New GBString(DEFPRIMAS)))
        ' Nothing marks a lookup error, whose details are read from the data layer's Error. An
        ' empty collection simply means no format exists yet.
        col = GData.GPrintingFormat.FindByExternalRef(extRef)
        If col Is Nothing Then
            GGlobal.Trace.Print(TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
            RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
            Return False
        End If

        If col.Count = 0 Then

            ' The new format takes the company's next printing-format code, which the placeholder
            ' field below also references.
            If Not GData.GCodeGenerator.GetNextPrintingFormatCode(GGlobal.GDTAI.Company, pf.Code.Value) Then
                GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                Return False
            End If

            pf.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
            pf.ExternalRef.Value = extRef.Value
            pf.Label.Value = GGlobal.MMessage.FindMessage(4, 14) & GetBracedText(ContCat.Name)
            pf.OPOSUsage = 0
            pf.PrinterType_Code = 0
            pf.Support_Code.Value = "INDEF"
            pf.XDim = 86
            pf.YDim = 54
            ' The AddNew result is only traced; a failed insert does not stop the field creation
            ' or the assignment of the default.
            Dim res2 As Boolean = pf.AddNew(True)
            GGlobal.Trace.Print(TraceLevel.Verbose, GGlobal.MMessage.FindMessage(4, 32) & " " & pf.Label.Value & " ==> " & res2.ToString)

            ' A single placeholder text field, showing "." at position 1,1 with size 1 by 1, is
            ' saved and linked to the new format through PrintingFormat_Code.
            Dim curField As New GData.GTextField
            curField.Advert_CompanyCode.Value = ""
            curField.Advert_Code.Value = ""
            curField.AutoIncr = 0
            curField.BackColor = 16777215
            curField.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
            curField.DisplayFormat = 0
            curField.Editable.Value = False
            curField.FirstChar = 1
            curField.Font.Value = "Arial"
            curField.Info.Value = "."
            curField.InfoCode = 0
            curField.InfoType = 0
            curField.InternalRef = GGlobal.MyGbasic.GB.InternalRef()
            curField.Label.Value = "Text 1"
            curField.MoreInfo_CompanyCode.Value = ""
            curField.MoreInfo_Code.Value = ""
            curField.NumberOfChar = 0
            curField.PrintingFormat_Code.Value = pf.Code.Value
            curField.Style = 0
            curField.TextColor = 0
            curField.Ticket_CompanyCode.Value = ""
            curField.Ticket_Code.Value = ""
            curField.Ticket_MinUnit.Value = 0
            curField.TicketInfoType = 0
            curField.ULCase = 0
            curField.WritingDirection = 0
            curField.XDim = 1
            curField.XPos = 1
            curField.YDim = 1
            curField.YPos = 1
            curField.AddNew(True)
        ElseIf col.Count = 1 Then
            ' The collection is indexed from 1 here. With more than one match, pf stays the
            ' freshly constructed, unsaved instance.
            pf = col.Item(1)
        End If
        ' Stored at class level so that other members of this partial class can read the format
        ' chosen or created here.
        DefaultPrintingFormat = pf

        Return True

    End Function

    #End Region

End Class
