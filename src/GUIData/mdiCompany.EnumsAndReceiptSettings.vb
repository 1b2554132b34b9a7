Imports GBasic
Imports GData.GDeclaration
Partial Friend Class mdiCompany
	Inherits System.Windows.Forms.Form
	
	Private Enum ECompany
		ERTitle
		EREdit
		
		EPGRAccount = 3
		EPGRActCalendar
		EPGRActivity
		EPGRAdress
		EPGRCapital
		EPGRComment
		EPGRContact
		EPGRDayCalendar
		EPGREMail
		EPGRFaxNumber
		EPGRLogo
		EPGRPhoneNumber
		EPGRPriceGroup
		EPGRSiret
		EPGRStatus
		EPGRWeaCalendar
		EPGRTAdress
		EPGRTStatus
		EPGRTParam
		EPGRTAccount
		EPGRTaxID
		
	End Enum
	
	''' <summary>
	''' Members without an explicit value continue from the previous one, so EcmdDelIban is 102.
	''' Inserting a member shifts every value after it up to the next explicit value.
	''' </summary>
	Private Enum ELabel
		ETitle
		ELTabCar = 2
		ELTabPAR
		ELFraId = 6
		ELlblCode
		ELlblLabel
		ELlblAd
		ELlblPost
		ELlblTown
		ELlblCountry
		ELlblTel
		ELlblFax
		ELlblMail
		ELlblContactName
		ELlblRefExt
		ELlblAct
		ELlblStatut
		ELlblCapital
		ELlblCom
		
		ELTabCoord = 23
		ELTabaccount
		ELlblGroup
		EfrmCal
		ELlblCalAct
		ELlblCalWea
		ELlblCalDay
		EColCode
		EColLabel
		EColNum
		ELTabAuto = 36
		ELfraSaleAuto = 39
		ELlstOut
		ELlstIn
		ELlogo
		Edt = 44
		EoptCashLimit
		Ecmdconfig = 47
		
		'IBAN
		
		'Labels
		ECmdAddIban = 101
		EcmdDelIban
		ELabelCode
		EFrameIban
		'Columns
		ECodeIban
		ELabelIban
		ENumIban
		ElblIBANList
		ElblIBANCompany
		ElblTaxID
		Eoptwithdongle
		ErrTooMuchCashDesks
		ELblCDK_WithOrder ' Label 'Follow Order' de la ComboBox 'Caisse'
		ErrTooMuchOrder
		ElblChkUseTax
		EQ1
		EQ1t
		
		EFraCompLink ' Serveur de date (onglet liaison)
		EFraExplLink ' Exploitation client (onglet liaison)
		ELblExplIn
		ELblExplOut
		
		ELTabCompLink
		
		ElblB2BOrderBy 'Libelle du tri par defaut pour les articles (B2B)(onglet liaison)
		ElblSecondCurrency 'Libelle de la seconde monnaie
		ElblCancelMoreInfo 'Libelle Ajout d'informations pour annulation
		EfraCancel 'cadre Ajout d'informations pour annulation
		EoptAutomaticMoreInfoCancel_0 ' - Envoi automatique des informations pour motifs d'annulation
		EoptAutomaticMoreInfoCancel_1 ' - Envoi manuel des informations pour motifs d'annulation
		
		ELTabBooks
		EfraFreeBook ' cadre information sur relevé "Gratuité"
		EfraTermBook ' cadre information sur relevé "Terme" "depot"
		ElblFreeBookInfo1
		ElblFreeBookInfo2
		ElblFreeBookSaleDiscount
		ElblTermBook
		
		ELcmdSearch
		ELlblFormat
		ELcmdDelete
		
		'Pour le serveur mail
		ELTabServer
		ELgrpServer
		ELlblServerName
		ELlblServerPort
		ELlblLogin
		ELlblPassword
		ElblChkSSL
		
		ElblReceiptFooter
		ELTabReceiptFooter
		EcmdChangeFont
		EFraAddReport
		ELblAddRepotInfo
		EchkMultilingual
		Elbl2ndLangFooter
		
		chkFtpEnabled
		lblFtpHost
		lblFtpuser
		lblFtpPassword
		tabPageFtp
		ErrLogoTooLarge
		
		lblEndValidityList 'Header de la liste de dates de fins de validité par défauts
		ErrOnValidityList 'Header Erreur a la selection d'une date de fin de validité
		ElblEmailBody 'Texte du mail avec PJ envoyé lors de l'impression d'un reçu
		ElblReceiptSecondLanguage ' Nom de la langue sélectionnée
	End Enum 
	
	Private Enum IbanGrid
		CIBANCODE
		CIBANLABEL
		CIBANNUM
	End Enum
	
	''' <summary>
	''' Writes the receipt e-mail and footer settings to the [Invoice] section of GSeason.ini.
	''' FooterFont must already be set, because its name, style and size are read here.
	''' </summary>
	Private Sub SaveInvoiceData()
		Dim ConfigFileEMail As GConfig = New GConfig
		'
		ConfigFileEMail.Init(GBasicGBGlobal_definst.GB.GPath & "\INI\GSeason.ini")
		' INI values are single lines, so each CR+LF pair is stored as the two characters \n.
		' Whatever reads this value must turn them back into line breaks.
		ConfigFileEMail.WriteString("Invoice", "EMailBody", txtReceiptEmailBody.Text.Replace(vbCrLf, "\n"))
		ConfigFileEMail.WriteString("Invoice", "Footer", txtReceiptFooter.Text.Replace(vbCrLf, "\n"))
		ConfigFileEMail.WriteString("Invoice", "FooterFontName", FooterFont.Name)
		' The font style is saved as the integer of its flags, so Bold plus Italic is stored as 3.
		ConfigFileEMail.WriteString("Invoice", "FooterFontStyle", CInt(FooterFont.Style).ToString)
		ConfigFileEMail.WriteDouble("Invoice", "FooterFontSize", FooterFont.Size)
		ConfigFileEMail.WriteBoolean("Invoice", "MultiLang", chkMultilingual.Checked)
		If chkMultilingual.Checked Then
			' This needs a selected item. Checking chkMultilingual selects the first entry, if any,
			' when nothing is selected.
			Dim SecondLanguage As GMessage = cmbLanguages.SelectedItem
			ConfigFileEMail.WriteString("Invoice", "SecondLang", SecondLanguage.Code)
			
			'Rajoute la langue dans le moteur UI si elle n'est pas déja présente
			Dim IsPresent As Boolean = False
			' The current UI languages are copied, and the second language is added only if it is
			' missing. This keeps the list free of duplicates and calls UpdateLanguages only when
			' the list changes.
			Dim Languages As List(Of EListLanguage) = New List(Of EListLanguage)()
			If GGlobal.UI.Languages.Length > 0 Then
				For Each elem As EListLanguage In GGlobal.UI.Languages
					Languages.Add(elem)
					If SecondLanguage.Code = elem Then
						IsPresent = True
					End If
				Next
			End If
			If Not IsPresent Then
				Languages.Add(CType(SecondLanguage.Code, EListLanguage))
				GGlobal.UI.Languages = Languages.ToArray()
				GGlobal.UI.UpdateLanguages()
			End If
		End If
	End Sub
	
	
	Private Sub cmdFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFont.Click
		' The dialog starts from the current font, so cancelling leaves the footer and Modify
		' unchanged.
		FontDialog1.Font = FooterFont
		If FontDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
			Modify = True
			FooterFont = FontDialog1.Font
			txtReceiptFooter.Font = FooterFont
		End If
	End Sub
	
	Private Sub chkMultilingual_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMultilingual.CheckedChanged
		cmbLanguages.Visible = chkMultilingual.Checked
		lblReceiptSecondLanguage.Visible = chkMultilingual.Checked
		' This selects the first entry so that saving finds a second language.
		If cmbLanguages.SelectedIndex < 0 AndAlso chkMultilingual.Checked AndAlso cmbLanguages.Items.Count > 0 Then
			cmbLanguages.SelectedIndex = 0
		End If
		
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub LoadLanguages()
		Dim Messages As GCollectionGMessage = New GCollectionGMessage
		GDataGDGlobal_definst.GD.MMessage.GetList(67, Messages)
		
		For Each Lang As EListLanguage In GGlobal.UI.Languages
			' The default language is never offered as the second language.
			If Lang <> GDataGDGlobal_definst.GD.DefaultLanguage Then
				' Only languages that have a matching message are listed. Exit For adds at most
				' one entry per language.
				For Each objMessage As GMessage In CType(Messages, GGenericCollection(Of GMessage))
					If objMessage.Code = Lang Then
						cmbLanguages.Items.Add(objMessage)
						Exit For
					End If
				Next
			End If
		Next
	End Sub
	
	Private Sub cmbLanguages_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLanguages.SelectedIndexChanged
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub chkFtpEnabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFtpEnabled.CheckedChanged
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub txtFtpHost_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFtpHost.TextChanged
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub txtFtpUser_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFtpUser.TextChanged
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub txtFtpPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFtpPassword.TextChanged
		Modify = True
		UpdateContext()
	End Sub
	
	
	Private Sub GComboEndValidityList_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles GComboEndValidityList.Change
		Modify = True
	End Sub
	
	Private Sub txtReceiptEmailBody_TextChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles txtReceiptEmailBody.TextChanged
		Modify = True
	End Sub
	
End Class
