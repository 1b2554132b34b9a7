' Declares the controls, shared state and lifetime code of an MDI child form that edits customer
' contracts, whose other members are declared elsewhere in the class. The constructor builds the
' controls and then attaches the form to the main MDI window before running its own setup. The
' controls are declared WithEvents, so any Handles clauses in the class receive their events. The
' collection of contracts is created with the form, and Dispose releases the designer components
' when the form is torn down.
Imports GData
Imports GTemplate
Imports GUI
Imports GXMask

Partial Friend Class mdiContractCustomer
    Inherits System.Windows.Forms.Form

    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents picContract As System.Windows.Forms.PictureBox
    Public WithEvents lstCodes As System.Windows.Forms.ListBox
    Public WithEvents lblCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents fraCodes As System.Windows.Forms.GroupBox
    Public WithEvents lblStatut As System.Windows.Forms.Label
    Public WithEvents lblCom As System.Windows.Forms.Label
    Public WithEvents lblAct As System.Windows.Forms.Label
    Public WithEvents lblRefExt As System.Windows.Forms.Label
    Public WithEvents lblLabel As System.Windows.Forms.Label
    Public WithEvents lblCustomerType As System.Windows.Forms.Label
    Public WithEvents lblNat As System.Windows.Forms.Label
    Public WithEvents lblDiscountType As System.Windows.Forms.Label
    Public WithEvents lblContract As System.Windows.Forms.Label
    Public WithEvents lblIban As System.Windows.Forms.Label
    Public WithEvents lblTaxID As System.Windows.Forms.Label
    Public WithEvents mskTaxID As GXMask.GMask
    Public WithEvents GComboContract As GXComboBox.GComboBox
    Public WithEvents GEComboDiscountType As GXECombo.GECombo
    Public WithEvents GComboType As GXComboBox.GComboBox
    Public WithEvents GComboNat As GXComboBox.GComboBox
    Public WithEvents mskRefExt As GXMask.GMask
    Public WithEvents mskLabel As GXMask.GMask
    Public WithEvents mskStatut As GXMask.GMask
    Public WithEvents mskCom As System.Windows.Forms.TextBox
    ''' <summary>
    ''' These check boxes are created by their field initializers, which run in the constructor
    ''' right after MyBase.New and before InitializeComponent, so they already exist when the
    ''' designer code configures them. The other controls declared here have no initializer and stay
    ''' Nothing until something assigns them.
    ''' </summary>
    Public WithEvents chkMultiLabel As New GXCheckBox.GCheckBox
    Public WithEvents chkMultiDiscountType As New GXCheckBox.GCheckBox
    Public WithEvents chkMultiRefExt As New GXCheckBox.GCheckBox
    Public WithEvents chkMultiAct As New GXCheckBox.GCheckBox
    Public WithEvents chkMultiType As New GXCheckBox.GCheckBox
    Public WithEvents chkMultiNat As New GXCheckBox.GCheckBox
    Public WithEvents chkMultiCom As New GXCheckBox.GCheckBox
    Public WithEvents chkMultiStatut As New GXCheckBox.GCheckBox
    Public WithEvents GComboIban As GXComboBox.GComboBox
    Public WithEvents CheckIban As New GXCheckBox.GCheckBox
    Public WithEvents chkMultiTaxID As New GXCheckBox.GCheckBox
    Public WithEvents tabPageFeatures As System.Windows.Forms.TabPage
    Public WithEvents mskContactName As GXMask.GMask
    Public WithEvents mskContactSurname As GXMask.GMask
    Public WithEvents mskContactJob As GXMask.GMask
    Public WithEvents lblContactName As System.Windows.Forms.Label
    Public WithEvents lblContactSurname As System.Windows.Forms.Label
    Public WithEvents lblContactJob As System.Windows.Forms.Label
    Public WithEvents FraContact As System.Windows.Forms.GroupBox
    Public WithEvents mskAd2 As GXMask.GMask
    Public WithEvents chkMultiOrder As New GXCheckBox.GCheckBox
    Public WithEvents chkMultiCashDeskPayment As New GXCheckBox.GCheckBox
    Public WithEvents chkMultiVoucher As New GXCheckBox.GCheckBox
    Public WithEvents chkMultiCalAct As New GXCheckBox.GCheckBox
    Public WithEvents chkMultiValid As New GXCheckBox.GCheckBox
    Public WithEvents chkMultiInvoicingWithGroup As New GXCheckBox.GCheckBox
    Public WithEvents chkMultiDefaultPayment As New GXCheckBox.GCheckBox
    Public WithEvents chkMultiBillingPeriod As New GXCheckBox.GCheckBox
    Public WithEvents chkMultiDateOfPaymentType As New GXCheckBox.GCheckBox
    Public WithEvents chkMultiDateOfPayment As New GXCheckBox.GCheckBox

#Region "Public dec"

    ' Interface MdiChild :
    'objet du cMTFrame correspondant au MdiChild
    Public Contracts As New GData.GCollectionGContractCustomer

#End Region

#Region "Private dec"

    ''' <summary>
    ''' These flags start with the values shown each time a new form is constructed.
    ''' </summary>
    Private formLoaded As Boolean = False
    Private IsOwner As Boolean = True
    Private _criticalModif As Boolean = False

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The main form is made the MDI parent only after InitializeComponent has built the
        ' controls. It is then shown, so the parent window is visible before this child appears
        ' inside it.
        MdiParent = mdiMainForm
        mdiMainForm.Show()
        'Add any initialization after the InitializeComponent() call.
        Form_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Disposing is True on an explicit Dispose call and False during finalization. Only the
    ''' explicit path releases the components container, since managed objects must not be touched
    ''' from a finalizer. The base call runs in both cases.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

End Class
