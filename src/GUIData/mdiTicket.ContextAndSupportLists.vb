' Manages the ticket form's print-format and support lists and decides when the OK button is
' enabled. LoadGridCPrint fills the confirmation/cancel print-format grid from the database.
' LoadLstPF offers only the formats not already in a grid. Almost every change handler sets Modify
' and then calls UpdateContext. UpdateContext re-checks all required fields and writes the result
' into cmdOk.Enabled, so edits must go through these handlers for the button to stay in step. The
' Enabled* helpers switch whole groups of link-ticket, print-format and support controls on or
' off.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class mdiTicket
	Inherits System.Windows.Forms.Form
	
	'------------------------------------------------------------------------------------------
	
	Private Sub LoadGridCPrint()
		' Builds ArrayCPrint, five columns per print format, and binds it to ListCPrint. In Simple
		' mode the rows come from a query on the first ticket or first parameter ticket; otherwise
		' the array is emptied. NbrCPrint is left holding the row count, which EnabledCFormat and
		' the delete button depend on.
		Dim SQL As String
		Dim Rs As GBasic.GMDBResultSet = Nothing
		Dim ANY As New GBasic.GBDate
		Dim i As Integer
		Dim Value As String
		
		If Simple Then
			If TicketOrParamTicket Then
				' For a ticket, both company filters use the ticket's CompanyCode and the price
				' group is fixed to GD.ReservedPriceGroup. No "=" is written before each
				' VBtoSQLEgal call, so the fragment it returns carries the comparison.
				With CType(Tickets(1), GData.GTicket)
					
					SQL = "SELECT PF.Support_Code AS SCode,PF.Code AS PFCode,PF.Label AS PFLabel,PF.CompanyCode,"
					SQL = SQL & "PT.Label AS PTLabel"
					SQL = SQL & " FROM PriceGroupTicketPrintFormat AS TPF,"
					SQL = SQL & "PrintingFormat AS PF, PrinterType AS PT"
					
					SQL = SQL & " WHERE TPF.Ticket_CompanyCode " & .CompanyCode.VBtoSQLEgal
					SQL = SQL & " AND TPF.PriceGroup_CompanyCode " & .CompanyCode.VBtoSQLEgal
					SQL = SQL & " AND TPF.PriceGroup_Code " & UpgradeSupport.GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLEgal
					SQL = SQL & " AND TPF.Ticket_Code " & .Code.VBtoSQLEgal
					SQL = SQL & " AND TPF.Ticket_MinUnit=" & CStr(.MinUnit)
					SQL = SQL & " AND TPF.PrintingFormat_Code=PF.Code "
					SQL = SQL & " AND TPF.PrintingFormat_CompanyCode=PF.CompanyCode "
					SQL = SQL & " AND PF.PrinterType_Code=PT.Code "
					' Only formats of the rackpfConfirmationCancel type are kept. Ordering by
					' printer-type label and then format code fixes the row order shown in the
					' grid.
					SQL = SQL & " AND TPF.PFType=" & CStr(GBasic.GDeclaration.ERackPFType.rackpfConfirmationCancel)
					SQL = SQL & " ORDER BY PT.Label,PF.Code "
				End With
			Else
				
				' A parameter ticket supplies its own price group and separate ticket and
				' price-group company codes, instead of the reserved price group.
				With CType(ParamTickets(1), GData.GParamTicket)
					SQL = "SELECT PF.Support_Code AS SCode,PF.Code AS PFCode,PF.Label AS PFLabel,PF.CompanyCode,"
					SQL = SQL & "PT.Label AS PTLabel"
					SQL = SQL & " FROM PriceGroupTicketPrintFormat AS TPF,PrintingFormat AS PF,PrinterType as PT"
					
					SQL = SQL & " WHERE TPF.Ticket_CompanyCode " & .Ticket_CompanyCode.VBtoSQLEgal
					SQL = SQL & " AND TPF.PriceGroup_CompanyCode " & .PriceGroup_CompanyCode.VBtoSQLEgal
					SQL = SQL & " AND TPF.PriceGroup_Code " & .PriceGroup_Code.VBtoSQLEgal
					SQL = SQL & " AND TPF.Ticket_Code " & .Ticket_Code.VBtoSQLEgal
					SQL = SQL & " AND TPF.Ticket_MinUnit=" & CStr(.Ticket_MinUnit)
					SQL = SQL & " AND TPF.PrintingFormat_Code=PF.Code"
					SQL = SQL & " AND TPF.PrintingFormat_CompanyCode=PF.CompanyCode "
					SQL = SQL & " AND PF.PrinterType_Code=PT.Code"
					SQL = SQL & " AND TPF.PFType=" & CStr(GBasic.GDeclaration.ERackPFType.rackpfConfirmationCancel)
					SQL = SQL & " ORDER BY PT.Label,PF.Code"
				End With
				
				
			End If

			
			'UPGRADE_WARNING: Couldn't resolve default property of object Rs. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQL, Rs, NbrCPrint)
			'UPGRADE_WARNING: Lower bound of array ArrayCPrint was changed from ArrayCPrint.LBound(1) to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE1-AFC9-476E-A223-20B00D58867F"'
			ArrayCPrint.Redim(0, NbrCPrint - 1, 0, 4)
			
			' The query sets Rs and NbrCPrint, and the array is sized to rows 0..NbrCPrint-1 by
			' columns 0..4. Each pass reads the current row and ends with MoveNext, so the loop
			' relies on NbrCPrint matching the rows returned. The column slots do not follow the
			' SELECT order: 0 PFCode, 1 CompanyCode, 2 PTLabel, 3 support, 4 PFLabel.
			With Rs
				For i = ArrayCPrint.LBound(1) To ArrayCPrint.UBound(1)
					
					
					'UPGRADE_WARNING: Couldn't resolve default property of object Rs.rdoColumns(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					Value = CStr(.rdoColumns("PFCode").Value)

					'UPGRADE_WARNING: Couldn't resolve default property of object ArrayCPrint.Value(,). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					ArrayCPrint.Value(i, 0) = Trim(CStr(Value))
					
					'UPGRADE_WARNING: Couldn't resolve default property of object Rs.rdoColumns(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					Value = CStr(.rdoColumns("CompanyCode").Value)

					'UPGRADE_WARNING: Couldn't resolve default property of object ArrayCPrint.Value(,). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					ArrayCPrint.Value(i, 1) = Trim(CStr(Value))
					
					'UPGRADE_WARNING: Couldn't resolve default property of object Rs.rdoColumns(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					Value = CStr(.rdoColumns("PFLabel").Value)

					'UPGRADE_WARNING: Couldn't resolve default property of object ArrayCPrint.Value(,). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					ArrayCPrint.Value(i, 4) = Trim(CStr(Value))
					
					'UPGRADE_WARNING: Couldn't resolve default property of object Rs.rdoColumns(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					Value = CStr(.rdoColumns("PTLabel").Value)

					'UPGRADE_WARNING: Couldn't resolve default property of object ArrayCPrint.Value(,). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					ArrayCPrint.Value(i, 2) = Trim(CStr(Value))
					
					'UPGRADE_WARNING: Couldn't resolve default property of object Rs.rdoColumns(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					If IsDBNull(.rdoColumns("SCode").Value) OrElse (.rdoColumns("SCode").Value = UpgradeSupport.GDataGDGlobal_definst.GD.UndefinedSupport.Value) Then
						' A null support code, or one equal to GD.UndefinedSupport, is shown as
						' MSupportLabel rather than as a raw code.
						Value = MSupportLabel
					Else
						'UPGRADE_WARNING: Couldn't resolve default property of object Rs.rdoColumns(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						
						Value = .rdoColumns("SCode").Value
						
					End If

					'UPGRADE_WARNING: Couldn't resolve default property of object ArrayCPrint.Value(,). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					ArrayCPrint.Value(i, 3) = Trim(CStr(Value))

					.MoveNext()
					
				Next 
				
				
			End With
			
			' The result set is closed only after every row has been copied into the array.
			Rs.Close()
			
			' All five columns get the grey style. Column 1 (company code) is shown only when the
			' company has IsOtherConfigSuppliers set.
			With ListCPrint
				.Splits(0).DisplayColumns(3).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
				.Splits(0).DisplayColumns(2).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
				.Splits(0).DisplayColumns(0).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
				.Splits(0).DisplayColumns(4).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
				
				.Splits(0).DisplayColumns(1).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey
				
				.Splits(0).DisplayColumns(1).Visible = GGlobal.UI.Company.IsOtherConfigSuppliers
				
			End With
		Else
			' With NbrCPrint = 0 the Redim upper bound becomes -1, which gives an array with no
			' rows, so the grid binds empty.
			NbrCPrint = 0
			'UPGRADE_WARNING: Lower bound of array ArrayCPrint was changed from ArrayCPrint.LBound(1) to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE1-AFC9-476E-A223-20B00D58867F"'
			ArrayCPrint.Redim(0, NbrCPrint - 1, 0, 4)
			
		End If
		
		
		
		' Binding runs on both branches, so the grid always reflects the array just built.
		ArrayCPrint.BindToGrid(Me.ListCPrint)

		' The delete button is only switched off here; a non-empty grid leaves its state as it
		' was.
		If NbrCPrint = 0 Then
			Me.CmdDeleteCPrint.Enabled = False
		End If
		
	End Sub
	
	''' <summary>
	''' Rebuilds List from PrintingFormatItemList and skips every item that FindPGInGrid reports as
	''' already present among the CurrentNBR rows of Arr. Clearing first means repeated calls never
	''' duplicate entries.
	''' </summary>
	Private Sub LoadLstPF(ByRef List As System.Windows.Forms.ListBox, ByRef CurrentNBR As Integer, ByRef Arr As GUI.GXArray)
		Dim GItem As GBasic.GItem
		
		List.Items.Clear()
		
		For	Each GItem In PrintingFormatItemList
			
			If Not FindPGInGrid(GItem, CurrentNBR, Arr) Then
				List.Items.Add(GItem)
			End If
		Next GItem
	End Sub

	''' <summary>
	''' Starts from AllowUpd and ANDs in each required-field check, then writes the result to
	''' cmdOk.Enabled. VB's And does not short-circuit, so every IsFieldValid call still runs with
	''' its label after DB_Ok has become False.
	''' </summary>
	Private Sub UpdateContext()
		Dim DB_Ok As Boolean = AllowUpd

		If TicketOrParamTicket Then
			' Outside Simple mode the "Or Not Simple" makes both checks true, so an empty label or
			' max unit does not block OK.
			DB_Ok = DB_Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "" Or Not Simple, lblLabel)
			DB_Ok = DB_Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskMaxUnit.Text) <> "" Or Not Simple, lblMaxUnit)
		End If

		If cmbCalculMode.Enabled Then
			' The validity mode comes from the combo index. None and Unit add no requirement.
			' Ticket needs a duration and a duration unit, FixedDate a valid date, and
			' ReferenceList a selected reference.
			Select Case GetValidityDateMode()
				Case GData.GDeclaration.EValidityDateMode.EVDMNone
				Case GData.GDeclaration.EValidityDateMode.EVDMUnit
				Case GData.GDeclaration.EValidityDateMode.EVDMTicket
					DB_Ok = DB_Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid((Trim(mskDuration.Text) <> "") And (Trim(GEComboDuration.BoundText) <> ""), lblValidityDuration)
				Case GData.GDeclaration.EValidityDateMode.EVDMFixedDate
					DB_Ok = DB_Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(UpgradeSupport.GUIGUIGlobal_definst.GU.IsDateFieldValid(mskDate.Text), lblValidityFixedDate)
				Case GData.GDeclaration.EValidityDateMode.EVDMReferenceList
					DB_Ok = DB_Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not String.IsNullOrEmpty(GcmbRefDate.BoundText), lblRefDate)
			End Select
		End If

		' When the type combo is enabled its text must be non-empty. Linear and NoLinear also need
		' a contract chosen in gcmbPaylaterContractOver; None needs nothing more.
		If GEcmbPaylaterContractOverType.GEnabled Then
			DB_Ok = DB_Ok And GEcmbPaylaterContractOverType.BoundText <> ""
			Select Case GetPaylaterContractOverType()
				Case GData.GDeclaration.ETicketPaylaterContractType.ETPCTNone
				Case GData.GDeclaration.ETicketPaylaterContractType.ETPCTLinear, GData.GDeclaration.ETicketPaylaterContractType.ETPCTNoLinear
					DB_Ok = DB_Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(gcmbPaylaterContractOver.GetSelectedCode) <> "", lblPaylaterContractOver)
			End Select
		End If
		If GEcmbPaylaterContractRefundType.GEnabled Then
			DB_Ok = DB_Ok And GEcmbPaylaterContractRefundType.BoundText <> ""
			Select Case GetPaylaterContractRefundType()
				Case GData.GDeclaration.ETicketPaylaterContractType.ETPCTNone
				Case GData.GDeclaration.ETicketPaylaterContractType.ETPCTLinear, GData.GDeclaration.ETicketPaylaterContractType.ETPCTNoLinear
					DB_Ok = DB_Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(gcmbPaylaterContractRefund.GetSelectedCode) <> "", lblPaylaterContractRefund)
			End Select
		End If

		' Each validity panel needs its matching mode, IsOwner, and either chkMultValidDate or
		' Simple. Example: mode Ticket, owner, Simple False and chkMultValidDate unchecked gives
		' pnlValidityTicket hidden.
		pnlValidityTicket.Visible = GetValidityDateMode() = GData.GDeclaration.EValidityDateMode.EVDMTicket And IsOwner And (chkMultValidDate.Checked Or Simple)
		pnlValidityFixedDate.Visible = GetValidityDateMode() = GData.GDeclaration.EValidityDateMode.EVDMFixedDate And IsOwner And (chkMultValidDate.Checked Or Simple)
		pnlReferenceList.Visible = GetValidityDateMode() = GData.GDeclaration.EValidityDateMode.EVDMReferenceList And IsOwner And (chkMultValidDate.Checked Or Simple)

		' Checking chkEndSeason always disables the date field; otherwise it follows the same
		' owner and multi-edit rule as the panels.
		mskDate.GEnabled = IIf(chkEndSeason.CheckState = System.Windows.Forms.CheckState.Unchecked, IsOwner And (chkMultValidDate.Checked Or Simple), False)

		If Simple Then
			Dim l_ETicketPermissionType As GData.GDeclaration.ETicketPermissionType

			' Index 0 or no selection (-1) means ETPTNone. Any other index is cast directly to the
			' enum, so the combo items must stay in enum order.
			If gcmbPermissionType.SelectedIndex <= 0 Then
				l_ETicketPermissionType = GData.GDeclaration.ETicketPermissionType.ETPTNone
			Else
				l_ETicketPermissionType = CType(gcmbPermissionType.SelectedIndex, GData.GDeclaration.ETicketPermissionType)
			End If

			' IsPermAuto takes the checked state of optManualUnit. When it is False, the unit
			' fields are given defaults and shown.
			Dim IsPermAuto As Boolean = (optManualUnit.Checked)

			If Not IsPermAuto Then
				' Blank fields get a parseable zero: "0" for unit counts, and "00:00" for the hour
				' mask when it still holds its empty "  :  " pattern.
				If l_ETicketPermissionType <> GData.GDeclaration.ETicketPermissionType.ETPTHour AndAlso mskNumberOfUnits.Text = "" Then
					mskNumberOfUnits.Text = "0"
				ElseIf l_ETicketPermissionType = GData.GDeclaration.ETicketPermissionType.ETPTHour AndAlso mskNumberOfMinuteUnits.Text = "  :  " Then
					mskNumberOfMinuteUnits.Text = "00:00"
				End If
			End If

			lblNumberOfUnits.Visible = Not IsPermAuto
			mskNumberOfUnits.Visible = Not IsPermAuto AndAlso l_ETicketPermissionType <> GData.GDeclaration.ETicketPermissionType.ETPTHour
			mskNumberOfMinuteUnits.Visible = Not IsPermAuto AndAlso l_ETicketPermissionType = GData.GDeclaration.ETicketPermissionType.ETPTHour


			If bEnablePermissionTypeHS2 AndAlso Not IsPermAuto Then
				' The unit count is validated only when bEnablePermissionTypeHS2 is set. For the
				' hour type GetNumberOfUnits is told to read the minute field, and any result of 0
				' or more passes.
				Dim nb As Integer = GetNumberOfUnits(l_ETicketPermissionType = GData.GDeclaration.ETicketPermissionType.ETPTHour)
				DB_Ok = DB_Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(nb >= 0, lblNumberOfUnits)
			End If
		Else
			' Outside Simple mode the minute field is always hidden.
			Me.mskNumberOfMinuteUnits.Visible = False

		End If
		If TicketOrParamTicket Then
			' Runs only when both texts are present, and both must convert to Short. Equal values,
			' for example min 3 and max 3, hide chkWithoutUsage; any other pair shows it.
			If lblvalMinUnit.Text <> "" And mskMaxUnit.Text <> "" Then
				If CShort(lblvalMinUnit.Text) = CShort(mskMaxUnit.Text) Then
					chkWithoutUsage.Visible = False
				Else
					chkWithoutUsage.Visible = True
				End If
			End If
		End If
		' A second contract check applies when the checkbox is ticked or in Simple mode, and only
		' with bEnablePermissionTypeHS2. For ETPCTNone, IsFieldValid(True) resets the label
		' without touching DB_Ok.
		If ((chkPaylaterContractOver.CheckState = System.Windows.Forms.CheckState.Checked Or Simple) And bEnablePermissionTypeHS2) Then
			If GetPaylaterContractOverType() <> GData.GDeclaration.ETicketPaylaterContractType.ETPCTNone Then
				DB_Ok = DB_Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(gcmbPaylaterContractOver.GetSelectedCode() <> "", lblPaylaterContractOver)
			Else
				UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(True, lblPaylaterContractOver)
			End If
		End If
		If ((chkPaylaterContractRefund.CheckState = System.Windows.Forms.CheckState.Checked Or Simple) And bEnablePermissionTypeHS2) Then
			If GetPaylaterContractRefundType() <> GData.GDeclaration.ETicketPaylaterContractType.ETPCTNone Then
				DB_Ok = DB_Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(gcmbPaylaterContractRefund.GetSelectedCode() <> "", lblPaylaterContractRefund)
			Else
				UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(True, lblPaylaterContractRefund)
			End If
		End If
		' A tax code must be selected whenever the tax field is being edited.
		If chkMultTaxCode.Checked Or Simple Then
			DB_Ok = DB_Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not String.IsNullOrEmpty(GComboTax.GetSelectedCode), lblTax)
		End If
		' A non-owner can confirm only when bEnableSupport is also set.
		If Not IsOwner Then
			If DB_Ok Then
				DB_Ok = DB_Ok And bEnableSupport
			End If
		End If

		' The sale validity rule can be chosen only after a calendar is selected (SelectedIndex is
		' -1 when none is).
		Me.GEcmbSaleValidityRule.GEnabled = Not (GComboCalendar.SelectedIndex = -1)


		cmdOk.Enabled = DB_Ok
	End Sub

	''' <summary>
	''' Option Strict Off lets the combo index be returned as the enum, so the item order must match
	''' the enum values.
	''' </summary>
	Private Function GetValidityDateMode() As GData.GDeclaration.EValidityDateMode
		Return cmbCalculMode.SelectedIndex
	End Function
	''' <summary>
	''' BoundText is converted to the enum implicitly. If the conversion fails, for example on empty
	''' text, On Error jumps to L0 and the result is ETPCTNone.
	''' </summary>
	Private Function GetPaylaterContractOverType() As GData.GDeclaration.ETicketPaylaterContractType
		On Error GoTo L0
		Return GEcmbPaylaterContractOverType.BoundText

