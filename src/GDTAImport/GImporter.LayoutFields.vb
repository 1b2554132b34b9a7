' Converts a print mask from the inventory catalogue into the layout fields of one printing
' format: text fields, bar code fields and picture fields, each saved with AddNew.
' ImportPrintMasks lays out the mask's own items through ImportLayoutFields and then adds short
' text fields for matching additional products through PrintMaskInAdditionalProduct and
' AddAdditionalProductFields. Text items get their origin from TranslateFrameOrigin and their
' font, colour, style and position from GetFieldProperties, which reads and updates the TakenSize
' and OldStart members. Runs of plain text fields from one mask item are merged into a single
' field by ConcatenateTextFields before being saved, and picture fields are only created when
' FindMoreInfoPhotoCode finds a photo linked to the ticket.
Imports System.Drawing
Imports GACDTA
Imports GBasic
Imports GData
Imports SelraLia
Imports GDevice

Partial Public Class GImporter

#Region "Member for layout position"
#End Region


    ''' <summary>
    ''' Returns True in every case; the mask's own items are written before any additional product
    ''' fields, so both sets of records are added for the same printing format pf in that order.
    ''' </summary>
    Private Function ImportPrintMasks(ByVal ContCat As ContractorCatalogue,
                               ByVal Cat As GWSDTACommon.Catalog,
                               ByVal pm As GWSDTACommon.PrintMask,
                               ByVal product As GWSDTACommon.Product,
                               ByVal ConsumerId As String,
                               ByVal PriceCatId As String,
                               ByVal TicketMediaId As String,
                               ByVal Use As GWSDTACommon.PrintMaskUsageEnum,
                               ByVal Tick As GTicket,
                               ByVal pf As GPrintingFormat) As Boolean
        ImportLayoutFields(ContCat, _
                      Cat, _
                      product, _
                      ConsumerId, _
                      PriceCatId, _
                      TicketMediaId, _
                      Use,
                      pm,
                      pf,
                      Tick)

        ' Runs even when the mask produced no fields, because the additional product text comes
        ' from separate print masks looked up by id in Cat.
        Call PrintMaskInAdditionalProduct(ContCat, Cat, product, ConsumerId, PriceCatId, TicketMediaId, Use, pf)

        Return True
    End Function

    ''' <summary>
    ''' Import the print mask from an additional product that belongs to the product.
    ''' </summary>
    Private Sub PrintMaskInAdditionalProduct(ByVal ContCat As ContractorCatalogue,
                                             ByVal Cat As GWSDTACommon.Catalog,
                                             ByVal product As GWSDTACommon.Product,
                                             ByVal ConsumerId As String,
                                             ByVal PriceCatId As String,
                                             ByVal TicketMediaId As String,
                                             ByVal Use As GWSDTACommon.PrintMaskUsageEnum,
                                             ByVal pf As GPrintingFormat)
        ' Cashier and shelf usages never receive additional product fields; only the remaining
        ' usages continue.
        If Use = InventoryService.PrintMaskUsageEnum.Cashier Or Use = InventoryService.PrintMaskUsageEnum.Shelf Then
            Exit Sub
        End If

        ' Only merchandize products carry AdditionalProductItems, so any other product type ends
        ' here with nothing added.
        If Not TypeOf product Is InventoryService.MerchandizeProduct Then
            Exit Sub
        End If

        Dim oProduct As InventoryService.MerchandizeProduct = DirectCast(product, InventoryService.MerchandizeProduct)


        If Not oProduct.AdditionalProductItems Is Nothing Then
            ' A Nothing array skips the loop through the enclosing If, and an empty array leaves
            ' at once, so both cases add nothing.
            If oProduct.AdditionalProductItems.Length = 0 Then Exit Sub

            For Each oItm As GWSDTACommon.AdditionalProductItemMapItem In oProduct.AdditionalProductItems
                ' Consumer and price category must both match, with Nothing and empty treated as
                ' equal, so an item with no category matches a call with no category.
                If TestStringEqualWithNothing(oItm.Key.ConsumerCategoryId, ConsumerId) AndAlso TestStringEqualWithNothing(oItm.Key.PriceCategoryId, PriceCatId) Then
                    If Not oItm.Value.AdditionalProductItem.PrintMaskMap Is Nothing AndAlso oItm.Value.AdditionalProductItem.PrintMaskMap.Length <> 0 Then
                        For Each oPM As GWSDTACommon.PrintMaskMapItem In oItm.Value.AdditionalProductItem.PrintMaskMap
                            ' Every print mask of the matching item that targets the same ticket
                            ' media is imported, so several masks can add several fields.
                            If TestStringEqualWithNothing(oPM.Value.TicketMediaId, TicketMediaId) Then
                                Call AddAdditionalProductFields(ContCat, Cat, oItm.Value.AdditionalProductItem.ProductId, oPM.Value.PrintMaskId, pf)
                            End If
                        Next
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Add the fields that represent additionnal product fields.
    ''' </summary>
    Private Sub AddAdditionalProductFields(ByVal ContCat As ContractorCatalogue,
                                           ByVal Cat As GWSDTACommon.Catalog,
                                           ByVal productId As String,
                                           ByVal printmaskId As String,
                                           ByVal pf As GPrintingFormat)

        ' The print mask is looked up by id in Cat; an unknown id or a mask without items adds
        ' nothing.
        Dim pm As GWSDTACommon.PrintMask = GetPrintMask(Cat, printmaskId)

        If pm Is Nothing Then Exit Sub

        ' Masks with more than one print mask item are skipped by the length test that follows, so
        ' only a single text zone is ever imported for an additional product.
        If pm.PrintMaskItems Is Nothing Then Exit Sub

        ' should import only text by additionnal product item (maybe only one device creates the price name)
        If pm.PrintMaskItems.Length <> 1 Then Exit Sub

        ' MustBeInTheFirstZone is reset for each text print item, but PlaceHolder and FixText are
        ' declared outside the loops, so a value set by one item is still held when a later item
        ' is handled.
        Dim MustBeInTheFirstZone As Boolean = False

        Dim OrX As Integer = 0
        Dim OrY As Integer = 0
        Dim PlaceHolder As GWSDTACommon.TextPlaceHolderEnum = InventoryService.TextPlaceHolderEnum.NameWithNumberAndSellingUnit
        Dim FixText As String = String.Empty

        ' With the length check above, this loop runs exactly once.
        For Each pit As GWSDTACommon.PrintMaskItem In pm.PrintMaskItems
            MustBeInTheFirstZone = False

            If TypeOf pit Is GWSDTACommon.TextPrintMaskItem Then
                Dim txtmaskitm As GWSDTACommon.TextPrintMaskItem = CType(pit, GWSDTACommon.TextPrintMaskItem)
                If (Not txtmaskitm.TextPrintItems Is Nothing) AndAlso (txtmaskitm.TextPrintItems.Length > 0) Then
                    For i As Integer = 0 To txtmaskitm.TextPrintItems.Length - 1
                        MustBeInTheFirstZone = False

                        If TypeOf txtmaskitm.TextPrintItems(i) Is GWSDTACommon.TextPrintItemPlaceHolder Then
                            Dim tph As GWSDTACommon.TextPrintItemPlaceHolder = DirectCast(txtmaskitm.TextPrintItems(i), GWSDTACommon.TextPrintItemPlaceHolder)
                            ' Only the two short-version placeholders produce a field; any other
                            ' placeholder, and any item that is neither a placeholder nor fixed
                            ' text, is skipped by Continue For.
                            If tph.PlaceHolder = GWSDTACommon.TextPlaceHolderEnum.ShortVersionUseRuleWithSellingUnit Or tph.PlaceHolder = GWSDTACommon.TextPlaceHolderEnum.ShortVersion Then
                                PlaceHolder = tph.PlaceHolder
                                MustBeInTheFirstZone = True
                            Else
                                Continue For
                            End If
                        ElseIf TypeOf txtmaskitm.TextPrintItems(i) Is GWSDTACommon.TextPrintItemFixText Then
                            Dim fx As GWSDTACommon.TextPrintItemFixText = DirectCast(txtmaskitm.TextPrintItems(i), GWSDTACommon.TextPrintItemFixText)
                            ' Fixed text leaves MustBeInTheFirstZone False, which later selects
                            ' the fixed-text info type for this field.
                            FixText = fx.Text
                        Else
                            Continue For
                        End If


                        ' TakenSize -1 marks the next field as the first one in its zone for the
                        ' position logic in GetFieldProperties.
                        Me.TakenSize = -1 ' must be the first field

                        ' The origin is recomputed from the same mask item for every text print
                        ' item, so each field starts from the same corner.
                        Call TranslateFrameOrigin(txtmaskitm,
                            pm,
                            OrX,
                            OrY)

                        ' Index 0 and maxZone 1 are passed, so GetFieldProperties places the field
                        ' at the origin without stacking it after earlier fields.
                        Dim TextField As GTextField = Me.GetFieldProperties(txtmaskitm,
                                                                            0,
                                                                            1,
                                                                            OrX,
                                                                            OrY)

                        ' A missing field stops the whole import of this mask, not only the
                        ' current item.
                        If TextField Is Nothing Then Exit Sub


                        ' the text field must be declared as a more info in the print style 
                        ' to know we have to create it as a MoreInfo string with a product not in the MD parameters

                        Dim ExternalRef As GBString = New GBString(GGBasic.FormatId(New GBString(ContCat.CatalogId), New GBString(productId)))

                        ' Exactly one ticket must match; no match or an ambiguous match ends the
                        ' sub, and fields already added for earlier items stay saved.
                        Dim Tickets As GGenericCollection(Of GData.GTicket) = GData.GTicket.FindByExternalRef(ExternalRef)

                        If Tickets Is Nothing Then Exit Sub
                        If Tickets.Count <> 1 Then Exit Sub

                        ' Reads the single matching ticket at index 1 of the collection.
                        Dim Tick As GData.GTicket = Tickets(1)
                        TextField.Ticket_Code.Value = Tick.Code.Value
                        TextField.Ticket_CompanyCode.Value = Tick.CompanyCode.Value
                        TextField.Ticket_MinUnit.Value = Tick.MinUnit
                        ' ShortVersion maps to the label info type and
                        ' ShortVersionUseRuleWithSellingUnit to the description with use rule;
                        ' fixed text stores the text itself in Info.
                        If MustBeInTheFirstZone Then
                            If PlaceHolder = GWSDTACommon.TextPlaceHolderEnum.ShortVersion Then
                                TextField.TicketInfoType = GData.GDeclaration.ETicketInfoType.ETITLabel
                            Else
                                TextField.TicketInfoType = GData.GDeclaration.ETicketInfoType.DescriptionWithUseRuleAndUC
                            End If
                        Else
                            TextField.TicketInfoType = GData.GDeclaration.ETicketInfoType.ETITFixText
                            TextField.Info.Value = FixText
                            ' After a fixed text the member TakenSize holds that text's width
                            ' instead of -1.
                            Me.TakenSize = GiveWidth(TextField, TextField.Info.Value)
                        End If

                        TextField.PrintingFormat_Code.Value = pf.Code.Value
                        TextField.CompanyCode.Value = pf.CompanyCode.Value
                        TextField.Label.Value = pf.Label.Value

                        ' When no character count came from the format string, the label is cut
                        ' before its first parenthesis: for a label "Cola (0.5l)" the index of "("
                        ' is 5, so 5 characters "Cola " are kept; with no parenthesis IndexOf
                        ' gives -1 and the count goes back to 0.
                        If TextField.NumberOfChar = 0 Then
                            TextField.NumberOfChar = CShort(Tick.Label.Value.IndexOf("("c))
                            If TextField.NumberOfChar = -1 Then
                                TextField.NumberOfChar = 0
                            End If
                        End If


                        TextField.InternalRef = MyGbasic.GB.InternalRef
                        ' Each qualifying text print item is saved immediately, without the
                        ' concatenation applied in ImportLayoutFields.
                        TextField.AddNew(True)


                    Next

                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Return true if the two string are equal
    ''' </summary>
    Private Function TestStringEqualWithNothing(ByVal Str1 As String, ByVal Str2 As String) As Boolean

        ' if string 1 is empty or has a null value
        If String.IsNullOrEmpty(Str1) Then
            ' Nothing and the empty string count as the same value: (Nothing, "") gives True,
            ' ("A", Nothing) gives False.
            If String.IsNullOrEmpty(Str2) Then
                Return True
            End If
            Return False
        End If
        ' first string os not empty or null

        If String.IsNullOrEmpty(Str2) Then
            Return False
        End If

        ' Both strings are non-empty here and are compared with the = operator, so the module's
        ' Option Compare setting decides case sensitivity.
        Return Str1 = Str2
    End Function

    ''' <summary>
    ''' Removes carriage returns and line feeds and turns tabs into spaces: "A" &amp; vbCr &amp;
    ''' vbLf &amp; "B" &amp; vbTab &amp; "C" becomes "AB C". Nothing or empty input gives an empty
    ''' string, while input that is only spaces after the cleanup gives a single space.
    ''' </summary>
    Private Function CleanTextField(ByVal s As String) As String
        If String.IsNullOrEmpty(s) Then Return String.Empty
        Dim t As String = s.Replace(vbCr, String.Empty)
        t = t.Replace(vbLf, String.Empty)
        t = t.Replace(vbTab, " ")

        ' VB Trim only strips spaces, which suffices here because tabs were already turned into
        ' spaces and line breaks removed.
        If String.IsNullOrEmpty(Trim(t)) Then Return " "

        Return t
    End Function


    ''' <summary>
    ''' Import Print Items (no other information on the items than those of print mask are need
    ''' )
    ''' </summary>
    Private Sub ImportLayoutFields(ByVal ContCat As ContractorCatalogue,
                               ByVal Cat As GWSDTACommon.Catalog,
                               ByVal product As GWSDTACommon.Product,
                               ByVal ConsumerId As String,
                               ByVal PriceCatId As String,
                               ByVal TicketMediaId As String,
                               ByVal Use As GWSDTACommon.PrintMaskUsageEnum,
                               ByVal pm As GWSDTACommon.PrintMask,
                               ByVal pf As GPrintingFormat,
                               ByVal Tick As GTicket)

        ' OrX and OrY are shared across all mask items and overwritten by TranslateFrameOrigin for
        ' each text item, so each item uses its own origin.
        Dim PictureField As GPictureField
        Dim OrX As Integer = 0
        Dim OrY As Integer = 0

        ' A mask with no items adds no fields and creates no records.
        If pm.PrintMaskItems IsNot Nothing AndAlso pm.PrintMaskItems.Length > 0 Then

            For Each pit As GWSDTACommon.PrintMaskItem In pm.PrintMaskItems
                If TypeOf pit Is GWSDTACommon.TextPrintMaskItem Then
                    Dim txtmask As GWSDTACommon.TextPrintMaskItem = CType(pit, GWSDTACommon.TextPrintMaskItem)
                    If Not txtmask.TextPrintItems Is Nothing Then
                        If txtmask.TextPrintItems.Length > 0 Then
                            ' The origin is computed once per text mask item; every field produced
                            ' from that item is positioned from it.
                            Call TranslateFrameOrigin(txtmask,
                                pm,
                                OrX,
                                OrY)

                            ' Fields from one mask item are collected first and saved only after
                            ' ConcatenateTextFields has merged them.
                            Dim tflist As List(Of GTextField) = New List(Of GTextField)

                            Dim activate As Boolean
                            ' Resetting TakenSize to -1 for each mask item makes its first field
                            ' start at the zone origin.
                            Me.TakenSize = -1 ' no space allocated
                            ' all fields of a print mask item = 1 zone
                            For i As Integer = 0 To txtmask.TextPrintItems.Length - 1

                                Dim ktxt As GWSDTACommon.TextPrintItem = txtmask.TextPrintItems(i)
                                activate = True

                                ' Items whose condition depends on the presence or value of a text
                                ' are never imported; items with any other condition or with no
                                ' condition are.
                                If ktxt.ConditionSpecified Then
                                    Select Case ktxt.Condition
                                        Case InventoryService.TextPrintItemConditionEnum.TextExist, InventoryService.TextPrintItemConditionEnum.TextNotExist, InventoryService.TextPrintItemConditionEnum.Text

                                            activate = False
                                        Case Else


                                            activate = True

                                    End Select
                                Else

                                    activate = True
                                End If

                                If activate Then
                                    If TypeOf ktxt Is GWSDTACommon.TextPrintItemPlaceHolder Then
                                        Dim kTx As GWSDTACommon.TextPrintItemPlaceHolder = CType(ktxt, GWSDTACommon.TextPrintItemPlaceHolder)
                                        ' A part-number placeholder becomes a bar code field
                                        ' rather than a text field; its position and size are
                                        ' taken from the text field GetFieldProperties would build
                                        ' for it.
                                        If (kTx.PlaceHolder = GWSDTACommon.TextPlaceHolderEnum.PartNumber) Then
                                            Dim fld As GTextField = GetFieldProperties(txtmask,
                                                                                       i,
                                                                                       0,
                                                                                       OrX,
                                                                                       OrY)

                                            ' A left-to-right part number whose XPos lies strictly
                                            ' between 5 and 20 produces nothing at all, neither
                                            ' bar code nor text.
                                            If fld.XPos > 5 And fld.XPos < 20 And fld.WritingDirection = GDevice.GDeclaration.EFieldWritingDirection.EFWDLeftToRight Then
                                                Continue For
                                            End If


                                            ' The bar code inherits direction, dimensions and
                                            ' position from the computed text field, converted to
                                            ' Short.
                                            Dim bc As GData.GBarCodeField = New GData.GBarCodeField()

                                            bc.CompanyCode.Value = GDTAI.Company.Code.Value
                                            bc.Format = GDevice.GDeclaration.EBarCodeFormat.Code_39
                                            bc.Info.Value = String.Empty
                                            bc.InfoCode.Value = GData.GDeclaration.EInfoCode.Code128
                                            bc.InternalRef = MyGbasic.GB.InternalRef
                                            bc.Label.Value = pf.Label.Value
                                            bc.PrintingFormat_Code.Value = pf.Code.Value
                                            bc.Style = GDevice.GDeclaration.EBarCodeStyle.Regular
                                            bc.WritingDirection = fld.WritingDirection
                                            bc.XDim = CShort(fld.XDim)
                                            bc.XPos = CShort(fld.XPos)
                                            bc.YDim = CShort(fld.YDim)
                                            ' A height of 3 or less is raised to 10, so a bar code
                                            ' sized from a small font still gets a usable height.
                                            If bc.YDim <= 3 Then
                                                bc.YDim = 10
                                            End If
                                            bc.YPos = CShort(fld.YPos)
                                            bc.AddNew(True)
                                            ' The part number is fully handled by the bar code, so
                                            ' it is not also added as a text field.
                                            Continue For
                                        End If

                                    End If

                                    ' The remaining text items are built by
                                    ' TranslateTextPrintMaskItem with the item index and total
                                    ' item count so it can place the field within the zone.
                                    Dim pzmask As GTextField = TranslateTextPrintMaskItem(ContCat,
                                                                                             Cat,
                                                                                             txtmask,
                                                                                             i,
                                                                                             txtmask.TextPrintItems.Length,
                                                                                             product, _
                                                                                             ConsumerId, _
                                                                                             PriceCatId, _
                                                                                             OrX,
                                                                                             OrY)

                                    ' Items that yield no field are dropped without affecting the
                                    ' others.
                                    If pzmask Is Nothing Then Continue For
                                    pzmask.CompanyCode.Value = GDTAI.Company.Code.Value
                                    pzmask.PrintingFormat_Code.Value = pf.Code.Value
                                    pzmask.Label.Value = pf.Label.Value
                                    pzmask.InternalRef = MyGbasic.GB.InternalRef
                                    ' Line breaks and tabs are removed from the text before
                                    ' merging, so a concatenated field stays on one line.
                                    pzmask.Info.Value = CleanTextField(pzmask.Info.Value)
                                    tflist.Add(pzmask)

                                End If

                            Next
                            ' tflist is passed ByRef and replaced by the merged list, so the loop
                            ' below saves only the surviving fields; fields folded into a
                            ' predecessor are never added.
                            ConcatenateTextFields(tflist)
                            For Each tf As GTextField In tflist
                                tf.AddNew(True)
                            Next
                        End If
                    End If
                ElseIf TypeOf pit Is GWSDTACommon.BitmapPrintMaskItem Then
                    ' Each bitmap item yields at most one picture field, placed in the same
                    ' swapped axis system as the text fields.
                    Dim bitmask As GWSDTACommon.BitmapPrintMaskItem = CType(pit, GWSDTACommon.BitmapPrintMaskItem)
                    PictureField = New GPictureField
                    PictureField.CompanyCode.Value = GDTAI.Company.Code.Value
                    PictureField.PrintingFormat_Code.Value = pf.Code.Value
                    ' The mask's X becomes the field's YPos, and XPos is measured back from the
                    ' format's XDim: with XDim 200, Location.Y 30 and Size.Y 50, XPos is 200 - 30
                    ' - 50 = 120.
                    PictureField.YPos = Decimal.ToInt16(bitmask.Location.X)
                    PictureField.XPos = Convert.ToInt16(pf.XDim - bitmask.Location.Y - bitmask.Size.Y)
                    PictureField.CompanyCode.Value = GDTAI.Company.Code.Value
                    PictureField.Format_Renamed = GData.GDeclaration.EPictureFormat.EPFJpeg
                    PictureField.InfoCode.Value = ""
                    PictureField.InternalRef = MyGbasic.GB.InternalRef
                    PictureField.Label.Value = pf.Label.Value
                    ' Without a photo linked to the ticket in the price group the picture is
                    ' skipped, because the field needs a MoreInfo code to show.
                    PictureField.MoreInfo_Code.Value = FindMoreInfoPhotoCode(ContCat, Tick, PriceCatId)
                    If PictureField.MoreInfo_Code.Value = "" Then
                        Continue For
                    Else
                        PictureField.MoreInfo_CompanyCode.Value = GDTAI.Company.Code.Value
                    End If
                    ' The bitmap's width and height are stored as zoom values without the axis
                    ' swap applied to the position.
                    PictureField.ZoomY = Decimal.ToInt16(bitmask.Size.Y)
                    PictureField.ZoomX = Decimal.ToInt16(bitmask.Size.X)

                    If Not bitmask.BitmapPrintItem Is Nothing Then
                        If TypeOf (bitmask.BitmapPrintItem) Is GWSDTACommon.BitmapPrintItemPlaceHolder Then
                            Dim bph As GWSDTACommon.BitmapPrintItemPlaceHolder = CType(bitmask.BitmapPrintItem, GWSDTACommon.BitmapPrintItemPlaceHolder)
                            ' Only a LargeImage placeholder is saved; other bitmap items are built
                            ' but never added.
                            If bph.PlaceHolder = GWSDTACommon.BitmapPlaceHolderEnum.LargeImage Then
                                PictureField.AddNew(True)
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' return the origine coordinates of the print item that is supposed to be the first in the zone
    ''' </summary>
    Private Sub TranslateFrameOrigin(ByVal pit As GWSDTACommon.TextPrintMaskItem,
                                     ByVal pm As InventoryService.PrintMask,
                                     ByRef OrX As Integer,
                                     ByRef OrY As Integer)

        ' A missing font counts as size 0, which only affects the angle 0 and unknown-angle cases
        ' below.
        Dim FontSize As Decimal = 0
        If Not pit.Font Is Nothing Then FontSize = pit.Font.Size
        Select Case pit.Angle
            Case 0
                ' Vertical mask coordinates are flipped against the mask height and become the
                ' field's X: height 100, Location.Y 20, font size 10 gives OrX 70. With a Size,
                ' Far alignment uses the box height instead (Size.Y 30 gives 50) and Center
                ' averages box height and font size (100 - 20 - 40/2 = 60).
                OrX = Convert.ToInt32(pm.Height - pit.Location.Y - FontSize)
                If Not pit.Size Is Nothing Then
                    If pit.LineAlignment = InventoryService.StringAlignmentEnum.Far Then
                        OrX = Convert.ToInt32(pm.Height - pit.Location.Y - pit.Size.Y)
                    ElseIf pit.LineAlignment = InventoryService.StringAlignmentEnum.Center Then
                        OrX = Convert.ToInt32(pm.Height - pit.Location.Y - (pit.Size.Y + FontSize) / 2)
                    End If
                End If

                ' The mask's horizontal coordinate becomes the field's Y unchanged.
                OrY = Convert.ToInt32(pit.Location.X)

            Case 90
                ' For a 90 degree item the origin is moved by half the difference between width
                ' and height: height 100, Location (10, 20), Size (40, 10) gives OrX 100 - (20 -
                ' 20 + 5) = 95 and OrY 10 + 20 - 5 = 25. This case and the next two read Size with
                ' no Nothing check, so rotated items must have a Size.
                OrX = Convert.ToInt32(pm.Height - (pit.Location.Y - (pit.Size.X / 2) + (pit.Size.Y / 2)))
                OrY = Convert.ToInt32(pit.Location.X + (pit.Size.X / 2) - (pit.Size.Y / 2))
            Case 180
                ' For 180 degrees the origin is the opposite corner of the box: with the numbers
                ' above OrX is 100 - 20 + 10 = 90 and OrY is 10 + 40 = 50.
                OrX = Convert.ToInt32(pm.Height - pit.Location.Y + pit.Size.Y)
                OrY = Convert.ToInt32(pit.Location.X + pit.Size.X)
            Case 270
                ' For 270 degrees, with the same numbers, OrX is 100 - (20 + 20 + 5) = 55 and OrY
                ' is 10 + 20 = 30.
                OrX = Convert.ToInt32(pm.Height - (pit.Location.Y + (pit.Size.X / 2) + (pit.Size.Y / 2)))
                OrY = Convert.ToInt32(pit.Location.X + (pit.Size.X / 2))
            ' Any other angle is handled exactly like 0 degrees.
            Case Else
                OrX = Convert.ToInt32(pm.Height - pit.Location.Y - FontSize)
                If Not pit.Size Is Nothing Then
                    If pit.LineAlignment = InventoryService.StringAlignmentEnum.Far Then
                        OrX = Convert.ToInt32(pm.Height - pit.Location.Y - pit.Size.Y)
                    ElseIf pit.LineAlignment = InventoryService.StringAlignmentEnum.Center Then
                        OrX = Convert.ToInt32(pm.Height - pit.Location.Y - (pit.Size.Y + FontSize) / 2)
                    End If
                End If

                OrY = Convert.ToInt32(pit.Location.X)
        End Select

        ' Negative origins are clamped to 0 so no field starts outside the format.
        If OrX < 0 Then OrX = 0
        If OrY < 0 Then OrY = 0

    End Sub


#Region "Create More info if necessary"

#Region "Find More info photo"
    ''' <summary>
    ''' Returns the code of the last photo MoreInfo linked to the ticket in the price group, or an
    ''' empty string when no price group or no photo is found.
    ''' </summary>
    Private Function FindMoreInfoPhotoCode(ByVal ContCat As ContractorCatalogue,
                                           ByVal Tick As GTicket,
                                           ByVal PriceCatId As String) As String
        FindMoreInfoPhotoCode = ""

        Dim PriceGroup As GPriceGroup
        Dim MoreInfo As GMoreInfo
        Dim Flg1, Flg2 As GBBoolean
        Dim Payer As GBBoolean
        Dim Delta1, Delta2 As Short
        Dim StartDate As GBDate, stopdate As GBDate

        ' The price group is first looked up by the catalogue id combined with the price category
        ' id through FormatId.
        PriceGroup = Me.GetPriceGroup(New GBString(GGBasic.FormatId(New GBString(ContCat.CatalogId), New GBString(PriceCatId))))
        If PriceGroup Is Nothing Then
            PriceGroup = New GPriceGroup
            ' Without a catalogue-specific group, the company's own price group codes are tried;
            ' if that also fails the result stays empty.
            If Not MyGdata.GD.FindPriceGroup(GDTAI.Company.PriceGroup_CompanyCode, _
                                             GDTAI.Company.PriceGroup_Code, _
                                             PriceGroup) Then
                Exit Function
            End If
        End If

        MoreInfo = New GMoreInfo
        Flg1 = New GBBoolean
        Flg2 = New GBBoolean
        Payer = New GBBoolean
        StartDate = New GBDate
        stopdate = New GBDate

        ' The first and next lookups walk all MoreInfo links of the ticket in this price group,
        ' refilling the same MoreInfo and flag objects on each step.
        If Tick.FindFirstLinkMoreInfoInPG(PriceGroup, _
                                          MoreInfo, _
                                          Flg1, _
                                          Flg2, _
                                          StartDate, _
                                          stopdate, _
                                          Delta1, _
                                          Delta2, _
                                          Payer) Then
            Do
                ' must be a photo
                If MoreInfo.MIType = GData.GDeclaration.EMoreInfoType.EMITPhoto Then
                    ' Each photo found overwrites the previous one, so when several are linked the
                    ' last one wins.
                    FindMoreInfoPhotoCode = MoreInfo.Code.Value
                End If

            Loop While Tick.FindNextLinkMoreInfoInPG(MoreInfo, _
                                         Flg1, _
                                         Flg2, _
                                         StartDate, _
                                         stopdate, _
                                         Delta1, _
                                         Delta2, _
                                         Payer)
        End If

    End Function
#End Region

    ''' <summary>
    ''' concatenate text fields that are IsValid to KeepWithPrevious
    ''' </summary>
    Private Sub ConcatenateTextFields(ByRef tflist As List(Of GTextField))
        ' Zero or one field needs no merging, and the list is left as it is.
        If tflist.Count <= 1 Then Exit Sub
        Dim Newlist As List(Of GTextField) = New List(Of GTextField)
        Dim i As Integer = 0
        ' Each pass starts at index i and either merges a run of qualifying fields or copies one
        ' field, so the loop always advances.
        Do
            Dim ValidCount As Integer = 0
            Dim j As Integer

            ' Counts how many consecutive fields from i qualify for merging; the first
            ' non-qualifying field ends the run.
            For j = i To tflist.Count - 1
                Dim VALUE As GTextField = tflist(j)
                ' A field qualifies only when it has no MoreInfo, advert or ticket code and no
                ' ticket info type, meaning it is plain text or a plain macro.
                If Not (String.IsNullOrEmpty(VALUE.MoreInfo_Code.Value) And _
                        String.IsNullOrEmpty(VALUE.Advert_Code.Value) And _
                        String.IsNullOrEmpty(VALUE.Ticket_Code.Value) And _
                        VALUE.TicketInfoType = GData.GDeclaration.ETicketInfoType.ETITNone) Then

                    Exit For
                End If

                ' Bold customer-name and bold number fields end a run, so they stay separate
                ' fields.
                If VALUE.InfoCode = GData.GDeclaration.EInfoCode.CustomerName_Bold Then
                    Exit For
                End If
                If VALUE.InfoCode = GData.GDeclaration.EInfoCode.Number_Bold Then
                    Exit For
                End If
                ValidCount += 1
            Next

            ' With fields A (fixed "Price "), B (a macro) and C (ticket code set), the run from 0
            ' has two fields, A's Info becomes the fixed text of "Price " followed by B's macro
            ' and i jumps to 2; C then has a run of 0 and is copied alone, giving two fields.
            If ValidCount > 1 Then ' concatenation
                Dim t As String = ""

                For k As Integer = 0 To ValidCount - 1
                    Dim v As GTextField = tflist(i + k)

                    ' A field without an InfoCode contributes its text; any other field
                    ' contributes the macro for its InfoCode and display format.
                    If v.InfoCode = GData.GDeclaration.EInfoCode.EICNone Then
                        ' Text that already starts with "^{" is appended as it is instead of being
                        ' wrapped as fixed text.
                        If v.Info.Value.StartsWith("^{") Then
                            'In made in Switzerland text some fixed text contains DMC macros ^{}
                            t = t & v.Info.Value
                        Else
                            t = t & GTextField.MakeFixedText(v.Info.Value)
                        End If
                    Else
                        t = t & GTextField.MakeMacro(v.InfoCode, v.DisplayFormat)
                    End If

                Next
                ' The merged text goes into the first field of the run, which becomes a plain text
                ' field showing the whole string from character 1.
                With tflist(i)
                    .Info.Value = t
                    .InfoCode = GData.GDeclaration.EInfoCode.EICNone
                    .FirstChar = 1
                    .NumberOfChar = 0
                End With
                Newlist.Add(tflist(i))
                ' The other fields of the run are skipped and never reach Newlist.
                i += ValidCount
            Else
                ' A run of 0 or 1 copies the field unchanged.
                Newlist.Add(tflist(i))
                i += 1
            End If
        Loop Until i >= tflist.Count
        ' Replaces the caller's list, which is why the parameter is ByRef.
        tflist = Newlist
    End Sub

    ''' <summary>
    ''' Unknown alignment values fall back to Near.
    ''' </summary>
    Private Function TransformAlignment(ByVal alignment As InventoryService.StringAlignmentEnum) As System.Drawing.StringAlignment
        Select Case alignment
            Case InventoryService.StringAlignmentEnum.Near
                Return System.Drawing.StringAlignment.Near
            Case InventoryService.StringAlignmentEnum.Center
                Return System.Drawing.StringAlignment.Center
            Case InventoryService.StringAlignmentEnum.Far
                Return System.Drawing.StringAlignment.Far
            Case Else
                Return System.Drawing.StringAlignment.Near
        End Select

    End Function

    ''' <summary>
    ''' Fill the text field with all data
    ''' </summary>
    Private Function GetFieldProperties(ByVal pit As GWSDTACommon.TextPrintMaskItem, _
                                        ByVal index As Integer, _
                                        ByVal maxZone As Integer, _
                                        ByVal OrX As Integer, ByVal OrY As Integer) As GTextField

        ' Starts from white background, black text, style 0 and no auto increment, then overrides
        ' these from the mask item.
        GetFieldProperties = New GTextField
        GetFieldProperties.AutoIncr = 0
        GetFieldProperties.BackColor = RGB(255, 255, 255)
        GetFieldProperties.TextColor = RGB(0, 0, 0)
        GetFieldProperties.Style = 0
        If Not pit.Frame Is Nothing Then
            ' Only pure white or pure black frame and text colours are taken over; any other
            ' colour keeps the defaults.
            If pit.Frame.FrameColor.R = 255 And pit.Frame.FrameColor.G = 255 And pit.Frame.FrameColor.B = 255 Then
                GetFieldProperties.BackColor = RGB(255, 255, 255)
            End If
            If pit.Frame.FrameColor.R = 0 And pit.Frame.FrameColor.G = 0 And pit.Frame.FrameColor.B = 0 Then
                GetFieldProperties.BackColor = RGB(0, 0, 0)
            End If
        End If

        If Not pit.TextColor Is Nothing Then
            If pit.TextColor.R = 255 And pit.TextColor.G = 255 And pit.TextColor.B = 255 Then
                GetFieldProperties.TextColor = RGB(255, 255, 255)
            End If
            If pit.TextColor.R = 0 And pit.TextColor.G = 0 And pit.TextColor.B = 0 Then
                GetFieldProperties.TextColor = RGB(0, 0, 0)
            End If

        End If

        If Not pit.Font Is Nothing Then
            GetFieldProperties.Font.Value = pit.Font.Name


            If Not pit.Font.Style Is Nothing Then
                ' Font styles are summed as flags: bold 2, underline 4, italic 8.
                For Each f As InventoryService.FontStyleEnum In pit.Font.Style
                    If f = InventoryService.FontStyleEnum.Bold Then
                        GetFieldProperties.Style += 2
                    End If
                    If f = InventoryService.FontStyleEnum.Italic Then
                        GetFieldProperties.Style += 8
                    End If
                    If f = InventoryService.FontStyleEnum.Underline Then
                        GetFieldProperties.Style += 4
                    End If
                Next
            End If

            GetFieldProperties.XDim = 0
            ' The height comes from the font size divided by GGlobal.SizeFactor, rounded to one
            ' decimal, while the width is left at 0.
            GetFieldProperties.YDim = Math.Round(Convert.ToDouble(pit.Font.Size) / GGlobal.SizeFactor, 1)
        End If

        ' RGB(0, 0, 0) is 0, so a black background adds 1 to the style: a bold italic field on a
        ' black frame ends with style 11.
        If GetFieldProperties.BackColor = 0 Then
            GetFieldProperties.Style += 1
        End If

        GetFieldProperties.ULCase = GData.GDeclaration.EFieldULCase.EFULCNone

        If Not pit.Size Is Nothing Then
            GetFieldProperties.FrameWidth = Convert.ToDouble(Math.Round(pit.Size.X, 1)) 'To be compatible with Prism Import
            GetFieldProperties.FrameHeight = Convert.ToDouble(Math.Round(pit.Size.Y, 1)) 'To be compatible with Prism Import
        End If
        ' Both alignments are mapped through TransformAlignment, so any unrecognised value becomes
        ' Near.
        GetFieldProperties.Alignment = TransformAlignment(pit.Alignment)
        GetFieldProperties.LineAlignment = TransformAlignment(pit.LineAlignment)
        Dim taken As Double
        ' A "#first.last" format string on the item's first text item sets FirstChar and
        ' NumberOfChar directly; the block below runs when it is missing or cannot be read.
        If Not GetCharNumber(pit, _
                             GetFieldProperties.FirstChar, _
                             GetFieldProperties.NumberOfChar) Then

            ' The width of "WW" is used as a probe: if it exceeds the box width, only one
            ' character is kept, otherwise 0 means no limit.
            taken = GiveWidth(GetFieldProperties, "WW") ' take same space as the number

            GetFieldProperties.FirstChar = 1
            ' if the space taken by the number field is more than one line then it is not a multifield
            ' 2 field in line then .
            If Not pit.Size Is Nothing AndAlso taken > pit.Size.X Then
                GetFieldProperties.NumberOfChar = 1
            Else
                GetFieldProperties.NumberOfChar = 0
            End If

        End If
        ' Each angle sets its writing direction; when maxZone exceeds 1, fields are laid out one
        ' after another along the text axis, the first (TakenSize -1) storing its start in
        ' OldStart and each later one starting at OldStart + TakenSize. The calls in this file
        ' pass maxZone 0 or 1, so they keep the origin as it is.
        If pit.Angle = 90 Then ' The top left corner is upper left
            GetFieldProperties.YPos = OrY
            GetFieldProperties.XPos = OrX
            If maxZone > 1 Then
                GetFieldProperties.Alignment = StringAlignment.Near
                ' Only the 90 degree case also divides the frame width evenly between zones:
                ' Size.X 120 with three zones gives 40 each.
                GetFieldProperties.FrameWidth = pit.Size.X / maxZone
                If TakenSize = -1 Then
                    OldStart = OrX
                Else
                    GetFieldProperties.XPos = OldStart + TakenSize
                    OldStart = GetFieldProperties.XPos
                End If

            End If
            GetFieldProperties.WritingDirection = GDevice.GDeclaration.EFieldWritingDirection.EFWDTopToBottom

        ElseIf pit.Angle = 180 Then ' the top left corner is lower left
            GetFieldProperties.XPos = OrX
            GetFieldProperties.YPos = OrY
            If maxZone > 1 Then
                GetFieldProperties.Alignment = StringAlignment.Near
                If TakenSize = -1 Then
                    OldStart = OrY
                Else
                    GetFieldProperties.YPos = OldStart + TakenSize
                    OldStart = GetFieldProperties.YPos
                End If
            End If
            GetFieldProperties.WritingDirection = GDevice.GDeclaration.EFieldWritingDirection.EFWDRightToLeft
        ElseIf pit.Angle = 270 Then ' the top left corner is lower right
            GetFieldProperties.YPos = OrY
            GetFieldProperties.XPos = OrX
            If maxZone > 1 Then
                GetFieldProperties.Alignment = StringAlignment.Near
                If TakenSize = -1 Then
                    OldStart = OrX
                Else
                    GetFieldProperties.XPos = OldStart + TakenSize
                    OldStart = GetFieldProperties.XPos
                End If
            End If
            GetFieldProperties.WritingDirection = GDevice.GDeclaration.EFieldWritingDirection.EFWDBottomToTop
        Else
            GetFieldProperties.XPos = OrX
            GetFieldProperties.YPos = OrY
            If maxZone > 1 Then
                If TakenSize = -1 Then
                    OldStart = OrY
                Else
                    GetFieldProperties.YPos = OldStart + TakenSize
                    OldStart = GetFieldProperties.YPos
                End If
            End If
            GetFieldProperties.WritingDirection = GDevice.GDeclaration.EFieldWritingDirection.EFWDLeftToRight
        End If

        ' Positions are rounded to one decimal after any zone offset has been added.
        GetFieldProperties.XPos = Math.Round(GetFieldProperties.XPos, 1)
        GetFieldProperties.YPos = Math.Round(GetFieldProperties.YPos, 1)


    End Function

    ''' <summary>
    ''' if the FormaString is like the correct number, extract the first and the number of
    ''' char
    ''' </summary>
    ''' <returns>false if convertion is not possible</returns>
    ''' <remarks>all charaters are positive (they are coded on 7 bits) if the number 
    ''' is superior to 0x7FFF then it is negative</remarks>
    Private Function GetCharNumber(ByVal pit As InventoryService.TextPrintMaskItem, _
                                      ByRef FirstChar As Int16, _
                                      ByRef CharNumber As Int16) As Boolean

        Dim FormatString As String = String.Empty
        ' Only the first text item's format string is read, and only when it starts with "#";
        ' callers pass items with at least one text print item.
        If pit.TextPrintItems IsNot Nothing AndAlso Not String.IsNullOrEmpty(pit.TextPrintItems(0).FormatString) AndAlso pit.TextPrintItems(0).FormatString.StartsWith("#") Then
            If pit.TextPrintItems.Length > 1 Then
                ' A custom format cannot be applied when the item holds several text print items,
                ' so the caller falls back to its default character count.
                GGlobal.Trace.Print(SelraLia.TraceLevel.Info, "Not able to integer Custom Format (multiple fields)")
                Return False
            Else
                ' Everything after the "#" is parsed, so "#3.10" is passed on as "3.10".
                FormatString = pit.TextPrintItems(0).FormatString.Substring(pit.TextPrintItems(0).FormatString.IndexOf("#"c) + 1)
                Return GetCharNumber(FormatString, FirstChar, CharNumber)


            End If
        End If

        ' An item without a usable "#" format gives False and lets the caller choose the character
        ' count.
        Return False
    End Function

    ''' <summary>
    ''' if the FormaString is like the correct number, extract the first and the number of
    ''' char
    ''' </summary>
    ''' <returns>false if convertion is not possible</returns>
    ''' <remarks>all charaters are positive (they are coded on 7 bits) if the number 
    ''' is superior to 0x7FFF then it is negative</remarks>
    Private Function GetCharNumber(ByVal FormatString As String, _
                                   ByRef FirstChar As Int16, _
                                   ByRef CharNumber As Int16) As Boolean
        '1..5
        If FormatString.Length > 2 AndAlso FormatString.Contains(".") Then
            ' Format strings shorter than three characters or without a dot are rejected; the text
            ' must split into exactly two numbers, so "1..5", which splits into three parts,
            ' fails.
            Dim strarray() As String = FormatString.Split(CChar("."))
            ' two number are separated by ..
            Dim value As Short
            If Not (strarray Is Nothing) AndAlso strarray.Length = 2 Then
                ' there must be only one character in the number
                If Short.TryParse(strarray(0), FirstChar) Then
                    value = 0
                    If Short.TryParse(strarray(1), value) Then

                        ' The count includes both ends: "3.10" gives FirstChar 3 and 10 - 3 + 1 =
                        ' 8 characters.
                        CharNumber = CShort(value - FirstChar)
                        ' only keep the positive result
                        If CharNumber >= 0 Then
                            ' A last position below the first, such as "5.2", falls through to
                            ' False with FirstChar and CharNumber already overwritten; the caller
                            ' then resets both.
                            CharNumber = CShort(CharNumber + 1) ' number of char = wsize - firstchar + 1

                            Return True
                        End If
                    End If
                End If

            End If
        End If

        ' Every rejected format string is traced at info level together with the string itself
        ' before False is returned.
        GGlobal.Trace.Print(SelraLia.TraceLevel.Info, "Not able to integer Custom Format (Incorrect number value)" & FormatString)
        Return False

    End Function

#End Region

End Class
