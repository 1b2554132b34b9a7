Option Strict Off
Option Explicit On

''' <summary>
''' The zones of a single format in the three grids (TXT, BAR, Pic), the lists their information
''' columns choose from, the preview and the save.
''' </summary>
Partial Friend Class mdiPrintingFormat

	''' <summary>
	''' Saves the format (UpdateSimple) or the fields checked for all the selected formats
	''' (UpdateMultiple).
	''' </summary>
	Private Function SavePF() As Boolean
		If Simple Then Return UpdateSimple()
		Return UpdateMultiple()
	End Function

	''' <summary>
	''' Draws the zones as the grids hold them into pictPreview, when the preview is asked for.
	''' </summary>
	Private Sub RefreshPreview()
		If Not Simple Or Not chkPreview.Checked Then Exit Sub
		If Not IsNumeric(mskWidth.Text) Or Not IsNumeric(mskHeight.Text) Then Exit Sub
		Dim PrinterType As GDevice.GDeclaration.EPrinterType = CType(printercode, GDevice.GDeclaration.EPrinterType)
		Dim Preview As New PrintLayoutToBitmap(pictPreview, PrinterType, New System.Drawing.Size(CInt(mskWidth.Text), CInt(mskHeight.Text)), GetTextFields(lblCodeValue.Text), GetPictureFields(lblCodeValue.Text, PrinterType), GetBarcodeFields(lblCodeValue.Text))
		Preview.Refresh()
	End Sub

	''' <summary>
	''' The information a text zone shows is chosen in one numbering over four lists: 1 to NbrRef
	''' are the reference informations (ListRef gives their EInfoCode), then the NbrMI more infos,
	''' the NbrAd adverts and the NbrTI tickets (code followed by the usage in two digits).
	''' </summary>
	Private Sub InitList()
		Dim Row As Integer = 0
		Dim Sql As String

		ListRef = New Collection
		lstText.Columns(TL_InfoCode).ValueItems.Values.Clear()
		lstText.Columns(TL_InfoCode).ValueItems.Translate = True
		For Each Info As GData.GDeclaration.EInfoCode In [Enum].GetValues(GetType(GData.GDeclaration.EInfoCode))
			If Info <> GData.GDeclaration.EInfoCode.EICNone Then
				Row = Row + 1
				ListRef.Add(CInt(Info), Trim(Str(Row)))
				AddInfoItem(lstText, TL_InfoCode, Row, GDataGDGlobal_definst.GD.MMessage.FindMessage(GData.GDeclaration.EGDDomain.ECNCRefInfoLabel, Info))
			End If
		Next
		NbrRef = Row

		ListMoreInfo = GData.GMoreInfo.MakeItemList(GGlobal.UI.Company, True)
		NbrMI = ListMoreInfo.Count
		ListAdvert = GData.GGData.MakeDefaultItemList("Advert", GGlobal.UI.Company, True)
		NbrAd = ListAdvert.Count

		Sql = "SELECT Code, MinUnit, CompanyCode, Label FROM Ticket"
		Sql = Sql & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
		Sql = Sql & " ORDER BY Code, MinUnit, CompanyCode"
		ListTicket = New GBasic.GItemList(True, True)
		Dim RS As GBasic.GMDBResultSet = Nothing
		Dim Nbr As Integer
		If GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Sql, RS, Nbr) Then
			Do While Not RS.EOF
				Dim Code As String = Trim(CStr(RS.rdoColumns("Code").Value))
				Dim Usage As String = Microsoft.VisualBasic.Right("0" & Trim(CStr(RS.rdoColumns("MinUnit").Value)), 2)
				ListTicket.Add(New GBasic.GItem(Code & Usage, Trim(CStr(RS.rdoColumns("CompanyCode").Value)), Code & " " & Usage & " " & Trim(CStr(RS.rdoColumns("Label").Value))))
				RS.MoveNext()
			Loop
			RS.Close()
		End If
		NbrTI = ListTicket.Count

		For Each Item As GBasic.GItem In ListMoreInfo
			Row = Row + 1
			AddInfoItem(lstText, TL_InfoCode, Row, Item.Label)
		Next
		For Each Item As GBasic.GItem In ListAdvert
			Row = Row + 1
			AddInfoItem(lstText, TL_InfoCode, Row, Item.Label)
		Next
		For Each Item As GBasic.GItem In ListTicket
			Row = Row + 1
			AddInfoItem(lstText, TL_InfoCode, Row, Item.Label)
		Next
	End Sub

	''' <summary>
	''' A bar code shows a reference information: 1 to NbrRefBar, ListBar giving its EInfoCode.
	''' </summary>
	Private Sub InitListBar()
		Dim Row As Integer = 0
		ListBar = New Collection
		lstBarCode.Columns(CBARINFO).ValueItems.Values.Clear()
		lstBarCode.Columns(CBARINFO).ValueItems.Translate = True
		For Each Info As GData.GDeclaration.EInfoCode In [Enum].GetValues(GetType(GData.GDeclaration.EInfoCode))
			If Info <> GData.GDeclaration.EInfoCode.EICNone Then
				Row = Row + 1
				ListBar.Add(CInt(Info), Trim(Str(Row)))
				AddInfoItem(lstBarCode, CBARINFO, Row, GDataGDGlobal_definst.GD.MMessage.FindMessage(GData.GDeclaration.EGDDomain.ECNCRefInfoLabel, Info))
			End If
		Next
		NbrRefBar = Row
	End Sub

	Private Sub AddInfoItem(ByVal Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal Col As Short, ByVal Row As Integer, ByVal Label As String)
		Dim ValueItem As New C1.Win.C1TrueDBGrid.ValueItem
		ValueItem.Value = Trim(Str(Row))
		ValueItem.DisplayValue = Label
		Grid.Columns(Col).ValueItems.Values.Add(ValueItem)
	End Sub

	''' <summary>The row number a text zone's information has in InitList's numbering, or "".</summary>
	Private Function TextInfoRow(ByVal Field As GData.GTextField) As Object
		Dim i As Integer
		If Field.InfoCode <> GData.GDeclaration.EInfoCode.EICNone Then
			For i = 1 To NbrRef
				If CInt(ListRef.Item(Trim(Str(i)))) = Field.InfoCode Then Return i
			Next
		ElseIf Field.MoreInfo_Code.Value <> "" Then
			i = ListMoreInfo.SearchItem(Field.MoreInfo_Code.Value, Field.MoreInfo_CompanyCode.Value)
			If i >= 0 Then Return NbrRef + i + 1
		ElseIf Field.Advert_Code.Value <> "" Then
			i = ListAdvert.SearchItem(Field.Advert_Code.Value, Field.Advert_CompanyCode.Value)
			If i >= 0 Then Return NbrRef + NbrMI + i + 1
		ElseIf Field.Ticket_Code.Value <> "" Then
			i = ListTicket.SearchItem(Field.Ticket_Code.Value & Microsoft.VisualBasic.Right("0" & CStr(Field.Ticket_MinUnit.Value), 2), Field.Ticket_CompanyCode.Value)
			If i >= 0 Then Return NbrRef + NbrMI + NbrAd + i + 1
		End If
		Return ""
	End Function

	Private Sub LoadTextField()
		Dim PF As GData.GPrintingFormat = Formats.Item(1)
		Dim Field As New GData.GTextField
		Dim Fields As New List(Of GData.GTextField)
		If PF.FindFirstTextField(Field) Then
			Do
				Fields.Add(Field)
				Field = New GData.GTextField
			Loop While PF.FindNextTextField(Field)
		End If

		NbrText = CShort(Fields.Count)
		TXT.Redim(0, NbrText - 1, 0, 18)
		For i As Integer = 0 To NbrText - 1
			Field = Fields(i)
			TXT.Value(i, TL_Label) = Field.Label.Value
			TXT.Value(i, TL_XPos) = Field.XPos
			TXT.Value(i, TL_YPos) = Field.YPos
			TXT.Value(i, TL_InfoCode) = TextInfoRow(Field)
			TXT.Value(i, TL_TicketInfoType) = CInt(Field.TicketInfoType)
			TXT.Value(i, TL_Info) = Field.Info.Value
			TXT.Value(i, TL_XDim) = Field.XDim
			TXT.Value(i, TL_YDim) = Field.YDim
			TXT.Value(i, TL_WritingDirection) = CInt(Field.WritingDirection)
			TXT.Value(i, TL_DisplayFormat) = CInt(Field.DisplayFormat)
			TXT.Value(i, TL_FirstChar) = Field.FirstChar
			TXT.Value(i, TL_NumberOfChar) = Field.NumberOfChar
			TXT.Value(i, TL_ULCase) = CInt(Field.ULCase)
			TXT.Value(i, TL_Style) = Field.Style
			TXT.Value(i, TL_BackColor) = Field.BackColor
			TXT.Value(i, TL_TextColor) = Field.TextColor
			TXT.Value(i, TL_Editable) = Field.Editable.Value
			TXT.Value(i, TL_AutoInc) = Field.AutoIncr
			TXT.Value(i, TL_Font) = Field.Font.Value
		Next
		TXT.BindToGrid(lstText)
	End Sub

	Private Sub LoadBarCodeField()
		Dim PF As GData.GPrintingFormat = Formats.Item(1)
		Dim Field As New GData.GBarCodeField
		Dim Fields As New List(Of GData.GBarCodeField)
		If PF.FindFirstBarCodeField(Field) Then
			Do
				Fields.Add(Field)
				Field = New GData.GBarCodeField
			Loop While PF.FindNextBarCodeField(Field)
		End If

		NbrBarCode = CShort(Fields.Count)
		BAR.Redim(0, NbrBarCode - 1, 0, 12)
		For i As Integer = 0 To NbrBarCode - 1
			Field = Fields(i)
			BAR.Value(i, BL_Label) = Field.Label.Value
			BAR.Value(i, BL_XPos) = Field.XPos
			BAR.Value(i, BL_YPos) = Field.YPos
			BAR.Value(i, BL_InfoCode) = ""
			For Row As Integer = 1 To NbrRefBar
				If CStr(ListBar.Item(Trim(Str(Row)))) = Trim(Field.InfoCode.Value) Then BAR.Value(i, BL_InfoCode) = Row
			Next
			BAR.Value(i, BL_Info) = Field.Info.Value
			BAR.Value(i, BL_XDim) = Field.XDim
			BAR.Value(i, BL_YDim) = Field.YDim
			BAR.Value(i, BL_WritingDirection) = CInt(Field.WritingDirection)
			BAR.Value(i, BL_Format) = CInt(Field.Format)
			BAR.Value(i, BL_Style) = CInt(Field.Style)
		Next
		BAR.BindToGrid(lstBarCode)
	End Sub

	''' <summary>
	''' A picture zone shows a loaded picture, a more-info picture or a reference picture, in
	''' InitListPicture's numbering.
	''' </summary>
	Private Sub LoadPictureField()
		Dim PF As GData.GPrintingFormat = Formats.Item(1)
		Dim Field As New GData.GPictureField
		Dim Fields As New List(Of GData.GPictureField)
		Dim i As Integer
		If PF.FindFirstPictureField(Field) Then
			Do
				Fields.Add(Field)
				Field = New GData.GPictureField
			Loop While PF.FindNextPictureField(Field)
		End If

		NbrPicture = CShort(Fields.Count)
		Pic.Redim(0, NbrPicture - 1, 0, 12)
		For Row As Integer = 0 To NbrPicture - 1
			Field = Fields(Row)
			Pic.Value(Row, CPICLABEL) = Field.Label.Value
			Pic.Value(Row, CPICXPOS) = Field.XPos
			Pic.Value(Row, CPICYPOS) = Field.YPos
			Pic.Value(Row, CPICINFO) = ""
			If Field.PictureLoaded_Code.Value <> "" Then
				i = ListPict.SearchItem(Field.PictureLoaded_Code.Value, Field.PictureLoaded_CompanyCode.Value)
				If i >= 0 Then Pic.Value(Row, CPICINFO) = i + 1
			ElseIf Field.MoreInfo_Code.Value <> "" Then
				i = ListPictMI.SearchItem(Field.MoreInfo_Code.Value, Field.MoreInfo_CompanyCode.Value)
				If i >= 0 Then Pic.Value(Row, CPICINFO) = NbrPicLoad + i + 1
			Else
				For i = NbrPicLoad + NbrPicMI + 1 To NbrPicLoad + NbrPicMI + NbrPicRef
					If ListPictRef.Item(Trim(Str(i))) = Trim(Field.InfoCode.Value) Then Pic.Value(Row, CPICINFO) = i
				Next
			End If
			Pic.Value(Row, CPICPATH) = Field.Path.Value
			Pic.Value(Row, CPICZOOMX) = Field.ZoomX
			Pic.Value(Row, CPICZOOMY) = Field.ZoomY
			Pic.Value(Row, CPICFORMAT) = CInt(Field.Format_Renamed)
			Pic.Value(Row, CPICSTYLE) = Field.Style
			Pic.Value(Row, CPICROTATION) = Field.Rotation
		Next
		Pic.BindToGrid(lstPicture)
	End Sub

	Private Sub mskWidth_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskWidth.Change, mskHeight.Change
		Modify = True
		UpdateContext()
		RefreshPreview()
	End Sub

	Private Sub GEcboOPOSUsage_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEcboOPOSUsage.Change
		Modify = True
		UpdateContext()
	End Sub

	''' <summary>
	''' With several formats, the OPOS usage is written only when its box is checked, as the other
	''' fields are.
	''' </summary>
	Private Sub chkOPOSUsage_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkOPOSUsage.CheckStateChanged
		Modify = True
		GEcboOPOSUsage.Enabled = chkOPOSUsage.Checked
	End Sub

	Private Sub chkPreview_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkPreview.CheckedChanged
		SplitContainer1.Panel2Collapsed = Not chkPreview.Checked
		If chkPreview.Checked Then
			RefreshPreview()
		Else
			pictPreview.Image = Nothing
		End If
	End Sub

End Class
