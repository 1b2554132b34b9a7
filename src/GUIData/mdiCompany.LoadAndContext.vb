' Shows one company's settings in an MDI child form, reloads them into the controls on opening,
' and re-checks them after each edit. Load looks up the company by CompanyCode, fills the lists
' through LoadCombo, copies each field into its control, sets the captions through LoadMessage and
' rebuilds the tab pages according to the cashier's rights. The edit handlers set the shared
' Modify flag and call UpdateContext, which marks each required field and enables OK only when all
' checks pass. Closing uses Modify to ask before discarding edits, then releases the lists'
' connections and leaves the MDI list.
#Region "Imports"

Imports GUI
Imports System.IO

#End Region

Partial Friend Class mdiCompany
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	Private Sub mdiCompany_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		SSTab1.SelectedIndex = 0

		mdiMainForm.Cursor = Cursors.WaitCursor
		mdiMainForm.CenterMDI(Me)
		IbanOK = False
		Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
		' Every list is filled by LoadCombo before any value is selected in it. If FindCompany
		' returns False, no field is filled, but the captions, the tab pages and the flags below
		' are still set up.
		If GD.FindCompany(CompanyCode, Company) Then
			' Add Items
			LoadCombo()

			With Company
				Me.lblCodeValue.Text = .Code.Value
				Me.mskLabel.Text = .Name.Value
				Me.mskAd1.Text = .Address1.Value
				Me.mskAd2.Text = .Address2.Value
				Me.mskAd3.Text = .Address3.Value
				Me.mskPost.Text = .PostCode.Value
				Me.mskTown.Text = .Town.Value
				Me.mskCountry.Text = .Country.Value
				Me.mskTel.Text = .TelephonNumber.Value
				Me.mskFax.Text = .FaxNumber.Value
				Me.mskMail.Text = .Mail.Value
				Me.mskContactName.Text = .ContactName.Value
				Me.mskRefExt.Text = .ExternRef.Value
				Me.mskAct.Text = .ActivityCode.Value
				Me.mskStatut.Text = .LegalStatus.Value
				Me.mskCapital.Text = .Capital.Value
				Me.mskTaxID.Text = .TaxID.Value
				Me.mskCom.Text = .Comment.Value

				' Load Logo
				If Not .Logo Is Nothing Then
					' The logo is only decoded when the company holds one, so picLogo keeps its
					' current image otherwise.
					picLogo.Image = GBasic.GGBasic.StreamToImage(.Logo)
				End If

				Me.MskCDK_WithOrder.Text = CStr(.CDKOrderLimit)
				Me.mskCashDeskLimit.Text = CStr(.CashDeskLimit)
				' The two options come from one flag, so exactly one of them is checked.
				Me.optCashDeskLimit.Checked = Not .WithDongle.Value
				Me.optWithDongle.Checked = .WithDongle.Value

				Me.chkUseTax.Checked = .UseTax.Value

				' LoadCombo adds Start then End to this combo, so a stored value of 1 selects
				' index 0 (Start) and 2 selects index 1 (End).
				Me.cmbB2BOrderBy.SelectedIndex = CInt(.B2BOrderBy) - 1

				Me.cmbFreeBookSaleDiscount.SelectItemByCodeAndSuffix(.FreeBookSaleDiscount_Code.Value, .FreeBookSaleDiscount_CompanyCode.Value)
				Me.cmbFreeBookInfo1.SelectItemByCodeAndSuffix(.FreeBookInfo1_Code.Value, .FreeBookInfo1_CompanyCode.Value)
				Me.cmbFreeBookInfo2.SelectItemByCodeAndSuffix(.FreeBookInfo2_Code.Value, .FreeBookInfo2_CompanyCode.Value)
				Me.cmbTermBook.SelectItemByCodeAndSuffix(.TermBookInfo_Code.Value, .TermBookInfo_CompanyCode.Value)

				Me.cmbAddReport.SelectItemByCodeAndSuffix(.AddReportInfo_Code.Value, .AddReportInfo_CompanyCode.Value)

				' Option 0 stands for AutomaticMoreInfoCancel being False and option 1 for True;
				' the second option is derived from the first so they never disagree.
				Me._optAutomaticMoreInfoCancel_0.Checked = Not .AutomaticMoreInfoCancel.Value
				Me._optAutomaticMoreInfoCancel_1.Checked = Not Me._optAutomaticMoreInfoCancel_0.Checked

				' The second currency comes from GD rather than from the company record and is
				' only selected when one is set; otherwise the blank first entry added by
				' LoadCombo stays available.
				If Not GD.SecondCurrency Is Nothing Then
					Me.cmbSecondCurrency.SelectItemByCodeAndSuffix(GD.SecondCurrency.CodeAlpha.Value, GD.SecondCurrency.CompanyCode.Value)
				End If

				Me.txtLogin.Text = .MailServerLogin.Value
				Me.txtPassword.Text = .MailServerPwd.Value
				Me.txtServerName.Text = .MailServerName.Value
				Me.txtServerPort.Text = CStr(.MailServerPort)
				Me.chkSSL.Checked = .MailSSL.Value

                LoadLanguages()

				LoadInvoiceData()

				Me.txtReceiptFooter.Font = FooterFont

				Me.chkFtpEnabled.Checked = Company.FtpEnabled
				Me.txtFtpHost.Text = Company.FtpHost
				Me.txtFtpUser.Text = Company.FtpUser
				Me.txtFtpPassword.Text = Company.FtpPassword

			End With

			' Empty codes are skipped so the combo keeps no selection instead of looking up an
			' empty code. The end-validity list is taken from GD.GDConfig, not from the company.
			If Company.DayCalendar_Code.Value <> "" Then GComboDay.BoundText = Company.DayCalendar_Code.Value
			If Company.PriceGroup_Code.Value <> "" Then GComboPriceGroup.BoundText = Company.PriceGroup_Code.Value
			If Not String.IsNullOrEmpty(GD.GDConfig.EndValidityList_Code.Value) Then GComboEndValidityList.BoundText = GD.GDConfig.EndValidityList_Code.Value

		End If

		' The captions are set whether or not the company was found.
		LoadMessage()

		LanguageLabels = GData.GCompany.FindAllLabels(CompanyCode)

		' Clearing and re-adding the pages fixes the tab order and removes pages 4 and 5 unless
		' they are added back below for a super admin.
		' The focus leaves the pages for the tab control first: removing the page that holds it
		' would move it onto the emptied tab control.
		Me.ActiveControl = SSTab1
		SSTab1.Controls.Clear()
		SSTab1.Controls.Add(_SSTab1_TabPage0)
		SSTab1.Controls.Add(_SSTab1_TabPage1)
		SSTab1.Controls.Add(_SSTab1_TabPage2)
		SSTab1.Controls.Add(_SSTab1_TabPage3)
		SSTab1.Controls.Add(_SSTab1_TabPage6)
		SSTab1.Controls.Add(_SSTab1_TabPage7)
        SSTab1.Controls.Add(_SSTab1_TabPage8)
        SSTab1.Controls.Add(TabPageFtp)

		' The tree, service and link lists are only loaded when their pages are shown.
		If UI.Cashier.IsSuperAdmin Then
			SSTab1.Controls.Add(_SSTab1_TabPage4)
			SSTab1.Controls.Add(_SSTab1_TabPage5)
			LoadTree()
			LoadService()
			LoadConfLinkList()
			LoadExplLinkList()
		End If
		' The flags are cleared after every control has been filled, so any change handlers fired
		' by this loading do not count as user edits when the form closes.
		Modify = False
		Auto_Renamed = False
		CompLink = False

		' The same flag also hides cmdConfig in UpdateContext. A new cash desk shows the
		' end-validity list in place of the B2B order choice.
		If GBasic.GGBasic.IsNewCashDesk Then
			Me.lblB2BOrderBy.Visible = False
			Me.cmbB2BOrderBy.Visible = False
			Me.lblEndValidityList.Visible = True
			Me.GComboEndValidityList.Visible = True
		Else
			Me.lblB2BOrderBy.Visible = True
			Me.cmbB2BOrderBy.Visible = True
			Me.lblEndValidityList.Visible = False
			Me.GComboEndValidityList.Visible = False
		End If

		' The wait cursor set at the start of Load is only restored here, after all loading is
		' done.
		Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
		mdiMainForm.Cursor = Cursors.Default

	End Sub

	Private Sub mdiCompany_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

		' The user is only asked when something was edited and the cashier may update companies;
		' answering No cancels the close and skips all the cleanup below.
		If Modify And UI.Cashier.Allow("SGDCompanyUpd") Then
			If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
				e.Cancel = True
				Exit Sub
			End If
		End If

		' Errors are ignored while the connections are closed, so a failure on one combo does not
		' stop the others from closing; GoTo 0 restores normal error handling afterwards.
		On Error Resume Next

		' Close connection
        GComboPriceGroup.GConnectClose()
        GComboAct.GConnectClose()
        GComboWea.GConnectClose()
        GComboDay.GConnectClose()
        GComboEndValidityList.GConnectClose()

		On Error GoTo 0

		' The form is taken off the main form's register of open MDI children so the same key can
		' be opened again.
		If mdiMainForm.MDIs.Contains(MDIKey) Then
			mdiMainForm.MDIs.Remove(MDIKey)
		End If

		' When the list-return mode is on and no other form of this type is open, this form hides
		' and the company list is shown in its place.
		If mdiMainForm.Create Then
			If UI.ReturnList Then
				If Not mdiMainForm.IsOpen(Me.GetType) Then
					Me.Hide()
					ShowFormList(GetType(frmCompanyList))
				End If
			End If
		End If

	End Sub

