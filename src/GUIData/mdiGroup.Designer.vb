<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mdiGroup
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents chkFilterOUT As System.Windows.Forms.CheckBox
	Public WithEvents chkFilterIN As System.Windows.Forms.CheckBox
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents picTicket As System.Windows.Forms.PictureBox
	Public WithEvents lstOut As GXListBox.GListBox
	Public WithEvents lstIn As GXListBox.GListBox
	Public WithEvents lblOut As System.Windows.Forms.Label
	Public WithEvents lblIn As System.Windows.Forms.Label
	Public WithEvents fraTicket As System.Windows.Forms.GroupBox
	Public WithEvents picGroup As System.Windows.Forms.PictureBox
	Public WithEvents lblCodeValue As System.Windows.Forms.Label
	Public WithEvents lblCode As System.Windows.Forms.Label
	Public WithEvents fraId As System.Windows.Forms.GroupBox
	Public WithEvents mskLabel As GXMask.GMask
	Friend WithEvents txtFilterOut As System.Windows.Forms.TextBox
	Friend WithEvents txtFilterIN As System.Windows.Forms.TextBox
	Friend WithEvents lblCompanyCode As System.Windows.Forms.Label
	Friend WithEvents lblCompany As System.Windows.Forms.Label
	Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Public WithEvents lblLabel As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiGroup))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOk = New System.Windows.Forms.Button
		Me.cmdHelp = New System.Windows.Forms.Button
		Me.fraTicket = New System.Windows.Forms.GroupBox
		Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
		Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
		Me.cmdAdd = New System.Windows.Forms.Button
		Me.cmdDelete = New System.Windows.Forms.Button
		Me.lstOut = New GXListBox.GListBox
		Me.lstIn = New GXListBox.GListBox
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.lblOut = New System.Windows.Forms.Label
		Me.txtFilterOut = New System.Windows.Forms.TextBox
		Me.chkFilterOUT = New System.Windows.Forms.CheckBox
		Me.Panel2 = New System.Windows.Forms.Panel
		Me.picTicket = New System.Windows.Forms.PictureBox
		Me.chkFilterIN = New System.Windows.Forms.CheckBox
		Me.txtFilterIN = New System.Windows.Forms.TextBox
		Me.lblIn = New System.Windows.Forms.Label
		Me.fraId = New System.Windows.Forms.GroupBox
		Me.lblCompanyCode = New System.Windows.Forms.Label
		Me.lblCompany = New System.Windows.Forms.Label
		Me.picGroup = New System.Windows.Forms.PictureBox
		Me.lblCodeValue = New System.Windows.Forms.Label
		Me.lblCode = New System.Windows.Forms.Label
		Me.mskLabel = New GXMask.GMask
		Me.lblLabel = New System.Windows.Forms.Label
		Me.fraTicket.SuspendLayout()
		Me.TableLayoutPanel1.SuspendLayout()
		Me.TableLayoutPanel2.SuspendLayout()
		Me.Panel1.SuspendLayout()
		Me.Panel2.SuspendLayout()
		CType(Me.picTicket, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraId.SuspendLayout()
		CType(Me.picGroup, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(559, 435)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 5
		Me.cmdCancel.Text = "&Annuler"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdOk
		'
		Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.Enabled = False
		Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Location = New System.Drawing.Point(473, 435)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.Size = New System.Drawing.Size(80, 27)
		Me.cmdOk.TabIndex = 4
		Me.cmdOk.Text = "&OK"
		Me.cmdOk.UseVisualStyleBackColor = True
		'
		'cmdHelp
		'
		Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Location = New System.Drawing.Point(646, 435)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
		Me.cmdHelp.TabIndex = 6
		Me.cmdHelp.Text = "A&ide"
		Me.cmdHelp.UseVisualStyleBackColor = True
		'
		'fraTicket
		'
		Me.fraTicket.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.fraTicket.BackColor = System.Drawing.SystemColors.Control
		Me.fraTicket.Controls.Add(Me.TableLayoutPanel1)
		Me.fraTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraTicket.Location = New System.Drawing.Point(12, 105)
		Me.fraTicket.Name = "fraTicket"
		Me.fraTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraTicket.Size = New System.Drawing.Size(714, 320)
		Me.fraTicket.TabIndex = 3
		Me.fraTicket.TabStop = False
		Me.fraTicket.UseCompatibleTextRendering = True
		'
		'TableLayoutPanel1
		'
		Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.TableLayoutPanel1.ColumnCount = 3
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 71.0!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 1, 1)
		Me.TableLayoutPanel1.Controls.Add(Me.lstOut, 0, 1)
		Me.TableLayoutPanel1.Controls.Add(Me.lstIn, 2, 1)
		Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 2, 0)
		Me.TableLayoutPanel1.Location = New System.Drawing.Point(6, 12)
		Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
		Me.TableLayoutPanel1.RowCount = 2
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel1.Size = New System.Drawing.Size(702, 302)
		Me.TableLayoutPanel1.TabIndex = 16
		'
		'TableLayoutPanel2
		'
		Me.TableLayoutPanel2.ColumnCount = 1
		Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel2.Controls.Add(Me.cmdAdd, 0, 0)
		Me.TableLayoutPanel2.Controls.Add(Me.cmdDelete, 0, 1)
		Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel2.Location = New System.Drawing.Point(318, 40)
		Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
		Me.TableLayoutPanel2.RowCount = 2
		Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel2.Size = New System.Drawing.Size(65, 259)
		Me.TableLayoutPanel2.TabIndex = 17
		'
		'cmdAdd
		'
		Me.cmdAdd.Anchor = System.Windows.Forms.AnchorStyles.Bottom
		Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAdd.Enabled = False
		Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAdd.Location = New System.Drawing.Point(10, 97)
		Me.cmdAdd.Name = "cmdAdd"
		Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAdd.Size = New System.Drawing.Size(44, 29)
		Me.cmdAdd.TabIndex = 4
		Me.cmdAdd.Text = ">"
		Me.cmdAdd.UseVisualStyleBackColor = True
		'
		'cmdDelete
		'
		Me.cmdDelete.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDelete.Enabled = False
		Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDelete.Location = New System.Drawing.Point(10, 132)
		Me.cmdDelete.Name = "cmdDelete"
		Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDelete.Size = New System.Drawing.Size(44, 29)
		Me.cmdDelete.TabIndex = 5
		Me.cmdDelete.Text = "< "
		Me.cmdDelete.UseVisualStyleBackColor = True
		'
		'lstOut
		'
		Me.lstOut.BackColor = System.Drawing.SystemColors.Window
		Me.lstOut.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstOut.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lstOut.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstOut.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstOut.IntegralHeight = False
		Me.lstOut.ItemHeight = 16
		Me.lstOut.Location = New System.Drawing.Point(3, 40)
		Me.lstOut.Name = "lstOut"
		Me.lstOut.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstOut.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstOut.Size = New System.Drawing.Size(309, 259)
		Me.lstOut.Sorted = True
		Me.lstOut.TabIndex = 3
		'
		'lstIn
		'
		Me.lstIn.BackColor = System.Drawing.SystemColors.Window
		Me.lstIn.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstIn.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lstIn.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstIn.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstIn.IntegralHeight = False
		Me.lstIn.ItemHeight = 16
		Me.lstIn.Location = New System.Drawing.Point(389, 40)
		Me.lstIn.Name = "lstIn"
		Me.lstIn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstIn.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstIn.Size = New System.Drawing.Size(310, 259)
		Me.lstIn.Sorted = True
		Me.lstIn.TabIndex = 7
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.lblOut)
		Me.Panel1.Controls.Add(Me.txtFilterOut)
		Me.Panel1.Controls.Add(Me.chkFilterOUT)
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel1.Location = New System.Drawing.Point(3, 3)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(309, 31)
		Me.Panel1.TabIndex = 18
		'
		'lblOut
		'
		Me.lblOut.BackColor = System.Drawing.SystemColors.Control
		Me.lblOut.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblOut.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblOut.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblOut.Location = New System.Drawing.Point(4, 7)
		Me.lblOut.Name = "lblOut"
		Me.lblOut.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblOut.Size = New System.Drawing.Size(90, 17)
		Me.lblOut.TabIndex = 0
		Me.lblOut.Text = "T&itres"
		'
		'txtFilterOut
		'
		Me.txtFilterOut.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtFilterOut.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFilterOut.Location = New System.Drawing.Point(101, 5)
		Me.txtFilterOut.Name = "txtFilterOut"
		Me.txtFilterOut.Size = New System.Drawing.Size(166, 22)
		Me.txtFilterOut.TabIndex = 1
		'
		'chkFilterOUT
		'
		Me.chkFilterOUT.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.chkFilterOUT.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkFilterOUT.BackColor = System.Drawing.SystemColors.Control
		Me.chkFilterOUT.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkFilterOUT.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkFilterOUT.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkFilterOUT.Image = CType(resources.GetObject("chkFilterOUT.Image"), System.Drawing.Image)
		Me.chkFilterOUT.Location = New System.Drawing.Point(273, 3)
		Me.chkFilterOUT.Name = "chkFilterOUT"
		Me.chkFilterOUT.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkFilterOUT.Size = New System.Drawing.Size(33, 27)
		Me.chkFilterOUT.TabIndex = 2
		Me.chkFilterOUT.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.chkFilterOUT.UseVisualStyleBackColor = True
		'
		'Panel2
		'
		Me.Panel2.Controls.Add(Me.picTicket)
		Me.Panel2.Controls.Add(Me.chkFilterIN)
		Me.Panel2.Controls.Add(Me.txtFilterIN)
		Me.Panel2.Controls.Add(Me.lblIn)
		Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel2.Location = New System.Drawing.Point(389, 3)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(310, 31)
		Me.Panel2.TabIndex = 19
		'
		'picTicket
		'
		Me.picTicket.BackColor = System.Drawing.SystemColors.Control
		Me.picTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.picTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picTicket.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picTicket.Image = CType(resources.GetObject("picTicket.Image"), System.Drawing.Image)
		Me.picTicket.Location = New System.Drawing.Point(0, 8)
		Me.picTicket.Name = "picTicket"
		Me.picTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picTicket.Size = New System.Drawing.Size(17, 17)
		Me.picTicket.TabIndex = 15
		Me.picTicket.TabStop = False
		'
		'chkFilterIN
		'
		Me.chkFilterIN.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.chkFilterIN.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkFilterIN.BackColor = System.Drawing.SystemColors.Control
		Me.chkFilterIN.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkFilterIN.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkFilterIN.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkFilterIN.Image = CType(resources.GetObject("chkFilterIN.Image"), System.Drawing.Image)
		Me.chkFilterIN.Location = New System.Drawing.Point(274, 2)
		Me.chkFilterIN.Name = "chkFilterIN"
		Me.chkFilterIN.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkFilterIN.Size = New System.Drawing.Size(33, 27)
		Me.chkFilterIN.TabIndex = 9
		Me.chkFilterIN.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.chkFilterIN.UseVisualStyleBackColor = True
		'
		'txtFilterIN
		'
		Me.txtFilterIN.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtFilterIN.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFilterIN.Location = New System.Drawing.Point(179, 4)
		Me.txtFilterIN.Name = "txtFilterIN"
		Me.txtFilterIN.Size = New System.Drawing.Size(89, 22)
		Me.txtFilterIN.TabIndex = 8
		'
		'lblIn
		'
		Me.lblIn.BackColor = System.Drawing.SystemColors.Control
		Me.lblIn.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblIn.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblIn.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblIn.Location = New System.Drawing.Point(20, 7)
		Me.lblIn.Name = "lblIn"
		Me.lblIn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblIn.Size = New System.Drawing.Size(171, 17)
		Me.lblIn.TabIndex = 6
		Me.lblIn.Text = "Titres du &groupe"
		'
		'fraId
		'
		Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraId.BackColor = System.Drawing.SystemColors.Control
		Me.fraId.Controls.Add(Me.lblCompanyCode)
		Me.fraId.Controls.Add(Me.lblCompany)
		Me.fraId.Controls.Add(Me.picGroup)
		Me.fraId.Controls.Add(Me.lblCodeValue)
		Me.fraId.Controls.Add(Me.lblCode)
		Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraId.Location = New System.Drawing.Point(12, 4)
		Me.fraId.Name = "fraId"
		Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraId.Size = New System.Drawing.Size(714, 56)
		Me.fraId.TabIndex = 0
		Me.fraId.TabStop = False
		Me.fraId.Text = "Identification"
		Me.fraId.UseCompatibleTextRendering = True
		'
		'lblCompanyCode
		'
		Me.lblCompanyCode.AutoSize = True
		Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCompanyCode.ForeColor = System.Drawing.Color.Navy
		Me.lblCompanyCode.Location = New System.Drawing.Point(515, 23)
		Me.lblCompanyCode.Name = "lblCompanyCode"
		Me.lblCompanyCode.Size = New System.Drawing.Size(26, 16)
		Me.lblCompanyCode.TabIndex = 18
		Me.lblCompanyCode.Text = "XX"
		'
		'lblCompany
		'
		Me.lblCompany.AutoSize = True
		Me.lblCompany.Location = New System.Drawing.Point(421, 23)
		Me.lblCompany.Name = "lblCompany"
		Me.lblCompany.Size = New System.Drawing.Size(99, 16)
		Me.lblCompany.TabIndex = 17
		Me.lblCompany.Text = "CompanyCode :"
		'
		'picGroup
		'
		Me.picGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.picGroup.BackColor = System.Drawing.SystemColors.Control
		Me.picGroup.Cursor = System.Windows.Forms.Cursors.Default
		Me.picGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picGroup.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picGroup.Image = CType(resources.GetObject("picGroup.Image"), System.Drawing.Image)
		Me.picGroup.Location = New System.Drawing.Point(670, 15)
		Me.picGroup.Name = "picGroup"
		Me.picGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picGroup.Size = New System.Drawing.Size(37, 33)
		Me.picGroup.TabIndex = 16
		Me.picGroup.TabStop = False
		'
		'lblCodeValue
		'
		Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
		Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblCodeValue.Location = New System.Drawing.Point(116, 23)
		Me.lblCodeValue.Name = "lblCodeValue"
		Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCodeValue.Size = New System.Drawing.Size(77, 16)
		Me.lblCodeValue.TabIndex = 14
		Me.lblCodeValue.Text = "WWWWW"
		'
		'lblCode
		'
		Me.lblCode.AutoSize = True
		Me.lblCode.BackColor = System.Drawing.SystemColors.Control
		Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCode.Location = New System.Drawing.Point(13, 23)
		Me.lblCode.Name = "lblCode"
		Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCode.Size = New System.Drawing.Size(46, 16)
		Me.lblCode.TabIndex = 12
		Me.lblCode.Text = "Code :"
		'
		'mskLabel
		'
		Me.mskLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskLabel.BackColor = System.Drawing.SystemColors.Window
		Me.mskLabel.BorderStyle = CType(1, Short)
		Me.mskLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskLabel.FontBold = False
		Me.mskLabel.FontSize = CType(10, Short)
		Me.mskLabel.GEnabled = True
		Me.mskLabel.Location = New System.Drawing.Point(122, 73)
		Me.mskLabel.Mask = Nothing
		Me.mskLabel.MaxLength = CType(64, Short)
		Me.mskLabel.Name = "mskLabel"
		Me.mskLabel.PasswordChar = Nothing
		Me.mskLabel.PromptInclude = False
		Me.mskLabel.Size = New System.Drawing.Size(604, 23)
		Me.mskLabel.TabIndex = 2
		Me.mskLabel.UpperLower = True
		'
		'lblLabel
		'
		Me.lblLabel.AutoSize = True
		Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLabel.Location = New System.Drawing.Point(25, 76)
		Me.lblLabel.Name = "lblLabel"
		Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabel.Size = New System.Drawing.Size(47, 16)
		Me.lblLabel.TabIndex = 1
		Me.lblLabel.Text = "Label :"
		'
		'mdiGroup
		'
		Me.AcceptButton = Me.cmdOk
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(739, 473)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOk)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.fraTicket)
		Me.Controls.Add(Me.fraId)
		Me.Controls.Add(Me.mskLabel)
		Me.Controls.Add(Me.lblLabel)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MinimumSize = New System.Drawing.Size(747, 454)
		Me.Name = "mdiGroup"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "mdiGroup"
		Me.fraTicket.ResumeLayout(False)
		Me.TableLayoutPanel1.ResumeLayout(False)
		Me.TableLayoutPanel2.ResumeLayout(False)
		Me.Panel1.ResumeLayout(False)
		Me.Panel1.PerformLayout()
		Me.Panel2.ResumeLayout(False)
		Me.Panel2.PerformLayout()
		CType(Me.picTicket, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraId.ResumeLayout(False)
		Me.fraId.PerformLayout()
		CType(Me.picGroup, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
End Class
