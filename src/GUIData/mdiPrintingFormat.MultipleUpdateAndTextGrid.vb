' Converts the picture grid's rows into picture-field objects, applies the ticked bulk edits to
' every format in Formats, and keeps the text grid's backing array TXT in step with cell edits,
' combo picks and dialog buttons. InitListPicture must run before GetPictureFields, because it
' fills ListPict, ListPictMI, ListPictRef and the counts NbrPicLoad, NbrPicMI and NbrPicRef that
' decode the picture combo index. The text grid handlers use lstText.Bookmark as the TXT row, set
' Modify, and call RefreshPreview for columns that change the layout. BeforeColUpdate checks
' numeric columns and writes the old value back into both the grid and TXT when a check fails.
Option Strict Off
Option Explicit On

Imports System.IO.File
Imports System.IO
Imports System.Collections.Generic

Partial Friend Class mdiPrintingFormat
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one GPictureField for each row 0 to NbrPicture - 1 of Pic and returns them in row
    ''' order, so a zero NbrPicture gives an empty array. Every numeric cell that is not numeric,
    ''' blank included, becomes 0, and a number outside the Short range makes CShort throw.
    ''' </summary>
    Private Function GetPictureFields(ByVal pfcode As String, ByVal PrinterType_Code As GDevice.GDeclaration.EPrinterType) As GData.GPictureField()

        Dim oPicture As GData.GPictureField
        Dim PicLabel As New GBasic.GBString
        Dim Row, ItemIndex As Integer
        Dim llItem As New GBasic.GItem
        Dim ocol As New List(Of GData.GPictureField)

        For Row = 0 To NbrPicture - 1

            'create picture field object
            oPicture = New GData.GPictureField
            oPicture.CompanyCode.Value = GGlobal.UI.Company.Code.Value
            oPicture.PrintingFormat_Code.Value = pfcode

            'label
            PicLabel.Value = CStr(Pic.Value(Row, 0))
            oPicture.Label.Value = PicLabel.Value

            'X position
            If Not IsNumeric(Pic.Value(Row, 1)) Then
                ' Non-numeric X falls back to 0. For example, a blank cell gives XPos 0, and "12"
                ' gives 12.
                ItemIndex = 0
            Else
                ItemIndex = CInt(Pic.Value(Row, 1))
            End If
            oPicture.XPos = CShort(ItemIndex)

            'y position
            If Not IsNumeric(Pic.Value(Row, 2)) Then
                ItemIndex = 0
            Else
                ItemIndex = CInt(Pic.Value(Row, 2))
            End If
            oPicture.YPos = CShort(ItemIndex)

            'picture description
            If Not IsNumeric(Pic.Value(Row, 3)) Then
                ' With no picture chosen, all three picture sources are cleared and InfoCode is
                ' "0", so the field links to none of them.
                oPicture.InfoCode.Value = CStr(0)
                oPicture.MoreInfo_CompanyCode.Value = ""
                oPicture.MoreInfo_Code.Value = ""
                oPicture.PictureLoaded_CompanyCode.Value = ""
                oPicture.PictureLoaded_Code.Value = ""
                oPicture.PictureLoaded_PrinterTypeCode.Value = CInt(0)
            Else
                ' An index above the combined count of all three lists matches no branch below and
                ' leaves those fields as the new object set them.
                ItemIndex = CInt(Pic.Value(Row, 3))

                ' The combo index in column 3 covers three lists in one numbering, matching the
                ' values built in InitListPicture. 1 to NbrPicLoad are loaded pictures, the next
                ' NbrPicMI are MoreInfo pictures, and the next NbrPicRef are RefInfo entries. With
                ' 3 loaded and 2 MoreInfo pictures, index 4 reads ListPictMI item 0 (the lists count
                ' from 0) and index 6 reads the first RefInfo entry.
                If ItemIndex <= NbrPicLoad Then
                    'in loaded picture
                    llItem = ListPict.Item(ItemIndex - 1)
                    ' The list item's Suffix holds the picture's company code and its Code holds
                    ' the picture code. The printer type comes from the caller, not from the grid.
                    oPicture.InfoCode.Value = CStr(0)
                    oPicture.MoreInfo_CompanyCode.Value = ""
                    oPicture.MoreInfo_Code.Value = ""
                    oPicture.PictureLoaded_CompanyCode.Value = llItem.Suffix
                    oPicture.PictureLoaded_Code.Value = llItem.Code
                    oPicture.PictureLoaded_PrinterTypeCode.Value = PrinterType_Code

                ElseIf ItemIndex <= NbrPicLoad + NbrPicMI Then
                    'in MoreInfo table
                    llItem = ListPictMI.Item(ItemIndex - NbrPicLoad - 1)
                    oPicture.InfoCode.Value = CStr(0)
                    ' MoreInfo pictures take their company and code from ListPictMI, and the
                    ' loaded-picture fields are blanked.
                    oPicture.MoreInfo_CompanyCode.Value = llItem.Suffix
                    oPicture.MoreInfo_Code.Value = llItem.Code
                    oPicture.PictureLoaded_CompanyCode.Value = ""
                    oPicture.PictureLoaded_Code.Value = ""
                    oPicture.PictureLoaded_PrinterTypeCode.Value = 0

                ElseIf ItemIndex <= NbrPicLoad + NbrPicMI + NbrPicRef Then
                    'in RefInfo table
                    PicLabel.Value = ListPictRef.Item(Trim(Str(ItemIndex)))
                    ' ListPictRef is keyed by the combo value as text, so the lookup returns the
                    ' RefInfo code, not its label. Trim is needed because Str puts a leading space
                    ' before positive numbers: 6 becomes " 6", then "6".
                    oPicture.InfoCode.Value = PicLabel.Value
                    oPicture.MoreInfo_CompanyCode.Value = ""
                    oPicture.MoreInfo_Code.Value = ""
                    oPicture.PictureLoaded_CompanyCode.Value = ""
                    oPicture.PictureLoaded_Code.Value = ""
                    oPicture.PictureLoaded_PrinterTypeCode.Value = 0

                End If
            End If

            'path and filename for pictures loaded from RTF
            If Not IsDBNull(Pic.Value(Row, 4)) Then
                ' Path is written only when the cell is not DBNull; otherwise it keeps the value
                ' the new object started with.
                PicLabel.Value = CStr(Pic.Value(Row, 4))
                oPicture.Path.Value = PicLabel.Value
            End If

            'Zoom X
            If Not IsNumeric(Pic.Value(Row, 5)) Then
                ItemIndex = 0
            Else
                ItemIndex = CInt(Pic.Value(Row, 5))
            End If
            oPicture.ZoomX = CShort(ItemIndex)

            'Zoom Y
            If Not IsNumeric(Pic.Value(Row, 6)) Then
                ItemIndex = 0
            Else
                ItemIndex = CInt(Pic.Value(Row, 6))
            End If
            oPicture.ZoomY = CShort(ItemIndex)

            'Picture format
            If Not IsNumeric(Pic.Value(Row, 7)) Then
                ItemIndex = 0
            Else
                ItemIndex = CInt(Pic.Value(Row, 7))
            End If
            ' The number is one of the format values 0 to 5 that InitListPicture puts in column 7,
            ' cast straight to the enum.
            oPicture.Format_Renamed = CType(ItemIndex, GData.GDeclaration.EPictureFormat)

            'Picture style
            If Not IsNumeric(Pic.Value(Row, 8)) Then
                ItemIndex = 0
            Else
                ItemIndex = CInt(Pic.Value(Row, 8))
            End If
            oPicture.Style = CShort(ItemIndex)

            'Picture rotation
            If Not IsNumeric(Pic.Value(Row, 9)) Then
                ItemIndex = 0
            Else
                ItemIndex = CInt(Pic.Value(Row, 9))
            End If
            oPicture.Rotation = CShort(ItemIndex)

            ocol.Add(oPicture)

        Next

        Return ocol.ToArray()

    End Function

    ''' <summary>
    ''' For each format in Formats, changes only the properties whose check box is ticked, saves the
    ''' format with Update(True), and may then delete its backgrounds. ret is reassigned for each
    ''' format, so the result is the outcome of the last format processed, and an empty Formats
    ''' returns True.
    ''' </summary>
    Private Function UpdateMultiple() As Boolean
        Dim oPrintingFormat As New GData.GPrintingFormat
        Dim oBackground As New GData.GBackground
        Dim ret As Boolean
        Dim OldPrinterCode As Byte
        Dim OldSupportCode As New GBasic.GBString
        Dim OldSupportSuffix As New GBasic.GBString

        ret = True

        For Each oPrintingFormat In Formats


            ' Under Option Strict Off, CheckState is used as a Boolean: Unchecked (0) is False,
            ' and any other state counts as True.
            If chkPrinter.CheckState Then
                OldPrinterCode = oPrintingFormat.PrinterType_Code
                ' The combo text is converted implicitly to the printer type code. The old code is
                ' kept for the background check below.
                oPrintingFormat.PrinterType_Code = GComboPrinter.Text
            End If

            If chkSupport.CheckState Then
                ' Assigne le nouveau code Support
                OldSupportCode.Value = oPrintingFormat.Support_Code.Value
                ' The old support code and company are saved before they are overwritten, so the
                ' later comparison can tell whether they really changed.
                OldSupportSuffix.Value = oPrintingFormat.Support_CompanyCode.Value
                oPrintingFormat.Support_Code.Value = GComboSupport.GetSelectedCode()
                oPrintingFormat.Support_CompanyCode.Value = GComboSupport.GetSelectedSuffix()
            End If

            If chkOPOSUsage.CheckState Then
                ' A blank bound value means no usage was chosen, so 0 is stored.
                If GEcboOPOSUsage.BoundText <> "" Then
                    oPrintingFormat.OPOSUsage = CType(GEcboOPOSUsage.BoundText, GData.GDeclaration.EOPOSUsage)
                Else
                    oPrintingFormat.OPOSUsage = 0
                End If
            End If

            ' And does not short-circuit here, so both sides are evaluated. The size changes only
            ' when the box is ticked and the text is numeric; height goes to YDim and width to
            ' XDim.
            If chkHeight.CheckState And IsNumeric(mskHeight.Text) Then oPrintingFormat.YDim = mskHeight.Text
            If chkWidth.CheckState And IsNumeric(mskWidth.Text) Then oPrintingFormat.XDim = mskWidth.Text

            ' update PrintingFormat
            ret = oPrintingFormat.Update(True)

            'if new background, delete old background
            If ret And chkPrinter.CheckState And (OldPrinterCode <> oPrintingFormat.PrinterType_Code) And chkSupport.CheckState And (OldSupportCode.Value <> oPrintingFormat.Support_Code.Value) And (OldSupportSuffix.Value <> oPrintingFormat.Support_CompanyCode.Value) Then
                ' Backgrounds are deleted only when both boxes are ticked and the printer code,
                ' support code and support company code all differ from before. Changing the
                ' support code but keeping the same company code therefore keeps the backgrounds.
                ret = oPrintingFormat.DeleteAllBackground(True)
            End If

        Next

        oPrintingFormat = Nothing
        Return ret

    End Function

    ''' <summary>
    ''' When focus enters lstSelect, every selection in lstDispo is cleared before the context is
    ''' refreshed.
    ''' </summary>
    Private Sub lstSelect_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSelect.Enter

        Dim ctl As Integer
        'en multi-modification on vire les selections
        For ctl = 0 To lstDispo.Items.Count - 1
            If lstDispo.GetSelected(ctl) = True Then
                lstDispo.SetSelected(ctl, False)
            End If
        Next ctl

        Call UpdateContext()

    End Sub

    ''' <summary>
    ''' Bookmark is the current row and is used as the TXT row index. Display-format and edit
    ''' columns are stored without a preview refresh. Position, size, text and character columns
    ''' refresh the preview. The combo columns are stored in ComboSelect, and the style and colour
    ''' columns in ButtonClick, so they do nothing here.
    ''' </summary>
    Private Sub lstText_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles lstText.AfterColUpdate

        Dim row As Short

        row = lstText.Bookmark

        Select Case e.ColIndex

            Case TCol.DISPLAYFORMAT, TCol.EDIT
                'update array
                TXT.Value(row, e.ColIndex) = lstText.Columns(e.ColIndex).Value
                Modify = True
                Exit Sub

            Case TCol.XPOS, TCol.YPOS, TCol.TEXT, _
                TCol.XDIM, TCol.YDIM, TCol.SENS, TCol.FIRSTCHAR, TCol.NBCHAR
                'value checked in Before updates
                'update array
                TXT.Value(row, e.ColIndex) = lstText.Columns(e.ColIndex).Value
                'modify
                Modify = True

                RefreshPreview()

            Case TCol.INFO, TCol.TICKETTYPE, TCol.CASSE, TCol.STYLE, _
                TCol.BACKCOLOR, TCol.TEXTCOLOR

        End Select

    End Sub

    ''' <summary>
    ''' Ticket type and info picks are stored without a preview. Sens, case and font picks change
    ''' what is drawn, so they also call RefreshPreview.
    ''' </summary>
    Private Sub lstText_ComboSelect(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles lstText.ComboSelect

        Dim row As Integer
        row = lstText.Bookmark

        Select Case e.ColIndex

            Case TCol.TICKETTYPE, TCol.INFO
                'update array
                TXT.Value(row, e.ColIndex) = lstText.Columns(e.ColIndex).Value
                'modify
                Modify = True

            Case TCol.SENS, TCol.CASSE, TCol.FONT
                'update array
                TXT.Value(row, e.ColIndex) = lstText.Columns(e.ColIndex).Value
                'modify
                Modify = True

                RefreshPreview()

        End Select

    End Sub

    ''' <summary>
    ''' Columns 17, 10 and 11 must convert to Short, and columns 1, 2, 6 and 7 to Double. A failed
    ''' conversion raises an error that jumps to HError. A blank cell exits early and is accepted as
    ''' it is. After conversion, columns 1, 2, 6, 7 and 11 must not be negative, and column 10 must
    ''' be at least 1. Column 17 has no range check.
    ''' </summary>
    Private Sub lstText_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles lstText.BeforeColUpdate

        Dim row As Integer
        Dim checkShort As Short
        Dim checkDouble As Double

        On Error GoTo HError

        ' For example, typing "40000" in column 10 overflows CShort, and "abc" in column 2 fails
        ' CDbl; both jump to HError.
        If e.ColIndex = 17 Or e.ColIndex = 10 Or e.ColIndex = 11 Then
            'integer
            If lstText.Columns(e.ColIndex).Value = "" Then Exit Sub
            checkShort = CShort(lstText.Columns(e.ColIndex).Value)
        ElseIf e.ColIndex = 1 Or e.ColIndex = 2 Or e.ColIndex = 6 Or e.ColIndex = 7 Then
            If lstText.Columns(e.ColIndex).Value = "" Then Exit Sub
            checkDouble = CDbl(lstText.Columns(e.ColIndex).Value)
        End If

        'validation
        If e.ColIndex = 1 AndAlso lstText.Columns(e.ColIndex).Value < 0 Then GoTo HError
        If e.ColIndex = 2 AndAlso lstText.Columns(e.ColIndex).Value < 0 Then GoTo HError
        If e.ColIndex = 7 AndAlso lstText.Columns(e.ColIndex).Value < 0 Then GoTo HError
        If e.ColIndex = 6 AndAlso lstText.Columns(e.ColIndex).Value < 0 Then GoTo HError
        If e.ColIndex = 11 AndAlso lstText.Columns(e.ColIndex).Value < 0 Then GoTo HError
        ' A value of 0 in column 10 is rejected, while 0 is accepted in the other checked columns.
        If e.ColIndex = 10 AndAlso lstText.Columns(e.ColIndex).Value < 1 Then GoTo HError

        Exit Sub

HError:
        'reset value
        row = lstText.Bookmark
        ' The old value is restored in both the grid cell and TXT so that the two stay in
        ' agreement.
        lstText.Columns(e.ColIndex).Value = e.OldValue
        TXT.Value(row, e.ColIndex) = e.OldValue

    End Sub

    ''' <summary>
    ''' The style button opens the style dialog with TXT, the row and column 13. The colour buttons
    ''' put the picked colour into TXT columns 14 and 15. Modify is set and the grid refreshed even
    ''' when a dialog is cancelled. Any other column skips all three steps.
    ''' </summary>
    Private Sub lstText_ButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles lstText.ButtonClick

        Dim row As Integer
        Dim IsInvalid As Boolean

        row = lstText.Bookmark
        IsInvalid = False

        'for style foreground and background color, choose color
        Select Case e.ColIndex
            Case TCol.STYLE 'Attributes
                Dim styleForm As New frmPrintingFormatStyle
                styleForm.Z = TXT
                styleForm.row = CShort(row)
                styleForm.col = 13
                styleForm.FieldType = GDevice.GDeclaration.EFieldType.lblEtiquette
                styleForm.ShowDialog()
                styleForm.Dispose()


            Case TCol.BACKCOLOR 'Background Color
                TXT.Value(row, 14) = ChooseColor(CInt(TXT.Value(row, 14)))

            Case TCol.TEXTCOLOR 'Foreground Color
                TXT.Value(row, 15) = ChooseColor(CInt(TXT.Value(row, 15)))

            Case Else
                IsInvalid = True
        End Select

        If IsInvalid = False Then
            Modify = True
            lstText.Refresh()
            RefreshPreview()
        End If

    End Sub

    ''' <summary>
    ''' Colours are kept as OLE colour integers and converted to and from Color for the dialog. On
    ''' Cancel, or any result other than OK, the value passed in is returned unchanged.
    ''' </summary>
    Private Function ChooseColor(ByVal currentColor As Integer) As Integer

        Dim mdChooseColor As New System.Windows.Forms.ColorDialog

        '  Initialise the Color dialog
        mdChooseColor.Color = System.Drawing.ColorTranslator.FromOle(currentColor)
        mdChooseColor.SolidColorOnly = True

        ' If they click Cancel then get out
        Select Case mdChooseColor.ShowDialog()
            Case Windows.Forms.DialogResult.OK
                Return System.Drawing.ColorTranslator.ToOle(mdChooseColor.Color)
            Case Else
                Return currentColor
        End Select

    End Function

    ''' <summary>
    ''' The context is updated only when a row is current (Row is not -1) and the current company
    ''' matches the company code of Formats.Item(1).
    ''' </summary>
    Private Sub lstText_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstText.Click

        'display the picture when the user clicks in the text list

        If lstText.Row <> -1 And GGlobal.UI.Company.Code.Value = CType(Formats.Item(1).CompanyCode, GBasic.GBString).Value Then
            Call UpdateContext()
        End If

    End Sub

    ''' <summary>
    ''' Columns 14 and 15 are painted with the colour stored in the cell. FormatText blanks their
    ''' text, so only the colour shows.
    ''' </summary>
    Private Sub lstText_FetchCellStyle1(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles lstText.FetchCellStyle

        'color
        If e.Col = 14 Then e.CellStyle.BackColor = System.Drawing.ColorTranslator.FromWin32(lstText.Columns(e.Col).CellValue(e.Row))
        If e.Col = 15 Then e.CellStyle.BackColor = System.Drawing.ColorTranslator.FromWin32(lstText.Columns(e.Col).CellValue(e.Row))

    End Sub

    ''' <summary>
    ''' Column 13 holds style bit flags: 1 bold, 2 underline, 4 italic, 8 double height and 16
    ''' double width. Each set flag appends "+" and its message text, and the leading "+" is removed
    ''' at the end. For example, value 5 gives message 48, "+", then message 46. Value 0 gives an
    ''' empty string.
    ''' </summary>
    Private Sub lstText_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles lstText.FormatText

        'Display Style
        If e.ColIndex = 13 Then

            If CStr(e.Value) <> "" Then

                Dim value As Short
                value = CShort(e.Value)
                e.Value = ""

                ' Underline is tested first, so it is listed before bold even though bold has the
                ' lower bit.
                If (value And 2) = 2 Then 'underline
                    e.Value = CStr(e.Value) & "+" & GGlobal.MMessage.FindMessage(MyDomain, 45)
                End If

                If (value And 1) = 1 Then 'bold
                    e.Value = CStr(e.Value) & "+" & GGlobal.MMessage.FindMessage(MyDomain, 48)
                End If

                If (value And 4) = 4 Then 'italic
                    e.Value = CStr(e.Value) & "+" & GGlobal.MMessage.FindMessage(MyDomain, 46)
                End If

                If (value And 8) = 8 Then 'double height
                    e.Value = CStr(e.Value) & "+" & GGlobal.MMessage.FindMessage(MyDomain, 47)
                End If

                If (value And 16) = 16 Then 'double width
                    e.Value = CStr(e.Value) & "+" & GGlobal.MMessage.FindMessage(MyDomain, 49)
                End If

                If CType(e.Value, String) <> "" Then
                    Dim temp As String = CStr(e.Value)
                    ' Mid from position 2 drops the first character, which is always the "+" added
                    ' by the first set flag.
                    temp = Mid(temp, 2) ' delete first '+'
                    e.Value = temp
                End If

            End If

        End If

        'Foreground et Background color
        If e.ColIndex = 14 Then
            ' The colour columns show no text, only the cell colour set in FetchCellStyle.
            e.Value = ""
        End If
        If e.ColIndex = 15 Then
            e.Value = ""
        End If

    End Sub

    ''' <summary>
    ''' Any edit of the label marks the format as modified and refreshes the context.
    ''' </summary>
    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change

        'modify
        Modify = True

        UpdateContext()

    End Sub

    ''' <summary>
    ''' Fills the column 3 picture combo with a blank item and then one numbered item per entry.
    ''' Loaded pictures come first (only when a printer is chosen), then MoreInfo pictures of type
    ''' 3, then RefInfo entries of type 6. The numbering runs on across all three lists. It also
    ''' fills ListPict, ListPictMI, ListPictRef and their counts for GetPictureFields, and adds the
    ''' picture format items to column 7.
    ''' </summary>
    Private Sub InitListPicture()

        Dim Sqlstr As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Row As Short
        Dim ValueItem As C1.Win.C1TrueDBGrid.ValueItem
        Dim tempLabel As String
        Dim ret As Boolean = True

        ListPictRef = New GBasic.GCollectionString
        'picture loaded
        ListPict = New GBasic.GItemList(True, True)
        'more info picture
        ListPictMI = New GBasic.GItemList(True, True)
        ' NbrPicLoad is reset so that, with no printer chosen, MoreInfo numbering starts at 1.
        NbrPicLoad = 0


        With lstPicture.Columns(3).ValueItems
            ValueItem = New C1.Win.C1TrueDBGrid.ValueItem
            ValueItem.Value = ""
            ValueItem.DisplayValue = ""
            .Values.Add(ValueItem)
        End With


        ' A bound value of "0" means no printer, so no loaded pictures are listed.
        If GComboPrinter.BoundText <> "0" Then

            'build string
            Sqlstr = "SELECT Code, CompanyCode, Label FROM PictureLoaded"
            Sqlstr = Sqlstr & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
            ' Val, Str and Trim turn the bound text into a bare number. For example, "2" becomes "
            ' 2" and then "2".
            Sqlstr = Sqlstr & " AND PrinterType_Code=" & Trim(Str(Val(GComboPrinter.BoundText)))
            Sqlstr = Sqlstr & " ORDER BY Code, CompanyCode"

            'fill list
            ListPict = GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, Sqlstr, "Code", "CompanyCode", "Label")

            'load pictures
            NbrPicLoad = ListPict.Count

            With lstPicture.Columns(3).ValueItems
                'loop and build the value item of the combo
                For Row = 1 To CShort(NbrPicLoad)

                    'get label
                    ValueItem = New C1.Win.C1TrueDBGrid.ValueItem
                    ' Item values "1" to NbrPicLoad match the ItemIndex - 1 lookup in ListPict
                    ' done by GetPictureFields.
                    ValueItem.Value = Trim(Str(Row))
                    ValueItem.DisplayValue = ListPict.Item(Row - 1).Label
                    .Values.Add(ValueItem)

                Next

            End With


        End If

        'build string
        Sqlstr = "SELECT Code, CompanyCode, Label"
        Sqlstr = Sqlstr & " FROM  MoreInfo"
        Sqlstr = Sqlstr & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        Sqlstr = Sqlstr & " AND Type=" & CStr(3)
        Sqlstr = Sqlstr & " ORDER BY Code, CompanyCode"

        'fill list
        ListPictMI = GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, Sqlstr, "Code", "CompanyCode", "Label")

        'load pictures
        NbrPicMI = ListPictMI.Count

        If ret Then

            With lstPicture.Columns(3).ValueItems
                'loop and build the value item of the combo
                For Row = CShort(NbrPicLoad + 1) To CShort(NbrPicLoad + NbrPicMI)

                    'get label
                    ValueItem = New C1.Win.C1TrueDBGrid.ValueItem
                    ValueItem.Value = Trim(Str(Row))
                    ' Row NbrPicLoad + 1 maps to ListPictMI item 0, the same offset
                    ' GetPictureFields subtracts.
                    ValueItem.DisplayValue = ListPictMI.Item(Row - NbrPicLoad - 1).Label
                    .Values.Add(ValueItem)

                Next

            End With

        End If

        'demonic pictures
        'build string
        Sqlstr = "SELECT Code, Label FROM RefInfo WHERE Type=" & CStr(6)

        'fill collection
        ret = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Sqlstr, rs, NbrPicRef)

        ' Only when the query succeeds are the RefInfo rows read and the result set closed.
        If ret Then

            With lstPicture.Columns(3).ValueItems
                'loop and build the value item of the combo
                For Row = CShort(NbrPicLoad + NbrPicMI + 1) To CShort(NbrPicLoad + NbrPicMI + NbrPicRef)

                    'get code
                    ValueItem = New C1.Win.C1TrueDBGrid.ValueItem
                    tempLabel = Trim(CStr(rs.rdoColumns("Code").Value))
                    ' The RefInfo code is stored under the combo value as its key, which
                    ' GetPictureFields uses to look it up. The result set is advanced once per
                    ' combo item, so NbrPicRef rows are read.
                    ListPictRef.Add(tempLabel, Trim(Str(Row)))

                    'get label
                    ValueItem.Value = Trim(Str(Row))
                    ValueItem.DisplayValue = rs.rdoColumns("Label").Value
                    .Values.Add(ValueItem)

                    rs.MoveNext()
                Next
            End With

            'close the resultset
            rs.Close()

        End If


        'RTF Pictures
        With lstPicture.Columns(7).ValueItems
            'Unknown
            ValueItem = New C1.Win.C1TrueDBGrid.ValueItem
            ' Values 0 to 5 are the numbers that GetPictureFields casts to EPictureFormat, with 0
            ' for unknown. The display text comes from message domain 172; the other entries add a
            ' "*." prefix to it.
            ValueItem.Value = CStr(0)
            ValueItem.DisplayValue = GGlobal.MMessage.FindMessage(172, 0)
            .Values.Add(ValueItem)

            'BMP (Bitmap)
            ValueItem = New C1.Win.C1TrueDBGrid.ValueItem
            ValueItem.Value = CStr(1)
            ValueItem.DisplayValue = "*." & GGlobal.MMessage.FindMessage(172, 1)
            .Values.Add(ValueItem)

            'JPEG
            ValueItem = New C1.Win.C1TrueDBGrid.ValueItem
            ValueItem.Value = CStr(2)
            ValueItem.DisplayValue = "*." & GGlobal.MMessage.FindMessage(172, 2)
            .Values.Add(ValueItem)

            'WMF (windows metafile)
            ValueItem = New C1.Win.C1TrueDBGrid.ValueItem
            ValueItem.Value = CStr(3)
            ValueItem.DisplayValue = "*." & GGlobal.MMessage.FindMessage(172, 3)
            .Values.Add(ValueItem)

            'ICO (icon)
            ValueItem = New C1.Win.C1TrueDBGrid.ValueItem
            ValueItem.Value = CStr(4)
            ValueItem.DisplayValue = "*." & GGlobal.MMessage.FindMessage(172, 4)
            .Values.Add(ValueItem)

            'EMF (enhanced metafile)
            ValueItem = New C1.Win.C1TrueDBGrid.ValueItem
            ValueItem.Value = CStr(5)
            ValueItem.DisplayValue = "*." & GGlobal.MMessage.FindMessage(172, 5)
            .Values.Add(ValueItem)

        End With

    End Sub
End Class