#End Region

	''' <summary>
	''' Captions are message numbers in MyDomain. LogoDialogTitle, UseTaxQuestion and
	''' UseTaxQuestionTitle keep messages as text for later use rather than as captions.
	''' </summary>
	Private Sub LoadMessage()

		' The window title is message 0 followed by the company code, for example the caption then
		' a space then the code.
		Me.Text = MMessage.FindMessage(MyDomain, 0) & " " & Company.Code.Value

		' Standard buttons use global messages, while the form's own labels use numbers in
		' MyDomain.
		Me.cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)

		Me.lblLabel.Text = MMessage.FindMessage(MyDomain, 8)

		Me.cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
		Me.cmdOk.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        Me.cmdSearch.Text = MMessage.FindMessage(MyDomain, 136)
        Me.cmdDelete.Text = MMessage.FindMessage(MyDomain, 138)
		Me.lblFormat.Text = MMessage.FindMessage(MyDomain, 137)

		Me.fraId.Text = MMessage.FindMessage(MyDomain, 6)
		Me.lblCode.Text = MMessage.FindMessage(MyDomain, 7)

        Me.frmAd.Text = MMessage.FindMessage(MyDomain, 9)
		Me.lblPost.Text = MMessage.FindMessage(MyDomain, 10)
		Me.lblTown.Text = MMessage.FindMessage(MyDomain, 11)
		Me.lblCountry.Text = MMessage.FindMessage(MyDomain, 12)
		Me.lblTel.Text = MMessage.FindMessage(MyDomain, 13)
		Me.lblFax.Text = MMessage.FindMessage(MyDomain, 14)
		Me.lblMail.Text = MMessage.FindMessage(MyDomain, 15)
		Me.lblContactName.Text = MMessage.FindMessage(MyDomain, 16)
		Me.lblRefExt.Text = MMessage.FindMessage(MyDomain, 17)
		Me.lblAct.Text = MMessage.FindMessage(MyDomain, 18)
		Me.lblStatut.Text = MMessage.FindMessage(MyDomain, 19)
		Me.lblCapital.Text = MMessage.FindMessage(MyDomain, 20)
		Me.lblCom.Text = MMessage.FindMessage(MyDomain, 21)

		Me._SSTab1_TabPage0.Text = MMessage.FindMessage(MyDomain, 2)
		Me._SSTab1_TabPage1.Text = MMessage.FindMessage(MyDomain, 23)
		Me._SSTab1_TabPage2.Text = MMessage.FindMessage(MyDomain, 3)
		Me._SSTab1_TabPage3.Text = MMessage.FindMessage(MyDomain, 24)
		Me._SSTab1_TabPage4.Text = MMessage.FindMessage(MyDomain, 36)
		Me._SSTab1_TabPage5.Text = MMessage.FindMessage(MyDomain, 122)
		Me._SSTab1_TabPage6.Text = MMessage.FindMessage(MyDomain, 129)
        Me._SSTab1_TabPage7.Text = MMessage.FindMessage(MyDomain, 139)
        Me._SSTab1_TabPage8.Text = MMessage.FindMessage(MyDomain, 147)

		Me.lblGroup.Text = MMessage.FindMessage(MyDomain, 25)

		Me.frmCalendar.Text = MMessage.FindMessage(MyDomain, 26)
		Me.lblCalAct.Text = MMessage.FindMessage(MyDomain, 27)
		Me.lblCalWea.Text = MMessage.FindMessage(MyDomain, 28)
		Me.lblCalDay.Text = MMessage.FindMessage(MyDomain, 29)

		Me.CmdAdd.Text = MMessage.FindMessage(MyDomain, 101)
		Me.CmdRemove.Text = MMessage.FindMessage(MyDomain, 102)

		Me.lblIBANList.Text = MMessage.FindMessage(MyDomain, 108)
        Me.lblIBANCompany.Text = MMessage.FindMessage(MyDomain, 109)
        Me.lblTaxID.Text = MMessage.FindMessage(MyDomain, 110)

		Me.cmdConfig.Text = MMessage.FindMessage(MyDomain, 47)

		' The "..." is added to the domain message here rather than stored in it.
		Me.FraCompLink.Text = MMessage.FindMessage(MyDomain, 118) & "..."
		Me.fraExplLink.Text = MMessage.FindMessage(MyDomain, 119) & "..."
		Me.lblOut.Text = MMessage.FindMessage(MyDomain, 40)
		Me.lblIn.Text = MMessage.FindMessage(MyDomain, 41)

		Me.lblLogo.Text = MMessage.FindMessage(MyDomain, 42)

		Me.CmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
		LogoDialogTitle = MMessage.FindMessage(MyDomain, 44)

		' Grid columns 0 to 2 take messages 105 to 107 in that order.
		Me.TDBGridIBAN.Columns(0).Caption = MMessage.FindMessage(MyDomain, 105)
		Me.TDBGridIBAN.Columns(1).Caption = MMessage.FindMessage(MyDomain, 106)
		Me.TDBGridIBAN.Columns(2).Caption = MMessage.FindMessage(MyDomain, 107)

        Me.optCashDeskLimit.Text = MMessage.FindMessage(MyDomain, 45)
        Me.optWithDongle.Text = MMessage.FindMessage(MyDomain, 111)
        Me.LblCDK_WithOrder.Text = MMessage.FindMessage(MyDomain, 113)

		Me.chkUseTax.Text = MMessage.FindMessage(MyDomain, 115)

		UseTaxQuestion = MMessage.FindMessage(MyDomain, 116)
		UseTaxQuestionTitle = MMessage.FindMessage(MyDomain, 117)

		Me.lblExplOut.Text = MMessage.FindMessage(MyDomain, 121)
		Me.LblExplIn.Text = MMessage.FindMessage(MyDomain, 120)

		Me.lblB2BOrderBy.Text = MMessage.FindMessage(MyDomain, 123)
        Me.lblEndValidityList.Text = MMessage.FindMessage(MyDomain, 159)
        Me.lblSecondCurrency.Text = MMessage.FindMessage(MyDomain, 124)

		Me.lblCancelMoreInfo.Text = MMessage.FindMessage(MyDomain, 125)
		Me.fraCancel.Text = MMessage.FindMessage(MyDomain, 126)
		Me._optAutomaticMoreInfoCancel_0.Text = MMessage.FindMessage(MyDomain, 127)
		Me._optAutomaticMoreInfoCancel_1.Text = MMessage.FindMessage(MyDomain, 128)

		Me.fraFreeBook.Text = MMessage.FindMessage(MyDomain, 130)
		Me.fraTermBook.Text = MMessage.FindMessage(MyDomain, 131)

		Me.lblFreeBookInfo1.Text = MMessage.FindMessage(MyDomain, 132)
		Me.lblFreeBookInfo2.Text = MMessage.FindMessage(MyDomain, 133)
        Me.lblFreeBookSaleDiscount.Text = MMessage.FindMessage(MyDomain, 134)
        Me.lblTermBook.Text = MMessage.FindMessage(MyDomain, 135)

        Me.grpServer.Text = MMessage.FindMessage(MyDomain, 140)
        Me.lblServerName.Text = MMessage.FindMessage(MyDomain, 141)
        Me.lblServerPort.Text = MMessage.FindMessage(MyDomain, 142)
        Me.lblLogin.Text = MMessage.FindMessage(MyDomain, 143)
        Me.lblPassword.Text = MMessage.FindMessage(MyDomain, 144)
        Me.chkSSL.Text = MMessage.FindMessage(MyDomain, 145)

        Me.lblReceiptFooter.Text = MMessage.FindMessage(MyDomain, 146)
        Me.cmdFont.Text = MMessage.FindMessage(MyDomain, 148)

        Me.chkMultilingual.Text = MMessage.FindMessage(MyDomain, 151)

        Me.fraAddReport.Text = MMessage.FindMessage(MyDomain, 149)
        Me.lblAddReport.Text = MMessage.FindMessage(MyDomain, 150)

        Me.chkFtpEnabled.Text = MMessage.FindMessage(MyDomain, 153)
        Me.lblFtpHost.Text = MMessage.FindMessage(MyDomain, 154)
        Me.lblFtpUser.Text = MMessage.FindMessage(MyDomain, 155)
        Me.lblFtpPassword.Text = MMessage.FindMessage(MyDomain, 156)
        Me.TabPageFtp.Text = MMessage.FindMessage(MyDomain, 157)

        Me.lblEmailBody.Text = MMessage.FindMessage(MyDomain, 161)
        Me.lblReceiptSecondLanguage.Text = MMessage.FindMessage(MyDomain, 162)
	End Sub

	Private Sub UpdateContext()

		' The checks are combined with And, not AndAlso, so IsFieldValid runs for every field and
		' marks each label even after an earlier check has failed.
		Dim isTrue As Boolean

		Me.mskTaxID.GEnabled = chkUseTax.Checked

		Me.mskCashDeskLimit.GEnabled = optCashDeskLimit.Checked

		' For a non-super-admin, the order-limit field and its label follow the company's
		' SCRMOMEditTicket right; for a super admin their visibility is left as it is.
		If Not UI.Cashier.IsSuperAdmin() Then
			MskCDK_WithOrder.Visible = Company.Allow("SCRMOMEditTicket")
			LblCDK_WithOrder.Visible = Company.Allow("SCRMOMEditTicket")

		End If

		isTrue = UI.Cashier.Allow("SGDCompanyUpd")
        isTrue = isTrue And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(Me.mskLabel.Text) <> "", lblLabel)

		If UI.Cashier.IsSuperAdmin() Then
			' The cash desk limit may only be blank when the dongle option is chosen. For example,
			' a blank limit with optWithDongle checked passes, while a blank limit with
			' optCashDeskLimit checked fails.
			isTrue = isTrue And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(Me.mskCashDeskLimit.Text) <> "" Or Me.optWithDongle.Checked = True, optCashDeskLimit)
			isTrue = isTrue And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(Me.MskCDK_WithOrder.Text) <> "", LblCDK_WithOrder)
		End If

		' A mail address is only required once a mail server name is entered.
		If Not String.IsNullOrEmpty(Me.txtServerName.Text) Then
			isTrue = isTrue And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(Me.mskMail.Text) <> "", lblMail)
		Else
			' The result is discarded; this call only clears any error mark left on the label by
			' an earlier check.
			GUIGUIGlobal_definst.GU.IsFieldValid(True, lblMail)
		End If

		' Multilingual mode needs a language selected, since SelectedIndex -1 means none.
		If Me.chkMultilingual.Checked Then
			isTrue = isTrue And GUIGUIGlobal_definst.GU.IsFieldValid(cmbLanguages.SelectedIndex <> -1, chkMultilingual)
		End If

		Me.panelFtp.Enabled = Me.chkFtpEnabled.Checked
		' FTP fields are trimmed before the check, so a host made only of spaces fails. When FTP
		' is off, the three labels are cleared the same way as the mail label.
		If Me.chkFtpEnabled.Checked Then
			isTrue = isTrue And GUIGUIGlobal_definst.GU.IsFieldValid(Me.txtFtpHost.Text.Trim <> "", Me.lblFtpHost)
			isTrue = isTrue And GUIGUIGlobal_definst.GU.IsFieldValid(Me.txtFtpUser.Text.Trim <> "", Me.lblFtpUser)
			isTrue = isTrue And GUIGUIGlobal_definst.GU.IsFieldValid(Me.txtFtpPassword.Text.Trim <> "", Me.lblFtpPassword)
		Else
			GUIGUIGlobal_definst.GU.IsFieldValid(True, Me.lblFtpHost)
			GUIGUIGlobal_definst.GU.IsFieldValid(True, Me.lblFtpUser)
			GUIGUIGlobal_definst.GU.IsFieldValid(True, Me.lblFtpPassword)
		End If

		' OK is only enabled when the cashier may update companies and every check above passed.
		Me.cmdOk.Enabled = isTrue

		cmdConfig.Visible = Not GBasic.GGBasic.IsNewCashDesk
		Me.cmdConfig.Enabled = UI.Cashier.Allow("SSCashDeskConfigurationUpd")

	End Sub

	''' <summary>
	''' Each edit handler below follows the same pattern: it sets Modify, which Closing uses to
	''' confirm discarding edits, and then calls UpdateContext to re-check the fields and the OK
	''' button.
	''' </summary>
	Private Sub GComboDay_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboDay.Change
		Modify = True
		UpdateContext()
	End Sub

	Private Sub GComboPriceGroup_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboPriceGroup.Change
		Modify = True
		UpdateContext()
	End Sub

	Private Sub GComboWea_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboWea.Change
		Modify = True
		UpdateContext()
	End Sub

	''' <summary>
	''' Picking an item in the source list allows Add and disables Remove, so only one direction is
	''' offered at a time.
	''' </summary>
	Private Sub ListFrom_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListFrom.SelectedIndexChanged
		CmdRemove.Enabled = False
		CmdAdd.Enabled = True
	End Sub

	''' <summary>
	''' A double-click acts as Add, but only when an item is actually selected.
	''' </summary>
	Private Sub ListFrom_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListFrom.DoubleClick
		If ListFrom.SelectedIndex <> -1 Then
			CmdAdd.PerformClick()
		End If
	End Sub

	Private Sub mskAct_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAct.Change
		Modify = True
		UpdateContext()
	End Sub

	Private Sub mskAd1_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAd1.Change
		Modify = True
		UpdateContext()
	End Sub

	Private Sub mskAd2_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAd2.Change
		Modify = True
		UpdateContext()
	End Sub

	Private Sub mskAd3_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskAd3.Change
		Modify = True
		UpdateContext()
	End Sub

	Private Sub mskCapital_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCapital.Change
		Modify = True
		UpdateContext()
	End Sub

	Private Sub mskCom_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCom.TextChanged
		Modify = True
		UpdateContext()
	End Sub

	Private Sub mskContactName_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskContactName.Change
		Modify = True
		UpdateContext()
	End Sub

	Private Sub mskCountry_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCountry.Change
		Modify = True
		UpdateContext()
	End Sub

	Private Sub mskFax_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskFax.Change
		Modify = True
		UpdateContext()
	End Sub

	Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
		Modify = True
		UpdateContext()
	End Sub

	Private Sub LoadCombo()
        ' Each combo is given a DSN, a query and the column names it binds to. Load then selects
        ' entries by setting BoundText to the stored code.
        Dim stSQL As String

		'********* ComboDay
		stSQL = "Select ltrim(rtrim(Code)) as CalCode,Code+' '+Label As CodeLabel"
		stSQL = stSQL & " from Calendar "
		' The company filter is the text from Company.Code.VBtoSQLEgal, appended right after the
		' column name.
		stSQL = stSQL & " where CompanyCode " & Company.Code.VBtoSQLEgal
		stSQL = stSQL & " and Type=" & GData.GDeclaration.ECalendarType.ECATDayCode
		stSQL = stSQL & " order by Code,Label"

		' The bound column is the trimmed code, while the visible text is the code and label
		' joined with a space.
		GComboDay.DSN = GD.DSN
		GComboDay.SQL = stSQL
		GComboDay.BoundColumn = "CalCode"
		GComboDay.ListField = "CodeLabel"

        '********* ComboPriceGroup
        stSQL = "SELECT LTRIM(rtrim(Code)) AS PGCode,Code+' '+Label AS CodeLabel"
        stSQL = stSQL & " FROM PriceGroup "
        stSQL = stSQL & " WHERE CompanyCode " & Company.Code.VBtoSQLEgal
        stSQL = stSQL & " AND Type=" & 1
        stSQL = stSQL & " AND Group_Code IS NULL "
        stSQL = stSQL & " ORDER BY Code,Label"

        GComboPriceGroup.DSN = GD.DSN
        GComboPriceGroup.SQL = stSQL
        GComboPriceGroup.BoundColumn = "PGCode"
        GComboPriceGroup.ListField = "CodeLabel"

        '********* ComboEndValidityList
        stSQL = "SELECT LTRIM(rtrim(Code)) AS RCode,Code+' '+Label AS CodeLabel"
        stSQL = stSQL & " FROM InfoList "
        stSQL = stSQL & " WHERE CompanyCode " & Company.Code.VBtoSQLEgal
        stSQL = stSQL & " AND Type=" & 0
        stSQL = stSQL & " ORDER BY Code,Label"

        GComboEndValidityList.DSN = GD.DSN
        GComboEndValidityList.SQL = stSQL
        GComboEndValidityList.BoundColumn = "RCode"
        GComboEndValidityList.ListField = "CodeLabel"

        '********* cmbFreeBookSaleDiscount
		stSQL = "SELECT DISTINCT Code, CompanyCode, Label"
		stSQL = stSQL & " FROM MoreInfo"
		' Only MoreInfo rows belonging to the system sale-discount info list are offered.
		stSQL = stSQL & " WHERE InfoListCode" & New GBasic.GBString(GD.GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysSaleDiscount).Code).VBtoSQLEgal

		Me.cmbFreeBookSaleDiscount.SetItemList(GData.GGData.MakeItemList(True, Me.Company.IsOtherConfigSuppliers, stSQL, "Code", "CompanyCode", "Label"))

		' Each of these three combos gets its own list from a separate call rather than sharing
		' one.
		Me.cmbFreeBookInfo1.SetItemList(GData.GMoreInfo.MakeItemList(Company, True))
		Me.cmbFreeBookInfo2.SetItemList(GData.GMoreInfo.MakeItemList(Company, True))
		Me.cmbTermBook.SetItemList(GData.GMoreInfo.MakeItemList(Company, True))

		' The add-report list joins the MoreInfo items of seven types into one list, then sorts it
		' so the types are mixed in a single order.
		Dim items As New GBasic.GItemList(True, True)

		items.AddRange(GData.GMoreInfo.MakeItemList(Company, True, GData.GDeclaration.EMoreInfoType.Free))
		items.AddRange(GData.GMoreInfo.MakeItemList(Company, True, GData.GDeclaration.EMoreInfoType.Sale))
		items.AddRange(GData.GMoreInfo.MakeItemList(Company, True, GData.GDeclaration.EMoreInfoType.User))
		items.AddRange(GData.GMoreInfo.MakeItemList(Company, True, GData.GDeclaration.EMoreInfoType.Distribution))
		items.AddRange(GData.GMoreInfo.MakeItemList(Company, True, GData.GDeclaration.EMoreInfoType.Deal))
		items.AddRange(GData.GMoreInfo.MakeItemList(Company, True, GData.GDeclaration.EMoreInfoType.SaleFree))
		items.AddRange(GData.GMoreInfo.MakeItemList(Company, True, GData.GDeclaration.EMoreInfoType.User_DayAddFree))

		items.Sort()

		Me.cmbAddReport.SetItemList(items)

		Dim _items As New GBasic.GItemList(Company.IsOtherConfigSuppliers, True)

		_items = GData.GCurrency.MakeItemList(Company, True)
		' A blank item is put first so the user can choose no second currency.
		_items.Insert(0, New GBasic.GItem("", "", ""))

		Me.cmbSecondCurrency.SetItemList(_items)

		' The order Start then End matches the index mapping B2BOrderBy - 1 used in Load.
		With GUIGUIGlobal_definst.GU.Translator
			Me.cmbB2BOrderBy.Items.Add(.GetCleanMessage(.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUStart)))
			Me.cmbB2BOrderBy.Items.Add(.GetCleanMessage(.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUEnd)))
		End With

    End Sub

	Private Sub mskMail_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskMail.Change
		Modify = True
		UpdateContext()
	End Sub

	Private Sub mskPost_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskPost.Change
		Modify = True
		UpdateContext()
	End Sub

	Private Sub mskRefExt_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskRefExt.Change
		Modify = True
		UpdateContext()
	End Sub

	Private Sub mskStatut_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskStatut.Change
		Modify = True
		UpdateContext()
	End Sub

	Private Sub mskTaxID_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskTaxID.Change
		Modify = True
		UpdateContext()
	End Sub

	Private Sub mskTel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskTel.Change
		Modify = True
		UpdateContext()
	End Sub

	Private Sub mskTown_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskTown.Change
		Modify = True
		UpdateContext()
	End Sub

	''' <summary>
	''' CheckedChanged fires on both the option being cleared and the one being set; handling only
	''' the checked one means one update per switch.
	''' </summary>
	Private Sub optCashDeskLimit_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optCashDeskLimit.CheckedChanged
		If eventSender.Checked Then
			Modify = True
			UpdateContext()
		End If
	End Sub
	''' <summary>
	''' As with optCashDeskLimit, only the option that became checked marks the form modified and
	''' re-checks it.
	''' </summary>
	Private Sub optWithDongle_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optWithDongle.CheckedChanged
		If eventSender.Checked Then
			Modify = True
			UpdateContext()
		End If
	End Sub

End Class