L0:
		Return GData.GDeclaration.ETicketPaylaterContractType.ETPCTNone
		
	End Function
	
	
	''' <summary>
	''' Same conversion and fallback as the overrun type, applied to the refund type combo.
	''' </summary>
	Private Function GetPaylaterContractRefundType() As GData.GDeclaration.ETicketPaylaterContractType
		On Error GoTo L0
		Return GEcmbPaylaterContractRefundType.BoundText
L0:
		Return GData.GDeclaration.ETicketPaylaterContractType.ETPCTNone
		
	End Function
	
	''' <summary>
	''' Text-change handlers mark the form modified and re-run validation, so cmdOk follows every
	''' keystroke.
	''' </summary>
	Private Sub mskDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDate.Change
		
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskDuration_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles mskDuration.Change
		
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
		
		Modify = True
		UpdateContext()
	End Sub
	
	
	''' <summary>
	''' CheckedChanged fires for the option losing the check as well as the one gaining it. Acting
	''' only on the checked sender runs UpdateContext once per switch. eventSender is late-bound
	''' under Option Strict Off.
	''' </summary>
	Private Sub optManualUnit_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optManualUnit.CheckedChanged
		
		If eventSender.Checked Then
			Modify = True
			UpdateContext()
		End If
	End Sub
	
	Private Sub optAutoPrice_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optAutoPrice.CheckedChanged
		
		If eventSender.Checked Then
			Modify = True
			UpdateContext()
		End If
	End Sub
	
	Private Sub optManualPrice_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optManualPrice.CheckedChanged
		
		If eventSender.Checked Then
			Modify = True
			UpdateContext()
		End If
	End Sub
	
	
	
	
	''' <summary>
	''' Same pattern as the option handlers above; no Handles clause is attached to this method or
	''' the next two.
	''' </summary>
	Private Sub optCalculDuration_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		
		If eventSender.Checked Then
			Modify = True
			UpdateContext()
		End If
	End Sub
	
	
	Private Sub optCalculUnit_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		
		If eventSender.Checked Then
			Modify = True
			UpdateContext()
		End If
	End Sub
	
	Private Sub OptDateFixed_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		
		If eventSender.Checked Then
			Modify = True
			UpdateContext()
		End If
	End Sub
	Private Sub GEComboDuration_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GEComboDuration.Change
		
		Modify = True
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Validation runs before the contract combo is reloaded for the new type.
	''' </summary>
	Private Sub GEcmbPaylaterContractOverType_Change(ByVal Sender As Object, ByVal e As System.EventArgs) Handles GEcmbPaylaterContractOverType.Change
		Modify = True
		UpdateContext()
		LoadGcmbPaylaterContractOver()
	End Sub
	
	''' <summary>
	''' Same order for the refund type: mark modified, validate, then reload
	''' gcmbPaylaterContractRefund.
	''' </summary>
	Private Sub GEcmbPaylaterContractRefundType_Change(ByVal Sender As Object, ByVal e As System.EventArgs) Handles GEcmbPaylaterContractRefundType.Change
		Modify = True
		UpdateContext()
		LoadGcmbPaylaterContractRefund()
	End Sub
	
	''' <summary>
	''' Moves focus to the first control of the selected tab, which depends on Simple, then
	''' refreshes every context routine. On Error Resume Next lets the refresh continue if a Focus
	''' call raises. Outside Simple mode the more-info tab gets no focus target.
	''' </summary>
	Private Sub SSTab1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab1.Enter
		On Error Resume Next
		If Simple Then
			If SSTab1.SelectedIndex = TABGLOBAL Then
				mskLabel.Focus()
			End If
			If SSTab1.SelectedIndex = TABPRINT Then
				chkPrintable.Focus()
			End If
			If SSTab1.SelectedIndex = TABCANCEL Then
				chkRetraining.Focus()
			End If
			If SSTab1.SelectedIndex = TABLINKTICKET Then
				lstTicket.Focus()
			End If
			If SSTab1.SelectedIndex = TABMOREINFO Then
				lstMoreInfo.Focus()
			End If
		Else
			
			If SSTab1.SelectedIndex = TABGLOBAL Then
				chkMultDefaultPrice.Focus()
			End If
			If SSTab1.SelectedIndex = TABPRINT Then
				chkMultPrintable.Focus()
			End If
			If SSTab1.SelectedIndex = TABCANCEL Then
				chkMultRetraining.Focus()
			End If
			If SSTab1.SelectedIndex = TABLINKTICKET Then
				chkMultLinkTicket.Focus()
			End If
			
		End If
		
		
		UpdateContext()
		UpdateContextEdit()
		UpdateContextRetraining()
		UpdateContextPaylaterContractOver()
		UpdateContextPaylaterContractRefund()
		
	End Sub
	
	''' <summary>
	''' Only in Simple mode. The title is the first ticket's code and unit range, e.g. code T1,
	''' MinUnit 1, MaxUnit 5 gives "T1 1..5". Labels can be edited only when IsOwner and AllowUpd
	''' are both set. A True return from Display sets Modify and bUpdateLanguageLabels.
	''' </summary>
	Private Sub cmdNamesManager_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNamesManager.Click
		
		Dim Title As String
		Dim bAllowModif As Boolean

		
		If Simple Then
			Title = String.Format("{0} {1}..{2}", Ticks(1).Code.Value, Ticks(1).MinUnit, Ticks(1).MaxUnit)

			bAllowModif = IsOwner And AllowUpd
			
			If frmNamesManager.Display(Title, mskLabel.Text, bAllowModif, LanguageLabels) Then
				Modify = True
				bUpdateLanguageLabels = True
			End If
			
		End If
	End Sub
	
	''' <summary>
	''' Replaces the first ticket's localized labels: it deletes them all, then adds each entry of
	''' LanguageLabels whose text is non-empty. It returns False on the first failure; by then the
	''' old labels are already deleted and later entries are not added.
	''' </summary>
	Private Function UpdateLanguageLabels() As Boolean
		Dim T As GData.GTicket
		
		T = Tickets(1)
		
		If Not T.DeleteLocalizedLabels(False) Then
			UpdateLanguageLabels = False
			Exit Function
		End If
		
		For Each LabelView As GData.GLabelView In LanguageLabels
			If Not String.IsNullOrEmpty(LabelView.Label) AndAlso Not T.AddNewLocalizedLabel(LabelView, False) Then
				UpdateLanguageLabels = False
				Exit Function
			End If
		Next 
		
		UpdateLanguageLabels = True
		
	End Function
	
	''' <summary>
	''' Modify is set even when the dialog is cancelled. Cancel unchecks the box, which raises this
	''' handler again with Checked False, so EnableSupport(False) runs in that nested call before
	''' this one exits.
	''' </summary>
	Private Sub chkMultSupport_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultSupport.CheckStateChanged
		Modify = True
		If Me.chkMultSupport.Checked AndAlso Ask3LinkEditionMode(GGlobal.MMessage.FindMessage(EGFormName._Ticket, 18), Me.SupportEditionMode) = System.Windows.Forms.DialogResult.Cancel Then
			Me.chkMultSupport.Checked = False
			Exit Sub
		End If

		EnableSupport(chkMultSupport.Checked)

	End Sub


	''' <summary>
	''' True selects the print-tab support lists; the C variants below pass False for the cancel-tab
	''' lists.
	''' </summary>
	Private Sub cmdAddSupport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddSupport.Click
		AddSupport(True)
	End Sub


	Private Sub cmdDelSupport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelSupport.Click
		DeleteSupport(True)
	End Sub

	''' <summary>
	''' Selecting an item only enables the add button; nothing in this handler disables it again.
	''' </summary>
	Private Sub lstSupportAll_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSupportAll.SelectedIndexChanged
		If lstSupportAll.SelectedIndex >= 0 Then
			cmdAddSupport.Enabled = True
		End If
	End Sub


	Private Sub lstSupportAll_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSupportAll.DoubleClick
		If lstSupportAll.SelectedIndex >= 0 Then
			AddSupport(True)
		End If
	End Sub


	''' <summary>
	''' Gated on TabPrintLoaded so that selections made while the tab is being filled do not enable
	''' delete.
	''' </summary>
	Private Sub lstSupportIn_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSupportIn.SelectedIndexChanged
		If TabPrintLoaded Then
			If lstSupportIn.SelectedIndex >= 0 Then
				cmdDelSupport.Enabled = True
			End If
		End If
	End Sub

	''' <summary>
	''' MakeExclusive changes other items' check states, which raises ItemCheck again. The Static
	''' flag stays False during that call, so the nested events do nothing and the exclusivity is
	''' not re-applied recursively.
	''' </summary>
	Private Sub lstSupportIn_ItemCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs) Handles lstSupportIn.ItemCheck
		Static bz As Boolean = True
		If TabPrintLoaded Then
			If bz Then
				Modify = True
				bz = False
				UpgradeSupport.GUIGUIGlobal_definst.GU.ExclusiveCheckList.MakeExclusive(lstSupportIn, eventArgs)
				bz = True
			End If
		End If
	End Sub


	''' <summary>
	''' Same confirm-or-revert flow as chkMultSupport, applied to the cancel-tab support and
	''' CSupportEditionMode.
	''' </summary>
	Private Sub chkMultCSupport_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMultCSupport.CheckStateChanged
		Modify = True
		If Me.chkMultCSupport.Checked AndAlso Ask3LinkEditionMode(GGlobal.MMessage.FindMessage(EGFormName._Ticket, 71), CSupportEditionMode) = System.Windows.Forms.DialogResult.Cancel Then
			Me.chkMultCSupport.Checked = False
			Exit Sub
		End If

		EnableCSupport(chkMultCSupport.Checked)

	End Sub


	Private Sub cmdAddCSupport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddCSupport.Click
		AddSupport(False)
	End Sub


	Private Sub cmdDelCSupport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelCSupport.Click
		DeleteSupport(False)
	End Sub

	Private Sub lstCSupportAll_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCSupportAll.SelectedIndexChanged
		If lstCSupportAll.SelectedIndex >= 0 Then
			cmdAddCSupport.Enabled = True
		End If
	End Sub


	Private Sub lstCSupportAll_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCSupportAll.DoubleClick
		If lstCSupportAll.SelectedIndex >= 0 Then
			AddSupport(False)
		End If
	End Sub


	Private Sub lstCSupportIn_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCSupportIn.SelectedIndexChanged
		If TabCancelLoaded Then
			If lstCSupportIn.SelectedIndex >= 0 Then
				cmdDelCSupport.Enabled = True
			End If
		End If
	End Sub

	''' <summary>
	''' Same re-entrancy guard as lstSupportIn_ItemCheck, with its own Static flag, gated on
	''' TabCancelLoaded.
	''' </summary>
	Private Sub lstCSupportIn_ItemCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs) Handles lstCSupportIn.ItemCheck
		Static cb As Boolean = True
		If TabCancelLoaded Then
			If cb Then
				Modify = True
				cb = False
				UpgradeSupport.GUIGUIGlobal_definst.GU.ExclusiveCheckList.MakeExclusive(lstCSupportIn, eventArgs)
				cb = True
			End If
		End If
	End Sub

	

	''' <summary>
	''' Switches the linked-ticket controls together; the picture is hidden rather than disabled.
	''' </summary>
	Private Sub EnabledLinkTicket(ByVal enabled As Boolean)
		lblTickets.Enabled = enabled
		lblTicketLink.Enabled = enabled
		picLinkTicket.Visible = enabled
		chkFilterOUT.Enabled = enabled
		UpgradeSupport.GUIGUIGlobal_definst.GU.SetEnabled(txtFilterOut, enabled)
		UpgradeSupport.GUIGUIGlobal_definst.GU.SetEnabled(lstTicket, enabled)
	End Sub
	
	''' <summary>
	''' The add button is always left disabled here, and delete is enabled only when there is at
	''' least one print row. A non-owner with the group disabled also gets control-coloured
	''' backgrounds.
	''' </summary>
	Private Sub EnabledFormat(ByVal enabled As Boolean)
		
		lblPrintingFormat.Enabled = enabled
		lblPrintingFormatTicket.Enabled = enabled
		picFormat.Visible = enabled
		lstPrint.Enabled = enabled
		ListPrint.Enabled = enabled
		
		If Not IsOwner And Not enabled Then
			lstPrint.BackColor = System.Drawing.SystemColors.Control
			ListPrint.BackColor = System.Drawing.SystemColors.Control
		End If
		
		cmdAddPrint.Enabled = False
		cmdDeletePrint.Enabled = enabled And NbrPrint > 0
		
	End Sub
	
	''' <summary>
	''' Mirror of EnabledFormat for the confirmation/cancel formats. It uses NbrCPrint, which
	''' LoadGridCPrint sets, so delete stays off for an empty grid.
	''' </summary>
	Private Sub EnabledCFormat(ByVal enabled As Boolean)

		lblCPrintingFormat.Enabled = enabled
		lblCPrintingFormatTicket.Enabled = enabled
		picCFormat.Visible = enabled
		lstCPrint.Enabled = enabled
		ListCPrint.Enabled = enabled
		
		If Not IsOwner And Not enabled Then
			lstCPrint.BackColor = System.Drawing.SystemColors.Control
			ListCPrint.BackColor = System.Drawing.SystemColors.Control
		End If
		
		cmdAddCPrint.Enabled = False
		CmdDeleteCPrint.Enabled = enabled And NbrCPrint > 0
		
	End Sub
	
End Class
