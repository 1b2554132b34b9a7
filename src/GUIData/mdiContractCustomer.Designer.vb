Imports GXComboBox
Imports GXCheckBox
Imports GXMask

Partial Class mdiContractCustomer
    Inherits System.Windows.Forms.Form
    Public WithEvents mskAd3 As GMask
    Public WithEvents mskPost As GMask
    Public WithEvents mskTown As GMask
    Public WithEvents mskCountry As GMask
    Public WithEvents lblPost As System.Windows.Forms.Label
    Public WithEvents lblTown As System.Windows.Forms.Label
    Public WithEvents lblCountry As System.Windows.Forms.Label
    Public WithEvents fraAd As System.Windows.Forms.GroupBox
    Public WithEvents mskFax As GMask
    Public WithEvents mskMail As GMask
    Public WithEvents lblMail As System.Windows.Forms.Label
    Public WithEvents lblFax As System.Windows.Forms.Label
    Public WithEvents lblTel As System.Windows.Forms.Label
    Public WithEvents tabPageCoordinates As System.Windows.Forms.TabPage
    Public WithEvents chkOrder As System.Windows.Forms.CheckBox
    Public WithEvents chkCashDeskPayment As System.Windows.Forms.CheckBox
    Public WithEvents chkVoucher As System.Windows.Forms.CheckBox
    Public WithEvents GComboPay As GComboBox
    Public WithEvents FraSalePar As System.Windows.Forms.GroupBox
    Public WithEvents chkValid As System.Windows.Forms.CheckBox
    Public WithEvents GComboAct As GComboBox
    Public WithEvents lblCalact As System.Windows.Forms.Label
    Public WithEvents fraValid As System.Windows.Forms.GroupBox
    Public WithEvents tabPageSale As System.Windows.Forms.TabPage
    Public WithEvents pic As System.Windows.Forms.PictureBox
    Public WithEvents chkInvoicingWithGroup As System.Windows.Forms.CheckBox
    Public WithEvents cmdDelG As System.Windows.Forms.Button
    Public WithEvents cmdAddG As System.Windows.Forms.Button
    Public WithEvents lstInG As System.Windows.Forms.ListBox
    Public WithEvents lstOutG As System.Windows.Forms.ListBox
    Public WithEvents GComboGroup As GComboBox
    Public WithEvents lblGroupPay As System.Windows.Forms.Label
    Public WithEvents lblOutG As System.Windows.Forms.Label
    Public WithEvents lblInG As System.Windows.Forms.Label
    Public WithEvents FraGroup As System.Windows.Forms.GroupBox
    Public WithEvents GComboDateOfPayment As GComboBox
    Public WithEvents GComboDateOfPaymentType As GComboBox
End Class
