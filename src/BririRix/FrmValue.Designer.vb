<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmValue
	Inherits System.Windows.Forms.Form
	
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	
	'Windows Form Designer support
	 Public ToolTip1 As System.Windows.Forms.ToolTip
	 Private components As System.ComponentModel.IContainer
	 Public WithEvents cmdSearch As System.Windows.Forms.Button
	 Public WithEvents txtSearch As System.Windows.Forms.TextBox
	 Public WithEvents cmdOK As System.Windows.Forms.Button
	 Public WithEvents cmdCancel As System.Windows.Forms.Button
	 Public WithEvents ListNotSorted As System.Windows.Forms.ListBox
	 Public WithEvents lblSearch As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmValue))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cmdSearch = New System.Windows.Forms.Button
		Me.txtSearch = New System.Windows.Forms.TextBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.ListNotSorted = New System.Windows.Forms.ListBox
		Me.lblSearch = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'cmdSearch
		'
		Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdSearch.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSearch.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSearch.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSearch.Location = New System.Drawing.Point(348, 13)
		Me.cmdSearch.Name = "cmdSearch"
		Me.cmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSearch.Size = New System.Drawing.Size(87, 27)
		Me.cmdSearch.TabIndex = 4
		Me.cmdSearch.Text = "cmdSearch"
		Me.cmdSearch.UseVisualStyleBackColor = True
		'
		'txtSearch
		'
		Me.txtSearch.AcceptsReturn = True
		Me.txtSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtSearch.BackColor = System.Drawing.SystemColors.Window
		Me.txtSearch.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSearch.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSearch.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSearch.Location = New System.Drawing.Point(111, 13)
		Me.txtSearch.MaxLength = 0
		Me.txtSearch.Name = "txtSearch"
		Me.txtSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSearch.Size = New System.Drawing.Size(226, 22)
		Me.txtSearch.TabIndex = 3
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Enabled = False
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(221, 322)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(104, 27)
		Me.cmdOK.TabIndex = 1
		Me.cmdOK.Text = "cmdOK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(331, 322)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(110, 27)
		Me.cmdCancel.TabIndex = 2
		Me.cmdCancel.Text = "cmdCancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'ListNotSorted
		'
		Me.ListNotSorted.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ListNotSorted.BackColor = System.Drawing.SystemColors.Window
		Me.ListNotSorted.Cursor = System.Windows.Forms.Cursors.Default
		Me.ListNotSorted.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ListNotSorted.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ListNotSorted.ItemHeight = 16
		Me.ListNotSorted.Location = New System.Drawing.Point(11, 47)
		Me.ListNotSorted.Name = "ListNotSorted"
		Me.ListNotSorted.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ListNotSorted.Size = New System.Drawing.Size(430, 260)
		Me.ListNotSorted.TabIndex = 0
		'
		'lblSearch
		'
		Me.lblSearch.AutoSize = True
		Me.lblSearch.BackColor = System.Drawing.SystemColors.Control
		Me.lblSearch.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSearch.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSearch.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSearch.Location = New System.Drawing.Point(15, 15)
		Me.lblSearch.Name = "lblSearch"
		Me.lblSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSearch.Size = New System.Drawing.Size(70, 16)
		Me.lblSearch.TabIndex = 5
		Me.lblSearch.Text = "lblSearch :"
		'
		'frmValue
		'
		Me.AcceptButton = Me.cmdOK
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(451, 366)
		Me.Controls.Add(Me.cmdSearch)
		Me.Controls.Add(Me.txtSearch)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.ListNotSorted)
		Me.Controls.Add(Me.lblSearch)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 32)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmValue"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "frmValue"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
End Class
