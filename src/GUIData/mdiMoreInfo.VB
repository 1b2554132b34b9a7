Option Strict Off
Option Explicit On
Imports GBasic
Imports GXExceptions.GXTorvozoExceptions
Imports Torvozo.Internationalization

Partial Friend Class mdiMoreInfo
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    'Required by the Visual Basic Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents lblType As System.Windows.Forms.Label
    Public WithEvents lblLabel As System.Windows.Forms.Label
    Public WithEvents mskLabel As GXMask.GMask
    Public WithEvents GEComboType As GXECombo.GECombo
    Public WithEvents chkVisible As System.Windows.Forms.CheckBox
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents GEComboProcess As GXECombo.GECombo
    Public WithEvents lblProcessType As System.Windows.Forms.Label
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents picInfo As System.Windows.Forms.PictureBox
    Public WithEvents mskCode As GXMask.GMask
    Public WithEvents lblCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents lblCompanyCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCompanyCode As System.Windows.Forms.Label
    Public WithEvents cmdNamesManager As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlType As System.Windows.Forms.Panel
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents panelPerformance As System.Windows.Forms.Panel
    Public WithEvents gComboCalendar As GXComboBox.GComboBox
    Public WithEvents lblCalendar As System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.MdiParent = GGlobal.mdiMainForm
        GGlobal.mdiMainForm.Show()
        Form_Initialize_Renamed()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
#End Region

#Region " FIELD DECLARATIONS "
    Private RegExprKeyCardNumber As String = "^(1|2|3|8|11|12|14|21|25|26|29|30|31)-([0-9])*-[0-9]$"
    Private RegExprAddress As String = "^([0-9a-zA-Z]([-\.\w]*[0-9a-zA-Z])*@([0-9a-zA-Z][-\w]*[0-9a-zA-Z]\.)+[a-zA-Z]{2,9})$"
#End Region

#Region " PUBLIC VAR AREA "
    Public MoreInfoCode As New GBasic.GBString
    Public MoreInfoCompanyCode As New GBasic.GBString
    Public Create As Boolean
#End Region

#Region " PRIVATE VAR AREA "
    Private FirstTime As Boolean
    Private MoreInfo As New GData.GMoreInfo
    Private MDIKey As String
    Private Modify As Boolean
    Private NoInList As String
    Private NoInListTitle As String
    Private mb_isSysMI As Boolean
    Private LanguageLabels() As GData.GLabelView
    Private bUpdateLanguageLabels As Boolean
    Private IsOwner As Boolean = True
    Private AllowUpd As Boolean
    Private constraintFormatItem As GItem = Nothing
    Private constraintRegExpr As GItem = Nothing

#End Region

End Class
