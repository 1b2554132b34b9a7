Partial Friend Class mdiCashDesk
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents chkIsAutomat As System.Windows.Forms.CheckBox
	Public WithEvents fraFeatures As System.Windows.Forms.GroupBox
	Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents lblSendTransactionsHour As System.Windows.Forms.Label
	Public WithEvents lblChangeValidityHour As System.Windows.Forms.Label
	Public WithEvents lblStopCashDeskHour As System.Windows.Forms.Label
	Public WithEvents lblPaymentType As System.Windows.Forms.Label
	Public WithEvents lblUser As System.Windows.Forms.Label
	Public WithEvents lblRestartHour As System.Windows.Forms.Label
	Public WithEvents lblStartHour As System.Windows.Forms.Label
	Public WithEvents lblCashDeskModel As System.Windows.Forms.Label
	Public WithEvents GComboCashDeskModel As GXCombo.GCombo
	Public WithEvents mskStartHour As GXMask.GMask
	Public WithEvents mskRestartHour As GXMask.GMask
	Public WithEvents mskSendTransactions As GXMask.GMask
	Public WithEvents mskChangeValidity As GXMask.GMask
	Public WithEvents mskStopCashDesk As GXMask.GMask
	Public WithEvents GComboPaymentType As GXCombo.GCombo
	Public WithEvents GComboUser As GXCombo.GCombo
	Public WithEvents chkReceiptRequired As System.Windows.Forms.CheckBox
	Public WithEvents chkForceDeposit As System.Windows.Forms.CheckBox
	Public WithEvents chkDisplayTermAmount As System.Windows.Forms.CheckBox
	Public WithEvents lblExtensionPriceGroup As System.Windows.Forms.Label
	Public WithEvents lblReloadPriceGroup As System.Windows.Forms.Label
	Public WithEvents grpVendingMachineOptions As System.Windows.Forms.GroupBox
	Public WithEvents chkAutomatSendOnDisk As System.Windows.Forms.CheckBox
	Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents SSTab1 As System.Windows.Forms.TabControl
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents GComboCashPaymentType As GXCombo.GCombo
	Friend WithEvents chkKeepPermissionData As System.Windows.Forms.CheckBox
	Friend WithEvents optAutomatDisplayMode3Screen As System.Windows.Forms.RadioButton
	Friend WithEvents optAutomatDisplayModeSingle As System.Windows.Forms.RadioButton
	Friend WithEvents optAutomatDisplayMode4Screen As System.Windows.Forms.RadioButton
	Friend WithEvents grpScheduling As System.Windows.Forms.GroupBox
	Friend WithEvents chkAExtensionEnabled As System.Windows.Forms.CheckBox
	Friend WithEvents chkAReloadEnabled As System.Windows.Forms.CheckBox
	Friend WithEvents grpPaylaterOptions As System.Windows.Forms.GroupBox
	Friend WithEvents chkAPayLaterEnabled As System.Windows.Forms.CheckBox
	Public WithEvents lblPayLaterFilter As System.Windows.Forms.Label
	Public WithEvents GComboExtensionPriceGroup As GXComboBox.GComboBox
	Public WithEvents GComboReloadPriceGroup As GXComboBox.GComboBox
    Public WithEvents lblCodeValue As Label
    Public WithEvents lblCode As Label
    Public WithEvents mskCode As GXMask.GMask
    Public WithEvents picCashDesk As System.Windows.Forms.PictureBox
    Public WithEvents fraId As GroupBox
    Public WithEvents lstLanguages As System.Windows.Forms.CheckedListBox
    Friend WithEvents grpProductSelection As System.Windows.Forms.GroupBox
#End Region 
End Class
