' Declares the controls and state of a form that runs as a child window of mdiMainForm and holds a
' GData.GCashDesk instance. Construction creates the controls, attaches the form to mdiMainForm,
' shows that parent, then runs Form_Initialize_Renamed. Disposal releases the component container
' before the base form cleans up.
Imports GBasic
Imports GData
Imports GGlobal
Imports GSchedule
Imports VB = Microsoft.VisualBasic
Imports GFormHelper

Partial Friend Class mdiCashDesk
	Inherits System.Windows.Forms.Form 'GTemplate

#Region "Windows Form Designer generated code "
	''' <summary>
	''' The order matters: InitializeComponent creates every control before the form joins its MDI
	''' parent, so Form_Initialize_Renamed runs with the controls already in place.
	''' </summary>
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		MdiParent = mdiMainForm
		mdiMainForm.Show()
		Form_Initialize_Renamed()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' The component container is disposed only on an explicit Dispose call (Disposing True),
		' not when called from a finalizer. MyBase.Dispose runs in both cases.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents lblLockKey As System.Windows.Forms.Label
	Public WithEvents lblGeo As System.Windows.Forms.Label
	Public WithEvents lblCDType As System.Windows.Forms.Label
	Public WithEvents lblLabel As System.Windows.Forms.Label
	Public WithEvents mskLabel As GXMask.GMask
	Public WithEvents GComboCDType As GXCombo.GCombo
	Public WithEvents GComboGeo As GXCombo.GCombo
	Public WithEvents mskLockKey As GXMask.GMask
	Public WithEvents GComboDG As GXCombo.GCombo
	Public WithEvents GComboACC As GXCombo.GCombo
	Public WithEvents GComboPartAccInv As GXCombo.GCombo
	Public WithEvents lblPartAccInv As System.Windows.Forms.Label
	Public WithEvents lblAcc As System.Windows.Forms.Label
	Public WithEvents lblDG As System.Windows.Forms.Label
	Public WithEvents fraTrans As System.Windows.Forms.GroupBox
	Public WithEvents cmdPasteKey As System.Windows.Forms.Button
	Public WithEvents chkOrder As System.Windows.Forms.CheckBox
	Public WithEvents chkSale As System.Windows.Forms.CheckBox
	'End of VB 6.0 Source
#End Region

    Public CashDeskCode As New GBasic.GBString
    Public Create As Boolean

    ''' <summary>
    ''' The form creates one GCashDesk with itself and keeps it for its whole lifetime.
    ''' </summary>
    Private CashDesk As New GData.GCashDesk
    Private MDIKey As String

    Private Modify As Boolean
    Private bIsAutomat As Boolean
    Private formLoaded As Boolean
    Private nbLanguageChecked As Integer = 0

    'Owner cash desks have precedence on write
    Private IsOwner As Boolean
    Private AllowUpd As Boolean
    'UPGRADE_WARNING: Couldn't resolve default property of object mdiMainForm. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
    Private CentralCashDeskCode As String
    ''' <summary>
    ''' Neither item list is created here, so both remain Nothing until other code assigns them.
    ''' </summary>
    Private CashDeskModelsOUT As GBasic.GItemList
    Private CashDeskModelsIN As GBasic.GItemList
    Private _insideUpdateContext As Boolean

End Class
