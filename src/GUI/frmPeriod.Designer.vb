#Region "Imports"

Imports VB = Microsoft.VisualBasic
Imports GBasic
Imports GMessage = GBasic.GMessage
Imports GCollectionGMessage = GBasic.GCollectionGMessage
Imports GDlgProgress = GUI.GDlgProgress
Imports GCheckListViewerForm = GUI.GCheckListViewerForm
Imports GApplication = GBasic.GApplication
Imports GTranslator = GBasic.GTranslator
Imports GSkin = GUI.GSkin
Imports GForm = GUI.GForm
Imports System.Windows.Forms
#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmPeriod
#Region "Windows Form Designer generated code "
	Inherits System.Windows.Forms.Form
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPeriod))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.mskDate1 = New GXMask.GMask
		Me.mskDate2 = New GXMask.GMask
		Me.lblStatus = New System.Windows.Forms.Label
		Me.lblDate1 = New System.Windows.Forms.Label
		Me.lblDate2 = New System.Windows.Forms.Label
		CType(Me.mskDate1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskDate2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(274, 69)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 5
		Me.cmdCancel.Text = "cmdCancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(188, 69)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(80, 27)
		Me.cmdOK.TabIndex = 4
		Me.cmdOK.Text = "cmdOK"
		Me.cmdOK.UseVisualStyleBackColor = True
		Me.mskDate1.BackColor = System.Drawing.SystemColors.Window
		Me.mskDate1.BorderStyle = 1
		Me.mskDate1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskDate1.FontBold = False
		Me.mskDate1.FontSize = 10
		Me.mskDate1.GEnabled = True
		Me.mskDate1.Location = New System.Drawing.Point(84, 18)
		Me.mskDate1.Mask = "##/##/####"
		Me.mskDate1.MaxLength = 0
		Me.mskDate1.Name = "mskDate1"
		Me.mskDate1.PasswordChar = Nothing
		Me.mskDate1.PromptInclude = True
		Me.mskDate1.Size = New System.Drawing.Size(103, 23)
		Me.mskDate1.TabIndex = 1
		Me.mskDate1.UpperLower = True
		Me.mskDate2.BackColor = System.Drawing.SystemColors.Window
		Me.mskDate2.BorderStyle = 1
		Me.mskDate2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskDate2.FontBold = False
		Me.mskDate2.FontSize = 10
		Me.mskDate2.GEnabled = True
		Me.mskDate2.Location = New System.Drawing.Point(252, 19)
		Me.mskDate2.Mask = "##/##/####"
		Me.mskDate2.MaxLength = 0
		Me.mskDate2.Name = "mskDate2"
		Me.mskDate2.PasswordChar = Nothing
		Me.mskDate2.PromptInclude = True
		Me.mskDate2.Size = New System.Drawing.Size(102, 23)
		Me.mskDate2.TabIndex = 3
		Me.mskDate2.UpperLower = True
		Me.lblStatus.AutoSize = True
		Me.lblStatus.BackColor = System.Drawing.SystemColors.Control
		Me.lblStatus.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStatus.ForeColor = System.Drawing.Color.Red
		Me.lblStatus.Location = New System.Drawing.Point(83, 46)
		Me.lblStatus.Name = "lblStatus"
		Me.lblStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStatus.Size = New System.Drawing.Size(71, 13)
		Me.lblStatus.TabIndex = 6
		Me.lblStatus.Text = "lblStartDate :"
		Me.lblStatus.Visible = False
		Me.lblDate1.AutoSize = True
		Me.lblDate1.BackColor = System.Drawing.SystemColors.Control
		Me.lblDate1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDate1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDate1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDate1.Location = New System.Drawing.Point(20, 22)
		Me.lblDate1.Name = "lblDate1"
		Me.lblDate1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDate1.Size = New System.Drawing.Size(84, 16)
		Me.lblDate1.TabIndex = 0
		Me.lblDate1.Text = "lblStartDate :"
		Me.lblDate2.AutoSize = True
		Me.lblDate2.BackColor = System.Drawing.SystemColors.Control
		Me.lblDate2.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDate2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDate2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDate2.Location = New System.Drawing.Point(207, 23)
		Me.lblDate2.Name = "lblDate2"
		Me.lblDate2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDate2.Size = New System.Drawing.Size(77, 16)
		Me.lblDate2.TabIndex = 2
		Me.lblDate2.Text = "lblEndDate :"
		Me.AcceptButton = Me.cmdOK
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(370, 108)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.mskDate1)
		Me.Controls.Add(Me.mskDate2)
		Me.Controls.Add(Me.lblStatus)
		Me.Controls.Add(Me.lblDate1)
		Me.Controls.Add(Me.lblDate2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmPeriod"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "frmPeriod"
		CType(Me.mskDate1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskDate2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents mskDate1 As GXMask.GMask
	Public WithEvents mskDate2 As GXMask.GMask
	Public WithEvents lblStatus As System.Windows.Forms.Label
	Public WithEvents lblDate1 As System.Windows.Forms.Label
	Public WithEvents lblDate2 As System.Windows.Forms.Label
#End Region 
End Class
