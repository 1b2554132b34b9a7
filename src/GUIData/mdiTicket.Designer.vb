Partial Friend Class mdiTicket
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents lstSupportAll As System.Windows.Forms.ListBox
	Public WithEvents chkMultPrint As GXCheckBox.GCheckBox
	Public WithEvents chkDuplicate As System.Windows.Forms.CheckBox
	Public WithEvents chkMultDuplicate As GXCheckBox.GCheckBox
	Public WithEvents lstPrint As System.Windows.Forms.ListBox
	Public WithEvents cmdDeletePrint As System.Windows.Forms.Button
	Public WithEvents cmdAddPrint As System.Windows.Forms.Button
	Public WithEvents chkMultSupport As GXCheckBox.GCheckBox
	Public WithEvents chkMultPrintable As GXCheckBox.GCheckBox
	Public WithEvents chkPrintable As System.Windows.Forms.CheckBox
	Public WithEvents lblSupportIn As System.Windows.Forms.Label
	Public WithEvents lblSupportAll As System.Windows.Forms.Label
	Public WithEvents lblPrintingFormatTicket As System.Windows.Forms.Label
	Public WithEvents lblPrintingFormat As System.Windows.Forms.Label
	Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents picCSupport As System.Windows.Forms.PictureBox
	Public WithEvents lstCSupportAll As System.Windows.Forms.ListBox
	Public WithEvents cmdAddCSupport As System.Windows.Forms.Button
	Public WithEvents cmdDelCSupport As System.Windows.Forms.Button
	Public WithEvents lstCSupportIn As System.Windows.Forms.CheckedListBox
	Public WithEvents chkRetraining As System.Windows.Forms.CheckBox
	Public WithEvents chkMultRetraining As GXCheckBox.GCheckBox
	Public WithEvents chkMultCSupport As GXCheckBox.GCheckBox
	Public WithEvents chkMultCDuplicate As GXCheckBox.GCheckBox
	Public WithEvents chkCDuplicate As System.Windows.Forms.CheckBox
	Public WithEvents lblCSupportAll As System.Windows.Forms.Label
	Public WithEvents lblCSupportIn As System.Windows.Forms.Label
	Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents chkFilterOUT As System.Windows.Forms.CheckBox
	Public WithEvents picLinkTicket As System.Windows.Forms.PictureBox
	Public WithEvents cmdAddLink As System.Windows.Forms.Button
	Public WithEvents cmdDeleteLink As System.Windows.Forms.Button
	Public WithEvents lstTicket As GXListBox.GListBox
	Public WithEvents chkMultLinkTicket As GXCheckBox.GCheckBox
	Public WithEvents lblTickets As System.Windows.Forms.Label
	Public WithEvents lblTicketLink As System.Windows.Forms.Label
	Public WithEvents _SSTab1_TabPage3 As System.Windows.Forms.TabPage
	Public WithEvents picInfo As System.Windows.Forms.PictureBox
	Public WithEvents lstMoreInfo As GXListBox.GListBox
	Public WithEvents cmdDeleteMoreInfo As System.Windows.Forms.Button
	Public WithEvents cmdAddMoreInfo As System.Windows.Forms.Button
	Public WithEvents chkMultMI As GXCheckBox.GCheckBox
	Public WithEvents lblMoreInfos As System.Windows.Forms.Label
	Public WithEvents lblMorenfolink As System.Windows.Forms.Label
	Public WithEvents _SSTab1_TabPage4 As System.Windows.Forms.TabPage
	Public WithEvents SSTab1 As System.Windows.Forms.TabControl
#End Region 
End Class
