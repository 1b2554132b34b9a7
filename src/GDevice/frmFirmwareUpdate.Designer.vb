<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFirmwareUpdate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.labelFile = New System.Windows.Forms.Label()
        Me.progressUpdate = New System.Windows.Forms.ProgressBar()
        Me.timerProgress = New System.Windows.Forms.Timer(Me.components)
        Me.workerUpdate = New System.ComponentModel.BackgroundWorker()
        Me.SuspendLayout()
        '
        'labelFile
        '
        Me.labelFile.Location = New System.Drawing.Point(12, 12)
        Me.labelFile.Name = "labelFile"
        Me.labelFile.Size = New System.Drawing.Size(360, 20)
        '
        'progressUpdate
        '
        Me.progressUpdate.Location = New System.Drawing.Point(12, 40)
        Me.progressUpdate.Name = "progressUpdate"
        Me.progressUpdate.Size = New System.Drawing.Size(360, 23)
        '
        'timerProgress
        '
        Me.timerProgress.Interval = 1000
        '
        'frmFirmwareUpdate
        '
        Me.ClientSize = New System.Drawing.Size(384, 80)
        Me.ControlBox = False
        Me.Controls.Add(Me.progressUpdate)
        Me.Controls.Add(Me.labelFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmFirmwareUpdate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Firmware"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents labelFile As System.Windows.Forms.Label
    Friend WithEvents progressUpdate As System.Windows.Forms.ProgressBar
    Friend WithEvents timerProgress As System.Windows.Forms.Timer
    Friend WithEvents workerUpdate As System.ComponentModel.BackgroundWorker
End Class
