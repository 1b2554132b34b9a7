' Non-modal wait form for ticket operations. ShowWaitForm resets UserCanceled, sets the message
' for the mode and the header, and shows the form. The Cancel button appears only for the
' PutKeycard and InsertTicket modes; clicking it sets UserCanceled and closes the form.
Imports GBasic
Imports GKDLib

Public Class frmWaitForTicket
    Public UserCanceled As Boolean

    Public Sub ShowWaitForm(ByVal mode As GDeclaration.WaitForTicketModeEnum, ByVal header As String)
        Me.UserCanceled = False

        Me.labelMessage.Text = GDevI.GetWaitForTicketModeLabel(mode)
        Me.buttonCancel.Visible = mode = GDeclaration.WaitForTicketModeEnum.PutKeycard _
                               Or mode = GDeclaration.WaitForTicketModeEnum.InsertTicket

        Me.labelHeader.Text = header

        Me.Show()
        ' Processes pending messages so the form paints before the caller goes on.
        Application.DoEvents()
    End Sub

    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        Me.UserCanceled = True
        Me.Close()
    End Sub
End Class
