' Creates a described price group for the current company, or copies an existing one, from a code,
' a label, a required price calendar and an optional tariff group. On load the form fills both
' combos from SQL queries. When Copy is set, it looks up the source group named by
' PriceGroupCompanyCode and PriceGroupCode and preselects that group's calendar and group. Each
' edit re-runs UpdateContext, which gates the OK button. OK saves the group, then opens
' mdiPriceGroupDescribed on it and closes, so Copy and both code fields must be set before the
' form loads.
Option Strict Off
Option Explicit On
Imports GUI.GErrorMessage
Imports GUI.GConstantEvent
Imports GUI.GUIRTTranslate
Imports GData.GDataSQL
Friend Class frmNewPriceGroupDescribed
	Inherits System.Windows.Forms.Form

	Dim MyForm As New GUI.GForm
	''' <summary>
	''' When True, Load reads the source group into CopyPriceGroup and LoadMessage shows the copy
	''' title, so it must be set before the form is shown.
	''' </summary>
	Public Copy As Boolean
	Dim CopyPriceGroup As New GData.GPriceGroup

	Public PriceGroupCode As New GBasic.GBString
	Public PriceGroupCompanyCode As New GBasic.GBString

	Dim PriceGroup As New GData.GPriceGroup

	''' <summary>
	''' Each value is a message index for FindMessage in the NewPriceGroupDescribed domain; with the
	''' explicit values, ETitleCopy is 1 and ELlblCalendar is 7.
	''' </summary>
	Private Enum ELabel
		ETitle = 0
		ETitleCopy
		ELFraId = 4
		ELlblGroup = 6
		ELlblCalendar
	End Enum

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' ReturnList decides whether the caller should show the list again or close it.
		If GGlobal.UI.ReturnList Then
			GGlobal.ShowAction = GGlobal.EShowAction.EShowList
		Else
			GGlobal.ShowAction = GGlobal.EShowAction.ECloseList
		End If
		Me.Close()
	End Sub

	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim Validate As Boolean
		Dim ErrorMessage As New GUI.GErrorMessage
		Validate = True
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

		' The company always comes from the current UI company, never from the source group, even
		' when copying.
		PriceGroup.CompanyCode.Value = GGlobal.UI.Company.Code.Value
		PriceGroup.Code.Value = CStr(mskCode.Text)
		PriceGroup.Label.Value = mskLabel.Text
		PriceGroup.PGType = GData.GDeclaration.EPriceGroupType.EPGDescribed
		
		'Le calendrier existe forcément
		If GComboCalendar.SelectedIndex <> - 1 Then
			PriceGroup.Calendar_Code.Value = GComboCalendar.GetSelectedCode
			PriceGroup.Calendar_CompanyCode.Value = GComboCalendar.GetSelectedSuffix
			PriceGroup.Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice
		End If

		' The group is optional; when none is selected, the Group_* fields are not assigned here.
		If GComboGroup.SelectedIndex <> - 1 Then
			PriceGroup.Group_Code.Value = GComboGroup.GetSelectedCode
			PriceGroup.Group_Type.Value = GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCTARIF).Value
			PriceGroup.Group_CompanyCode.Value = GComboGroup.GetSelectedSuffix
		End If
	

		' In copy mode, adding the group and copying prices run between BeginTransaction and
		' EndTransaction, and the combined result is passed to EndTransaction.
		If Copy Then
			GDataGDGlobal_definst.GD.BeginTransaction()
			' Only these three flags come from the source; code, label, calendar and group come
			' from the form's controls.
			PriceGroup.Exclusive.Value = CopyPriceGroup.Exclusive.Value
			PriceGroup.Loyalty.Value = CopyPriceGroup.Loyalty.Value
			PriceGroup.Sale.Value = CopyPriceGroup.Sale.Value

			Validate = PriceGroup.AddNew(False)
			
			' Prices are copied only if the chosen calendar has the same type and code as the
			' source's, so picking another calendar gives a new group with no copied prices.
			If (PriceGroup.Calendar_Type = CopyPriceGroup.Calendar_Type And PriceGroup.Calendar_Code.Value = CopyPriceGroup.Calendar_Code.Value) Then
				If Validate Then
					Validate = PriceGroup.CopyPrices(CopyPriceGroup, False)
				End If
			End If
			GDataGDGlobal_definst.GD.EndTransaction(Validate)

		Else
			Validate = PriceGroup.AddNew(True)
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		If Validate Then
			Dim PriceGroupCalendarName As New mdiPriceGroupDescribed
			PriceGroupCalendarName.PriceGroupCode.Value = PriceGroup.Code.Value
			PriceGroupCalendarName.PriceGroupCompanyCode.Value = PriceGroup.CompanyCode.Value
			PriceGroupCalendarName.Show()
			Me.Close()
		Else
			' On failure the form stays open and shows the data layer's error.
			Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
		End If
	End Sub
	
	Private Sub frmNewPriceGroupDescribed_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		MyForm.Frm = Me
		MyForm.CenterScreen()
		LoadIcon()
		LoadMessage()
		LoadCombo()
		If Copy Then
			' If the source group is not found, both combos stay unselected and OK stays disabled
			' until a calendar is picked.
			If GDataGDGlobal_definst.GD.FindPriceGroup(PriceGroupCompanyCode, PriceGroupCode, CopyPriceGroup) Then
				GComboCalendar.SelectItemByCodeAndSuffix(CopyPriceGroup.Calendar_Code.Value, CopyPriceGroup.Calendar_CompanyCode.Value)
				GComboGroup.SelectItemByCodeAndSuffix(CopyPriceGroup.Group_Code.Value, CopyPriceGroup.Group_CompanyCode.Value)
			End If
		End If
		' This runs after the preselection so that a calendar taken from the source already counts
		' as filled.
		UpdateContext()
		picMoney.BackColor = System.Drawing.SystemColors.Control
	End Sub
	
	''' <summary>
	''' Each item uses Code as its code and CompanyCode as its suffix; cmdOk_Click reads them back
	''' with GetSelectedCode and GetSelectedSuffix.
	''' </summary>
	Private Sub LoadCombo()
		Dim SQL As String
		Dim GTypeCalendar As GData.GDeclaration.ECalendarType
		
		GTypeCalendar = GData.GDeclaration.ECalendarType.ECATPrice
		SQL = "SELECT Code,Label,CompanyCode"
		SQL = SQL & " FROM Calendar"
		SQL = SQL & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
		' Only price calendars are listed, which matches the ECATPrice type written on save.
		SQL = SQL & " AND Type=" & CStr(GTypeCalendar)
		SQL = SQL & " ORDER BY Code,CompanyCode"
		GComboCalendar.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, SQL, "Code", "CompanyCode", "Label"))
	
	
		SQL = "SELECT Code,Label,CompanyCode"
		SQL = SQL & " FROM TGroup"
		SQL = SQL & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
		' Only tariff-type groups are listed, using the same type code that is written to
		' Group_Type on save.
		SQL = SQL & " AND GroupType_Code " & GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCTARIF).VBtoSQLEgal()
		SQL = SQL & " ORDER BY Code,CompanyCode"

		GComboGroup.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, SQL, "Code", "CompanyCode", "Label"))
	End Sub
	
	Private Sub frmNewPriceGroupDescribed_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		' Errors while disposing the combos are ignored so the references below are still cleared.
		On Error Resume Next
		GComboCalendar.Dispose()
		GComboGroup.Dispose()
		On Error GoTo 0
		MyForm = Nothing
		PriceGroup = Nothing
		PriceGroupCode = Nothing
		CopyPriceGroup = Nothing
	End Sub
	
	Private Sub LoadIcon()
		Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.PriceCategory-New")
		Me.picMoney.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.PriceCategory-New", 32, 32)
	End Sub
	
	Private Sub LoadMessage()
		'Display form caption in the selected language
		If Not Copy Then
			Me.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDNewPriceGroupDescribed, ELabel.ETitle)
		Else
			' The copy title appends the source group's code.
			Me.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDNewPriceGroupDescribed, ELabel.ETitleCopy) & " " & PriceGroupCode.Value
		End If
		
		'Display label on form in the selected language
		cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
		cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
		
		fraId.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDNewPriceGroupDescribed, ELabel.ELFraId)

		lblCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
		lblGroup.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDNewPriceGroupDescribed, ELabel.ELlblGroup)
		lblCalendar.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDNewPriceGroupDescribed, ELabel.ELlblCalendar)
		lblLabel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
	End Sub
	
	Private Sub UpdateContext()
		Dim ContextIsValid As Boolean

		ContextIsValid = True
		' The non-short-circuit And calls IsFieldValid for every field, each with its label, even
		' after an earlier one fails; OK is enabled only when all three pass.
		ContextIsValid = ContextIsValid And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
		ContextIsValid = ContextIsValid And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
		ContextIsValid = ContextIsValid And GUIGUIGlobal_definst.GU.IsFieldValid(GComboCalendar.SelectedIndex <> - 1, lblCalendar)
		
		cmdOK.Enabled = ContextIsValid
	End Sub

	''' <summary>
	''' No handler watches GComboGroup because the group is not part of the validity check.
	''' </summary>
	Private Sub GComboCalendar_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCalendar.Change
		UpdateContext()
	End Sub
	Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
		UpdateContext()
	End Sub
	Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
		UpdateContext()
	End Sub
	
End Class
