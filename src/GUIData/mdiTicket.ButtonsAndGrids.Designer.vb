Partial Class mdiTicket
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents picTicket As System.Windows.Forms.PictureBox
    Public WithEvents lstCodes As System.Windows.Forms.ListBox
    Public WithEvents lblCodeValue As System.Windows.Forms.Label
    Public WithEvents lblvalMinUnit As System.Windows.Forms.Label
    Public WithEvents lblCodes As System.Windows.Forms.Label
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents lblMinUnit As System.Windows.Forms.Label
    Public WithEvents fraId As System.Windows.Forms.GroupBox
    Friend WithEvents ListMoreInfo As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents ListPrint As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents _SSTab1_TabPage5 As System.Windows.Forms.TabPage
    Public WithEvents fraRefundTicket As System.Windows.Forms.GroupBox
    Public WithEvents chkMultiRefundTicket As GXCheckBox.GCheckBox
    Public WithEvents GcmbRefunfdTicket As GXComboBox.GComboBox
    Public WithEvents lblRefundTicket As System.Windows.Forms.Label
    Public WithEvents fraReloading As System.Windows.Forms.GroupBox
    Public WithEvents gcmbReloadTicketGroup As GXComboBox.GComboBox
    Public WithEvents lblReloadTicketGroup As System.Windows.Forms.Label
    Public WithEvents chkReloadTicketGroup As GXCheckBox.GCheckBox
    Public WithEvents fraAccessPermissionType As System.Windows.Forms.GroupBox
    Public WithEvents lblPermissionType As System.Windows.Forms.Label
    Friend WithEvents gcmbPermissionType As System.Windows.Forms.ComboBox
    Public WithEvents mskNumberOfUnits As GXMask.GMask
    Public WithEvents lblNumberOfUnits As System.Windows.Forms.Label
    Friend WithEvents txtFilterOut As System.Windows.Forms.TextBox
    Friend WithEvents lblCompanyCode As System.Windows.Forms.Label
    Friend WithEvents lblCompany As System.Windows.Forms.Label
    Public WithEvents picPT As System.Windows.Forms.PictureBox
    Public WithEvents chkMultDuplicatePrintingFormat As GXCheckBox.GCheckBox
    Public WithEvents lblDuplicatePrintingFormat As System.Windows.Forms.Label
    Public WithEvents GComboDuplicatePrintingFormat As GXComboBox.GComboBox
    Friend WithEvents cmbCalculMode As System.Windows.Forms.ComboBox
    Friend WithEvents pnlValidityTicket As System.Windows.Forms.Panel
    Friend WithEvents pnlValidityFixedDate As System.Windows.Forms.Panel
    Public WithEvents lblCalculMode As System.Windows.Forms.Label
    Public WithEvents lblValidityFixedDate As System.Windows.Forms.Label
    Public WithEvents lblValidityDuration As System.Windows.Forms.Label
    Public WithEvents lblPriceMode As System.Windows.Forms.Label
    Friend WithEvents TDBGridLinkTicket As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents chkDeposit As System.Windows.Forms.CheckBox
    Public WithEvents chkDepositAllowed As GXCheckBox.GCheckBox
    Friend WithEvents chkB2CRequired As System.Windows.Forms.CheckBox
    Public WithEvents chkMultB2CRequired As GXCheckBox.GCheckBox
    Public WithEvents lblPaylaterContractOver As System.Windows.Forms.Label
    Public WithEvents lblPaylaterContractRefund As System.Windows.Forms.Label
#End Region 
End Class
