' Sets up the edit form for one extra-information definition and reacts to the user's edits. The
' load routines (LoadCombo, LoadIcon, LoadMessage) fill the lookup lists, the icon and the
' translated captions, and they branch on Create and on the record's current type. Almost every
' field event marks the form as modified through Modify and then calls UpdateContext, so the rest
' of the form sees one shared dirty flag. UpdateLanguageLabels rewrites the localized names in one
' transaction, and cmdConstraint_Click offers ready-made regular expressions for the constraint
' field.
Imports System.Windows.Forms
Imports GBasic
Imports GBasic.GB
Imports GBasic.GGBasic
Imports GData
Imports GData.GData
Imports GData.GDeclaration
Imports GUI.GDeclaration
Imports GUI.GGUIDglobal
Imports GUI.GGUIDtranslator
Imports GUI.GUI
Imports GUI.GGUIDconfiguration

Partial Friend Class mdiMoreInfo
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Message numbers looked up with MMessage.FindMessage under EMessage.EMoreInfo. Members with
	''' no explicit value continue from the one before, so ETitleNew is 1, ELlblFormat is 12 and
	''' ELblPersonalData is 29. Inserting or reordering members shifts every later lookup.
	''' </summary>
	Private Enum ELabel
		ETitle = 0
		ETitleNew
		ELTabCar = 3
		ELTabCon = 4
		ELlblMaxLength = 6
		ELlblMinLength = 7
		ELlblListRef = 8
		ELlblProcessType = 9
		ELlblType = 11
		ELlblFormat
		ELlblMaxValue
		ELlblMinValue
		ELlblConstraintType
		ELlblConstraint
		ELchkBooleanChecked
		ELchkEditFree
		ELchkMultiLine
		ELchkInfoSys
		ELchkVisible
		ELfraDefault
		ENoInList
		EErrorDefaultTitle
		ELblCalRef
		EErrorDefaultWithConstraints
		EConstraintFormat
		EConstraintRegExpr
		ELblPersonalData
	End Enum
	
	''' <summary>
	''' Values serve two roles: message numbers under EMessage.EMoreInfoRegExpr, and item codes that
	''' cmdConstraint_Click compares to find out which pattern was picked.
	''' </summary>
	Private Enum ERegExprLabel
		RegExprAddress
		RegExprKeyCardNumber
	End Enum
	
	''' <summary>
	''' Item codes for the two entries of comboFormatType, Format (0) and RegExpr (1).
	''' </summary>
	Private Enum EConstraintType
		Format
		RegExpr
	End Enum
	
	''' <summary>
	''' Fills the list, calendar, type and process combos, then the constraint-kind combo. MoreInfo
	''' is read whenever Create is False, so it must already be set for an existing record.
	''' </summary>
	Private Sub LoadCombo()
		Dim QuerySelect As String
		
		'
		'  Liste combo info
		'
		QuerySelect = "SELECT Code, CompanyCode, Label"
		QuerySelect = QuerySelect & " FROM InfoList"
		' Limits the list choices to the company codes that UI.Company returns as an SQL
		' condition. The calendar query below uses the same filter.
		QuerySelect = QuerySelect & " WHERE CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True)
		QuerySelect = QuerySelect & " ORDER BY Code, CompanyCode"
		gComboList.SetItemList(GGData.MakeItemList(True, UI.Company.IsOtherConfigSuppliers, QuerySelect, "Code", "CompanyCode", "Label"))

		'
		'  Liste combo Calendrier (à utiliser avec la grille)
		'
		QuerySelect = " SELECT Code, CompanyCode, Label"
		QuerySelect = QuerySelect & " FROM Calendar"
		QuerySelect = QuerySelect & " WHERE CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True)
		' Only calendars of the list type are offered.
		QuerySelect = QuerySelect & " AND Type= " & CInt(GData.GDeclaration.ECalendarType.CalendarList)
		QuerySelect = QuerySelect & " ORDER BY Code, CompanyCode"
		gComboCalendar.SetItemList(GGData.MakeItemList(True, UI.Company.IsOtherConfigSuppliers, QuerySelect, "Code", "CompanyCode", "Label"))

		'*******************************************************
		' Si on est sur un JP III on peut faire des type Booléen
		'*******************************************************
		Dim strType As String = " Code IN("
		' When IsNewCashDesk is true, Address, City and State are offered as normal types.
		' KeyCardNumber is added only when an existing record already has that type, so it can
		' still be shown but is never offered for a new record.
		If GGBasic.IsNewCashDesk Then
			strType = strType & CInt(EMoreInfoType.EMITAddress) & "," & CInt(EMoreInfoType.EMITCity) & "," & CInt(EMoreInfoType.EMITState) & "," & CInt(EMoreInfoType.EMITList) & "," & CInt(EMoreInfoType.EMITInteger) & "," & CInt(EMoreInfoType.EMITDateTime) & "," & CInt(EMoreInfoType.EMITBoolean) & "," & CInt(EMoreInfoType.EMITText) & "," & CInt(EMoreInfoType.EMITShow)
			If Not Create Then
				If MoreInfo.MIType = EMoreInfoType.EMITKeyCardNumber Then
					strType = strType & "," & CInt(MoreInfo.MIType)
				End If
			End If
		Else
			strType = strType & CInt(EMoreInfoType.EMITList) & "," & CInt(EMoreInfoType.EMITInteger) & "," & CInt(EMoreInfoType.EMITDateTime) & "," & CInt(EMoreInfoType.EMITBoolean) & "," & CInt(EMoreInfoType.EMITText) & "," & CInt(EMoreInfoType.EMITShow)
			' Otherwise only six base types are offered. An existing record of type Address, City,
			' State or KeyCardNumber gets its own code appended, for example base codes plus City,
			' so its current value still resolves in the combo.
			If Create = False Then
				If MoreInfo.MIType = EMoreInfoType.EMITAddress Or MoreInfo.MIType = EMoreInfoType.EMITCity Or MoreInfo.MIType = EMoreInfoType.EMITState Or MoreInfo.MIType = EMoreInfoType.EMITKeyCardNumber Then
					strType = strType & "," & CInt(MoreInfo.MIType)
				End If
			End If
		End If
		GEComboType.CodeLimit = strType & ")"
		'*********************************
		GEComboType.OrderBy = "Label"
		GEComboType.Language = GBasicGBGlobal_definst.GB.Language
		GEComboType.DatabaseName = UI.MDataBaseName
		GEComboType.Domain = EUIDataDomain.EUIDDEMoreInfoType
		
		GEComboProcess.Language = GBasicGBGlobal_definst.GB.Language
		GEComboProcess.DatabaseName = UI.MDataBaseName
		GEComboProcess.Domain = EUIDataDomain.EUIDDEMoreInfoProcess
		
		' Both constraint items are created once and kept in fields. Later calls reuse the same
		' instances, so selecting constraintFormatItem by reference keeps working after
		' Items.Clear.
		If constraintFormatItem Is Nothing Then
			constraintFormatItem = New GItem(CInt(EConstraintType.Format), "", MMessage.FindMessage(EMessage.EMoreInfo, ELabel.EConstraintFormat))
		End If
		If constraintRegExpr Is Nothing Then
			constraintRegExpr = New GItem(CInt(EConstraintType.RegExpr), "", MMessage.FindMessage(EMessage.EMoreInfo, ELabel.EConstraintRegExpr))
		End If
		comboFormatType.Items.Clear()
		comboFormatType.Items.Add(constraintFormatItem)
		' The regular-expression kind is always offered when IsNewCashDesk is true. Otherwise it
		' appears only for an existing record that has no Format but does have a RegExp, so such a
		' stored value can still be shown.
		If GGBasic.IsNewCashDesk Then
			comboFormatType.Items.Add(constraintRegExpr)
		Else
			If (Not Create) AndAlso (MoreInfo.Format.Value = "") AndAlso (MoreInfo.RegExp.Value <> "") Then
				comboFormatType.Items.Add(constraintRegExpr)
			End If
		End If
		' After Items.Clear the index is -1, so this selection raises SelectedIndexChanged. Its
		' handler sets Modify and clears gMskConstraint, so the constraint text must be filled
		' only after this call.
		comboFormatType.SelectedItem = constraintFormatItem
	
	End Sub
	
	''' <summary>
	''' The icon and the 32x32 picture show a "new" image in create mode and the plain object image
	''' when editing.
	''' </summary>
	Private Sub LoadIcon()
		If Create Then
			Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.Attribute-New")
			Me.picInfo.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Attribute-New", 32, 32)

		Else
			Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Attribute")
			Me.picInfo.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Attribute", 32, 32)
		End If
	End Sub
	
	''' <summary>
	''' Sets every caption from the translator or from the EMoreInfo messages. The title includes
	''' the code when editing.
	''' </summary>
	Private Sub LoadMessage()
		If Create Then
			Me.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ETitleNew)
		Else
			Me.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ETitle) & " " & MoreInfo.Code.Value
		End If
		
		' The read-only suffix is added if the user is not the owner or updates are not allowed.
		If Not IsOwner Or Not AllowUpd Then
			Me.Text = Me.Text & " " & GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUReadOnly)
		End If
		
		cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUHelp)
		cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUOK)
		cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)

		fraId.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUIdentification)
		'-Page 1
		lblCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCode)
		lblCompanyCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCompanyCode)
		SSTab1.TabPages(0).Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELTabCar)
		lblLabel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGULabel)
		lblType.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELlblType)
		chkVisible.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELchkVisible)
		chkPersonalData.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELblPersonalData)
		' The min, max and default captions reuse the same messages across the numeric, date/time,
		' boolean and text pages.
		lblMinNum.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELlblMinValue)
		lblMaxNum.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELlblMaxValue)
		lblDefaultNum.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELfraDefault)
		lblCalendar.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELblCalRef)
		lblMinDateTime.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELlblMinValue)
		lblMaxDateTime.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELlblMaxValue)
		lblDefaultDateTime.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELfraDefault)
		lblDefaultBoolean.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELfraDefault)
		chkDefaultBoolean.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELchkBooleanChecked)
		lblList.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELlblListRef)
		chkListOutside.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELchkEditFree)
		chkStringMultiLine.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELchkMultiLine)
		lblMinLength.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELlblMinLength)
		lblMaxLength.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELlblMaxLength)
		lblFormatType.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELlblConstraintType)
		lblConstraint.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELlblConstraint)
		lblDefaultText.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELfraDefault)
		'-Page 2
		SSTab1.TabPages(1).Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELTabCon)
		lblProcessType.Text = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.ELlblProcessType)
	End Sub
	
	''' <summary>
	''' Replaces all stored localized labels with the current LanguageLabels in a single
	''' transaction. The result is True only if the delete and every insert succeeded.
	''' </summary>
	Private Function UpdateLanguageLabels() As Boolean
		Dim bOK As Boolean
		Dim labelLanguage As GLabelView
		
		GDataGDGlobal_definst.GD.BeginTransaction()
		' Existing labels are deleted first, so a language whose label is now empty is dropped
		' rather than kept.
		bOK = MoreInfo.DeleteLocalizedLabels(False)
		
		If bOK Then
			For Each labelLanguage In LanguageLabels
				' Empty labels are skipped. The loop stops at the first failed insert, and bOK
				' stays False.
				If Not String.IsNullOrEmpty(labelLanguage.Label) Then
					bOK = MoreInfo.AddNewLocalizedLabel(labelLanguage, False)
					If Not bOK Then
						Exit For
					End If
				End If
			Next 
		End If
		
		' The overall outcome goes to EndTransaction, which ends the transaction opened above.
		GDataGDGlobal_definst.GD.EndTransaction(bOK)
		UpdateLanguageLabels = bOK
	End Function
	
	''' <summary>
	''' When the tab control gains focus, focus moves to the first editable field of the selected
	''' page: the label on page 0 and the process combo on page 1.
	''' </summary>
	Private Sub SSTab1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab1.Enter
		If SSTab1.SelectedIndex = 0 Then
			mskLabel.Focus()
		End If
		If SSTab1.SelectedIndex = 1 Then
			GEComboProcess.Focus()
		End If
	End Sub
	
	Private Sub cmdNamesManager_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNamesManager.Click
		' Display receives LanguageLabels and reports whether the names were changed. Only then is
		' the form marked modified and bUpdateLanguageLabels set.
		If frmNamesManager.Display(MoreInfo.Code.Value, mskLabel.Text, IsOwner, LanguageLabels) Then
			Modify = True
			bUpdateLanguageLabels = True
		End If
	End Sub
	
	''' <summary>
	''' Each field handler below follows one pattern: set Modify, then call UpdateContext so the
	''' form state reflects the edit.
	''' </summary>
	Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' During the first load, FirstTime prevents EraseControls from wiping the values just loaded
	''' from the record. Later type changes clear the controls for the newly chosen type.
	''' </summary>
	Private Sub GEComboType_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEComboType.Change
		Dim eMIType As GData.GDeclaration.EMoreInfoType
		
		Modify = True
		If Not FirstTime Then
			' BoundText holds the numeric type code and is converted with CShort, so a non-numeric
			' bound text would raise a conversion error.
			eMIType = CShort(GEComboType.BoundText)
			EraseControls(eMIType)
		End If
		UpdateContext()
	End Sub
	
	Private Sub chkVisible_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkVisible.CheckStateChanged
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Same Modify and UpdateContext pattern as the other handlers. This one has no Handles clause.
	''' </summary>
	Private Sub GComboNumericType_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs)
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Edits to the numeric min, max and default values go through the common pattern.
	''' </summary>
	Private Sub gNumMinValue_Change(ByVal Sender As System.Object, ByVal e As GXNumeric.GNumeric.ChangeEventArgs) Handles gNumMinValue.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub gNumMaxValue_Change(ByVal Sender As System.Object, ByVal e As GXNumeric.GNumeric.ChangeEventArgs) Handles gNumMaxValue.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub gNumDefaultValue_Change(ByVal Sender As System.Object, ByVal e As GXNumeric.GNumeric.ChangeEventArgs) Handles gNumDefaultValue.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub gComboCalendar_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles gComboCalendar.Change
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Each date and time part of the min, max and default bounds has its own handler with the same
	''' effect.
	''' </summary>
	Private Sub gMskMinDate_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles gMskMinDate.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub gMskMinTime_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles gMskMinTime.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub gMskMaxDate_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles gMskMaxDate.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub gMskMaxTime_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles gMskMaxTime.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub gMskDefaultDate_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles gMskDefaultDate.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub gMskDefaultTime_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles gMskDefaultTime.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub chkDefaultBoolean_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDefaultBoolean.CheckedChanged
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Changing the referenced list or the free-entry option marks the form modified.
	''' </summary>
	Private Sub gComboList_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles gComboList.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub chkListOutside_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkListOutside.CheckedChanged
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub chkStringMultiLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStringMultiLine.CheckedChanged
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' The min and max text length handlers follow the same pattern.
	''' </summary>
	Private Sub gNumMinLength_Change(ByVal Sender As System.Object, ByVal e As GXNumeric.GNumeric.ChangeEventArgs) Handles gNumMinLength.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub gNumMaxLength_Change(ByVal Sender As System.Object, ByVal e As GXNumeric.GNumeric.ChangeEventArgs) Handles gNumMaxLength.Change
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Switching between format and regular expression clears the constraint text, because a value
	''' written for one kind is not kept for the other. The text is reset only when it is not
	''' already empty.
	''' </summary>
	Private Sub comboFormatType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboFormatType.SelectedIndexChanged
		Modify = True
		If gMskConstraint.Text <> "" Then
			gMskConstraint.Text = ""
		End If
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Despite its name, this handler is wired to gMskConstraint.Change.
	''' </summary>
	Private Sub gMskFormat_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles gMskConstraint.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub gMskDefaultText_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles gMskDefaultText.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub GEComboProcess_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEComboProcess.Change
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Same pattern, with numeric change arguments and no Handles clause.
	''' </summary>
	Private Sub mskQuantity_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs)
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Shows a single-choice list of predefined patterns and copies the chosen one into
	''' gMskConstraint.
	''' </summary>
	Private Sub cmdConstraint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConstraint.Click
		Dim nMaxLen As Short
		Dim strAddress As String
		Dim strKeyCardNumber As String
		Dim items As GItemList
		
		strAddress = MMessage.FindMessage(EMessage.EMoreInfoRegExpr, ERegExprLabel.RegExprAddress)
		strKeyCardNumber = MMessage.FindMessage(EMessage.EMoreInfoRegExpr, ERegExprLabel.RegExprKeyCardNumber)
		
		' Both display strings are built with the length of the longer label, so the two patterns
		' appear at the same width. For example, labels of 7 and 15 characters give nMaxLen 15.
		nMaxLen = Math.Max(strAddress.Length, strKeyCardNumber.Length)
		
		strAddress = GBasicGBGlobal_definst.GB.Tabul(strAddress, nMaxLen) & " " & RegExprAddress
		strKeyCardNumber = GBasicGBGlobal_definst.GB.Tabul(strKeyCardNumber, nMaxLen) & " " & RegExprKeyCardNumber
		
		items = New GItemList
		items.Add(New GBasic.GItem(CInt(ERegExprLabel.RegExprAddress), String.Empty, strAddress))
		items.Add(New GBasic.GItem(CInt(ERegExprLabel.RegExprKeyCardNumber), String.Empty, strKeyCardNumber))
		
		Dim strMessage As String = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.EConstraintRegExpr)
		' SelectionMode.One allows one pick. A Nothing result leaves gMskConstraint unchanged.
		Dim aData As Object() = GUIGUIGlobal_definst.GU.AskItems(items, CType(Nothing, GItemList), strMessage, String.Empty, SelectionMode.One, False, True, Me.Icon)
		
		If Not aData Is Nothing Then
			' The text is written only when exactly one item came back. An unknown code clears the
			' constraint.
			If aData.Length = 1 Then
				If aData(0).code = ERegExprLabel.RegExprAddress Then
					gMskConstraint.Text = RegExprAddress
				ElseIf aData(0).code = ERegExprLabel.RegExprKeyCardNumber Then
					gMskConstraint.Text = RegExprKeyCardNumber
				Else
					gMskConstraint.Text = ""
				End If
			End If
		End If
	End Sub
	
	''' <summary>
	''' The personal-data checkbox uses the same Modify and UpdateContext pattern as every other
	''' field.
	''' </summary>
	Private Sub chkPersonalData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPersonalData.CheckedChanged
		Modify = True
		UpdateContext()
	End Sub
End Class
