' Modal dialog that edits one invoice setting, the price-group flag, shown as a checkbox. showMe
' takes the cashier, reads its SFConfigUpd right into AllowUpd, loads the checkbox from
' GGlobal.GICRI.PriceGroup and opens the form. OK is enabled only with that right; it writes the
' flag to the InvoiceConfig section and then to the in-memory value. Modify tracks unsaved edits,
' so closing with changes asks for confirmation first.
Option Strict Off
Option Explicit On

Imports GUI.GDeclaration

Friend Class frmConfig
	Inherits System.Windows.Forms.Form
	' **************************************************************************************************
	' ****  VARIABLES GLOBALES DU MODULE
	' **************************************************************************************************
	Private Enum EfrmConfig
		''' <summary>
		''' Member order sets the numbers passed to FindMessage(EGICRDfrmConfig, ...), so inserting or reordering
		''' members changes which message each label gets.
		''' </summary>
		ETitle
		EfraContractFollowup
		EchkPriceGroup
		EfraAdjAccount
		ETCode
		ETTicket
	End Enum
	''' <summary>
	''' Set True by any checkbox change and cleared after loading and after a successful save;
	''' Closing prompts only while both this and AllowUpd are True.
	''' </summary>
	Private Modify As Boolean
	Private AllowUpd As Boolean
    Private Cashier As GData.GCashier

    Private NbrTicket As Integer
    Private Const TCODE As Short = 0
    Private Const TTICKET As Short = 1

    Dim V As New GUI.GXArray
	' **************************************************************************************************
	' ****  FONCTION/SUB DEFINITION DES VARIABLES CLASSES
	' **************************************************************************************************
    Public Sub showMe(ByRef pCashier As GData.GCashier)
        Cashier = pCashier
		AllowUpd = Cashier.Allow("SFConfigUpd")

		chkPriceGroup.checkState = IIf(GGlobal.GICRI.PriceGroup.Value, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)

		' Assigning checkState above raises CheckStateChanged, which sets Modify, so it is cleared
		' here so that loading the current value does not count as an edit.
		Modify = False
		UpdateContexte()
        ' Load runs inside ShowDialog, after the checkbox and rights have already been set.
        Me.ShowDialog()
	End Sub

	' **************************************************************************************************
	Private Sub chkPriceGroup_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkPriceGroup.CheckStateChanged
		Modify = True
	End Sub

	' **************************************************************************************************
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
	End Sub

	' **************************************************************************************************
	Private Sub LoadMessage()
        Me.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGICRDomain.EGICRDfrmConfig, EfrmConfig.ETitle)     'Form title
        Me.fraContractFollowup.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGICRDomain.EGICRDfrmConfig, EfrmConfig.EfraContractFollowup)   ' Label Form fraContractFollowup
        Me.chkPriceGroup.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGICRDomain.EGICRDfrmConfig, EfrmConfig.EchkPriceGroup) ' Label Form chkPriceGroup
		Me.cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUOK)
		Me.cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)
	End Sub

    ' **************************************************************************************************
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim SQLstring As New GBasic.GBString
        Dim Ok As Boolean

        ' CShort of the state stores 1 for Checked and 0 for Unchecked. The in-memory flag changes
        ' only when the write reports success; otherwise the error is shown and the dialog stays
        ' open.
        Ok = GGlobal.Config.WriteInteger("InvoiceConfig", "PriceGroup", CShort(chkPriceGroup.checkState))
        If Ok Then
            GGlobal.GICRI.PriceGroup.Value = Me.chkPriceGroup.checkState = System.Windows.Forms.CheckState.Checked
            ' Cleared before Close so the Closing handler does not ask about discarding the change
            ' that was just saved.
            Modify = False
            Me.Close()
        Else
            GUI.GErrorMessage.Display(GBasicGBGlobal_definst.GB.Error, True, "")
        End If

    End Sub

	' **************************************************************************************************
	Private Sub frmConfig_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		LoadMessage()
		Modify = False

		' Fixes the largest size at the design size so the dialog cannot be enlarged.
		Me.MaximumSize = Me.Size
	End Sub

	' **************************************************************************************************
	Private Sub UpdateContexte()
		' FOR SOCIETE

        Me.cmdOK.Enabled = AllowUpd
	End Sub

	Private Sub frmConfig_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		' With unsaved changes, Cancel or the close box asks first, and a No answer cancels the
		' close. Without the update right there is no prompt, since nothing could have been saved.
		If Modify And AllowUpd Then
			If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
				e.Cancel = True
			End If
		End If
	End Sub

End Class
