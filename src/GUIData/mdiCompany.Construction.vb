' Builds a company data-entry form that opens as a child window inside the application's global
' main form, and holds its per-instance data and controls. The constructor creates the designer
' controls first, then attaches the form to the main window and shows that window, and only then
' runs Form_Initialize_Renamed, so that routine can use every control already on the form. The
' data fields are created together with the form and stay for its whole life. Disposal releases
' the designer component container before the base form cleans up.
Imports GUI.GUITranslation
Imports GUI.GTranslation
Imports GData.GCompanyService
Imports GData.GInvoicing
Imports GData.GCountry
Imports GData.GAccount
Imports GData.GAddress
Imports GData.GCity
Imports GData.GPosition
Imports GData.GCompany
Imports GData.GCompanySearch
Imports GData.GIBAN
Imports GData.GIBANService
Imports GData.GGeneralPriceGroupCategory
Imports GReport.GReportManager
Imports GData.GCashTerminal
Imports GBasic.GBasicMath

Imports GUI
Imports GBasic
Imports GData
Imports GDeclaration
Imports GDeclaration.GDescriptor
Imports GDeclaration.EUIDataState
Imports GTemplate

Partial Friend Class mdiCompany
    Inherits System.Windows.Forms.Form

    Dim MyDomain As EUIDataDomain = EUIDataDomain.EUIDDCompany
    ''' <summary>
    ''' Public so other code can read or set it, and created with New so it is never Nothing, even
    ''' before any value is assigned.
    ''' </summary>
    Public CompanyCode As New GBasic.GBString
    Dim Company As New GData.GCompany
    ''' <summary>
    ''' An untyped Collection, so its items come back as Object and must be cast before use.
    ''' </summary>
    Dim CServices As New Collection
    ''' <summary>
    ''' The grid and the array are both created eagerly, so code that fills or reads them never
    ''' needs a check for Nothing.
    ''' </summary>
    Dim MyListIban As New GUI.GTDBGrid
    Dim ArrayIban As New GUI.GXArray

    'Required by the Windows Form Designer

    Public WithEvents cmdConfig As System.Windows.Forms.Button
    ''' <summary>
    ''' Each control field is declared WithEvents, so Handles clauses bind to it, and assigning a
    ''' new control to the field moves those handlers to that control.
    ''' </summary>
    Public WithEvents CmdPrint As System.Windows.Forms.Button
    Public WithEvents picexp As System.Windows.Forms.PictureBox

    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents lblCodeValue As System.Windows.Forms.Label
    Public WithEvents fraId As System.Windows.Forms.GroupBox
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents cmdSearch As System.Windows.Forms.Button
    Public WithEvents mskRefExt As GXMask.GMask
    Public WithEvents mskAct As GXMask.GMask
    Public WithEvents mskCapital As GXMask.GMask
    Public WithEvents mskStatut As GXMask.GMask
    Public WithEvents mskTaxID As GXMask.GMask
    Public WithEvents lblTaxID As System.Windows.Forms.Label
    Public WithEvents lblLogo As System.Windows.Forms.Label
    Public WithEvents lblStatut As System.Windows.Forms.Label
    Public WithEvents lblCapital As System.Windows.Forms.Label
    Public WithEvents lblAct As System.Windows.Forms.Label
    Public WithEvents lblRefExt As System.Windows.Forms.Label
    Public WithEvents lblLabel As System.Windows.Forms.Label
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents mskAd1 As GXMask.GMask
    Public WithEvents mskAd2 As GXMask.GMask
    Public WithEvents mskAd3 As GXMask.GMask
    Public WithEvents mskPost As GXMask.GMask
    Public WithEvents mskTown As GXMask.GMask
    Public WithEvents mskCountry As GXMask.GMask
    Public WithEvents lblCountry As System.Windows.Forms.Label
    Public WithEvents lblTown As System.Windows.Forms.Label
    Public WithEvents lblPost As System.Windows.Forms.Label
    Public WithEvents frmAd As System.Windows.Forms.GroupBox
    Public WithEvents mskTel As GXMask.GMask
    Public WithEvents mskFax As GXMask.GMask
    Public WithEvents lblTel As System.Windows.Forms.Label
    Public WithEvents lblFax As System.Windows.Forms.Label
    Public WithEvents lblContactName As System.Windows.Forms.Label
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents GComboWea As GXCombo.GCombo
    Public WithEvents GComboAct As GXCombo.GCombo
    Public WithEvents lblCalAct As System.Windows.Forms.Label
    Public WithEvents lblCalWea As System.Windows.Forms.Label
    Public WithEvents frmCalendar As System.Windows.Forms.GroupBox
    Public WithEvents GComboDay As GXCombo.GCombo
    Public WithEvents lblCalDay As System.Windows.Forms.Label
    Public WithEvents lblGroup As System.Windows.Forms.Label
    Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents lblIBANCompany As System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Making the main form the MdiParent places this form inside it, and the main form is
        ' shown so the container is visible when this child appears.
        MdiParent = GGlobal.mdiMainForm
        GGlobal.mdiMainForm.Show()
        ' Runs only after InitializeComponent, because it may touch controls that exist only once
        ' that call has created them.
        Form_Initialize_Renamed()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only for an explicit Dispose call, and only then are the managed
        ' designer components released.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form's cleanup runs in both cases, and always after the component container.
        MyBase.Dispose(Disposing)
    End Sub
End Class
