''' <summary>
''' The global object of GUIGeski: every New GUIGlobal gives the same GUG.
''' </summary>
Public Class GUIGlobal

    Friend Shared ReadOnly Instance As New GGUIGeski

    Public ReadOnly Property GUG() As GGUIGeski
        Get
            Return Instance
        End Get
    End Property

End Class

''' <summary>
''' Shared dialogs of the suite.
''' </summary>
Public Class GGUIGeski

    Public [Error] As GError

    Public Function Init() As Boolean
        [Error] = GB.Error
        Return True
    End Function

    ''' <summary>
    ''' Lets the user pick a period (from the start of the first day to the end of the last day).
    ''' canceled is True when the dialog is left without OK, and the dates are then left as given.
    ''' </summary>
    Public Sub ShowPeriod(ByVal StartDate As GBDate, ByVal EndDate As GBDate, ByVal Canceled As GBBoolean)
        Using frm As New Form, dtpStart As New DateTimePicker, dtpEnd As New DateTimePicker, cmdOK As New Button, cmdCancel As New Button
            frm.FormBorderStyle = FormBorderStyle.FixedDialog
            frm.StartPosition = FormStartPosition.CenterParent
            frm.MinimizeBox = False
            frm.MaximizeBox = False
            frm.ClientSize = New Size(250, 110)
            dtpStart.Format = DateTimePickerFormat.Short
            dtpEnd.Format = DateTimePickerFormat.Short
            dtpStart.SetBounds(10, 10, 230, 20)
            dtpEnd.SetBounds(10, 40, 230, 20)
            dtpStart.Value = Today
            dtpEnd.Value = Today
            cmdOK.Text = "OK"
            cmdOK.DialogResult = DialogResult.OK
            cmdOK.SetBounds(80, 75, 75, 25)
            cmdCancel.Text = "Cancel"
            cmdCancel.DialogResult = DialogResult.Cancel
            cmdCancel.SetBounds(165, 75, 75, 25)
            frm.Controls.AddRange(New Control() {dtpStart, dtpEnd, cmdOK, cmdCancel})
            frm.AcceptButton = cmdOK
            frm.CancelButton = cmdCancel
            Canceled.Value = frm.ShowDialog() <> DialogResult.OK
            If Not Canceled.Value Then
                StartDate.Value = dtpStart.Value.Date
                EndDate.Value = dtpEnd.Value.Date.AddDays(1).AddSeconds(-1)
            End If
        End Using
    End Sub

End Class
