''' <summary>
''' Modal dialog that reads one amount and writes it into the caller's GBDouble only when OK is
''' pressed.
''' </summary>
Friend Class frmAmount
    Inherits System.Windows.Forms.Form
    Private Enum ELabel
        EDefaultTitle = 0
        EDefaultAmountLabel = 1
    End Enum
    Private Amount As GBasic.GBDouble


    '^Begin InitConfiguration
    '^InitName                  = Init
    '^InitPerformLayout         = True
    '^InitVisible               = False
    '^InitAutoRedraw            = 0
    '^End InitConfiguration
    Sub Init(ByRef Amount As GBasic.GBDouble, ByVal ViewFormat As String, ByVal Title As String, ByVal AmountLabel As String, ByVal Icon As System.Drawing.Icon)
        ' Title and AmountLabel are set before LoadMessage, which replaces them with translated
        ' defaults only when they are empty strings.
        Me.Text = Title
        Me.lblAmount.Text = AmountLabel
        Me.Icon = Icon

        ' The object is kept so cmdOK can write the result into it; Cancel leaves its Value
        ' untouched.
        Me.Amount = Amount

        Me.mskAmount.ViewFormat = ViewFormat
        ' The field always starts at zero, not at the incoming Amount.Value.
        Me.mskAmount.Text = "0"

        LoadMessage()
    End Sub

    '^Begin CtrlConfiguration
    '^Ctrlname                  = cmdOK
    '^CtrlAactStandardClick     = False
    '^CtrlPerformLayout         = True
    '^CtrlVisible               = True
    '^CtrlDefault               = True
    '^CtrlCausesValidation      = True
    '^CtrlDragMode              = 0
    '^CtrlAutoRedraw            = 0
    '^CtrlTabIndex              = 2
    '^CtrlUseMnemonic           = True
    '^CtrlI_CtrlAutoSize        = True
    '^CtrlI_CtrlAutoMinSize     = NoAutoMinSize
    '^CtrlWhatsThisButton       = False
    '^CtrlI_AutoHelp            = True
    '^CtrlI_HelpZoomEnabled     = True
    '^CtrlI_HelpPopupEnabled    = True
    '^CtrlI_HelpEnabled         = True
    '^CtrlI_CancelButton        = False
    '^End CtrlConfiguration

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' CDbl parses with the current culture; the value is stored before closing so the caller
        ' can read it once ShowDialog returns OK.
        Me.Amount.Value = CDbl(Me.mskAmount.Text)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    '^Begin CtrlConfiguration
    '^Ctrlname                  = cmdCancel
    '^CtrlAactStandardClick     = False
    '^CtrlPerformLayout         = True
    '^CtrlVisible               = True
    '^CtrlDragMode              = 0
    '^CtrlCausesValidation      = True
    '^CtrlTabIndex              = 3
    '^CtrlAutoRedraw            = 0
    '^CtrlUseMnemonic           = True
    '^CtrlI_CtrlAutoSize        = True
    '^CtrlI_CtrlAutoMinSize     = NoAutoMinSize
    '^CtrlWhatsThisButton       = False
    '^CtrlI_AutoHelp            = True
    '^CtrlI_HelpZoomEnabled     = True
    '^CtrlI_HelpPopupEnabled    = True
    '^CtrlI_HelpEnabled         = True
    '^CtrlI_CancelButton        = False
    '^End CtrlConfiguration

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Escape also ends here, because the form's CancelButton is cmdCancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    '^Begin CtrlConfiguration
    '^Ctrlname                  = mskAmount
    '^CtrlI_CanHide             = False
    '^CtrlI_CanDisable          = True
    '^CtrlPerformLayout         = True
    '^CtrlDragMode              = 0
    '^CtrlTabIndex              = 1
    '^CtrlVisible               = True
    '^CtrlAutoRedraw            = 0
    '^CtrlI_AutoHelp            = True
    '^CtrlI_HelpEnabled         = True
    '^CtrlI_HelpPopupEnabled    = True
    '^CtrlI_HelpZoomEnabled     = True
    '^CtrlI_CancelButton        = False
    '^InitAllowEmpty            = False
    '^InitEnabled               = True
    '^InitAllowNegative         = False
    '^End CtrlConfiguration

    '^Begin CtrlConfiguration
    '^Ctrlname                  = lblAmount
    '^CtrlPerformLayout         = True
    '^CtrlVisible               = True
    '^CtrlAutoRedraw            = 0
    '^CtrlDragMode              = 0
    '^CtrlTabIndex              = 0
    '^CtrlUseMnemonic           = True
    '^CtrlI_CtrlAutoSize        = True
    '^CtrlI_CtrlAutoMinSize     = NoAutoMinSize
    '^CtrlWhatsThisButton       = False
    '^CtrlI_AutoHelp            = True
    '^CtrlI_HelpZoomEnabled     = True
    '^CtrlI_HelpPopupEnabled    = True
    '^CtrlI_HelpEnabled         = True
    '^CtrlI_CancelButton        = False
    '^End CtrlConfiguration

#Region "Initialize Variables"
    '^Begin FormConfiguration
    '^FrmPerformLayout          = True
    '^FrmAutoRedraw             = 0
    '^FrmVisible                = False
    '^End FormConfiguration
#End Region

#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
#End Region

#Region "Load messages"
    ''' <summary>
    ''' The buttons are always translated; the caption and label fall back to messages 25,0 and 25,1
    ''' only when Init left them empty.
    ''' </summary>
    Private Sub LoadMessage()
        Dim Tr As GUI.GTranslator
        Tr = GGlobal.GUII.Translator
        Me.cmdOK.Text = Tr.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUOK)
        Me.cmdCancel.Text = Tr.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)

        Tr = Nothing

        If Me.Text = "" Then Me.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmAmount, 0)
        If Me.lblAmount.Text = "" Then Me.lblAmount.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmAmount, 1)
    End Sub
#End Region

End Class
