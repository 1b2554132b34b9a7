<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmPrintList
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents lstChoices As System.Windows.Forms.ListBox
	Public WithEvents cmdShow As System.Windows.Forms.Button
	Public WithEvents cmdPrint As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.lstChoices = New System.Windows.Forms.ListBox
		Me.cmdShow = New System.Windows.Forms.Button
		Me.cmdPrint = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'lstChoices
		'
		Me.lstChoices.Location = New System.Drawing.Point(8, 8)
		Me.lstChoices.Name = "lstChoices"
		Me.lstChoices.Size = New System.Drawing.Size(300, 95)
		Me.lstChoices.TabIndex = 0
		'
		'cmdShow
		'
		Me.cmdShow.Location = New System.Drawing.Point(8, 112)
		Me.cmdShow.Name = "cmdShow"
		Me.cmdShow.Size = New System.Drawing.Size(90, 27)
		Me.cmdShow.TabIndex = 1
		'
		'cmdPrint
		'
		Me.cmdPrint.Location = New System.Drawing.Point(113, 112)
		Me.cmdPrint.Name = "cmdPrint"
		Me.cmdPrint.Size = New System.Drawing.Size(90, 27)
		Me.cmdPrint.TabIndex = 2
		'
		'cmdCancel
		'
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Location = New System.Drawing.Point(218, 112)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(90, 27)
		Me.cmdCancel.TabIndex = 3
		'
		'frmPrintList
		'
		Me.AcceptButton = Me.cmdShow
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(316, 147)
		Me.Controls.Add(Me.lstChoices)
		Me.Controls.Add(Me.cmdShow)
		Me.Controls.Add(Me.cmdPrint)
		Me.Controls.Add(Me.cmdCancel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmPrintList"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class
