#Region "Imports"

Imports GCalObjH
Imports GData.GDataEnumsH
Imports GUI
Imports GUI.GDeclaration
Imports GUI.GUIEnumsH
Imports GUI.GUIGlobal
Imports GTicket.GTicketEnumsH
Imports GData.GData
Imports GData.GDataAtomic

#End Region

Partial Friend Class mdiTicket
	Inherits System.Windows.Forms.Form
	
	Private Sub chkEndSeason_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkEndSeason.CheckStateChanged
		
		Modify = True
		mskDate.Text = GD.GDConfig.EndDate.DateFormatString
		UpdateContext()
		
	End Sub
	
	Private Sub chkFilterOUT_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFilterOUT.CheckStateChanged
		
		Cursor = Cursors.WaitCursor
		If chkFilterOUT.CheckState = CheckState.Unchecked Then
			
			txtFilterOut.Text = ""
		End If
		LoadListTicket()
		ToolTip1.SetToolTip(chkFilterOUT, GU.Translator.GetGlobalMessage(IIf(chkFilterOUT.CheckState = CheckState.Unchecked, EGGUIDglobalMessages.EGURemoveFilter, EGGUIDglobalMessages.EGUApplyFilter)))
		
		Cursor = Cursors.Default
	End Sub
	
	
	Private Sub chkMultiRefundTicket_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultiRefundTicket.CheckStateChanged
		GcmbRefunfdTicket.GEnabled = chkMultiRefundTicket.CheckState = CheckState.Checked
	End Sub
	
	Private Sub chkWithoutUsage_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkWithoutUsage.CheckStateChanged
		
		Modify = True
		UpdateContext()
		
	End Sub
	
	Private Sub GcmbRefunfdTicket_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbRefunfdTicket.Change
		
		If TabAccessControlLoaded Then Modify = True
		
		
	End Sub
	
	Private Sub txtFilterOut_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilterOut.TextChanged

		AcceptButton = cmdOk
		If chkFilterOUT.Checked Then
			Cursor = System.Windows.Forms.Cursors.WaitCursor
			LoadListTicket()
			Cursor = System.Windows.Forms.Cursors.Default
		End If
		
	End Sub
	
	Private Sub txtFilterOut_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFilterOut.KeyDown
		
		If e.KeyCode = System.Windows.Forms.Keys.Enter And Not e.Shift Then
			chkFilterOUT.CheckState = CInt(IIf(txtFilterOut.Text = "", System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked))
			chkFilterOUT_CheckStateChanged(chkFilterOUT, New System.EventArgs())
		End If
		
	End Sub
	
	Private Sub txtFilterOut_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFilterOut.KeyPress
		e.KeyChar = UCase(e.KeyChar)
	End Sub
	
	Private Sub SSTab1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab1.SelectedIndexChanged
		Static lastTab As Short = SSTab1.SelectedIndex

        Select Case CType(SSTab1.SelectedIndex, EGGUIDmdiTicketTab)
			Case EGGUIDmdiTicketTab.GGUIDmdiTicketTabTLLinkTicket
				If Not TabLinkTicketLoaded Then
					Cursor = System.Windows.Forms.Cursors.WaitCursor
					LoadList()
					LoadListTicket()
					If NbrLinkTicket > 0 Then
						TDBGridLinkTicket.Bookmark = 0
						TDBGridLinkTicket.Refresh()
					End If
					TabLinkTicketLoaded = True
					Cursor = System.Windows.Forms.Cursors.Default
				End If
				
			Case EGGUIDmdiTicketTab.GGUIDmdiTicketTabMoreInfo
				If Not TabMoreInfoLoaded Then
					Cursor = System.Windows.Forms.Cursors.WaitCursor
					loadLstMoreInfo()
					loadGridMoreInfo()
					
					If NbrMoreInfo > 0 Then
						ListMoreInfo.Bookmark = 0
						ListMoreInfo.Refresh()
					End If
					TabMoreInfoLoaded = True
					Cursor = System.Windows.Forms.Cursors.Default
				End If
				
				
				
			Case EGGUIDmdiTicketTab.GGUIDmdiTicketTabTLAccessControl
				If Not TabAccessControlLoaded Then
					Cursor = System.Windows.Forms.Cursors.WaitCursor
					LoadGcmbRefunfdTicket()
                    LoadGcmbReloadTicketGroup()
					TabAccessControlLoaded = True
					Cursor = System.Windows.Forms.Cursors.Default
				End If
				
			Case EGGUIDmdiTicketTab.GGUIDmdiTicketTabTLCancel
				If Not TabCancelLoaded Then
                    Cursor = System.Windows.Forms.Cursors.WaitCursor

					LoadGridCPrint()
					LoadLstPF(lstCPrint, NbrCPrint, ArrayCPrint)
					If NbrCPrint > 0 Then
						ListCPrint.Bookmark = 0
						ListCPrint.Refresh()
					End If
					LoadSupports(False)
					TabCancelLoaded = True
					Cursor = System.Windows.Forms.Cursors.Default
				End If
				
			Case EGGUIDmdiTicketTab.GGUIDmdiTicketTabTLPrint
				If Not TabPrintLoaded Then
					Cursor = System.Windows.Forms.Cursors.WaitCursor
					
					LoadGridPrint()
					LoadLstPF(lstPrint, NbrPrint, ArrayPrint)
					If NbrPrint > 0 Then
						ListPrint.Bookmark = 0
						ListPrint.Refresh()
					End If
					LoadSupports(True)
					TabPrintLoaded = True
					Cursor = System.Windows.Forms.Cursors.Default
                    Refresh()
				End If
				
		End Select
		UpdateContext()
		lastTab = SSTab1.SelectedIndex
		
	End Sub
	
	Private Sub chkCDuplicate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCDuplicate.CheckStateChanged
		
		Modify = True
		
	End Sub
	
	Private Sub chkDefaultPrice_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDefaultPrice.CheckStateChanged
		
		Modify = True
		
	End Sub
	
	Private Sub chkDiscount_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDiscount.CheckStateChanged
		
		Modify = True
		
	End Sub
	
	Private Sub chkDuplicate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDuplicate.CheckStateChanged
		
		Modify = True
		
	End Sub
	
	Private Sub GComboDuplicatePrintingFormat_SelectedItemChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles GComboDuplicatePrintingFormat.SelectedItemChanged
		Modify = True
	End Sub
	
	Private Sub chkMultCDuplicate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultCDuplicate.CheckStateChanged
		Modify = True
		chkCDuplicate.Enabled = chkMultCDuplicate.CheckState = CheckState.Checked
	End Sub
	
	Private Sub chkMultCPrint_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultCPrint.CheckStateChanged
		Modify = True
		If chkMultCPrint.Checked Then
			If Ask2LinkEditionMode(MMessage.FindMessage(EGFormName._Ticket, 71), CFormatEditionMode) = System.Windows.Forms.DialogResult.Cancel Then
				chkMultCPrint.Checked = False
				Exit Sub
			End If
		End If
		EnabledCFormat(chkMultCPrint.Checked)
	End Sub
	
	Private Sub chkMultDefaultPrice_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultDefaultPrice.CheckStateChanged
		Modify = True
		If chkMultDefaultPrice.CheckState = CheckState.Checked Then
			chkDefaultPrice.Enabled = True
		Else
			chkDefaultPrice.Enabled = False
		End If
	End Sub
	
	Private Sub chkMultDuplicate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultDuplicate.CheckStateChanged
		Modify = True
		If chkMultDuplicate.CheckState = CheckState.Checked Then
			chkDuplicate.Enabled = True
		Else
			chkDuplicate.Enabled = False
		End If
		
	End Sub
	
	Private Sub chkMultDuplicatePrintingFormat_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultDuplicatePrintingFormat.CheckedChanged
		Modify = True
		GComboDuplicatePrintingFormat.GEnabled = chkMultDuplicatePrintingFormat.Checked
		
	End Sub
	
	Private Sub chkMultLinkTicket_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultLinkTicket.CheckStateChanged
		Modify = True
		If chkMultLinkTicket.Checked Then
			If Ask3LinkEditionMode(MMessage.FindMessage(EGFormName._Ticket, 19), LinkTicketLinkEditionMode) = System.Windows.Forms.DialogResult.Cancel Then
				chkMultLinkTicket.Checked = False
				Exit Sub
			End If
			
			TDBGridLinkTicket.Enabled = True
			chkLinkedCancelable.Enabled = True
		Else
			cmdAddLink.Enabled = False
			cmdDeleteLink.Enabled = False
			TDBGridLinkTicket.Enabled = False
			chkLinkedCancelable.Enabled = False
		End If
		
		EnabledLinkTicket(chkMultLinkTicket.Checked)
		
	End Sub
	
	
	Private Function Ask3LinkEditionMode(ByVal title As String, ByRef mode As ELinkEditionMode) As System.Windows.Forms.DialogResult
		Dim lp_Mode As GUI.GDeclaration.ELinkEditionMode
		
		lp_Mode = ELinkEditionMode.ClearOldAndAddNew + ELinkEditionMode.AddNewAndUpdateOld + ELinkEditionMode.AddNewAndPreserveOld
		Ask3LinkEditionMode = GU.AskLinkEditionMode(lp_Mode, title, Icon, ELinkEditionMode.AddNewAndPreserveOld, mode)
		
	End Function
	Private Function Ask2LinkEditionMode(ByVal title As String, ByRef mode As ELinkEditionMode) As System.Windows.Forms.DialogResult
		Dim lp_Mode2 As GUI.GDeclaration.ELinkEditionMode
		
		lp_Mode2 = ELinkEditionMode.AddNewAndUpdateOld + ELinkEditionMode.AddNewAndPreserveOld
		Ask2LinkEditionMode = GU.AskLinkEditionMode(lp_Mode2, title, Icon, ELinkEditionMode.AddNewAndPreserveOld, mode)
		
	End Function
	Private Sub chkMultMI_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultMI.CheckStateChanged
		
		Modify = True
		If chkMultMI.Checked Then
			If Ask3LinkEditionMode(MMessage.FindMessage(EGFormName._Ticket, 20), MoreInfoLinkEditionMode) = System.Windows.Forms.DialogResult.Cancel Then
				chkMultMI.Checked = False
				Exit Sub
			End If
		Else
			cmdAddMoreInfo.Enabled = False
			cmdDeleteMoreInfo.Enabled = False
		End If
		picInfo.Visible = chkMultMI.Checked
		GU.SetEnabled(lstMoreInfo, chkMultMI.Checked)
		ListMoreInfo.Enabled = chkMultMI.Checked
	End Sub
	
	Private Sub chkMultPrint_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultPrint.CheckStateChanged
		Modify = True
		If chkMultPrint.Checked Then
			If Ask2LinkEditionMode(MMessage.FindMessage(EGFormName._Ticket, 18), FormatEditionMode) = System.Windows.Forms.DialogResult.Cancel Then
				chkMultPrint.Checked = False
				Exit Sub
			End If
		End If
		EnabledFormat(chkMultPrint.Checked)
		
	End Sub
	
	Private Sub chkMultRetraining_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultRetraining.CheckStateChanged
		Modify = True
		chkRetraining.Enabled = chkMultRetraining.CheckState = CheckState.Checked
	End Sub
	
	Private Sub chkMultTomorrowSaleAllowed_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultTomorrowSaleAllowed.CheckedChanged
		Modify = True
		chkTomorrowSaleAllowed.Enabled = chkMultTomorrowSaleAllowed.Checked
	End Sub
	
	Private Sub chkMultValidDate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultValidDate.CheckStateChanged
		
		Modify = True
		If cmbCalculMode.SelectedIndex = -1 Then cmbCalculMode.SelectedIndex = 0
		
		If chkMultValidDate.CheckState = CheckState.Checked Then
			cmbCalculMode.Enabled = True
		Else
			cmbCalculMode.Enabled = False
			cmbCalculMode.SelectedIndex = -1
			pnlValidityFixedDate.Visible = False
			pnlValidityTicket.Visible = False
			pnlReferenceList.Visible = False
		End If
	End Sub
	
	Private Sub chkMultPrintable_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultPrintable.CheckStateChanged
		Dim lp_Enabled As Boolean
		Modify = True
		lp_Enabled = chkMultPrintable.CheckState = CheckState.Checked
		chkPrintable.Enabled = lp_Enabled
	End Sub
	
	Private Sub chkMultProrataPrice_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultProrataPrice.CheckStateChanged
		Modify = True
		If chkMultProrataPrice.CheckState = CheckState.Checked Then
			chkProrataPrice.Enabled = True
		Else
			chkProrataPrice.Enabled = False
		End If
	End Sub
	
	Private Sub chkMultDiscount_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultDiscount.CheckStateChanged
		Modify = True
		If chkMultDiscount.CheckState = CheckState.Checked Then
			chkDiscount.Enabled = True
		Else
			chkDiscount.Enabled = False
		End If
	End Sub
	
	Private Sub chkMultPrice_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultPrice.CheckStateChanged
		Modify = True
		If chkMultPrice.CheckState = CheckState.Checked Then
			optManualUnit.Enabled = True
			optAutoPrice.Enabled = True
            optManualPrice.Enabled = True
		Else
			optManualUnit.Enabled = False
			optAutoPrice.Enabled = False
            optManualPrice.Enabled = False
        End If
	End Sub
	
	Private Sub chkMultCalendar_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultCalendar.CheckStateChanged
		Modify = True
		If chkMultCalendar.CheckState = CheckState.Checked Then
			GComboCalendar.GEnabled = True
		Else
			GComboCalendar.GEnabled = False
			GComboCalendar.SelectItemByCode("")
			
		End If
	End Sub
	
	Private Sub chkMultTaxCode_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultTaxCode.CheckStateChanged
		Modify = True
		If chkMultTaxCode.CheckState = CheckState.Checked Then
			GComboTax.GEnabled = True
		Else
			GComboTax.GEnabled = False
        End If
        UpdateContext()
	End Sub
	
	Private Sub chkMultValid_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultValid.CheckStateChanged
		Modify = True
        If chkMultValid.CheckState = CheckState.Checked Then
            chkValid.Enabled = True
        Else
            chkValid.Enabled = False
        End If

    End Sub

    Private Sub chkPrintable_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkPrintable.CheckStateChanged
        Modify = True
        UpdateContextEdit()
    End Sub

    Private Sub UpdateContextEdit()
        If Simple Then

            ' Gère l'enabled tous ce qui concerne les impressions (Impression)

            If chkPrintable.Checked = False Then

                chkDuplicate.Enabled = False
                GComboDuplicatePrintingFormat.GEnabled = False
                EnabledFormat(False)
                EnableSupport(False)
            Else
                EnabledFormat(True)
                chkDuplicate.Enabled = IsOwner
                GComboDuplicatePrintingFormat.GEnabled = IsOwner
                lstPrint.Enabled = IsOwner
                ListPrint.Enabled = IsOwner
                If Not IsOwner Then
                    lstPrint.BackColor = System.Drawing.SystemColors.Control
					ListPrint.BackColor = System.Drawing.SystemColors.Control
                End If
                lblPrintingFormat.Enabled = IsOwner
                lblPrintingFormatTicket.Enabled = IsOwner

                cmdAddPrint.Enabled = If(lstPrint.SelectedIndex <> -1, IsOwner, False)
                cmdDeletePrint.Enabled = If(ListPrint.Row <> -1, IsOwner And NbrPrint > 0, False)

                'Gère les droites concernant le support (cas impression)

                picSupport.Visible = IsOwner
                picFormat.Visible = IsOwner

                EnableSupport(bEnableSupport)
            End If
        End If
    End Sub

    Private Sub UpdateContextRetraining()
        If Simple Then

            If chkRetraining.Checked = False Then
                chkCDuplicate.Enabled = False
                EnabledCFormat(False)
                EnableCSupport(False)
            Else
                EnabledCFormat(True)
                chkCDuplicate.Enabled = IsOwner
                lstCPrint.Enabled = IsOwner
                ListCPrint.Enabled = IsOwner
                If Not IsOwner Then
                    lstCPrint.BackColor = System.Drawing.SystemColors.Control
					ListCPrint.BackColor = System.Drawing.SystemColors.Control
                End If
                lblCPrintingFormat.Enabled = IsOwner
                lblCPrintingFormatTicket.Enabled = IsOwner

                cmdAddCPrint.Enabled = If(lstCPrint.SelectedIndex <> -1, IsOwner, False)
                CmdDeleteCPrint.Enabled = If(ListCPrint.Row <> -1, IsOwner And NbrCPrint > 0, False)

                'Gère les droites concernant le support (cas retraining)

                EnableCSupport(IsOwner)
            End If
        End If
	End Sub
	Private Sub UpdateContextPaylaterContractOver()
		Dim HourPermission As Boolean
		Dim MultiEditChecked As Boolean
		HourPermission = bEnablePermissionTypeHS2 AndAlso gcmbPermissionType.Enabled AndAlso (gcmbPermissionType.SelectedIndex > 0) AndAlso (gcmbPermissionType.SelectedIndex = GData.GDeclaration.ETicketPermissionType.ETPTHour)
		MultiEditChecked = Not Simple AndAlso (chkPaylaterContractOver.CheckState = System.Windows.Forms.CheckState.Checked)
		
		If GEcmbPaylaterContractOverType.BoundText = "" Then GEcmbPaylaterContractOverType.BoundText = 0
		
		GEcmbPaylaterContractOverType.GEnabled = (IsOwner AndAlso HourPermission OrElse MultiEditChecked)
		gcmbPaylaterContractOver.GEnabled = (IsOwner AndAlso HourPermission OrElse MultiEditChecked) AndAlso (GEcmbPaylaterContractOverType.BoundText <> CStr(0))
		
		lblPaylaterContractOver.Enabled = IsOwner AndAlso HourPermission OrElse Not Simple
		
	End Sub
	Private Sub UpdateContextPaylaterContractRefund()
		Dim HourPermission As Boolean
		Dim MultiEditChecked As Boolean
		HourPermission = bEnablePermissionTypeHS2 AndAlso gcmbPermissionType.Enabled AndAlso (gcmbPermissionType.SelectedIndex > 0) AndAlso (gcmbPermissionType.SelectedIndex = GData.GDeclaration.ETicketPermissionType.ETPTHour)
		MultiEditChecked = Not Simple AndAlso (chkPaylaterContractRefund.CheckState = System.Windows.Forms.CheckState.Checked)
		
		If GEcmbPaylaterContractRefundType.BoundText = "" Then GEcmbPaylaterContractRefundType.BoundText = 0
		
		GEcmbPaylaterContractRefundType.GEnabled = (IsOwner AndAlso HourPermission OrElse MultiEditChecked)
		gcmbPaylaterContractRefund.GEnabled = (IsOwner AndAlso HourPermission OrElse MultiEditChecked) AndAlso (GEcmbPaylaterContractRefundType.BoundText <> CStr(0))
		
		lblPaylaterContractRefund.Enabled = IsOwner AndAlso HourPermission OrElse Not Simple
		
	End Sub
	
	Private Sub chkProrataPrice_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkProrataPrice.CheckStateChanged
		Modify = True
		
	End Sub
	Private Sub chkRetraining_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRetraining.CheckStateChanged
		
		Modify = True
		
		UpdateContextRetraining()
		
	End Sub
	
	Private Sub chkValid_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkValid.CheckStateChanged
		
		Modify = True
		
	End Sub
	
	Private Sub chkTomorrowSaleAllowed_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkTomorrowSaleAllowed.CheckedChanged
		
		Modify = True
		
	End Sub
	
	Private Sub cmdAddCPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddCPrint.Click
		Dim lp_PrintingFormat As Object
		Dim lp_Support As Object
		Dim lp_Connector As Object
		
		Modify = True
		
		Dim oItem As GBasic.GItem
		oItem = lstCPrint.SelectedItem
		If Not oItem Is Nothing Then
			TextlstPrint((oItem), lp_PrintingFormat, lp_Support, lp_Connector)
			
			NbrCPrint = NbrCPrint + 1
			If NbrCPrint <> 1 Then
				ListCPrint.UpdateData()
				ArrayCPrint.Insert(1, NbrCPrint - 1)
			Else
				ArrayCPrint.Redim(0, NbrCPrint - 1, 0, 4)
			End If
			
			ArrayCPrint.Value(NbrCPrint - 1, 3) = lp_PrintingFormat
			ArrayCPrint.Value(NbrCPrint - 1, 2) = lp_Support
			ArrayCPrint.Value(NbrCPrint - 1, 0) = oItem.Code
			ArrayCPrint.Value(NbrCPrint - 1, 4) = lp_Connector
			ArrayCPrint.Value(NbrCPrint - 1, 1) = oItem.Suffix
			
			ListCPrint.Bookmark = NbrCPrint - 1
			lstCPrint.Items.RemoveAt(lstCPrint.SelectedIndex)
			lstCPrint.SelectedIndex = -1
			cmdAddCPrint.Enabled = False
			CmdDeleteCPrint.Enabled = True
		End If
		
	End Sub
	
	Private Sub cmdAddLink_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddLink.Click
		
		Dim l_min As Short
		Modify = True
		Dim l_max As Short
		Dim oItem As GBasic.GItem
		Dim l_LinkType As String
		
		oItem = lstTicket.SelectedItem
		If Not oItem Is Nothing Then
			TextlstTicket((oItem), l_min, l_max, l_LinkType)
			
			NbrLinkTicket = NbrLinkTicket + 1
			If NbrLinkTicket <> 1 Then
				TDBGridLinkTicket.UpdateData()
				ArrayLinkTicket.Insert(1, NbrLinkTicket - 1)
			Else
				ArrayLinkTicket.Redim(0, NbrLinkTicket - 1, 0, 10)
				chkLinkedCancelable.Checked = False
			End If
			
			ArrayLinkTicket.Value(NbrLinkTicket - 1, 1) = oItem.Code
			ArrayLinkTicket.Value(NbrLinkTicket - 1, 3) = oItem.Suffix
			ArrayLinkTicket.Value(NbrLinkTicket - 1, 9) = l_min
			ArrayLinkTicket.Value(NbrLinkTicket - 1, 10) = l_max
			ArrayLinkTicket.Value(NbrLinkTicket - 1, 5) = 1
			ArrayLinkTicket.Value(NbrLinkTicket - 1, 7) = False
			ArrayLinkTicket.Value(NbrLinkTicket - 1, 6) = False
			ArrayLinkTicket.Value(NbrLinkTicket - 1, 4) = 0
			ArrayLinkTicket.Value(NbrLinkTicket - 1, 0) = 1
			ArrayLinkTicket.Value(NbrLinkTicket - 1, 8) = False
			ArrayLinkTicket.Value(NbrLinkTicket - 1, 2) = l_LinkType
			
			TDBGridLinkTicket.Bookmark = NbrLinkTicket - 1
			lstTicket.Items.RemoveAt(lstTicket.SelectedIndex)
			lstTicket.SelectedIndex = -1
			cmdAddLink.Enabled = False
			cmdDeleteLink.Enabled = True
			chkLinkedCancelable.Enabled = True
		End If
		
	End Sub
	Private Function FindLinkTicketInGrid(ByVal it As GBasic.GItem) As Boolean
		Dim I As Short
		
		For I = 0 To NbrLinkTicket - 1
			If ArrayLinkTicket.Value(I, 1) = it.Code AndAlso ArrayLinkTicket.Value(I, 3) = it.Suffix Then
				FindLinkTicketInGrid = True
				Exit Function
			End If
		Next 
		FindLinkTicketInGrid = False
		
	End Function
	
	Private Function FindPGInGrid(ByVal it As GBasic.GItem, ByVal CurrentNBR As Integer, ByVal Arr As GUI.GXArray) As Boolean
		Dim I As Short
		
		For I = 0 To CurrentNBR - 1
			If Arr.Value(I, 0) = it.Code AndAlso Arr.Value(I, 1) = it.Suffix Then
				FindPGInGrid = True
				Exit Function
			End If
		Next 
		FindPGInGrid = False
		
	End Function
	
	Private Sub cmdAddMoreInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddMoreInfo.Click
		
		Dim lTicket As New GData.GTicket
		Dim lParamTicket As GData.GParamTicket = Nothing


		Dim oItem As New GBasic.GItem
		Modify = True
		If TicketOrParamTicket Then
			lTicket = Tickets.Item(1)
		Else
			lParamTicket = ParamTickets.Item(1)
		End If
		oItem = lstMoreInfo.SelectedItem
		NbrMoreInfo = NbrMoreInfo + 1
		If NbrMoreInfo <> 1 Then
			ListMoreInfo.UpdateData()
			ArrayMoreInfo.Insert(1, NbrMoreInfo - 1)
		Else
			ArrayMoreInfo.Redim(0, NbrMoreInfo - 1, 0, 9)
		End If
		
		ArrayMoreInfo.Value(NbrMoreInfo - 1, 0) = oItem.Code
		ArrayMoreInfo.Value(NbrMoreInfo - 1, 4) = -1
		ArrayMoreInfo.Value(NbrMoreInfo - 1, 5) = 0
		ArrayMoreInfo.Value(NbrMoreInfo - 1, 3) = 0
		ArrayMoreInfo.Value(NbrMoreInfo - 1, 6) = NbrMoreInfo
		ArrayMoreInfo.Value(NbrMoreInfo - 1, 7) = Now
		ArrayMoreInfo.Value(NbrMoreInfo - 1, 8) = DBNull.Value
		ArrayMoreInfo.Value(NbrMoreInfo - 1, 9) = oItem.Label
		ArrayMoreInfo.Value(NbrMoreInfo - 1, 1) = oItem.Suffix
		If Tickets.Count = 1 Then
			If TicketOrParamTicket Then
				ArrayMoreInfo.Value(NbrMoreInfo - 1, 2) = lTicket.MinUnit
			Else
				ArrayMoreInfo.Value(NbrMoreInfo - 1, 2) = lParamTicket.Ticket_MinUnit
			End If
		Else
			ArrayMoreInfo.Value(NbrMoreInfo - 1, 2) = 1
		End If
		
		ListMoreInfo.Bookmark = NbrMoreInfo - 1
		lstMoreInfo.Items.RemoveAt(lstMoreInfo.SelectedIndex)
		lstMoreInfo.SelectedIndex = -1
		cmdAddMoreInfo.Enabled = False
		cmdDeleteMoreInfo.Enabled = True
		
	End Sub
	
	Private Sub cmdAddPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddPrint.Click
		Dim lp_PrintingFormat As Object
		Dim lp_Support As Object
		Dim lp_Connector As Object
		
		Modify = True
		
		Dim oItem As GBasic.GItem
		oItem = lstPrint.SelectedItem
		If Not oItem Is Nothing Then
			TextlstPrint((oItem), lp_PrintingFormat, lp_Support, lp_Connector)
			
			NbrPrint = NbrPrint + 1
			If NbrPrint <> 1 Then
				ListPrint.UpdateData()
				ArrayPrint.Insert(1, NbrPrint - 1)
			Else
				ArrayPrint.Redim(0, NbrPrint - 1, 0, 4)
			End If
			
			ArrayPrint.Value(NbrPrint - 1, 3) = lp_PrintingFormat
			ArrayPrint.Value(NbrPrint - 1, 2) = lp_Support
			ArrayPrint.Value(NbrPrint - 1, 0) = oItem.Code
			ArrayPrint.Value(NbrPrint - 1, 4) = lp_Connector
			ArrayPrint.Value(NbrPrint - 1, 1) = oItem.Suffix
			
			ListPrint.Bookmark = NbrPrint - 1
			lstPrint.Items.RemoveAt(lstPrint.SelectedIndex)
			lstPrint.SelectedIndex = -1
			cmdAddPrint.Enabled = False
			cmdDeletePrint.Enabled = True
		End If
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		Close()
		
	End Sub
End Class
