' Edits one company record: the form copies its text boxes, combos and option boxes into Company,
' moves account entries between the ListFrom list and the TDBGridIBAN grid (backed by ArrayIban
' and its row count NbIban), and lets the user pick a bitmap logo, print a company report, open
' help or start a configuration run. cmdAdd_Click and CmdRemove_Click move one entry at a time in
' either direction and keep NbIban equal to the number of rows in ArrayIban. When IbanOK is set,
' cmdOk_Click writes those rows as the company's IBAN links. The Modify flag, which choosing a
' logo also sets, decides whether cmdOk_Click saves the company inside a GD transaction, with a
' nested GSA transaction for service authorisations and a rebuild of supplier company links; any
' failed step is shown from GD.Error and the form stays open. Form_Initialize_Renamed registers
' the form with the main MDI window under a fresh key.
Partial Friend Class mdiCompany
	Inherits System.Windows.Forms.Form
	
	Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles CmdAdd.Click
		
		Dim q As String
		Dim S As String
		Dim SQL As String
		Dim WhereCode As GBasic.GBString
		Dim rs As GBasic.GMDBResultSet
		
		WhereCode = New GBasic.GBString
		rs = Nothing
		
		If ListFrom.SelectedIndex > - 1 Then
			' The selected entry leaves ListFrom before it is checked, so a blank entry is dropped
			' without being added to the grid.
			S = GUIGUIGlobal_definst.GU.GetItemString(ListFrom, ListFrom.SelectedIndex)
			ListFrom.Items.RemoveAt(ListFrom.SelectedIndex)
			If Trim(S) <> "" Then
				' The code is everything up to and including the first space: for "AB1 Label 123",
				' q is "4" and WhereCode becomes "AB1 " with its trailing space. If there is no
				' space, q is "0" and the code is empty. cmdOk_Click trims this column before
				' saving it.
				q = CStr(InStr(1, S, " "))
				WhereCode.Value = Mid(S, 1, CInt(q))
				
				SQL = "SELECT Label, Num FROM Account "
				SQL = SQL & "WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
				SQL = SQL & " AND Code" & WhereCode.VBtoSQLEgal
				
				' Label and Num for that code in this company fill columns 1 and 2 of the new row.
				' Column 0 keeps the code as parsed above.
				GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(SQL, rs)
				
				NbIban = NbIban + 1
				' The first row sizes ArrayIban to one row of four columns, and later rows are inserted at
				' the end.
				If NbIban <> 1 Then
					' Pending grid edits are pushed before ArrayIban changes shape.
					TDBGridIBAN.Update()
					ArrayIban.Insert(1, NbIban - 1)
				Else
					ArrayIban.Redim(0, NbIban - 1, 0, 3)
				End If
				ArrayIban.Value(NbIban - 1, 0) = WhereCode.Value
				ArrayIban.Value(NbIban - 1, 1) = Trim(CStr(rs.rdoColumns("Label").Value))
				ArrayIban.Value(NbIban - 1, 2) = Trim(CStr(rs.rdoColumns("Num").Value))
				
				' The bookmark is the zero-based index of the row just added, so the grid selects
				' it.
				TDBGridIBAN.Bookmark = NbIban - 1
				TDBGridIBAN.Refresh()
				TDBGridIBAN.Focus()
				
				' Add stays disabled here after one transfer, and Remove is enabled because the
				' grid now holds at least one row.
				CmdAdd.Enabled = False
				CmdRemove.Enabled = True
			End If
		End If
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles cmdCancel.Click
		
		Me.Close()
		
	End Sub
	
	Private Sub cmdConfig_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles cmdConfig.Click
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' The configuration run receives the current company code as its argument, under a wait
		' cursor.
		RunGuiSale("config " & UI.Company.Code.Value)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles cmdHelp.Click
		
		GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32(), "GUIData_Company.htm")
	End Sub
	
	''' <summary>
	''' ValidationError holds True while every step has succeeded, and each later step runs only
	''' while it is still True. Each lookup, update or transaction call overwrites it, and the
	''' Error.Init calls set it to False. The form closes only if it ends True; otherwise GD.Error
	''' is displayed.
	''' </summary>
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		
		'type validation
		Dim ValidationError As Boolean
		
		Dim Profile As GSafe.GProfile
		Dim ProfileNb As Short
		Dim WhereCode As GBasic.GBString
		
		Dim GService As GSafe.GService
		
		Dim GCashDeskModel As GData.GCashDeskModel
		Dim GCompany As GData.GCompany
		Dim ProfileFound As Boolean
		Dim CashDeskUpdated As Boolean
		Dim Error_Renamed As Boolean
		Dim CompanyLinkCollection As Microsoft.VisualBasic.Collection
		Dim ServerCode As String = Nothing
		Dim CashDesk As GData.GCashDesk
		Dim CDKNumber As Integer
		Dim IbanLabel As GBasic.GBString
		
		Dim ServerCompanyLink As GData.GCompanyLink
		
		Dim i As Short
		
		IbanLabel = New GBasic.GBString
		CashDesk = New GData.GCashDesk
		WhereCode = New GBasic.GBString
		GService = New GSafe.GService
		GCashDeskModel = New GData.GCashDeskModel
		GCompany = New GData.GCompany
		' Starting True lets an unmodified form skip the save and go straight to the IBAN, label
		' and close steps.
		ValidationError = True
		
		If Modify Then
			mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
			
			Call SaveInvoiceData()
			
			' Control de la saisie
			ValidationError = GDataGDGlobal_definst.GD.BeginTransaction()
			
			If ValidationError Then
				' Mise a jour
				
				Company.Name.Value = mskLabel.Text
				Company.Address1.Value = mskAd1.Text
				Company.Address2.Value = mskAd2.Text
				Company.Address3.Value = mskAd3.Text
				Company.PostCode.Value = mskPost.Text
				Company.Town.Value = mskTown.Text
				Company.Country.Value = mskCountry.Text
				Company.TelephonNumber.Value = mskTel.Text
				Company.FaxNumber.Value = mskFax.Text
				Company.Mail.Value = mskMail.Text
				Company.ContactName.Value = mskContactName.Text
				Company.ExternRef.Value = mskRefExt.Text
				Company.ActivityCode.Value = mskAct.Text
				Company.LegalStatus.Value = mskStatut.Text
				Company.Capital.Value = mskCapital.Text
				
				Company.TaxID.Value = mskTaxID.Text
				
				Company.Comment.Value = mskCom.Text
				Company.Logo = GBasicGBGlobal_definst.GB.ImageToBytes(picLogo.Image)
				
				Company.CDKOrderLimit = 0
				' Combo positions are zero-based and the enum is taken as one-based: index 0
				' becomes value 1, index 2 becomes value 3.
				Company.B2BOrderBy = CType(cmbB2BOrderBy.SelectedIndex + 1, GData.GDeclaration.EOrderContractCustomer)
				
				' Each of these combos gives a pair: its suffix is stored as the company code and
				' its code as the record code.
				Company.FreeBookSaleDiscount_CompanyCode.Value = cmbFreeBookSaleDiscount.GetSelectedSuffix
				Company.FreeBookSaleDiscount_Code.Value = cmbFreeBookSaleDiscount.GetSelectedCode
				Company.FreeBookInfo1_CompanyCode.Value = cmbFreeBookInfo1.GetSelectedSuffix
				Company.FreeBookInfo1_Code.Value = cmbFreeBookInfo1.GetSelectedCode
				Company.FreeBookInfo2_CompanyCode.Value = cmbFreeBookInfo2.GetSelectedSuffix
				Company.FreeBookInfo2_Code.Value = cmbFreeBookInfo2.GetSelectedCode
				Company.TermBookInfo_CompanyCode.Value = cmbTermBook.GetSelectedSuffix
				Company.TermBookInfo_Code.Value = cmbTermBook.GetSelectedCode
				Company.AddReportInfo_CompanyCode.Value = cmbAddReport.GetSelectedSuffix
				Company.AddReportInfo_Code.Value = cmbAddReport.GetSelectedCode
				
				Company.WithDongle.Value = optWithDongle.Checked
				Company.AutomaticMoreInfoCancel.Value = Not _optAutomaticMoreInfoCancel_0.Checked
				' The global SecondCurrency is replaced by a fresh object that the lookup fills.
				' On a miss it becomes Nothing and the company's currency codes are cleared, so
				' the global and the company agree.
				GDataGDGlobal_definst.GD.SecondCurrency = New GData.GCurrency
				If GDataGDGlobal_definst.GD.FindCurrencyByCodeAlpha(New GBasic.GBString(cmbSecondCurrency.GetSelectedSuffix), New GBasic.GBString(cmbSecondCurrency.GetSelectedCode), GDataGDGlobal_definst.GD.SecondCurrency) Then
					
					Company.SecondCurrency_Code.Value = GDataGDGlobal_definst.GD.SecondCurrency.Code.Value
					Company.SecondCurrency_CompanyCode.Value = GDataGDGlobal_definst.GD.SecondCurrency.CompanyCode.Value
				Else
					GDataGDGlobal_definst.GD.SecondCurrency = Nothing
					Company.SecondCurrency_Code.Value = ""
					Company.SecondCurrency_CompanyCode.Value = ""
				End If
				
				
				If Not chkUseTax.Checked And Company.UseTax.Value Then
					If GUI.GMessageBox.Question(UseTaxQuestion, UseTaxQuestionTitle, MsgBoxStyle.OkOnly) = MsgBoxResult.Yes Then
						'RAZ Tax
						GDataGDGlobal_definst.GD.RAZTax(CompanyCode)
					Else
						chkUseTax.Checked = True
					End If
				End If
				
				Company.UseTax.Value = chkUseTax.Checked
				
				' The cash desk limit is read only for linked companies, and a conversion error
				' leaves the previous CashDeskLimit in place.
				Try 
					If CompLink = True Then
						Company.CashDeskLimit = CShort(mskCashDeskLimit.Text)
					End If
				Catch ex As Exception
				End Try
				' A positive order limit must not exceed the cash desk limit unless a dongle is
				' used. For example, 5 against a limit of 3 without a dongle raises message 114
				' with "5 / 3" and clears the flag. Zero or less stores 0.
				If CShort(MskCDK_WithOrder.Text) > 0 Then
					If Not Company.WithDongle.Value AndAlso CShort(MskCDK_WithOrder.Text) > CShort(mskCashDeskLimit.Text) Then
						GDataGDGlobal_definst.GD.Error.Init(MMessage, MyDomain, 114, 1, "mdiCompany", "cmdOk_Click()", MskCDK_WithOrder.Text & " / " & mskCashDeskLimit.Text, "", 0, "")
						ValidationError = False
					Else
						Company.CDKOrderLimit = CShort(MskCDK_WithOrder.Text)
					End If
				Else
					Company.CDKOrderLimit = 0
				End If
				' The menu follows UseTax at once, before the company update below has run.
				mdiMainForm.mnuTicketingTax.Enabled = Company.UseTax.Value
				
				'Mail Server
				Company.MailServerName.Value = txtServerName.Text
				' TryParse writes straight into MailServerPort, and text that does not parse
				' leaves it Nothing.
				If Not Integer.TryParse(txtServerPort.Text, Company.MailServerPort) Then
					Company.MailServerPort = Nothing
				End If
				Company.MailServerLogin.Value = txtLogin.Text
				Company.MailServerPwd.Value = txtPassword.Text
				Company.MailSSL.Value = chkSSL.Checked
				
				'Verification for Cashdesk Open Limit
				If ValidationError Then
					If optCashDeskLimit.Checked = True Then
						CDKNumber = 0
						ValidationError = GDataGDGlobal_definst.GD.FindFirstCashDesk(Company.Code, CashDesk)
						
						Do While ValidationError
							If CashDesk.Sale.Value = True Then
								CDKNumber = CDKNumber + 1
							End If
							ValidationError = GDataGDGlobal_definst.GD.FindNextCashDesk(CashDesk)
						Loop
						ValidationError = (Company.CashDeskLimit >= CDKNumber)
						If Not ValidationError Then
							GDataGDGlobal_definst.GD.Error.Init(MMessage, MyDomain, 112, 1, "mdiCompany", "cmdOk_Click()", CType(CDKNumber, String) & " / " & CType(Company.CashDeskLimit, String), "", 0, "")
						End If
					Else
						' With no open-desk limit selected, the flag is reset to True and the save
						' goes on.
						ValidationError = True
					End If
				End If
				If ValidationError Then
					' A chosen day calendar is always tied to this company with the day-code
					' calendar type. An empty combo clears all three fields.
					If GComboDay.BoundText <> "" Then
						Company.DayCalendar_Code.Value = GComboDay.BoundText
						Company.DayCalendar_CompanyCode.Value = Company.Code.Value
						Company.DayCalendar_Type.Value = GData.GDeclaration.ECalendarType.ECATDayCode
					Else
						Company.DayCalendar_Code.Value = ""
						Company.DayCalendar_CompanyCode.Value = ""
						Company.DayCalendar_Type.Value = 0
					End If
					
					If GComboPriceGroup.BoundText <> "" Then
						Company.PriceGroup_Code.Value = GComboPriceGroup.BoundText
						Company.PriceGroup_CompanyCode.Value = Company.Code.Value
					Else
						Company.PriceGroup_Code.Value = ""
						Company.PriceGroup_CompanyCode.Value = ""
					End If
					
					Company.FtpEnabled = chkFtpEnabled.Checked
					Company.FtpHost = txtFtpHost.Text.Trim
					Company.FtpUser = txtFtpUser.Text.Trim
					Company.FtpPassword = txtFtpPassword.Text.Trim
					
					' Company is written here first. The service-option step below may write it
					' again.
					ValidationError = Company.Update(False)
					'Update of the company
					
					Error_Renamed = False
					' Message 160 is raised when no end-validity list is chosen while the
					' configuration has one and this company's tickets depend on a validity list.
					' Otherwise the configuration takes the combo's value, even an empty one, and
					' is saved.
					If String.IsNullOrEmpty(GComboEndValidityList.BoundText) And
						Not String.IsNullOrEmpty(GDataGDGlobal_definst.GD.GDConfig.EndValidityList_Code.Value) AndAlso
						GDataGDGlobal_definst.GD.CheckIfTicketHaveValidityByList(UI.Company.Code) Then
						
						GDataGDGlobal_definst.GD.Error.Init(MMessage, MyDomain, 160, 1, "mdiCompany", "cmdOk_Click()", "", "", 0, "")
						Error_Renamed = True
					End If
					If Error_Renamed Then
						ValidationError = False
					Else
						GDataGDGlobal_definst.GD.GDConfig.EndValidityList_Code.Value = GComboEndValidityList.BoundText
						GDataGDGlobal_definst.GD.GDConfig.EndValidityList_CompanyCode.Value = Company.Code.Value
						GDataGDGlobal_definst.GD.GDConfig.Update(False)
						
					End If
					
					' Authorisations are rebuilt in a separate GSA transaction. All links are
					' deleted, then each tree node whose image is "ON" is looked up by its Key as
					' a service code and linked. The node collection is walked from 1 to Count,
					' and the loop stops at the first failure.
					If ValidationError AndAlso Auto_Renamed Then
						'autoriser les services pour le compte SUPER
						GSafeGSGlobal_definst.GSA.BeginTransaction()
						ValidationError = Company.DeleteAllAutorisations(False)
						
						If ValidationError Then
							For ProfileNb = 1 To TV1.Nodes.Count
								If TV1.Nodes(ProfileNb).Image = "ON" Then
									' la récupération du Code est spécifique à cette version et doit être adapté dans les autres sources
									WhereCode.Value = TV1.Nodes(ProfileNb).Key
									ValidationError = GDataGDGlobal_definst.GD.FindService(WhereCode, GService)
									If ValidationError Then
										ValidationError = Company.LinkAutorisation(GService, False)
									End If
								End If
								If Not ValidationError Then Exit For
							Next
						End If
						'on vire les options non valides pour le pack ou le nvx SGU
						If Not Company.Allow("SCRMOMEditTicket") Then
							Company.CDKOrderLimit = 0
							ValidationError = Company.Update(False)
							
							If ValidationError Then
								ValidationError = GDataGDGlobal_definst.GD.FindFirstCashDesk(Company.Code, CashDesk)
								CashDeskUpdated = True
								Do While ValidationError
									If CashDesk.Order.Value Then
										CashDesk.Order.Value = False
										CashDeskUpdated = CashDesk.Update(False)
										If Not CashDeskUpdated Then Exit Do
									End If
									ValidationError = GDataGDGlobal_definst.GD.FindNextCashDesk(CashDesk)
								Loop
								' The loop ends on False, so the result is taken from the cash
								' desk updates once the loop is over.
								ValidationError = CashDeskUpdated
							End If
						End If
						
						If ValidationError Then
							' The company's service collection is rebuilt, then pushed to every
							' profile of the company, stopping at the first profile that fails.
							' The GSA transaction then ends with the resulting flag.
							ValidationError = Company.BuildCollection
							If ValidationError Then
								Profile = New GSafe.GProfile
								ProfileFound = GSafeGSGlobal_definst.GSA.FindFirstProfile(Company.Code, Profile)
								Do While ProfileFound
									ValidationError = Profile.UpdateAllAutorisations(Company.CServices, False)
									If Not ValidationError Then Exit Do
									ProfileFound = GSafeGSGlobal_definst.GSA.FindNextProfile(Profile)
								Loop
							End If
						End If
						GSafeGSGlobal_definst.GSA.EndTransaction(ValidationError)
					End If
					
					' Supplier links are recreated from the two lists. The configuration list
					' makes links keyed by server code with only UseConfigData set. The
					' exploitation list then reuses the link with the same key or makes a new one,
					' and sets UseExploitationData. For example, configuration A, B and
					' exploitation B, C give A (config), B (both) and C (exploitation only).
					If ValidationError AndAlso CompLink Then
						' Modification of the different companies
						ValidationError = Company.DeleteAllCompanySupplier(False)
						
						If ValidationError Then
							CompanyLinkCollection = New Microsoft.VisualBasic.Collection
							For i = 0 To lstConfIn.Items.Count - 1
								Call TextlstCompany(lstConfIn, i, ServerCode)
								ServerCompanyLink = New GData.GCompanyLink
								ServerCompanyLink.CompanyCode.Value = Company.Code.Value
								ServerCompanyLink.SupplierCompany_Code.Value = ServerCode
								ServerCompanyLink.UseConfigData.Value = True
								ServerCompanyLink.UseExploitationData.Value = False
								CompanyLinkCollection.Add(ServerCompanyLink, ServerCode)
							Next i
							For i = 0 To lstExplIn.Items.Count - 1
								Call TextlstCompany(lstExplIn, i, ServerCode)
								Try
									ServerCompanyLink = CType(CompanyLinkCollection.Item(ServerCode), GData.GCompanyLink)
									CompanyLinkCollection.Remove(ServerCode)
								Catch ex As Exception
									'avec des gestion de code classique pas de test sur la clé et donc message d'erreur dans le LOG
									ServerCompanyLink = New GData.GCompanyLink
									ServerCompanyLink.CompanyCode.Value = Company.Code.Value
									ServerCompanyLink.SupplierCompany_Code.Value = ServerCode
									ServerCompanyLink.UseConfigData.Value = False
								End Try
								ServerCompanyLink.UseExploitationData.Value = True
								CompanyLinkCollection.Add(ServerCompanyLink, ServerCode)
							Next 
							
							' Every link is inserted in collection order, and the loop stops at
							' the first insert that fails.
							For Each ServerCompanyLink In CompanyLinkCollection
								ValidationError = ServerCompanyLink.AddNew(False)
								If Not ValidationError Then Exit For
							Next
						End If
					End If
				End If
			End If
			' Everything written since BeginTransaction is settled by this single call with the
			' final flag.
			GDataGDGlobal_definst.GD.EndTransaction(ValidationError)
			mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default 
		End If
		
		' The IBAN links are rewritten after the GD transaction has ended: all are deleted, then
		' one is added for each grid row's trimmed code. When NbIban is 0 the loop runs from 0 to
		' -1 and adds nothing.
		If ValidationError AndAlso IbanOK Then
			ValidationError = Company.DeleteAllIbanLink()
			For i = 0 To CShort(NbIban - 1)
				IbanLabel.Value = Trim(CStr(ArrayIban.Value(i, 0)))
				Call Company.AddAnIban(IbanLabel)
			Next 
			
		End If
		
		If ValidationError And bUpdateLanguageLabels Then
			ValidationError = UpdateLanguageLabels()
		End If
		
		If ValidationError Then
			' Modification is validated
			'US 6387
			If mdiMainForm.Create = False Then
				ValidationError = GDataGDGlobal_definst.GD.FindCompany(Company.Code, UI.Company)
				If Auto_Renamed Then
					Call Company.BuildCollection
				End If
			End If
			'End US
			Modify = False
			Me.Close()
		Else
			' problems
			GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
		End If
		
	End Sub
	
	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdPrint.Click
		
		Dim Param As String = Nothing
		Dim MsgBuf As String
		Dim MaxLenPrefix As Short
		Dim wCrystal As GUI.GReportDoc
		wCrystal = New GUI.GReportDoc
		
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		wCrystal.WindowTitle = GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 0))
		wCrystal.ReportTitle = GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 0))
		
		'Prints the Label in the header
		MsgBuf = MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 1)
		' An apostrophe in the message would end the formula's string literal, so the text is
		' split at the first one. For example, "Date d'edition" gives 'Date d' + {@Quote} +
		' 'edition ...: the kept apostrophe opens the second literal.
		MaxLenPrefix = CShort(InStr(1, MsgBuf, "'"))
		If MaxLenPrefix = 0 Then
			wCrystal.Formulas(0) = "FRHNow='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 1) & " " & Now & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
		Else
			wCrystal.Formulas(0) = "FRHNow='" & Mid(MsgBuf, 1, MaxLenPrefix - 1) & "' + {@Quote} + " & Mid(MsgBuf, MaxLenPrefix, Len(MsgBuf)) & " " & Now & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
		End If
		
		wCrystal.Formulas(1) = "FPFCopyRight='" & GGPLApplication_definst.GetCopyright() & "'"
		
		
		
		' From here on the message number is the formula slot plus one: slot 2 takes message 3 and
		' slot 22 takes message 23.
		wCrystal.Formulas(2) = "FDAccount='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 3) & "'"
		wCrystal.Formulas(3) = "FDActCalendar='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 4) & "'"
		wCrystal.Formulas(4) = "FDActivity='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 5) & "'"
		wCrystal.Formulas(5) = "FDAdress='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 6) & "'"
		wCrystal.Formulas(6) = "FDCapital='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 7) & "'"
		wCrystal.Formulas(7) = "FDComment='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 8) & "'"
		wCrystal.Formulas(8) = "FDContact='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 9) & "'"
		wCrystal.Formulas(9) = "FDDayCalendar='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 10) & "'"
		wCrystal.Formulas(10) = "FDEMail='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 11) & "'"
		wCrystal.Formulas(11) = "FDFaxNumber='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 12) & "'"
		wCrystal.Formulas(12) = "FDLogo='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 13) & "'"
		wCrystal.Formulas(13) = "FDPhoneNumber='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 14) & "'"
		wCrystal.Formulas(14) = "FDPriceGroup='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 15) & "'"
		wCrystal.Formulas(15) = "FDSiret='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 16) & "'"
		wCrystal.Formulas(16) = "FDStatus='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 17) & "'"
		wCrystal.Formulas(17) = "FDWeaCalendar='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 18) & "'"
		wCrystal.Formulas(18) = "FDTAdress='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 19) & "'"
		wCrystal.Formulas(19) = "FDTStatus='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 20) & "'"
		wCrystal.Formulas(20) = "FDTParam='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 21) & "'"
		wCrystal.Formulas(21) = "FDTAccount='" & MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 22) & "'"
		wCrystal.Formulas(22) = "FDTaxID='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EUIDataDomain.EUIDDReportCompany, 23)) & "'"
		
		' FORMULA SET
		wCrystal.ParameterFields(0) = "PCompanyCode;" & Company.Code.Value & ";TRUE"
		
		' The report file name comes from the CompanyList/Report configuration entry and is
		' resolved under GB.G7Path.
		Config.ReadString("CompanyList", "Report", "", Param, False)
		wCrystal.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & Param
		
		wCrystal.WindowState = System.Windows.Forms.FormWindowState.Maximized
		wCrystal.Destination = GUI.GReportViewer.DestinationEnum.crptToWindow
		' The report connects through the same DSN as GD, with the current user's login.
		wCrystal.Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";" & "UID=" & GBasicGBGlobal_definst.GB.UserName & ";" & "PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
		wCrystal.Action = 1
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub CmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles CmdRemove.Click
		
		Dim RemoveIban As String
		Dim TextValue As String
		
		
		Dim GMessageBox As New GUI.GMessageBox
		
		' Removal needs at least one visible grid row and a Yes to the delete confirmation.
		If TDBGridIBAN.VisibleRows > 0 Then
			If GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
				' The bookmark is the zero-based row index, kept as text and converted again for
				' the delete and for the new bookmark.
				TextValue = CType(CType(TDBGridIBAN.Bookmark, Object), String)
				' The current row's code, label and number columns are joined through GB.Tabul
				' into one entry for ListFrom, which cmdAdd_Click can split again at the first
				' space.
				RemoveIban = GBasicGBGlobal_definst.GB.Tabul(TDBGridIBAN.Columns(0).Text, 7) & GBasicGBGlobal_definst.GB.Tabul(TDBGridIBAN.Columns(1).Text, 15) & TDBGridIBAN.Columns(2).Text
				
				ArrayIban.Delete(1, CInt(TextValue))
				If NbIban <> 0 Then
					TDBGridIBAN.Update()
				End If
				' NbIban has not been decremented yet, so the selection moves to the row before
				' the deleted one.
				If NbIban > 0 Then
					TDBGridIBAN.Bookmark = CInt(CDbl(TextValue) - 1)
				Else
					TDBGridIBAN.Bookmark = 0
				End If
				TDBGridIBAN.Refresh()
				TDBGridIBAN.MoveFirst()
				
				If Trim(RemoveIban) <> "" Then
					ListFrom.Items.Add(RemoveIban)
				End If
				
				ListFrom.Focus()
				
				' The count drops only after the grid work, then ArrayIban is resized to the new
				' count. At 0, Remove is disabled, and the next add takes the first-row sizing
				' path in cmdAdd_Click.
				NbIban = NbIban - 1
				ArrayIban.Redim(0, NbIban - 1, 0, 3)
				
				If NbIban = 0 Then
					CmdRemove.Enabled = False
				End If
			End If
		End If
	End Sub
	
	
	Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles cmdSearch.Click
		
		Dim openFileDialog1 As OpenFileDialog = New OpenFileDialog
		
		openFileDialog1.Title = LogoDialogTitle
		openFileDialog1.Filter = "Images (*.bmp)|*.bmp"
		openFileDialog1.FilterIndex = 1
		openFileDialog1.ShowReadOnly = False
		openFileDialog1.CheckFileExists = True
		openFileDialog1.CheckPathExists = True
		
		' A logo is accepted only if it passes CheckLogoSize. Setting Modify then makes
		' cmdOk_Click save it, and cmdOk_Click reads picLogo.Image through ImageToBytes.
		If openFileDialog1.ShowDialog() = DialogResult.OK Then
			If CheckLogoSize(openFileDialog1.FileName) Then
				picLogo.ImageLocation = openFileDialog1.FileName
				Modify = True
				openFileDialog1 = Nothing
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Returns True only for files of at most 20971520 bytes (20 × 1024 × 1024). Larger files show
	''' message 158, and any exception while reading the file, such as a missing path, shows its
	''' message. Both cases return False.
	''' </summary>
	Private Function CheckLogoSize(ByVal path As String) As Boolean
		Try
			Dim nouveauLogo As New System.IO.FileInfo(path)
			If nouveauLogo.Length() > 20971520 Then
				MessageBox.Show(MMessage.FindMessage(MyDomain, 158), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
				Return False
			Else
				Return True
			End If
		Catch e As Exception
			MessageBox.Show(e.Message)
			Return False
		End Try
	End Function
	
	Private Sub mdiCompany_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		
		' Modifier flags sit above the low 16 bits of KeyData, so a zero quotient means Delete
		' (key code 46) was pressed without Shift, Ctrl or Alt.
		If eventArgs.KeyData \ &H10000 = 0 And KeyCode = 46 Then
			Select Case SSTab1.SelectedIndex
				Case Else
			End Select
		End If
	End Sub
	
	Private Sub Form_Initialize_Renamed()
		
		
		' Str puts a leading space before a positive number and Trim removes it: counter 7 gives
		' key "7". The counter then advances, so the next form gets "8".
		MDIKey = Trim(Str(mdiMainForm.MDIKey))
		mdiMainForm.MDIs.Add(Me, MDIKey)
		mdiMainForm.MDIKey = mdiMainForm.MDIKey + 1
		
	End Sub
	
End Class
