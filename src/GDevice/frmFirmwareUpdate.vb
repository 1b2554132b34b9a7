''' <summary>
''' Applies one firmware update to a device while showing its progress; the drivers' test dialogs
''' call UpdateSingleFirmware.
''' </summary>
Public Class frmFirmwareUpdate
    Private _device As IFirmwareUpdatable
    Private _update As GFirmwareUpdate
    Private _result As Boolean

    ''' <summary>
    ''' Runs ApplyFirmwareUpdate beside the dialog, which shows GetFirmwareUpdateProgress until the
    ''' update ends, and gives its result.
    ''' </summary>
    Public Shared Function UpdateSingleFirmware(ByVal device As IFirmwareUpdatable, ByVal update As GFirmwareUpdate) As Boolean
        Using form As New frmFirmwareUpdate
            form._device = device
            form._update = update
            form.labelFile.Text = IO.Path.GetFileName(update.Filename)
            form.ShowDialog()
            Return form._result
        End Using
    End Function

    Private Sub frmFirmwareUpdate_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        workerUpdate.RunWorkerAsync()
        timerProgress.Start()
    End Sub

    Private Sub workerUpdate_DoWork(sender As Object, e As ComponentModel.DoWorkEventArgs) Handles workerUpdate.DoWork
        _result = _device.ApplyFirmwareUpdate(_update)
    End Sub

    Private Sub timerProgress_Tick(sender As Object, e As EventArgs) Handles timerProgress.Tick
        progressUpdate.Value = Math.Max(0, Math.Min(100, _device.GetFirmwareUpdateProgress().PercentageDone))
    End Sub

    Private Sub workerUpdate_RunWorkerCompleted(sender As Object, e As ComponentModel.RunWorkerCompletedEventArgs) Handles workerUpdate.RunWorkerCompleted
        timerProgress.Stop()
        Me.Close()
    End Sub
End Class
