Partial Friend Class mdiPrintingFormat
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents cmdUnselectAll As System.Windows.Forms.Button
	Public WithEvents cmdSelectAll As System.Windows.Forms.Button
	Public WithEvents cmdSelect As System.Windows.Forms.Button
	Public WithEvents Picture2 As System.Windows.Forms.PictureBox
	Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents cmdCopyText As System.Windows.Forms.Button
    Public WithEvents cmdNewText As System.Windows.Forms.Button
    Public WithEvents cmdDeleteText As System.Windows.Forms.Button
    Public WithEvents cmdInsertText As System.Windows.Forms.Button
	Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents cmdInsertBarCode As System.Windows.Forms.Button
    Public WithEvents cmdDeleteBarCode As System.Windows.Forms.Button
    Public WithEvents cmdNewBarCode As System.Windows.Forms.Button
    Public WithEvents cmdCopyBarCode As System.Windows.Forms.Button
	Public WithEvents _SSTab1_TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents cmdInsertPicture As System.Windows.Forms.Button
    Public WithEvents cmdDeletePicture As System.Windows.Forms.Button
    Public WithEvents cmdNewPicture As System.Windows.Forms.Button
    Public WithEvents cmdCopyPicture As System.Windows.Forms.Button
	Public WithEvents _SSTab1_TabPage4 As System.Windows.Forms.TabPage
	Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents lstCodes As System.Windows.Forms.ListBox
    Public WithEvents lblCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents lblCodes As System.Windows.Forms.Label
    Public WithEvents fraId As System.Windows.Forms.GroupBox
    Public WithEvents lblCompanyCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCompanyCode As System.Windows.Forms.Label
    Public WithEvents chkOPOSUsage As GXCheckBox.GCheckBox
    Public WithEvents GEcboOPOSUsage As GXECombo.GECombo
    Public WithEvents mskHeight As GXMask.GMask
    Public WithEvents mskWidth As GXMask.GMask
    Public WithEvents cmdTest As System.Windows.Forms.Button
#End Region 
End Class
