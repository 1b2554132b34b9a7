Partial Class mdiCashDesk
    Inherits System.Windows.Forms.Form

    Friend WithEvents grpShiftParameters As System.Windows.Forms.GroupBox
    Friend WithEvents grpLanguages As System.Windows.Forms.GroupBox
    Public WithEvents GComboPayLaterFilter As GXComboBox.GComboBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents cmdUp As System.Windows.Forms.Button
    Public WithEvents cmdDown As System.Windows.Forms.Button
    Friend WithEvents txtNetworkPath As System.Windows.Forms.TextBox
    Public WithEvents lblNetworkPath As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseNetworkPath As System.Windows.Forms.Button
    Public WithEvents lblSiteProfile As System.Windows.Forms.Label
    Friend WithEvents GComboBoxSiteProfile As GXComboBox.GComboBox
    Friend WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents grpBoxTab2 As System.Windows.Forms.GroupBox
    Friend WithEvents lstSaleProfSrc As System.Windows.Forms.ListBox
    Friend WithEvents LstSaleProfDst As System.Windows.Forms.ListBox
    Friend WithEvents cmdDel As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Public WithEvents chkAutoSendShift As System.Windows.Forms.CheckBox
    Public WithEvents chkAutoReceiveInventory As System.Windows.Forms.CheckBox
    Public WithEvents chkUseFtp As System.Windows.Forms.CheckBox
    Public WithEvents lblCashPaymentType As System.Windows.Forms.Label
End Class
