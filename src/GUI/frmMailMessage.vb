' Shows an editable mail message dialog that copies an MSMail parameter object into its text
' boxes, lets the user change them and writes them back when Send is pressed. The caller should
' set MailParam and mode before the form loads; MailParam carries the values in and, after an OK
' result, back out. The mode decides which fields are filled and locked and whether Send needs
' From, To and an attachment. Captions are looked up by ELabel value, and every field change
' re-runs UpdateContext to refresh the Send button.
Imports GemBox.CalObjXLib
Imports GemBox
Imports System.Runtime.InteropServices


Public Class frmMailMessage
    ''' <summary>
    ''' Each member's numeric value is the GUI message id passed to FindMessage, so reordering or
    ''' inserting members changes which caption each control gets.
    ''' </summary>
    Private Enum ELabel
        ETitle
        ElblInfo
        ElblFrom
        ElblTo
        ElblCC
        ElblBCC
        ElblSubject
        ElblMessage
        EcmdSend
        ElblAttach
        EchkDeliveryNotif
        ' Add new here
    End Enum
    Public Enum EmsgMode
        ESingle = 1
        EMultiple = 2
    End Enum
    ''' <summary>
    ''' Read back by the caller after an OK result; Load creates a default instance if it was left
    ''' Nothing.
    ''' </summary>
    Public MailParam As MSMailParam
    ''' <summary>
    ''' Left at its default of 0 this matches neither named mode: Load then skips both mode branches
    ''' and UpdateContext always enables Send.
    ''' </summary>
    Public mode As EmsgMode

    Private Sub frmMailMessage_Load(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) Handles MyBase.Load
        If MailParam Is Nothing Then
            MailParam = New MSMailParam
        End If
        With MailParam
            Me.txtFrom.Text = .MSMail_From
            Me.txtBody.Text = .MSMail_Message
            Me.txtSubject.Text = .MSMail_Subject
            ' Only single mode pre-fills recipients and the attachment; in multiple mode these
            ' boxes start with the designer's text.
            If mode = EmsgMode.ESingle Then
                Me.txtAttachment.Text = .MSMail_AttachmentName
                Me.txtBCC.Text = .MSMail_bccList
                Me.txtCC.Text = .MSMail_ccList
                Me.txtTo.Text = .MSMail_ToList
            End If

            chkDeliveryNotification.Checked = .MSMail_DeliveryNotification
        End With
        Me.cmbUser.Visible = False
        Me.cmdAddBCC.Visible = False
        Me.cmdAddCC.Visible = False
        Me.cmdAddTo.Visible = False
        ' A From address supplied by the caller cannot be edited.
        If Not String.IsNullOrEmpty(Me.txtFrom.Text) Then
            Me.txtFrom.Enabled = False
        End If
        ' Multiple mode locks From, To and Attachment whatever they contain.
        If mode = EmsgMode.EMultiple Then
            Me.txtFrom.Enabled = False
            Me.txtAttachment.Enabled = False
            Me.txtTo.Enabled = False

        End If
        ' Setting the box texts above already raised TextChanged, but this call makes sure the
        ' Send state is set once all fields are loaded.
        loadMessage()
        UpdateContext()

    End Sub

    ''' <summary>
    ''' In single mode Send needs From, To and Attachment all non-empty; for example From and To
    ''' filled with an empty Attachment gives False. Any other mode always enables Send.
    ''' </summary>
    Private Sub UpdateContext()
        Dim Enab As Boolean
        If mode = EmsgMode.ESingle Then
            Enab = Not String.IsNullOrEmpty(txtFrom.Text)
            Enab = Enab And Not String.IsNullOrEmpty(txtTo.Text)
            Enab = Enab And Not String.IsNullOrEmpty(txtAttachment.Text)
        Else
            Enab = True
        End If
        cmdOK.Enabled = Enab
    End Sub

    Private Sub loadMessage()
        Me.Text = GGlobal.GlobMMessage.FindMessage(MessageType.EMSG_GUI, ELabel.ETitle)
        Me.lblInfo.Text = GGlobal.GlobMMessage.FindMessage(MessageType.EMSG_GUI, ELabel.ElblInfo)
        ' Cancel uses the shared global translation rather than a form-specific message.
        Me.cmdCancel.Text = GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)
        Me.cmdOK.Text = GGlobal.GlobMMessage.FindMessage(MessageType.EMSG_GUI, ELabel.EcmdSend)
        Me.lblAttach.Text = GGlobal.GlobMMessage.FindMessage(MessageType.EMSG_GUI, ELabel.ElblAttach)
        Me.lblBCC.Text = GGlobal.GlobMMessage.FindMessage(MessageType.EMSG_GUI, ELabel.ElblBCC)
        Me.lblBody.Text = GGlobal.GlobMMessage.FindMessage(MessageType.EMSG_GUI, ELabel.ElblMessage)
        Me.lblCC.Text = GGlobal.GlobMMessage.FindMessage(MessageType.EMSG_GUI, ELabel.ElblCC)
        Me.lblFrom.Text = GGlobal.GlobMMessage.FindMessage(MessageType.EMSG_GUI, ELabel.ElblFrom)
        Me.lblSubject.Text = GGlobal.GlobMMessage.FindMessage(MessageType.EMSG_GUI, ELabel.ElblSubject)
        Me.lblTo.Text = GGlobal.GlobMMessage.FindMessage(MessageType.EMSG_GUI, ELabel.ElblTo)
        Me.chkDeliveryNotification.Text = GGlobal.GlobMMessage.FindMessage(MessageType.EMSG_GUI, ELabel.EchkDeliveryNotif)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        With Me.MailParam
            .MSMail_AttachmentName = txtAttachment.Text
            .MSMail_bccList = txtBCC.Text
            .MSMail_ccList = txtCC.Text
            ' A From value already in MailParam is kept, matching the locked box in Load.
            If String.IsNullOrEmpty(.MSMail_From) Then

                .MSMail_From = txtFrom.Text
            End If
            .MSMail_Message = txtBody.Text
            .MSMail_Subject = txtSubject.Text
            .MSMail_ToList = txtTo.Text
            .MSMail_DeliveryNotification = Me.chkDeliveryNotification.Checked
        End With
        ' Lets the ShowDialog caller tell that MailParam now holds the edited values.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub txtFrom_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFrom.TextChanged
        UpdateContext()
    End Sub

    Private Sub txtTo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTo.TextChanged
        UpdateContext()
    End Sub

    ''' <summary>
    ''' CC, BCC, Subject, Body and the checkbox never affect the Send rule, but they still refresh
    ''' it.
    ''' </summary>
    Private Sub txtCC_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCC.TextChanged
        UpdateContext()
    End Sub

    Private Sub txtBCC_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBCC.TextChanged
        UpdateContext()
    End Sub

    Private Sub txtAttachment_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAttachment.TextChanged
        UpdateContext()
    End Sub

    Private Sub txtSubject_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSubject.TextChanged
        UpdateContext()
    End Sub

    Private Sub txtBody_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBody.TextChanged
        UpdateContext()
    End Sub

    Private Sub chkDeliveryNotification_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDeliveryNotification.CheckedChanged
        UpdateContext()
    End Sub

End Class
