' Shows a confirmation dialog and reports which button was pressed. The caller sets Question
' before showing the form; on Load it goes into the label, and the caption and button texts come
' from the frmConfirm message entries. Each button stores its choice in Answer and closes the
' form, so the caller reads Answer afterwards.
Option Strict Off
Option Explicit On
Friend Class frmConfirm
    Inherits System.Windows.Forms.Form
    Private bUnloadedByCode As Boolean
    ''' <summary>
    ''' Values match the message indices that loadMessage passes to FindMessage.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        EcmdOk = 1
        EcmdAllOk = 2
        EcmdCancel = 3
    End Enum
    ''' <summary>
    ''' Read only during Load, so it must be set before the form is shown.
    ''' </summary>
    Public Question As String
    Public Answer As GDeclaration.EButtonOutput

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub cmdAllOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAllOK.Click
        Answer = GDeclaration.EButtonOutput.EBOAllOk
        Me.Close()
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Cancel reports EBONone rather than a separate cancel value.
        Answer = GDeclaration.EButtonOutput.EBONone
        Me.Close()
    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Answer = GDeclaration.EButtonOutput.EBOOk
        Me.Close()
    End Sub
    Private Sub loadMessage()

        Me.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmConfirm, 0)
        Me.Label.Text = Question
        Me.cmdOK.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmConfirm, 1)
        Me.cmdAllOK.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmConfirm, 2)
        Me.cmdCancel.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmConfirm, 3)

    End Sub


    Private Sub frmConfirm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        loadMessage()
    End Sub
End Class
