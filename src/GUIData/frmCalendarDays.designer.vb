Partial Class frmCalendarDays
#Region "Windows Form Designer generated code "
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
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents mskDateDeb As GXMask.GMask
	Public WithEvents mskDateEnd As GXMask.GMask
	Public WithEvents lblEnd As System.Windows.Forms.Label
	Public WithEvents lblDeb As System.Windows.Forms.Label
	Public WithEvents fraDate As System.Windows.Forms.GroupBox
	Public WithEvents GComboMonday As GXCombo.GCombo
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents GComboTuesday As GXCombo.GCombo
	Public WithEvents GComboWed As GXCombo.GCombo
	Public WithEvents GCombothursday As GXCombo.GCombo
	Public WithEvents GComboFriday As GXCombo.GCombo
	Public WithEvents GComboSat As GXCombo.GCombo
	Public WithEvents GComboSunday As GXCombo.GCombo
	Public WithEvents lblSunday As System.Windows.Forms.Label
	Public WithEvents lblSaturday As System.Windows.Forms.Label
	Public WithEvents lblFriday As System.Windows.Forms.Label
	Public WithEvents lblthursday As System.Windows.Forms.Label
	Public WithEvents lblWed As System.Windows.Forms.Label
	Public WithEvents lblTuesday As System.Windows.Forms.Label
	Public WithEvents lblMonday As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCalendarDays))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraDate = New System.Windows.Forms.GroupBox
        Me.mskDateDeb = New GXMask.GMask
        Me.mskDateEnd = New GXMask.GMask
        Me.lblEnd = New System.Windows.Forms.Label
        Me.lblDeb = New System.Windows.Forms.Label
        Me.GComboMonday = New GXCombo.GCombo
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.GComboTuesday = New GXCombo.GCombo
        Me.GComboWed = New GXCombo.GCombo
        Me.GCombothursday = New GXCombo.GCombo
        Me.GComboFriday = New GXCombo.GCombo
        Me.GComboSat = New GXCombo.GCombo
        Me.GComboSunday = New GXCombo.GCombo
        Me.lblSunday = New System.Windows.Forms.Label
        Me.lblSaturday = New System.Windows.Forms.Label
        Me.lblFriday = New System.Windows.Forms.Label
        Me.lblthursday = New System.Windows.Forms.Label
        Me.lblWed = New System.Windows.Forms.Label
        Me.lblTuesday = New System.Windows.Forms.Label
        Me.lblMonday = New System.Windows.Forms.Label
        Me.fraDate.SuspendLayout()
        CType(Me.mskDateDeb, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskDateEnd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboMonday, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboTuesday, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboWed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GCombothursday, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboFriday, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboSat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboSunday, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        '
        'fraDate
        '
        Me.fraDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraDate.BackColor = System.Drawing.SystemColors.Control
        Me.fraDate.Controls.Add(Me.mskDateDeb)
        Me.fraDate.Controls.Add(Me.mskDateEnd)
        Me.fraDate.Controls.Add(Me.lblEnd)
        Me.fraDate.Controls.Add(Me.lblDeb)
        Me.fraDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDate.Location = New System.Drawing.Point(8, 7)
        Me.fraDate.Name = "fraDate"
        Me.fraDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDate.Size = New System.Drawing.Size(864, 61)
        Me.fraDate.TabIndex = 0
        Me.fraDate.TabStop = False
        Me.fraDate.Text = "Dates d'application"
        Me.fraDate.UseCompatibleTextRendering = True
        '
        'mskDateDeb
        '
        Me.mskDateDeb.BackColor = System.Drawing.SystemColors.Window
        Me.mskDateDeb.BorderStyle = CType(1, Short)
        Me.mskDateDeb.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskDateDeb.FontBold = False
        Me.mskDateDeb.FontSize = CType(10, Short)
        Me.mskDateDeb.GEnabled = True
        Me.mskDateDeb.Location = New System.Drawing.Point(89, 22)
        Me.mskDateDeb.Mask = "##/##/####"
        Me.mskDateDeb.MaxLength = CType(0, Short)
        Me.mskDateDeb.Name = "mskDateDeb"
        Me.mskDateDeb.PasswordChar = Nothing
        Me.mskDateDeb.PromptInclude = True
        Me.mskDateDeb.Size = New System.Drawing.Size(109, 23)
        Me.mskDateDeb.TabIndex = 1
        Me.mskDateDeb.UpperLower = True
        '
        'mskDateEnd
        '
        Me.mskDateEnd.BackColor = System.Drawing.SystemColors.Window
        Me.mskDateEnd.BorderStyle = CType(1, Short)
        Me.mskDateEnd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskDateEnd.FontBold = False
        Me.mskDateEnd.FontSize = CType(10, Short)
        Me.mskDateEnd.GEnabled = True
        Me.mskDateEnd.Location = New System.Drawing.Point(286, 22)
        Me.mskDateEnd.Mask = "##/##/####"
        Me.mskDateEnd.MaxLength = CType(0, Short)
        Me.mskDateEnd.Name = "mskDateEnd"
        Me.mskDateEnd.PasswordChar = Nothing
        Me.mskDateEnd.PromptInclude = True
        Me.mskDateEnd.Size = New System.Drawing.Size(109, 23)
        Me.mskDateEnd.TabIndex = 3
        Me.mskDateEnd.UpperLower = True
        '
        'lblEnd
        '
        Me.lblEnd.AutoSize = True
        Me.lblEnd.BackColor = System.Drawing.SystemColors.Control
        Me.lblEnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEnd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEnd.Location = New System.Drawing.Point(239, 25)
        Me.lblEnd.Name = "lblEnd"
        Me.lblEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEnd.Size = New System.Drawing.Size(34, 16)
        Me.lblEnd.TabIndex = 2
        Me.lblEnd.Text = "Fin :"
        '
        'lblDeb
        '
        Me.lblDeb.BackColor = System.Drawing.SystemColors.Control
        Me.lblDeb.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDeb.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDeb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDeb.Location = New System.Drawing.Point(17, 25)
        Me.lblDeb.Name = "lblDeb"
        Me.lblDeb.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDeb.Size = New System.Drawing.Size(58, 17)
        Me.lblDeb.TabIndex = 0
        Me.lblDeb.Text = "Début :"
        '
        'GComboMonday
        '
        Me.GComboMonday.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboMonday.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboMonday.BoundColumn = Nothing
        Me.GComboMonday.BoundText = ""
        Me.GComboMonday.DSN = Nothing
        Me.GComboMonday.FontSize = CType(10, Short)
        Me.GComboMonday.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboMonday.GEnabled = True
        Me.GComboMonday.ListField = Nothing
        Me.GComboMonday.Location = New System.Drawing.Point(97, 102)
        Me.GComboMonday.Mask = Nothing
        Me.GComboMonday.MaxLength = CType(0, Short)
        Me.GComboMonday.Name = "GComboMonday"
        Me.GComboMonday.SelectedIndex = -1
        Me.GComboMonday.Size = New System.Drawing.Size(772, 25)
        Me.GComboMonday.SQL = Nothing
        Me.GComboMonday.TabIndex = 5
        Me.GComboMonday.Tabul = True
        Me.GComboMonday.TextProportion = 0.2
        Me.GComboMonday.UpperLower = False
        Me.GComboMonday.VisibleText = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(789, 524)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 19
        Me.cmdCancel.Text = "&Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(578, 524)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(205, 27)
        Me.cmdOK.TabIndex = 18
        Me.cmdOK.Text = "&Mettre à jour le calendrier"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'GComboTuesday
        '
        Me.GComboTuesday.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboTuesday.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboTuesday.BoundColumn = Nothing
        Me.GComboTuesday.BoundText = ""
        Me.GComboTuesday.DSN = Nothing
        Me.GComboTuesday.FontSize = CType(10, Short)
        Me.GComboTuesday.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboTuesday.GEnabled = True
        Me.GComboTuesday.ListField = Nothing
        Me.GComboTuesday.Location = New System.Drawing.Point(97, 147)
        Me.GComboTuesday.Mask = Nothing
        Me.GComboTuesday.MaxLength = CType(0, Short)
        Me.GComboTuesday.Name = "GComboTuesday"
        Me.GComboTuesday.SelectedIndex = -1
        Me.GComboTuesday.Size = New System.Drawing.Size(772, 25)
        Me.GComboTuesday.SQL = Nothing
        Me.GComboTuesday.TabIndex = 7
        Me.GComboTuesday.Tabul = True
        Me.GComboTuesday.TextProportion = 0.2
        Me.GComboTuesday.UpperLower = False
        Me.GComboTuesday.VisibleText = True
        '
        'GComboWed
        '
        Me.GComboWed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboWed.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboWed.BoundColumn = Nothing
        Me.GComboWed.BoundText = ""
        Me.GComboWed.DSN = Nothing
        Me.GComboWed.FontSize = CType(10, Short)
        Me.GComboWed.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboWed.GEnabled = True
        Me.GComboWed.ListField = Nothing
        Me.GComboWed.Location = New System.Drawing.Point(97, 192)
        Me.GComboWed.Mask = Nothing
        Me.GComboWed.MaxLength = CType(0, Short)
        Me.GComboWed.Name = "GComboWed"
        Me.GComboWed.SelectedIndex = -1
        Me.GComboWed.Size = New System.Drawing.Size(772, 25)
        Me.GComboWed.SQL = Nothing
        Me.GComboWed.TabIndex = 9
        Me.GComboWed.Tabul = True
        Me.GComboWed.TextProportion = 0.2
        Me.GComboWed.UpperLower = False
        Me.GComboWed.VisibleText = True
        '
        'GCombothursday
        '
        Me.GCombothursday.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GCombothursday.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GCombothursday.BoundColumn = Nothing
        Me.GCombothursday.BoundText = ""
        Me.GCombothursday.DSN = Nothing
        Me.GCombothursday.FontSize = CType(10, Short)
        Me.GCombothursday.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GCombothursday.GEnabled = True
        Me.GCombothursday.ListField = Nothing
        Me.GCombothursday.Location = New System.Drawing.Point(97, 237)
        Me.GCombothursday.Mask = Nothing
        Me.GCombothursday.MaxLength = CType(0, Short)
        Me.GCombothursday.Name = "GCombothursday"
        Me.GCombothursday.SelectedIndex = -1
        Me.GCombothursday.Size = New System.Drawing.Size(772, 25)
        Me.GCombothursday.SQL = Nothing
        Me.GCombothursday.TabIndex = 11
        Me.GCombothursday.Tabul = True
        Me.GCombothursday.TextProportion = 0.2
        Me.GCombothursday.UpperLower = False
        Me.GCombothursday.VisibleText = True
        '
        'GComboFriday
        '
        Me.GComboFriday.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboFriday.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboFriday.BoundColumn = Nothing
        Me.GComboFriday.BoundText = ""
        Me.GComboFriday.DSN = Nothing
        Me.GComboFriday.FontSize = CType(10, Short)
        Me.GComboFriday.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboFriday.GEnabled = True
        Me.GComboFriday.ListField = Nothing
        Me.GComboFriday.Location = New System.Drawing.Point(97, 282)
        Me.GComboFriday.Mask = Nothing
        Me.GComboFriday.MaxLength = CType(0, Short)
        Me.GComboFriday.Name = "GComboFriday"
        Me.GComboFriday.SelectedIndex = -1
        Me.GComboFriday.Size = New System.Drawing.Size(772, 25)
        Me.GComboFriday.SQL = Nothing
        Me.GComboFriday.TabIndex = 13
        Me.GComboFriday.Tabul = True
        Me.GComboFriday.TextProportion = 0.2
        Me.GComboFriday.UpperLower = False
        Me.GComboFriday.VisibleText = True
        '
        'GComboSat
        '
        Me.GComboSat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboSat.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboSat.BoundColumn = Nothing
        Me.GComboSat.BoundText = ""
        Me.GComboSat.DSN = Nothing
        Me.GComboSat.FontSize = CType(10, Short)
        Me.GComboSat.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboSat.GEnabled = True
        Me.GComboSat.ListField = Nothing
        Me.GComboSat.Location = New System.Drawing.Point(97, 327)
        Me.GComboSat.Mask = Nothing
        Me.GComboSat.MaxLength = CType(0, Short)
        Me.GComboSat.Name = "GComboSat"
        Me.GComboSat.SelectedIndex = -1
        Me.GComboSat.Size = New System.Drawing.Size(772, 25)
        Me.GComboSat.SQL = Nothing
        Me.GComboSat.TabIndex = 15
        Me.GComboSat.Tabul = True
        Me.GComboSat.TextProportion = 0.2
        Me.GComboSat.UpperLower = False
        Me.GComboSat.VisibleText = True
        '
        'GComboSunday
        '
        Me.GComboSunday.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboSunday.BackColor = System.Drawing.SystemColors.Window
        Me.GComboSunday.BoundColumn = Nothing
        Me.GComboSunday.BoundText = ""
        Me.GComboSunday.DSN = Nothing
        Me.GComboSunday.FontSize = CType(10, Short)
        Me.GComboSunday.GEnabled = True
        Me.GComboSunday.ListField = Nothing
        Me.GComboSunday.Location = New System.Drawing.Point(97, 372)
        Me.GComboSunday.Mask = Nothing
        Me.GComboSunday.MaxLength = CType(0, Short)
        Me.GComboSunday.Name = "GComboSunday"
        Me.GComboSunday.SelectedIndex = -1
        Me.GComboSunday.Size = New System.Drawing.Size(772, 25)
        Me.GComboSunday.SQL = Nothing
        Me.GComboSunday.TabIndex = 17
        Me.GComboSunday.Tabul = True
        Me.GComboSunday.TextProportion = 0.2
        Me.GComboSunday.UpperLower = False
        Me.GComboSunday.VisibleText = True
        '
        'lblSunday
        '
        Me.lblSunday.AutoSize = True
        Me.lblSunday.BackColor = System.Drawing.SystemColors.Control
        Me.lblSunday.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSunday.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSunday.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSunday.Location = New System.Drawing.Point(9, 377)
        Me.lblSunday.Name = "lblSunday"
        Me.lblSunday.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSunday.Size = New System.Drawing.Size(73, 16)
        Me.lblSunday.TabIndex = 16
        Me.lblSunday.Text = "Dimanche :"
        '
        'lblSaturday
        '
        Me.lblSaturday.AutoSize = True
        Me.lblSaturday.BackColor = System.Drawing.SystemColors.Control
        Me.lblSaturday.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSaturday.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSaturday.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSaturday.Location = New System.Drawing.Point(9, 332)
        Me.lblSaturday.Name = "lblSaturday"
        Me.lblSaturday.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSaturday.Size = New System.Drawing.Size(60, 16)
        Me.lblSaturday.TabIndex = 14
        Me.lblSaturday.Text = "Samedi :"
        '
        'lblFriday
        '
        Me.lblFriday.AutoSize = True
        Me.lblFriday.BackColor = System.Drawing.SystemColors.Control
        Me.lblFriday.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFriday.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFriday.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFriday.Location = New System.Drawing.Point(9, 287)
        Me.lblFriday.Name = "lblFriday"
        Me.lblFriday.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFriday.Size = New System.Drawing.Size(68, 16)
        Me.lblFriday.TabIndex = 12
        Me.lblFriday.Text = "Vendredi :"
        '
        'lblthursday
        '
        Me.lblthursday.AutoSize = True
        Me.lblthursday.BackColor = System.Drawing.SystemColors.Control
        Me.lblthursday.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblthursday.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblthursday.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblthursday.Location = New System.Drawing.Point(9, 242)
        Me.lblthursday.Name = "lblthursday"
        Me.lblthursday.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblthursday.Size = New System.Drawing.Size(46, 16)
        Me.lblthursday.TabIndex = 10
        Me.lblthursday.Text = "Jeudi :"
        '
        'lblWed
        '
        Me.lblWed.AutoSize = True
        Me.lblWed.BackColor = System.Drawing.SystemColors.Control
        Me.lblWed.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWed.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWed.Location = New System.Drawing.Point(9, 197)
        Me.lblWed.Name = "lblWed"
        Me.lblWed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWed.Size = New System.Drawing.Size(67, 16)
        Me.lblWed.TabIndex = 8
        Me.lblWed.Text = "Mercredi :"
        '
        'lblTuesday
        '
        Me.lblTuesday.AutoSize = True
        Me.lblTuesday.BackColor = System.Drawing.SystemColors.Control
        Me.lblTuesday.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTuesday.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTuesday.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTuesday.Location = New System.Drawing.Point(9, 152)
        Me.lblTuesday.Name = "lblTuesday"
        Me.lblTuesday.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTuesday.Size = New System.Drawing.Size(49, 16)
        Me.lblTuesday.TabIndex = 6
        Me.lblTuesday.Text = "Mardi :"
        '
        'lblMonday
        '
        Me.lblMonday.AutoSize = True
        Me.lblMonday.BackColor = System.Drawing.SystemColors.Control
        Me.lblMonday.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMonday.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMonday.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMonday.Location = New System.Drawing.Point(9, 107)
        Me.lblMonday.Name = "lblMonday"
        Me.lblMonday.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMonday.Size = New System.Drawing.Size(47, 16)
        Me.lblMonday.TabIndex = 4
        Me.lblMonday.Text = "Lundi :"
        '
        'frmCalendarDays
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(884, 562)
        Me.Controls.Add(Me.fraDate)
        Me.Controls.Add(Me.GComboMonday)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GComboTuesday)
        Me.Controls.Add(Me.GComboWed)
        Me.Controls.Add(Me.GCombothursday)
        Me.Controls.Add(Me.GComboFriday)
        Me.Controls.Add(Me.GComboSat)
        Me.Controls.Add(Me.GComboSunday)
        Me.Controls.Add(Me.lblSunday)
        Me.Controls.Add(Me.lblSaturday)
        Me.Controls.Add(Me.lblFriday)
        Me.Controls.Add(Me.lblthursday)
        Me.Controls.Add(Me.lblWed)
        Me.Controls.Add(Me.lblTuesday)
        Me.Controls.Add(Me.lblMonday)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCalendarDays"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Jours de la semaine"
        Me.fraDate.ResumeLayout(False)
        Me.fraDate.PerformLayout()
        CType(Me.mskDateDeb, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskDateEnd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboMonday, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboTuesday, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboWed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GCombothursday, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboFriday, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboSat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboSunday, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
