' Edits or creates one bank account record: a code, a label, a country, an account number typed
' into nine four-character mask boxes, and the bank's details. Load fetches the record into
' CurrentIban, decides whether the user may edit it, and selects the country. The country choice
' sets CountryType, the expected number of characters, and lays out the nine boxes to match.
' Change handlers set Modify and call UpdateContext, which enables OK. OK joins the boxes into the
' number and adds or updates the record. The form registers itself in the main form's MDIs
' collection under MDIKey and removes itself when it closes, prompting first if there are unsaved
' edits.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports GUI
Imports GUI.GDeclaration
Imports GBasic
Imports GConstantes
Imports GRights
Imports System.ComponentModel
Imports System.Windows.Forms
Friend Class mdiAccount
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' The values match the message numbers passed to FindMessage with EUIDDAccount elsewhere in
	''' this form, for example 0 and 7 for the titles, 16 and 17 for the validity prompt, and 23 to
	''' 29 for the bank frame.
	''' </summary>
	Private Enum ELabel
		ETitle	= 0
		ELlblNum	= 2
		ELlblLabel	= 5
		ELFraId	= 6
		ETitleNew	= 7
		EFrameKey	= 9
		ELblLand	= 10
		ELblKey	= 11
		ELblKeyCheck = 12
		ELblResultKC = 13
		ELblBadResultKC	= 15
		EBadIBAN	= 16
		EBadIBANTitle = 17
		ESingleKey = 18
		EIsNotASingleKey = 19
		EUnicityLabel = 20
		EBadCode	= 21
		EbadCodeTitle	= 22
		EfraBank	= 23
		ElblBankName	= 24
		ElblBankBIC	= 25
		ElblBankAddress= 26
		ElblBankPost	= 27
		ElblBankTown	= 28
		ElblBankCountry= 29
		
	End Enum 
	
	
	''' <summary>
	''' Lookup keys passed to FindAccount when Load runs in edit mode, so the caller must set them
	''' before the form loads. AccountCode also appears in the window title.
	''' </summary>
	Public AccountCode As New GBString
	Public AccountCompanyCode As New GBString
	Public Account As New GData.GAccount
	''' <summary>
	''' Create selects new-record mode. Modify records unsaved edits; it controls whether OK saves
	''' and whether closing asks for confirmation.
	''' </summary>
	Public Create As Boolean
	Public Modify As Boolean
	Public Code As String
	''' <summary>
	''' Expected total length of the account number for the selected country, set by
	''' MakeComboSelection and compared with the joined box length in UpdateContext.
	''' </summary>
	Public CountryType As Short
	''' <summary>
	''' Number read from the stored record, split across the boxes by LoadIban.
	''' </summary>
	Public IBAN As String
	''' <summary>
	''' True while Load fills the controls, so box changes neither move focus nor count as edits.
	''' </summary>
	Public FirstRun As Boolean
	Public Label As String
	''' <summary>
	''' Key of this form in GGlobal.mdiMainForm.MDIs, taken from the main form's counter at
	''' construction.
	''' </summary>
	Dim MDIKey As String
	Public CurrentIban As New GData.GAccount
	Private frmLoaded As Boolean
	''' <summary>
	''' Only indices 1 to 9 are filled by MakeMskLists; index 0 stays Nothing.
	''' </summary>
	Dim mskKList(9) As GXMask.GMask
	''' <summary>
	''' IsOwner and AllowUpd together decide whether OK can ever be enabled and whether the title
	''' shows the read-only suffix.
	''' </summary>
	Dim IsOwner As Boolean
	Dim AllowUpd As Boolean
	''' <summary>
	''' Parenting and MDI registration happen here, before Load, so MDIKey already exists when
	''' Closing removes it.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
		MdiParent = GGlobal.mdiMainForm
		GGlobal.mdiMainForm.Show()
		Form_Initialize_Renamed()
	End Sub
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Close()
	End Sub
	
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		GGlobal.MHelp.DisplayTopic(Handle.ToInt32, "GUIData_IBAN.htm")
	End Sub
	
	''' <summary>
	''' If Modify is False, Findok stays True and the form simply closes. Otherwise the edited bank
	''' fields are copied into CurrentIban, then the record is added in create mode or updated
	''' otherwise.
	''' </summary>
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim ck As New GUI.GMessageBox
		Dim Err As New GErrorMessage
		Dim Length As Short
		Dim Findok As Boolean
		Findok = True
		Dim AccountVerif As New GData.GAccount
		Dim AccountCodeTest As New GBasic.GBString
		Dim titre, msg As String
		
		If Modify = True Then
			CurrentIban.Label.Value = txtLabel.Text
			CurrentIban.BankName.Value = mskBankName.Text
			CurrentIban.BankAddress1.Value = mskBankAddress1.Text
			CurrentIban.BankAddress2.Value = mskBankAddress2.Text
			CurrentIban.BankPostCode.Value = mskBankPostCode.Text
			CurrentIban.BankTown.Value = mskBankTown.Text
			CurrentIban.BankCountry.Value = mskBankCountry.Text
			CurrentIban.BankBIC.Value = mskBankBIC.Text
			If Create = True Then
				AccountCodeTest.Value = VB.Trim(mskCode.Text)
				Findok = GDataGDGlobal_definst.GD.FindAccount(GGlobal.UI.Company.Code, AccountCodeTest, AccountVerif)
				' A successful FindAccount means the code already exists. That case, and an empty
				' code, both show messages 21 and 22 and keep the form open.
				If Findok = True Or VB.Trim(mskCode.Text) = "" Then
					titre = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 21)
					msg = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 22)
					GMessageBox.Exclamation(titre, msg)
					Exit Sub
				Else
					CurrentIban.Num.Value = GetIBAN(Length)
					' Both checks are evaluated because the And does not short-circuit. If either
					' fails, the user is asked, and answering Yes saves the record anyway.
					If CurrentIban.CheckIbanValidity And CurrentIban.IsASingleKey Then
						Findok = CurrentIban.AddNew(True)
					Else
						msg = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 16)
						titre = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 17)
						If GMessageBox.Question(msg, titre, MsgBoxStyle.Question) = MsgBoxResult.Yes Then
							Findok = CurrentIban.AddNew(True)
						Else
							Exit Sub
						End If
					End If
				End If
			Else
				CurrentIban.Num.Value = GetIBAN(Length)
				If CurrentIban.CheckIbanValidity And CurrentIban.IsASingleKey Then
					Findok = CurrentIban.Update(True)
				Else
					titre = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 16)
					msg = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 17)
					If GMessageBox.Question(titre, msg, MsgBoxStyle.Question) = MsgBoxResult.Yes Then
						Findok = CurrentIban.Update(True)
					Else
						Exit Sub
					End If
				End If
			End If
		End If
		' Clearing Modify before Close stops the Closing handler from asking for confirmation. On
		' a failed AddNew or Update, the data layer's error is shown and the form stays open.
		If Findok = True Then
			Modify = False
			Close()
		Else
			GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True)
		End If
	End Sub
	
	
	
	''' <summary>
	''' Changes raised while Load sets the index are ignored here; Load calls MakeComboSelection
	''' itself afterwards.
	''' </summary>
	Private Sub ComboLand_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLand.SelectedIndexChanged
		If frmLoaded = True Then
			MakeComboSelection()
			If FirstRun = False Then
				Modify = True
			End If
		End If
	End Sub
	
	
	Private Sub mdiAccount_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' Focusing a hidden or unready control can raise an error, and On Error Resume Next
		' ignores it.
		On Error Resume Next
		If Create = True Then
			mskCode.Focus()
		Else
			txtLabel.Focus()
		End If
	End Sub
	
	''' <summary>
	''' Str puts a leading space before a positive number, which Trim removes. For example, counter
	''' 5 gives key "5", and the counter then becomes 6, so the next form gets a different key.
	''' </summary>
	Private Sub Form_Initialize_Renamed()
		MDIKey = VB.Trim(Str(GGlobal.mdiMainForm.MDIKey))
		GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey, Nothing, Nothing)
		GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
	End Sub
	
	''' <summary>
	''' The order of steps matters. MakeMskLists must run before LoadIban and the locking loop use
	''' mskKList. LoadMessage fills the combo before SelectedIndex is set. frmLoaded stays False
	''' until the end, so programmatic changes skip the combo and label handlers.
	''' </summary>
	Private Sub mdiAccount_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Me.AllowUpd = GGlobal.UI.Cashier.Allow("SGDIbanUpd")
		frmLoaded = False
		Me.Cursor = Cursors.WaitCursor
		GGlobal.mdiMainForm.CenterMDI(Me)
		FirstRun = True
		
		MakeMskLists()
		If Create = True Then
			lblCodeValue.Visible = False
			mskCode.Visible = True
			CurrentIban.CompanyCode.Value = GGlobal.UI.Company.Code.Value
			lblCompanyCode.Visible = False
			lblCompanyCodeValue.Visible = False
			IsOwner = True
		Else
			mskCode.Visible = False
			lblCodeValue.Visible = True
			' The lookup result is not checked; the fields are copied from CurrentIban whatever it
			' holds.
			GDataGDGlobal_definst.GD.FindAccount(AccountCompanyCode, AccountCode, CurrentIban)
			mskCode.Text = CurrentIban.Code.Value
			lblCodeValue.Text = CurrentIban.Code.Value
			txtLabel.Text = CurrentIban.Label.Value
			IBAN = CurrentIban.Num.Value
			mskBankName.Text = CurrentIban.BankName.Value
			mskBankAddress1.Text = CurrentIban.BankAddress1.Value
			mskBankAddress2.Text = CurrentIban.BankAddress2.Value
			mskBankPostCode.Text = CurrentIban.BankPostCode.Value
			mskBankTown.Text = CurrentIban.BankTown.Value
			mskBankCountry.Text = CurrentIban.BankCountry.Value
			mskBankBIC.Text = CurrentIban.BankBIC.Value
			LoadIban()
			If GGlobal.UI.Cashier.IsAdmin = True Then
				IsOwner = True
			Else
				' A non-admin owns the record only if ExternalRef is empty and the record's
				' company is the current company; otherwise every input is disabled and the owning
				' company is shown.
				IsOwner = String.IsNullOrEmpty(CurrentIban.ExternalRef.Value) And GGlobal.UI.Company.Code.Value = CurrentIban.CompanyCode.Value
			End If
			If IsOwner = True Then
				lblCompanyCode.Visible = False
				lblCompanyCodeValue.Visible = False
			Else
				mskCode.GEnabled = False
				txtLabel.Enabled = False
				txtLabel.BackColor = System.Drawing.SystemColors.Control
				ComboLand.Enabled = False
				ComboLand.BackColor = System.Drawing.SystemColors.Control
				Dim i As Short
				For i = 1 To 9
					mskKList(i).Enabled = False
					mskKList(i).BackColor = System.Drawing.SystemColors.Control
				Next 
				mskBankName.GEnabled = False
				mskBankBIC.GEnabled = False
				mskBankAddress1.GEnabled = False
				mskBankAddress2.GEnabled = False
				mskBankPostCode.GEnabled = False
				mskBankTown.GEnabled = False
				mskBankCountry.GEnabled = False
				lblCompanyCode.Visible = True
				lblCompanyCodeValue.Visible = True
				lblCompanyCodeValue.Text = CurrentIban.CompanyCode.Value
			End If
			
		End If
		LoadMessage()
		picSnow.BackColor = System.Drawing.SystemColors.Control
		
		' Combo positions are treated as country codes, so the stored country becomes the selected
		' index, and new records default to France.
		If Create <> True Then
			ComboLand.SelectedIndex = CurrentIban.Country_Renamed
		Else
			ComboLand.SelectedIndex = CurrentIban.GetFranceCountryCode
		End If
		MakeComboSelection()
		' These flags are reset after every programmatic fill. This also clears the Modify that
		' mskCode_Change sets during Load, since that handler does not check FirstRun.
		FirstRun = False
		Modify = False
		frmLoaded = True
		WindowState = FormWindowState.Maximized
		UpdateContext()
        Me.Cursor = Cursors.Default
	End Sub
	Private Sub MakeMskLists()
		mskKList(1) = _GMaskK_1
		mskKList(2) = _GMaskK_2
		mskKList(3) = _GMaskK_3
		mskKList(4) = _GMaskK_4
		mskKList(5) = _GMaskK_5
		mskKList(6) = _GMaskK_6
		mskKList(7) = _GMaskK_7
		mskKList(8) = _GMaskK_8
		mskKList(9) = _GMaskK_9
	End Sub
	
	''' <summary>
	''' The confirmation prompt appears only when an existing record was edited and updates are
	''' allowed; answering No cancels the close. Otherwise the form leaves MDIs and, if ReturnList
	''' is set and no other form of this type is open, the account list is shown.
	''' </summary>
	Private Sub mdiAccount_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		Dim wok As Short
		Dim ck As New GUI.GMessageBox
		
		If Modify = True And Create = False And AllowUpd Then
			wok = GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel)
			If wok = MsgBoxResult.No Then
				e.Cancel = True
				Exit Sub
			End If
		End If
		If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then
			GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
		End If
		If (GGlobal.UI.ReturnList = True) And (GGlobal.mdiMainForm.IsOpen(Me.GetType) = False) Then
			Me.Hide()
			GGlobal.ShowFormList(GetType(frmAccountList))
		End If
	End Sub
	
	Private Sub LoadMessage()
		If Create = True Then
			Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 7)
		Else
			Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 0) & " " & AccountCode.Value
		End If
		' Either a missing ownership or a missing update right marks the title as read-only.
		If Not IsOwner Or Not Me.AllowUpd Then
			Text = Text & " " & GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
		End If
		cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
		cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
		cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
		fraId.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 6)
		lblCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
		lblLabel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
		lblCompanyCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)
		lblKey.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 11)
		lblLand.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 10)
		fraKey.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 9)
		fraBank.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 23)
		lblBankName.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 24)
		lblBankBIC.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 25)
		lblBankAddress.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 26)
		lblBankPost.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 27)
		lblbankTown.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 28)
		lblBankCountry.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, 29)
		' FillLandCombo appends items, so running LoadMessage a second time would duplicate the
		' country list.
		FillLandCombo()
	End Sub
	
	''' <summary>
	''' One handler serves all nine boxes; the sender's position in mskKList gives its index. A full
	''' box (4 characters) moves focus to the next visible box, or to OK after the ninth.
	''' </summary>
	Private Sub _GMaskK_1_Change(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _GMaskK_1.Change, _GMaskK_2.Change, _GMaskK_3.Change, _GMaskK_4.Change, _GMaskK_5.Change, _GMaskK_6.Change, _GMaskK_7.Change, _GMaskK_8.Change, _GMaskK_9.Change
		Dim index As Integer
		
		index = Array.IndexOf(mskKList, sender)
		If VB.Len(mskKList(index).Text) = 4 And FirstRun = False Then
			If index < 9 Then
				If mskKList(index + 1).Visible Then
					mskKList(index + 1).Focus()
				End If
			Else
				If cmdOK.Enabled Then
					cmdOK.Focus()
				End If
			End If
		End If
		
		If FirstRun = False Then
			UpdateContext()
			Modify = True
		End If
	End Sub
	
	''' <summary>
	''' Unlike the other handlers, this one does not check FirstRun, so filling mskCode in Load sets
	''' Modify until Load resets it.
	''' </summary>
	Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
		CurrentIban.Code.Value = mskCode.Text
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub txtLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLabel.TextChanged
        Dim labelAuxiliaire As New GBasic.GBString
		If frmLoaded = True Then
			' A trailing CR LF is removed and the caret moved to the end. Assigning Text raises
			' this event again, and that second pass takes the Else branch and marks the edit.
			If VB.Right(txtLabel.Text, 2) = vbCrLf Then
				txtLabel.Text = VB.Left(txtLabel.Text, VB.Len(txtLabel.Text) - 2)
				txtLabel.SelectionStart = VB.Len(txtLabel.Text)
			Else
				Modify = True
				CurrentIban.Label.Value = txtLabel.Text
				UpdateContext()
			End If
		End If
	End Sub
	''' <summary>
	''' Joins the Text of boxes 1 to 9 in order and returns the combined length through the ByRef
	''' argument. For example, "FR76", "3000" and "6" give "FR7630006" with length 9.
	''' </summary>
	Private Function GetIBAN(ByRef IBANLength As Short) As String
		Dim result As String
		Dim i As Short
		result = ""
		For i = 1 To 9
			result = result & mskKList(i).Text
		Next 
		IBANLength = VB.Len(result)
		GetIBAN = result
	End Function
	
	''' <summary>
	''' The order of items matters because MakeComboSelection and Load compare SelectedIndex with
	''' the Get...CountryCode values.
	''' </summary>
	Private Sub FillLandCombo()
		With ComboLand
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetOtherCountryCode)))
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetAllemagneCountryCode)))
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetAutricheCountryCode)))
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetBelgiqueCountryCode)))
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetDanemarkCountryCode)))
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetEspagneCountryCode)))
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetFinlandCountryCode)))
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetFranceCountryCode)))
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetIrlandeCountryCode)))
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetIslandeCountryCode)))
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetItalieCountryCode)))
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetLuxembourgCountryCode)))
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetNorvegeCountryCode)))
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetPaysBasCountryCode)))
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetPortugalCountryCode)))
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetRoyaumeUniCountryCode)))
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetSuedeCountryCode)))
			.Items.Add((CurrentIban.GetCountryLabel(CurrentIban.GetSuisseCountryCode)))
		End With
	End Sub
	
	''' <summary>
	''' The number, code and label are copied into CurrentIban only when the joined length equals
	''' CountryType. OK requires AllowUpd, a non-empty number, code and label, the current company
	''' when editing, and IsOwner. Because And does not short-circuit, each IsFieldValid call runs
	''' with its label even after OK turns False.
	''' </summary>
	Private Sub UpdateContext()
		Dim OK As Boolean
		Dim Length As Short
		Dim IbanText As String
		If frmLoaded = True Then
			IbanText = GetIBAN(Length)
			If Length = CountryType And FirstRun = False Then
				CurrentIban.Num.Value = VB.Trim(IbanText)
				If Create = True Then
					CurrentIban.Code.Value = VB.Trim(mskCode.Text)
				End If
				CurrentIban.Label.Value = VB.Trim(txtLabel.Text)
			End If
			OK = AllowUpd
			OK = OK And GUIGUIGlobal_definst.GU.IsFieldValid(Length <> 0, lblKey)
			OK = OK And GUIGUIGlobal_definst.GU.IsFieldValid(VB.Trim(mskCode.Text) <> "", lblCode)
			OK = OK And GUIGUIGlobal_definst.GU.IsFieldValid(VB.Trim(txtLabel.Text) <> "", lblLabel)
			If Create = False And GGlobal.UI.Company.Code.Value <> CurrentIban.CompanyCode.Value Then
				OK = False
			End If
			cmdOK.Enabled = OK And IsOwner
		End If
	End Sub
	''' <summary>
	''' If no Case matches, for example SelectedIndex -1, CountryType keeps its previous value.
	''' </summary>
	Private Sub MakeComboSelection()
		Select Case ComboLand.SelectedIndex
			Case CurrentIban.GetOtherCountryCode
				CountryType = 34
			Case CurrentIban.GetAllemagneCountryCode, CurrentIban.GetRoyaumeUniCountryCode, CurrentIban.GetIrlandeCountryCode
				CountryType = 22
			Case CurrentIban.GetAutricheCountryCode, CurrentIban.GetLuxembourgCountryCode
				CountryType = 20
			Case CurrentIban.GetBelgiqueCountryCode
				CountryType = 16
			Case CurrentIban.GetDanemarkCountryCode, CurrentIban.GetPaysBasCountryCode, CurrentIban.GetFinlandCountryCode
				CountryType = 18
			Case CurrentIban.GetEspagneCountryCode, CurrentIban.GetSuedeCountryCode
				CountryType = 24
			Case CurrentIban.GetFranceCountryCode, CurrentIban.GetItalieCountryCode
				CountryType = 27
			Case CurrentIban.GetIslandeCountryCode
				CountryType = 26
			Case CurrentIban.GetNorvegeCountryCode
				CountryType = 15
			Case CurrentIban.GetPortugalCountryCode
				CountryType = 25
			Case CurrentIban.GetSuisseCountryCode
				CountryType = 21
		End Select
		
		CurrentIban.Country_Renamed = ComboLand.SelectedIndex
		' to put the cursor on the good mask
		Dim i As Short
		Dim FocusOnMask As Short
		' Box i is shown when CountryType exceeds 4*(i-1), and the box at CountryType\4+1 holds
		' the remainder. For 27, boxes 1 to 7 are visible, and box 7 gets MaxLength 3, width
		' 3*8+10=34, and its text cut to 3 characters.
		FocusOnMask = CountryType \ 4 + 1
		For i = 1 To 9
			mskKList(i).Visible = (CountryType > (4 * (i - 1)))
			mskKList(i).MaxLength = 4
			If mskKList(i).GEnabled = False Then
				mskKList(i).Text = ""
			End If
			If i <> FocusOnMask Then
				mskKList(i).Width = 50
			End If
		Next
		' When CountryType is a multiple of four, such as 20, the remainder box (box 6) is hidden
		' and gets MaxLength 0 and width 10, leaving boxes 1 to 5 in use.
		mskKList(FocusOnMask).Width = ((CountryType Mod 4) * 8) + 10
		mskKList(FocusOnMask).MaxLength = CountryType Mod 4
		mskKList(FocusOnMask).Text = VB.Left(mskKList(CountryType \ 4 + 1).Text, CountryType Mod 4)
		' The bank country is filled from the combo only when it is empty, the choice is not the
		' other-country entry (34), and Load has finished.
		If mskBankCountry.Text = "" And CountryType <> 34 And frmLoaded Then
			mskBankCountry.Text = ComboLand.Text
		End If
	End Sub
	''' <summary>
	''' Box i gets characters 4i-3 to 4i of IBAN. Mid returns "" past the end, so a 27-character
	''' number fills boxes 1 to 7 and leaves boxes 8 and 9 empty.
	''' </summary>
	Private Sub LoadIban()
		Dim i As Short
		For i = 1 To 9
			mskKList(i).Text = VB.Mid(IBAN, 4 * (i) - 3, 4)
		Next 
	End Sub
	''' <summary>
	''' Each bank-detail box below marks the record modified and re-runs UpdateContext so OK
	''' reflects the current input.
	''' </summary>
	Private Sub mskAd1_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles mskBankName.Change
		Modify = True
		UpdateContext()
	End Sub
	Private Sub mskBIC_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles mskBankBIC.Change
		Modify = True
		UpdateContext()
	End Sub
	Private Sub mskAd2_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles mskBankAddress1.Change
		Modify = True
		UpdateContext()
	End Sub
	Private Sub mskAd3_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles mskBankAddress2.Change
		Modify = True
		UpdateContext()
	End Sub
	Private Sub mskPost_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles mskBankPostCode.Change
		Modify = True
		UpdateContext()
	End Sub
	Private Sub mskTown_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles mskBankTown.Change
		Modify = True
		UpdateContext()
	End Sub
	Private Sub mskCountry_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles mskBankCountry.Change
		Modify = True
		UpdateContext()
	End Sub
	
End Class
