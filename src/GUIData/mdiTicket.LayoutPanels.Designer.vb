Partial Class mdiTicket
    Inherits System.Windows.Forms.Form

    Public WithEvents gcmbPaylaterContractOver As GXComboBox.GComboBox
    Public WithEvents gcmbPaylaterContractRefund As GXComboBox.GComboBox
    Friend WithEvents GEcmbPaylaterContractOverType As GXECombo.GECombo
    Friend WithEvents GEcmbPaylaterContractRefundType As GXECombo.GECombo
    Public WithEvents mskNumberOfMinuteUnits As GXMask.GMask
    Public WithEvents chkPaylaterContractRefund As GXCheckBox.GCheckBox
    Public WithEvents chkPaylaterContractOver As GXCheckBox.GCheckBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents panelValidationButtons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel7 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents CmdDeleteCPrint As System.Windows.Forms.Button
    Public WithEvents cmdAddCPrint As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents ListCPrint As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents lblCPrintingFormatTicket As System.Windows.Forms.Label
    Public WithEvents picCFormat As System.Windows.Forms.PictureBox
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Public WithEvents lstCPrint As System.Windows.Forms.ListBox
    Public WithEvents lblCPrintingFormat As System.Windows.Forms.Label
    Public WithEvents chkMultCPrint As GXCheckBox.GCheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel8 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel9 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel11 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel10 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents chkLinkedCancelable As CheckBox
    Public WithEvents chkMultTomorrowSaleAllowed As GXCheckBox.GCheckBox
    Public WithEvents chkTomorrowSaleAllowed As System.Windows.Forms.CheckBox
    Friend WithEvents chkUsedForStock As System.Windows.Forms.CheckBox
    Friend WithEvents fraDepositRequired As System.Windows.Forms.GroupBox
    Friend WithEvents chkDepositRequired As System.Windows.Forms.CheckBox
    Public WithEvents chkMultDepositRequired As GXCheckBox.GCheckBox

    Friend WithEvents pnlReferenceList As Panel
    Friend WithEvents lblRefDate As Label
    Public WithEvents GcmbRefDate As GXCombo.GCombo
    Friend WithEvents ToolTip1 As ToolTip
End Class
