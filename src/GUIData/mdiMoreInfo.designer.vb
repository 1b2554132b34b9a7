Partial Class mdiMoreInfo
    Inherits System.Windows.Forms.Form
#Region "Events"
#Region "Windows Form Designer generated code"
    Public WithEvents gComboList As GXComboBox.GComboBox
    Public WithEvents chkListOutside As System.Windows.Forms.CheckBox
    Public WithEvents lblList As System.Windows.Forms.Label
    Public WithEvents lblMinLength As System.Windows.Forms.Label
    Public WithEvents gMskConstraint As GXMask.GMask
    Public WithEvents lblFormatType As System.Windows.Forms.Label
    Public WithEvents lblMinNum As System.Windows.Forms.Label
    Public WithEvents lblMaxNum As System.Windows.Forms.Label
    Public WithEvents lblDefaultNum As System.Windows.Forms.Label
    Public WithEvents chkStringMultiLine As System.Windows.Forms.CheckBox
    Public WithEvents lblConstraint As System.Windows.Forms.Label
    Public WithEvents lblDefaultText As System.Windows.Forms.Label
    Public WithEvents gMskMaxDate As GXMask.GMask
    Public WithEvents gMskMinDate As GXMask.GMask
    Public WithEvents lblMinDateTime As System.Windows.Forms.Label
    Public WithEvents lblDefaultDateTime As System.Windows.Forms.Label
    Public WithEvents lblMaxDateTime As System.Windows.Forms.Label
    Public WithEvents gMskDefaultDate As GXMask.GMask
    Public WithEvents gMskMinTime As GXMask.GMask
    Public WithEvents gMskMaxTime As GXMask.GMask
    Public WithEvents gMskDefaultTime As GXMask.GMask
    Friend WithEvents TableLayoutTextLength As System.Windows.Forms.TableLayoutPanel
    Public WithEvents gMskDefaultText As GXMask.GMask
    Friend WithEvents panelNumeric As System.Windows.Forms.Panel
    Public WithEvents gNumDefaultValue As GXNumeric.GNumeric
    Public WithEvents gNumMaxValue As GXNumeric.GNumeric
    Public WithEvents gNumMinValue As GXNumeric.GNumeric
    Friend WithEvents panelDateTime As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutCaptureAttribute As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents panelBoolean As System.Windows.Forms.Panel
    Public WithEvents lblDefaultBoolean As System.Windows.Forms.Label
    Friend WithEvents chkDefaultBoolean As System.Windows.Forms.CheckBox
    Friend WithEvents panelTextDefault As System.Windows.Forms.Panel
    Friend WithEvents panelStringFormat As System.Windows.Forms.Panel
    Friend WithEvents panelMinLength As System.Windows.Forms.Panel
    Public WithEvents gNumMinLength As GXNumeric.GNumeric
    Friend WithEvents panelMaxLength As System.Windows.Forms.Panel
    Public WithEvents gNumMaxLength As GXNumeric.GNumeric
    Public WithEvents lblMaxLength As System.Windows.Forms.Label
    Friend WithEvents panelListHeader As System.Windows.Forms.Panel
    Friend WithEvents panelStringHeader As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutText As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents comboFormatType As System.Windows.Forms.ComboBox
    Public WithEvents cmdConstraint As System.Windows.Forms.Button
    Friend WithEvents chkPersonalData As System.Windows.Forms.CheckBox
    Public WithEvents fraId As System.Windows.Forms.GroupBox

#End Region 'Events
#End Region
End Class
