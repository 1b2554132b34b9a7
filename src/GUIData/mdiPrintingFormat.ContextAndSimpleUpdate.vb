Partial Friend Class mdiPrintingFormat
	Inherits System.Windows.Forms.Form
	
	
	'**********************************************************************************************
	' Highlight the text message depending on the bit position.
	' Format : +Text1+Text2...
	'**********************************************************************************************
	Private Sub lstPicture_FormatText1(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles lstPicture.FormatText
		
		Dim Options As Short
		Dim TextMsg As String
		
		' Only column 8 is reformatted. Its value is a bit mask, and each set bit adds "+message".
		' Example: 3 gives "+A+B", and the leading "+" is then dropped to give "A+B". An empty
		' cell is left untouched, and 0 gives an empty string.
		If e.ColIndex = 8 Then
			If e.Value <> "" Then
				' CShort throws if the cell holds non-numeric text.
				Options = CShort(e.Value)
				e.Value = ""
				
				If (Options And 1) = 1 Then e.Value = e.Value & "+" & GGlobal.MMessage.FindMessage(MyDomain, 48)
				If (Options And 2) = 2 Then e.Value = e.Value & "+" & GGlobal.MMessage.FindMessage(MyDomain, 128)
				If e.Value <> "" Then
					TextMsg = e.Value
					TextMsg = Mid(TextMsg, 2)
					e.Value = TextMsg
				End If
			End If
		End If
	End Sub
	
	Private Sub lstSelect_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSelect.SelectedIndexChanged
		UpdateContext()
	End Sub
	
	Private Sub lstSelect_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSelect.DoubleClick
		cmdUnselect.PerformClick()
	End Sub
	
	
	Private Sub UpdateContext()
		Dim OK_OK As Boolean
		
		If (GComboSupport.SelectedIndex = -1) And (GComboUndefine.Visible) Then GComboUndefine.Text = ""
		
		If Simple Then
			cmdSelect.Enabled = lstDispo.Items.Count > 0 And IsOwner
			cmdSelectAll.Enabled = lstDispo.Items.Count > 0 And IsOwner
			
			cmdUnselect.Enabled = lstSelect.Items.Count > 0 And IsOwner
			cmdUnselectAll.Enabled = lstSelect.Items.Count > 0 And IsOwner
			
			' These overwrite the values set just above. The final state of Select and Unselect
			' depends on the current selection, not on the item count.
			cmdSelect.Enabled = lstDispo.SelectedItems.Count > 0 And IsOwner
			cmdUnselect.Enabled = lstSelect.SelectedItems.Count > 0 And IsOwner
			
			cmdDeleteText.Enabled = lstText.VisibleRows > 0 And IsOwner
			cmdCopyText.Enabled = lstText.VisibleRows > 0 And IsOwner
			cmdDeleteBarCode.Enabled = lstBarCode.VisibleRows > 0 And IsOwner
			cmdCopyBarCode.Enabled = lstBarCode.VisibleRows > 0 And IsOwner
			cmdDeletePicture.Enabled = lstPicture.VisibleRows > 0 And IsOwner
			cmdCopyPicture.Enabled = lstPicture.VisibleRows > 0 And IsOwner
			
			' A layout owned by another company is read-only. Every editing control is locked, and
			' the owning company's code is shown instead.
			If Not IsOwner Then
				mskLabel.GEnabled = False
				mskWidth.GEnabled = False
				mskHeight.GEnabled = False
				GComboPrinter.GEnabled = False
				GComboSupport.GEnabled = False
				
				lstDispo.Enabled = False
				lstDispo.BackColor = System.Drawing.SystemColors.Control
				lstSelect.Enabled = False
				lstSelect.BackColor = System.Drawing.SystemColors.Control
				lstBarCode.AllowUpdate = False
				lstPicture.AllowUpdate = False
				lstText.AllowUpdate = False
				cmdNewText.Enabled = False
				cmdInsertText.Enabled = False
				cmdNewBarCode.Enabled = False
				cmdInsertBarCode.Enabled = False
				cmdNewPicture.Enabled = False
				cmdInsertPicture.Enabled = False
				
				lblCompanyCodeValue.Text = CType(Formats.Item(1).CompanyCode, GBasic.GBString).Value
				CType(GEcboOPOSUsage, System.Windows.Forms.Control).Enabled = False
			End If
		End If
		
		' This runs in both modes, while the locking above only runs in Simple mode.
		lblCompanyCode.Visible = Not IsOwner
		lblCompanyCodeValue.Visible = Not IsOwner
		
		
		' Preview requires Simple mode, the config flag, and a printer code from this list.
		' Otherwise the box is also unchecked, so an earlier check does not carry over to an
		' unsupported printer.
		If Simple Then
			If GDataGDGlobal_definst.Gd.GDConfig.NewFontsCodingUnit.Value Then
				Select Case printercode
					
					Case 0, 5, 9, 10, 13, 14, 16, 20, 21, 22, 30, 31
						chkPreview.Enabled = True
						
					Case Else
						chkPreview.Enabled = False
						chkPreview.Checked = False
						
				End Select
				
			Else
				chkPreview.Enabled = False
				chkPreview.Checked = False
				
			End If
		Else
			chkPreview.Enabled = False
			chkPreview.Checked = False
		End If
		
		OK_OK = AllowUpd
		' The checks use And, not AndAlso, so every IsFieldValid call runs even after an earlier
		' one fails. Each label is passed on every update. In non-Simple mode the height, width
		' and label checks always pass.
		OK_OK = OK_OK And GUIGUIGlobal_definst.Gu.IsFieldValid(Trim(mskHeight.Text) <> "" Or Not Simple, lblHeight)
		OK_OK = OK_OK And GUIGUIGlobal_definst.Gu.IsFieldValid(Trim(mskWidth.Text) <> "" Or Not Simple, lblWidth)
		OK_OK = OK_OK And GUIGUIGlobal_definst.Gu.IsFieldValid(Trim(mskLabel.Text) <> "" Or Not Simple, lblLabel)
		' And binds tighter than Or, so this reads as "a support is selected, or (no support is
		' wanted and not Simple)". In Simple mode a support must always be picked.
		OK_OK = OK_OK And GUIGUIGlobal_definst.Gu.IsFieldValid(GComboSupport.SelectedIndex <> -1 Or chkSupport.CheckState = System.Windows.Forms.CheckState.Unchecked And Not Simple, lblSupport)
		OK_OK = OK_OK And IsOwner
		
		' Test does not depend on ownership or on field validity.
		cmdTest.Enabled = AllowUpd And Simple
		cmdOk.Enabled = OK_OK
	End Sub
	
	Private Function UpdateSimple() As Boolean
		Dim b_LblValue As GBasic.GBString
		Dim b_LblSuffix As GBasic.GBString
		Dim j As Integer
		Dim Itm_Depl As GBasic.GItem
		Dim PF As GData.GPrintingFormat
		Dim Background As GData.GBackground
		Dim i As Integer
		Dim OK As Boolean
		Dim FieldCollection() As GData.GTextField
		Dim BarCodeCollection() As GData.GBarCodeField
		Dim PictureCollection() As GData.GPictureField
		
		b_LblValue = New GBasic.GBString
		b_LblSuffix = New GBasic.GBString
		PF = New GData.GPrintingFormat
		b_LblValue = New GBasic.GBString
		
		OK = True
		
		PF = CType(Formats.Item(1), GData.GPrintingFormat)
		PF.Code.Value = lblCodeValue.Text
		PF.CompanyCode.Value = lblCompanyCodeValue.Text
		PF.Label.Value = mskLabel.Text
		' When no printer is bound, PF keeps the printer type it already had.
		If GComboPrinter.BoundText <> "" Then PF.PrinterType_Code = CType(GComboPrinter.BoundText, GDevice.GDeclaration.EPrinterType)
		
		If GComboSupport.SelectedIndex <> -1 Then
			PF.Support_Code.Value = GComboSupport.GetSelectedCode
			' The undefined support is stored under the current user's company. Any other support
			' keeps the company suffix of the selected item.
			If PF.Support_Code.Value = GDataGDGlobal_definst.Gd.UndefinedSupport.Value Then
				PF.Support_CompanyCode.Value = GGlobal.UI.Company.Code.Value
			Else
				PF.Support_CompanyCode.Value = GComboSupport.GetSelectedSuffix
			End If
		Else
			PF.Support_Code.Value = ""
			PF.Support_CompanyCode.Value = ""
		End If
		' CShort throws on empty, non-numeric or out-of-range text. cmdOk is only enabled when
		' these fields are non-empty in Simple mode.
		PF.XDim = CShort(mskWidth.Text)
		PF.YDim = CShort(mskHeight.Text)

		If GEcboOPOSUsage.BoundText <> "" Then
			PF.OPOSUsage = CType(GEcboOPOSUsage.BoundText, GData.GDeclaration.EOPOSUsage)
		Else
			' With no OPOS usage selected, the enum's zero value is stored.
			PF.OPOSUsage = CType(CType(Nothing, GData.GDeclaration.EOPOSUsage), GData.GDeclaration.EOPOSUsage)
		End If

		' This saves the format, then replaces its backgrounds, text, barcode and picture fields
		' by deleting all and adding them again. Each step runs only if the ones before it
		' succeeded. Nothing here undoes an earlier step when a later one fails.
		OK = PF.Update(True)
		
		If OK Then
			OK = PF.DeleteAllBackground(True)
			
			If OK Then
				' Backgrounds are only added again for a nonzero printer type. With type 0 the
				' format is left with none, because they were all deleted just above.
				If PF.PrinterType_Code <> CType(0, GDevice.GDeclaration.EPrinterType) Then
					For j = 0 To lstSelect.Items.Count - 1
						Itm_Depl = CType(lstSelect.Items.Item(j), GBasic.GItem)
						
						b_LblValue.Value = Itm_Depl.Code
						b_LblSuffix.Value = Itm_Depl.Suffix
						
						Background = New GData.GBackground
						' A background is looked up by the item's suffix, the printer type
						' narrowed to Byte, and the item's code.
						OK = GDataGDGlobal_definst.Gd.FindBackground(b_LblSuffix, CType(PF.PrinterType_Code, Byte), b_LblValue, Background)
						'Not cross the company to modify the printing format
						If OK Then OK = PF.AddNewBackground(Background, True)
					Next 
				End If
			End If
		End If
		
		If OK Then
			OK = PF.DeleteAllTextField(True)
			If OK Then
				' Fields are built with the saved format's code so they attach to it.
				FieldCollection = GetTextFields(PF.Code.Value)
				Dim Field As GData.GTextField
				' The first failed AddNew stops this loop. The barcode and picture steps are then
				' skipped as well.
				For	Each Field In FieldCollection
					OK = Field.AddNew(True)
					If Not OK Then Exit For
				Next Field
			End If
		End If
		
		If OK Then
			OK = PF.DeleteAllBarCodeField(True)
			If OK Then
				BarCodeCollection = GetBarcodeFields(PF.Code.Value)
				Dim Field As GData.GBarCodeField
				For	Each Field In BarCodeCollection
					OK = Field.AddNew(True)
					If Not OK Then Exit For
				Next Field
			End If
		End If

		If OK Then
			OK = PF.DeleteAllPictureField(True)
			If OK Then
				' Unlike text and barcode fields, picture fields also depend on the printer type.
				PictureCollection = GetPictureFields(PF.Code.Value, PF.PrinterType_Code)
				Dim Field As GData.GPictureField
				For	Each Field In PictureCollection
					OK = Field.AddNew(True)
					If Not OK Then Exit For
				Next Field
			End If
		End If
		
		UpdateSimple = OK
	End Function
	
	'**********************************************************************************************
	' Pupose : get the list of text fields from the textbox
	'**********************************************************************************************
	Private Function GetTextFields(ByVal PFCode As String) As GData.GTextField()
		Dim col As New System.Collections.Generic.List(Of GData.GTextField)
		Dim b_LblValue As GBasic.GBString
		Dim Value As Double
		Dim lTmp As Integer
		Dim Info As Integer
		Dim TmpColor As Integer
		Dim Ticket As GBasic.GTicketCodeUsage
		Dim Edit As Boolean
		Dim TmpItm_Depl As GBasic.GItem
		
		b_LblValue = New GBasic.GBString
		TmpItm_Depl = New GBasic.GItem
		
		' One field is built per grid row, from 0 to NbrText-1. A non-numeric cell falls back to a
		' default rather than failing.
		For i As Integer = 0 To NbrText - 1
			Dim Field As New GData.GTextField
			
			' Every field is stamped with the current user's company, whatever company the format
			' itself belongs to.
			Field.CompanyCode.Value = GGlobal.UI.Company.Code.Value
			
			'Code of the Output Format
			Field.PrintingFormat_Code.Value = PFCode
			
			b_LblValue.Value = CStr(TXT.Value(i, TL_Label))
			
			Field.Label.Value = b_LblValue.Value

			If Not IsNumeric(TXT.Value(i, TL_XPos)) Then
				Value = 0
			Else
				Value = CDbl(TXT.Value(i, TL_XPos))
			End If
			' Text positions and sizes are kept as Double. Barcode positions and sizes go through
			' CInt to Short, so they are rounded.
			Field.XPos = Value

			If Not IsNumeric(TXT.Value(i, TL_YPos)) Then
				Value = 0
			Else
				Value = CDbl(TXT.Value(i, TL_YPos))
			End If
			Field.YPos = Value

			'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(TXT.Value(i, TL_InfoCode)) Then
				Info = 0
				Field.InfoCode = Info
				Field.MoreInfo_CompanyCode.Value = ""
				Field.MoreInfo_Code.Value = ""
				Field.Advert_CompanyCode.Value = ""
				Field.Advert_Code.Value = ""
				Field.Ticket_CompanyCode.Value = ""
				Field.Ticket_Code.Value = ""
				Field.Ticket_MinUnit.Value = CShort(0)
				Field.TicketInfoType = ETicketInfoType.ETITNone
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				Info = CInt(TXT.Value(i, TL_InfoCode))
				
				' The grid stores one combined index over four lists in a row: 1..NbrRef are
				' reference codes, then NbrMI more-info items, then NbrAd adverts, then tickets.
				' Example with NbrRef=5, NbrMI=3, NbrAd=2: 7 reads ListMoreInfo item 1 (7-1-5), 9
				' reads ListAdvert item 0 (9-1-5-3), and 11 reads ListTicket item 0. Only one
				' source is filled in each branch and the others are cleared.
				If Info <= NbrRef Then
					' ListRef is keyed by the number as text. Str puts a leading space before a
					' positive number, so Trim is needed to match the key.
					Info = CInt(ListRef.Item(Trim(Str(Info))))
					
					Field.InfoCode = Info
					Field.MoreInfo_CompanyCode.Value = ""
					Field.MoreInfo_Code.Value = ""
					Field.Advert_CompanyCode.Value = ""
					Field.Advert_Code.Value = ""
					Field.Ticket_CompanyCode.Value = ""
					Field.Ticket_Code.Value = ""
					Field.Ticket_MinUnit.Value = 0
					Field.TicketInfoType = ETicketInfoType.ETITNone
					
					' A reservation field keeps the grid's type only when it is NAME or CODE, and
					' defaults to NAME otherwise.
					If Info = GData.GDeclaration.EInfoCode.EICOrderNumber Then
						'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						Dim tempVar As Object = TXT.Value(i, TL_TicketInfoType)
						If (tempVar = ETicketInfoType.ETITLabel) OrElse (tempVar = ETicketInfoType.ETITCode) Then
							'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							Field.TicketInfoType = CInt(TXT.Value(i, TL_TicketInfoType))
						Else
							Field.TicketInfoType = ETicketInfoType.ETITLabel
						End If
					ElseIf (Info = GData.GDeclaration.EInfoCode.EICTicketLabel) And (TXT.Value(i, TL_TicketInfoType) = ETicketInfoType.ETITCode) Then 
						Field.TicketInfoType = ETicketInfoType.ETITCode
					End If
					
				ElseIf Info <= (NbrRef + NbrMI) Then
					TmpItm_Depl = CType(ListMoreInfo.Collection.Item(Info - 1 - NbrRef), GBasic.GItem)

					Field.InfoCode = 0
					Field.MoreInfo_CompanyCode.Value = TmpItm_Depl.Suffix
					Field.MoreInfo_Code.Value = TmpItm_Depl.Code
					Field.Advert_CompanyCode.Value = ""
					Field.Advert_Code.Value = ""
					Field.Ticket_CompanyCode.Value = ""
					Field.Ticket_Code.Value = ""
					Field.Ticket_MinUnit.Value = 0
				
					'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					Select Case TXT.Value(i, TL_TicketInfoType)
						Case ETicketInfoType.ETITCode, ETicketInfoType.ETITLabel, ETicketInfoType.TITYP_RES
							'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							Field.TicketInfoType = CInt(TXT.Value(i, TL_TicketInfoType))
						'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						Case ETicketInfoType.TITYP_DRAW_FINISH_DATE, ETicketInfoType.TITYP_DRAW_START_DATE, ETicketInfoType.TITYP_PB_NAME
							'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							Field.TicketInfoType = CInt(TXT.Value(i, TL_TicketInfoType))
						Case Else
							Field.TicketInfoType = ETicketInfoType.ETITNone
					End Select
				
				ElseIf Info <= (NbrRef + NbrMI + NbrAd) Then 
					TmpItm_Depl = CType(ListAdvert.Collection.Item(Info - 1 - NbrRef - NbrMI), GBasic.GItem)

					Field.InfoCode = 0
					Field.MoreInfo_CompanyCode.Value = ""
					Field.MoreInfo_Code.Value = ""
					Field.Advert_CompanyCode.Value = TmpItm_Depl.Suffix
					Field.Advert_Code.Value = TmpItm_Depl.Code
					Field.Ticket_CompanyCode.Value = ""
					Field.Ticket_Code.Value = ""
					Field.Ticket_MinUnit.Value = 0
					Field.TicketInfoType = ETicketInfoType.ETITNone
				Else
					TmpItm_Depl = CType(ListTicket.Collection.Item(Info - 1 - NbrRef - NbrMI - NbrAd), GBasic.GItem)

					Field.InfoCode = 0
					Field.MoreInfo_CompanyCode.Value = ""
					Field.MoreInfo_Code.Value = ""
					Field.Advert_CompanyCode.Value = ""
					Field.Advert_Code.Value = ""
					' The company code, code and minimum unit all come from GTicketCodeUsage,
					' built from the item's suffix and code.
					Ticket = New GBasic.GTicketCodeUsage(TmpItm_Depl.Suffix, TmpItm_Depl.Code)
					Field.Ticket_CompanyCode.Value = Ticket.CompanyCode
					Field.Ticket_Code.Value = Ticket.Code
					Field.Ticket_MinUnit.Value = Ticket.Usage
					Ticket = Nothing
					'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					Field.TicketInfoType = CInt(TXT.Value(i, TL_TicketInfoType))
					' A ticket field always ends with a type other than NONE, because NAME is used
					' when none was chosen.
					If Field.TicketInfoType = ETicketInfoType.ETITNone Then
						Field.TicketInfoType = ETicketInfoType.ETITLabel
					End If
				End If
			End If
			
			' For a null cell, Info keeps whatever value the new field started with.
			If Not IsDBNull(TXT.Value(i, TL_Info)) Then
				b_LblValue.Value = CStr(TXT.Value(i, TL_Info))
				
				Field.Info.Value = b_LblValue.Value
			End If

			'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(TXT.Value(i, TL_WritingDirection)) Then
				lTmp = GDevice.GDeclaration.EFieldWritingDirection.EFWDLeftToRight
			Else
				lTmp = CInt(TXT.Value(i, TL_WritingDirection))
			End If
			Field.WritingDirection = CType(lTmp, GDevice.GDeclaration.EFieldWritingDirection)

			'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(TXT.Value(i, TL_AutoInc)) Then
				lTmp = 0
			Else
				lTmp = CInt(TXT.Value(i, TL_AutoInc))
			End If
			Field.AutoIncr = CShort(lTmp)


			'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(TXT.Value(i, TL_XDim)) Then
				Value = 0
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				Value = CDbl(TXT.Value(i, TL_XDim))
			End If
			Field.XDim = Value

			'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(TXT.Value(i, TL_YDim)) Then
				Value = 0
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				Value = CDbl(TXT.Value(i, TL_YDim))
			End If
			Field.YDim = Value

			'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(TXT.Value(i, TL_ULCase)) Then
				lTmp = 0
			Else
				lTmp = CInt(TXT.Value(i, TL_ULCase))
			End If
			Field.ULCase = CType(lTmp, GData.GDeclaration.EFieldULCase)

			'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(TXT.Value(i, TL_FirstChar)) Then
				lTmp = 1
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				lTmp = CInt(TXT.Value(i, TL_FirstChar))
			End If
			' FirstChar is treated as 1-based, so both 0 and a non-numeric cell become 1.
			If lTmp = 0 Then lTmp = 1
			Field.FirstChar = CShort(lTmp)

			'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(TXT.Value(i, TL_NumberOfChar)) Then
				lTmp = 0
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				lTmp = CInt(TXT.Value(i, TL_NumberOfChar))
			End If
			Field.NumberOfChar = CShort(lTmp)

			'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(TXT.Value(i, TL_DisplayFormat)) Then
				lTmp = 0
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				lTmp = CInt(TXT.Value(i, TL_DisplayFormat))
			End If
			Field.DisplayFormat = CType(lTmp, GData.GDeclaration.EFieldDisplayFormat)

			'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(TXT.Value(i, TL_Style)) Then
				lTmp = 0
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				lTmp = CInt(TXT.Value(i, TL_Style))
			End If
			Field.Style = CShort(lTmp)

			Field.Font.Value = CStr(TXT.Value(i, TL_Font))

			'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(TXT.Value(i, TL_BackColor)) Then
				' The background defaults to white (RGB 255,255,255 = 16777215) and the text
				' colour to black (0), as RGB integers.
				TmpColor = RGB(255, 255, 255)
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				TmpColor = CInt(TXT.Value(i, TL_BackColor))
			End If
			Field.BackColor = TmpColor

			'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(TXT.Value(i, TL_TextColor)) Then
				TmpColor = RGB(0, 0, 0)
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				TmpColor = CInt(TXT.Value(i, TL_TextColor))
			End If
			Field.TextColor = TmpColor

			'UPGRADE_WARNING: Couldn't resolve default property of object TXT.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Edit = CBool(TXT.Value(i, TL_Editable))
			Field.Editable.Value = Edit
	
			col.Add(Field)
		Next 
		
		Return col.ToArray
		
	End Function
	'**********************************************************************************************
	' Pupose : get the list of barcode fields from the grid
	'**********************************************************************************************
	Private Function GetBarcodeFields(ByVal PFCode As String) As GData.GBarCodeField()
		Dim col As New System.Collections.Generic.List(Of GData.GBarCodeField)
		Dim b_LblValue As GBasic.GBString
		Dim lTmp As Integer
		Dim X As Integer

		Dim TmpItm_Depl As GBasic.GItem

		b_LblValue = New GBasic.GBString

		TmpItm_Depl = New GBasic.GItem
		For i As Integer = 0 To NbrBarCode - 1
			Dim Field As New GData.GBarCodeField

			' Every field is stamped with the current user's company, whatever company the format
			' itself belongs to.
			Field.CompanyCode.Value = GGlobal.UI.Company.Code.Value
			
			Field.PrintingFormat_Code.Value = PFCode
			b_LblValue.Value = CStr(BAR.Value(i, BL_Label))
			Field.Label.Value = b_LblValue.Value

			If Not IsNumeric(BAR.Value(i, BL_XPos)) Then
				lTmp = 0
			Else
				' CInt rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4. CShort then
				' throws above 32767.
				lTmp = CInt(BAR.Value(i, BL_XPos))
			End If
			Field.XPos = CShort(lTmp)

			If Not IsNumeric(BAR.Value(i, BL_YPos)) Then
				lTmp = 0
			Else
				lTmp = CInt(BAR.Value(i, BL_YPos))
			End If
			Field.YPos = CShort(lTmp)

			'UPGRADE_WARNING: Couldn't resolve default property of object BAR.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(BAR.Value(i, BL_InfoCode)) Then
				lTmp = 0
				'UPGRADE_WARNING: Couldn't resolve default property of object BAR.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				Field.InfoCode.Value = CStr(lTmp)
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object BAR.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				lTmp = CInt(BAR.Value(i, BL_InfoCode))
				' Only codes up to NbrRefBar are mapped through ListBar. A larger numeric code
				' leaves InfoCode as the new field set it.
				If lTmp <= NbrRefBar Then
					lTmp = CInt(ListBar.Item(Trim(Str(lTmp))))
					'UPGRADE_WARNING: Couldn't resolve default property of object BAR.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					Field.InfoCode.Value = CStr(lTmp)
				End If
			End If

			' For a null cell, Info keeps its initial value, as for text fields.
			If Not IsDBNull(BAR.Value(i, BL_Info)) Then
				b_LblValue.Value = CStr(BAR.Value(i, BL_Info))
				Field.Info.Value = b_LblValue.Value
			End If

			'UPGRADE_WARNING: Couldn't resolve default property of object BAR.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(BAR.Value(i, BL_WritingDirection)) Then
				lTmp = GDevice.GDeclaration.EFieldWritingDirection.EFWDLeftToRight
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object BAR.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				lTmp = CInt(BAR.Value(i, BL_WritingDirection))
			End If
			Field.WritingDirection = CType(lTmp, GDevice.GDeclaration.EFieldWritingDirection)

			'UPGRADE_WARNING: Couldn't resolve default property of object BAR.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(BAR.Value(i, BL_XDim)) Then
				lTmp = 0
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object BAR.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				lTmp = CInt(BAR.Value(i, BL_XDim))
			End If
			Field.XDim = CShort(lTmp)

			'UPGRADE_WARNING: Couldn't resolve default property of object BAR.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(BAR.Value(i, BL_YDim)) Then
				lTmp = 0
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object BAR.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				lTmp = CInt(BAR.Value(i, BL_YDim))
			End If
			Field.YDim = CShort(lTmp)

			'UPGRADE_WARNING: Couldn't resolve default property of object BAR.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(BAR.Value(i, BL_Format)) Then
				lTmp = 0
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object BAR.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				lTmp = CInt(BAR.Value(i, BL_Format))
			End If
			Field.Format = CType(lTmp, GDevice.GDeclaration.EBarCodeFormat)

			'UPGRADE_WARNING: Couldn't resolve default property of object BAR.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Not IsNumeric(BAR.Value(i, BL_Style)) Then
				lTmp = 0
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object BAR.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				lTmp = CInt(BAR.Value(i, BL_Style))
			End If
			Field.Style = CType(lTmp, GDevice.GDeclaration.EBarCodeStyle)
			col.Add(Field)
		Next 

		Return col.ToArray
		
	End Function
End Class
