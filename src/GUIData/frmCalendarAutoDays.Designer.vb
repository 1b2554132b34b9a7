<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalendarAutoDays
#Region "Windows Form Designer generated code "
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCalendarAutoDays))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._chkDay_1 = New System.Windows.Forms.CheckBox()
        Me._chkDay_2 = New System.Windows.Forms.CheckBox()
        Me._chkDay_3 = New System.Windows.Forms.CheckBox()
        Me._chkDay_4 = New System.Windows.Forms.CheckBox()
        Me._chkDay_5 = New System.Windows.Forms.CheckBox()
        Me._chkDay_6 = New System.Windows.Forms.CheckBox()
        Me._chkDay_7 = New System.Windows.Forms.CheckBox()
        Me.GComboPT = New GXCombo.GCombo()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.fraDate = New System.Windows.Forms.GroupBox()
        Me.mskDateDeb = New GXMask.GMask()
        Me.mskDateEnd = New GXMask.GMask()
        Me.lblDeb = New System.Windows.Forms.Label()
        Me.lblEnd = New System.Windows.Forms.Label()
        Me._mskStartDay_1 = New GXMask.GMask()
        Me._mskEndDay_1 = New GXMask.GMask()
        Me._mskStartDay_2 = New GXMask.GMask()
        Me._mskEndDay_2 = New GXMask.GMask()
        Me._mskStartDay_3 = New GXMask.GMask()
        Me._mskEndDay_3 = New GXMask.GMask()
        Me._mskStartDay_4 = New GXMask.GMask()
        Me._mskEndDay_4 = New GXMask.GMask()
        Me._mskStartDay_5 = New GXMask.GMask()
        Me._mskEndDay_5 = New GXMask.GMask()
        Me._mskStartDay_6 = New GXMask.GMask()
        Me._mskEndDay_6 = New GXMask.GMask()
        Me._mskStartDay_7 = New GXMask.GMask()
        Me._mskEndDay_7 = New GXMask.GMask()
        Me.lblPeriod = New System.Windows.Forms.Label()
        Me._lblEndDay_7 = New System.Windows.Forms.Label()
        Me._lblStartDay_7 = New System.Windows.Forms.Label()
        Me._lblEndDay_6 = New System.Windows.Forms.Label()
        Me._lblStartDay_6 = New System.Windows.Forms.Label()
        Me._lblEndDay_5 = New System.Windows.Forms.Label()
        Me._lblStartDay_5 = New System.Windows.Forms.Label()
        Me._lblEndDay_4 = New System.Windows.Forms.Label()
        Me._lblStartDay_4 = New System.Windows.Forms.Label()
        Me._lblEndDay_3 = New System.Windows.Forms.Label()
        Me._lblStartDay_3 = New System.Windows.Forms.Label()
        Me._lblEndDay_2 = New System.Windows.Forms.Label()
        Me._lblStartDay_2 = New System.Windows.Forms.Label()
        Me._lblEndDay_1 = New System.Windows.Forms.Label()
        Me._lblStartDay_1 = New System.Windows.Forms.Label()
        Me.chkDay = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.lblEndDay = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblStartDay = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        CType(Me.GComboPT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraDate.SuspendLayout()
        CType(Me.mskDateDeb, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskDateEnd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mskStartDay_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mskEndDay_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mskStartDay_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mskEndDay_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mskStartDay_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mskEndDay_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mskStartDay_4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mskEndDay_4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mskStartDay_5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mskEndDay_5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mskStartDay_6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mskEndDay_6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mskStartDay_7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mskEndDay_7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkDay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblEndDay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblStartDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_chkDay_1
        '
        Me._chkDay_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkDay_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkDay_1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkDay_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDay.SetIndex(Me._chkDay_1, CType(1, Short))
        Me._chkDay_1.Location = New System.Drawing.Point(40, 115)
        Me._chkDay_1.Name = "_chkDay_1"
        Me._chkDay_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkDay_1.Size = New System.Drawing.Size(129, 33)
        Me._chkDay_1.TabIndex = 7
        Me._chkDay_1.Text = "lundi"
        Me._chkDay_1.UseVisualStyleBackColor = False
        '
        '_chkDay_2
        '
        Me._chkDay_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkDay_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkDay_2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkDay_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDay.SetIndex(Me._chkDay_2, CType(2, Short))
        Me._chkDay_2.Location = New System.Drawing.Point(40, 147)
        Me._chkDay_2.Name = "_chkDay_2"
        Me._chkDay_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkDay_2.Size = New System.Drawing.Size(127, 33)
        Me._chkDay_2.TabIndex = 12
        Me._chkDay_2.Text = "Mardi"
        Me._chkDay_2.UseVisualStyleBackColor = False
        '
        '_chkDay_3
        '
        Me._chkDay_3.BackColor = System.Drawing.SystemColors.Control
        Me._chkDay_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkDay_3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkDay_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDay.SetIndex(Me._chkDay_3, CType(3, Short))
        Me._chkDay_3.Location = New System.Drawing.Point(40, 179)
        Me._chkDay_3.Name = "_chkDay_3"
        Me._chkDay_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkDay_3.Size = New System.Drawing.Size(131, 33)
        Me._chkDay_3.TabIndex = 17
        Me._chkDay_3.Text = "Wednesday"
        Me._chkDay_3.UseVisualStyleBackColor = False
        '
        '_chkDay_4
        '
        Me._chkDay_4.BackColor = System.Drawing.SystemColors.Control
        Me._chkDay_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkDay_4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkDay_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDay.SetIndex(Me._chkDay_4, CType(4, Short))
        Me._chkDay_4.Location = New System.Drawing.Point(40, 211)
        Me._chkDay_4.Name = "_chkDay_4"
        Me._chkDay_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkDay_4.Size = New System.Drawing.Size(131, 33)
        Me._chkDay_4.TabIndex = 22
        Me._chkDay_4.Text = "jeudi"
        Me._chkDay_4.UseVisualStyleBackColor = False
        '
        '_chkDay_5
        '
        Me._chkDay_5.BackColor = System.Drawing.SystemColors.Control
        Me._chkDay_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkDay_5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkDay_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDay.SetIndex(Me._chkDay_5, CType(5, Short))
        Me._chkDay_5.Location = New System.Drawing.Point(40, 242)
        Me._chkDay_5.Name = "_chkDay_5"
        Me._chkDay_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkDay_5.Size = New System.Drawing.Size(130, 33)
        Me._chkDay_5.TabIndex = 27
        Me._chkDay_5.Text = "vendredi"
        Me._chkDay_5.UseVisualStyleBackColor = False
        '
        '_chkDay_6
        '
        Me._chkDay_6.BackColor = System.Drawing.SystemColors.Control
        Me._chkDay_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkDay_6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkDay_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDay.SetIndex(Me._chkDay_6, CType(6, Short))
        Me._chkDay_6.Location = New System.Drawing.Point(40, 274)
        Me._chkDay_6.Name = "_chkDay_6"
        Me._chkDay_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkDay_6.Size = New System.Drawing.Size(123, 33)
        Me._chkDay_6.TabIndex = 32
        Me._chkDay_6.Text = "samedi"
        Me._chkDay_6.UseVisualStyleBackColor = False
        '
        '_chkDay_7
        '
        Me._chkDay_7.BackColor = System.Drawing.SystemColors.Control
        Me._chkDay_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkDay_7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkDay_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDay.SetIndex(Me._chkDay_7, CType(7, Short))
        Me._chkDay_7.Location = New System.Drawing.Point(40, 306)
        Me._chkDay_7.Name = "_chkDay_7"
        Me._chkDay_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkDay_7.Size = New System.Drawing.Size(128, 33)
        Me._chkDay_7.TabIndex = 37
        Me._chkDay_7.Text = "Dimanche"
        Me._chkDay_7.UseVisualStyleBackColor = False
        '
        'GComboPT
        '
        Me.GComboPT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboPT.BackColor = System.Drawing.SystemColors.Window
        Me.GComboPT.BoundColumn = Nothing
        Me.GComboPT.BoundText = ""
        Me.GComboPT.DSN = Nothing
        Me.GComboPT.FontSize = CType(10, Short)
        Me.GComboPT.GEnabled = True
        Me.GComboPT.ListField = Nothing
        Me.GComboPT.Location = New System.Drawing.Point(100, 72)
        Me.GComboPT.Mask = Nothing
        Me.GComboPT.MaxLength = CType(0, Short)
        Me.GComboPT.Name = "GComboPT"
        Me.GComboPT.SelectedIndex = -1
        Me.GComboPT.Size = New System.Drawing.Size(734, 25)
        Me.GComboPT.SQL = Nothing
        Me.GComboPT.TabIndex = 6
        Me.GComboPT.Tabul = True
        Me.GComboPT.TextProportion = 0.25R
        Me.GComboPT.UpperLower = True
        Me.GComboPT.VisibleText = True
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(573, 523)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(205, 27)
        Me.cmdOk.TabIndex = 42
        Me.cmdOk.Text = "&Mettre à jour le calendrier"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(784, 523)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 43
        Me.cmdCancel.Text = "&Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'fraDate
        '
        Me.fraDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraDate.BackColor = System.Drawing.SystemColors.Control
        Me.fraDate.Controls.Add(Me.mskDateDeb)
        Me.fraDate.Controls.Add(Me.mskDateEnd)
        Me.fraDate.Controls.Add(Me.lblDeb)
        Me.fraDate.Controls.Add(Me.lblEnd)
        Me.fraDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDate.Location = New System.Drawing.Point(15, 4)
        Me.fraDate.Name = "fraDate"
        Me.fraDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDate.Size = New System.Drawing.Size(849, 61)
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
        Me.mskDateDeb.Location = New System.Drawing.Point(86, 24)
        Me.mskDateDeb.Mask = "##/##/####"
        Me.mskDateDeb.MaxLength = CType(0, Short)
        Me.mskDateDeb.Name = "mskDateDeb"
        Me.mskDateDeb.PasswordChar = Nothing
        Me.mskDateDeb.PromptInclude = True
        Me.mskDateDeb.Size = New System.Drawing.Size(109, 23)
        Me.mskDateDeb.TabIndex = 2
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
        Me.mskDateEnd.Location = New System.Drawing.Point(297, 23)
        Me.mskDateEnd.Mask = "##/##/####"
        Me.mskDateEnd.MaxLength = CType(0, Short)
        Me.mskDateEnd.Name = "mskDateEnd"
        Me.mskDateEnd.PasswordChar = Nothing
        Me.mskDateEnd.PromptInclude = True
        Me.mskDateEnd.Size = New System.Drawing.Size(109, 23)
        Me.mskDateEnd.TabIndex = 4
        Me.mskDateEnd.UpperLower = True
        '
        'lblDeb
        '
        Me.lblDeb.BackColor = System.Drawing.SystemColors.Control
        Me.lblDeb.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDeb.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDeb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDeb.Location = New System.Drawing.Point(28, 27)
        Me.lblDeb.Name = "lblDeb"
        Me.lblDeb.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDeb.Size = New System.Drawing.Size(52, 17)
        Me.lblDeb.TabIndex = 1
        Me.lblDeb.Text = "lblDeb :"
        '
        'lblEnd
        '
        Me.lblEnd.BackColor = System.Drawing.SystemColors.Control
        Me.lblEnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEnd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEnd.Location = New System.Drawing.Point(257, 28)
        Me.lblEnd.Name = "lblEnd"
        Me.lblEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEnd.Size = New System.Drawing.Size(37, 17)
        Me.lblEnd.TabIndex = 3
        Me.lblEnd.Text = "lblEnd :"
        '
        '_mskStartDay_1
        '
        Me._mskStartDay_1.BackColor = System.Drawing.SystemColors.Window
        Me._mskStartDay_1.BorderStyle = CType(1, Short)
        Me._mskStartDay_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mskStartDay_1.FontBold = False
        Me._mskStartDay_1.FontSize = CType(10, Short)
        Me._mskStartDay_1.GEnabled = True
        Me._mskStartDay_1.Location = New System.Drawing.Point(333, 119)
        Me._mskStartDay_1.Mask = "##:##"
        Me._mskStartDay_1.MaxLength = CType(0, Short)
        Me._mskStartDay_1.Name = "_mskStartDay_1"
        Me._mskStartDay_1.PasswordChar = Nothing
        Me._mskStartDay_1.PromptInclude = True
        Me._mskStartDay_1.Size = New System.Drawing.Size(65, 23)
        Me._mskStartDay_1.TabIndex = 9
        Me._mskStartDay_1.UpperLower = True
        '
        '_mskEndDay_1
        '
        Me._mskEndDay_1.BackColor = System.Drawing.SystemColors.Window
        Me._mskEndDay_1.BorderStyle = CType(1, Short)
        Me._mskEndDay_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mskEndDay_1.FontBold = False
        Me._mskEndDay_1.FontSize = CType(10, Short)
        Me._mskEndDay_1.GEnabled = True
        Me._mskEndDay_1.Location = New System.Drawing.Point(560, 119)
        Me._mskEndDay_1.Mask = "##:##"
        Me._mskEndDay_1.MaxLength = CType(0, Short)
        Me._mskEndDay_1.Name = "_mskEndDay_1"
        Me._mskEndDay_1.PasswordChar = Nothing
        Me._mskEndDay_1.PromptInclude = True
        Me._mskEndDay_1.Size = New System.Drawing.Size(65, 23)
        Me._mskEndDay_1.TabIndex = 11
        Me._mskEndDay_1.UpperLower = True
        '
        '_mskStartDay_2
        '
        Me._mskStartDay_2.BackColor = System.Drawing.SystemColors.Window
        Me._mskStartDay_2.BorderStyle = CType(1, Short)
        Me._mskStartDay_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mskStartDay_2.FontBold = False
        Me._mskStartDay_2.FontSize = CType(10, Short)
        Me._mskStartDay_2.GEnabled = True
        Me._mskStartDay_2.Location = New System.Drawing.Point(333, 151)
        Me._mskStartDay_2.Mask = "##:##"
        Me._mskStartDay_2.MaxLength = CType(0, Short)
        Me._mskStartDay_2.Name = "_mskStartDay_2"
        Me._mskStartDay_2.PasswordChar = Nothing
        Me._mskStartDay_2.PromptInclude = True
        Me._mskStartDay_2.Size = New System.Drawing.Size(65, 23)
        Me._mskStartDay_2.TabIndex = 14
        Me._mskStartDay_2.UpperLower = True
        '
        '_mskEndDay_2
        '
        Me._mskEndDay_2.BackColor = System.Drawing.SystemColors.Window
        Me._mskEndDay_2.BorderStyle = CType(1, Short)
        Me._mskEndDay_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mskEndDay_2.FontBold = False
        Me._mskEndDay_2.FontSize = CType(10, Short)
        Me._mskEndDay_2.GEnabled = True
        Me._mskEndDay_2.Location = New System.Drawing.Point(560, 151)
        Me._mskEndDay_2.Mask = "##:##"
        Me._mskEndDay_2.MaxLength = CType(0, Short)
        Me._mskEndDay_2.Name = "_mskEndDay_2"
        Me._mskEndDay_2.PasswordChar = Nothing
        Me._mskEndDay_2.PromptInclude = True
        Me._mskEndDay_2.Size = New System.Drawing.Size(65, 23)
        Me._mskEndDay_2.TabIndex = 16
        Me._mskEndDay_2.UpperLower = True
        '
        '_mskStartDay_3
        '
        Me._mskStartDay_3.BackColor = System.Drawing.SystemColors.Window
        Me._mskStartDay_3.BorderStyle = CType(1, Short)
        Me._mskStartDay_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mskStartDay_3.FontBold = False
        Me._mskStartDay_3.FontSize = CType(10, Short)
        Me._mskStartDay_3.GEnabled = True
        Me._mskStartDay_3.Location = New System.Drawing.Point(333, 183)
        Me._mskStartDay_3.Mask = "##:##"
        Me._mskStartDay_3.MaxLength = CType(0, Short)
        Me._mskStartDay_3.Name = "_mskStartDay_3"
        Me._mskStartDay_3.PasswordChar = Nothing
        Me._mskStartDay_3.PromptInclude = True
        Me._mskStartDay_3.Size = New System.Drawing.Size(65, 23)
        Me._mskStartDay_3.TabIndex = 19
        Me._mskStartDay_3.UpperLower = True
        '
        '_mskEndDay_3
        '
        Me._mskEndDay_3.BackColor = System.Drawing.SystemColors.Window
        Me._mskEndDay_3.BorderStyle = CType(1, Short)
        Me._mskEndDay_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mskEndDay_3.FontBold = False
        Me._mskEndDay_3.FontSize = CType(10, Short)
        Me._mskEndDay_3.GEnabled = True
        Me._mskEndDay_3.Location = New System.Drawing.Point(560, 183)
        Me._mskEndDay_3.Mask = "##:##"
        Me._mskEndDay_3.MaxLength = CType(0, Short)
        Me._mskEndDay_3.Name = "_mskEndDay_3"
        Me._mskEndDay_3.PasswordChar = Nothing
        Me._mskEndDay_3.PromptInclude = True
        Me._mskEndDay_3.Size = New System.Drawing.Size(65, 23)
        Me._mskEndDay_3.TabIndex = 21
        Me._mskEndDay_3.UpperLower = True
        '
        '_mskStartDay_4
        '
        Me._mskStartDay_4.BackColor = System.Drawing.SystemColors.Window
        Me._mskStartDay_4.BorderStyle = CType(1, Short)
        Me._mskStartDay_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mskStartDay_4.FontBold = False
        Me._mskStartDay_4.FontSize = CType(10, Short)
        Me._mskStartDay_4.GEnabled = True
        Me._mskStartDay_4.Location = New System.Drawing.Point(333, 215)
        Me._mskStartDay_4.Mask = "##:##"
        Me._mskStartDay_4.MaxLength = CType(0, Short)
        Me._mskStartDay_4.Name = "_mskStartDay_4"
        Me._mskStartDay_4.PasswordChar = Nothing
        Me._mskStartDay_4.PromptInclude = True
        Me._mskStartDay_4.Size = New System.Drawing.Size(65, 23)
        Me._mskStartDay_4.TabIndex = 24
        Me._mskStartDay_4.UpperLower = True
        '
        '_mskEndDay_4
        '
        Me._mskEndDay_4.BackColor = System.Drawing.SystemColors.Window
        Me._mskEndDay_4.BorderStyle = CType(1, Short)
        Me._mskEndDay_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mskEndDay_4.FontBold = False
        Me._mskEndDay_4.FontSize = CType(10, Short)
        Me._mskEndDay_4.GEnabled = True
        Me._mskEndDay_4.Location = New System.Drawing.Point(560, 215)
        Me._mskEndDay_4.Mask = "##:##"
        Me._mskEndDay_4.MaxLength = CType(0, Short)
        Me._mskEndDay_4.Name = "_mskEndDay_4"
        Me._mskEndDay_4.PasswordChar = Nothing
        Me._mskEndDay_4.PromptInclude = True
        Me._mskEndDay_4.Size = New System.Drawing.Size(65, 23)
        Me._mskEndDay_4.TabIndex = 26
        Me._mskEndDay_4.UpperLower = True
        '
        '_mskStartDay_5
        '
        Me._mskStartDay_5.BackColor = System.Drawing.SystemColors.Window
        Me._mskStartDay_5.BorderStyle = CType(1, Short)
        Me._mskStartDay_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mskStartDay_5.FontBold = False
        Me._mskStartDay_5.FontSize = CType(10, Short)
        Me._mskStartDay_5.GEnabled = True
        Me._mskStartDay_5.Location = New System.Drawing.Point(333, 247)
        Me._mskStartDay_5.Mask = "##:##"
        Me._mskStartDay_5.MaxLength = CType(0, Short)
        Me._mskStartDay_5.Name = "_mskStartDay_5"
        Me._mskStartDay_5.PasswordChar = Nothing
        Me._mskStartDay_5.PromptInclude = True
        Me._mskStartDay_5.Size = New System.Drawing.Size(65, 23)
        Me._mskStartDay_5.TabIndex = 29
        Me._mskStartDay_5.UpperLower = True
        '
        '_mskEndDay_5
        '
        Me._mskEndDay_5.BackColor = System.Drawing.SystemColors.Window
        Me._mskEndDay_5.BorderStyle = CType(1, Short)
        Me._mskEndDay_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mskEndDay_5.FontBold = False
        Me._mskEndDay_5.FontSize = CType(10, Short)
        Me._mskEndDay_5.GEnabled = True
        Me._mskEndDay_5.Location = New System.Drawing.Point(560, 248)
        Me._mskEndDay_5.Mask = "##:##"
        Me._mskEndDay_5.MaxLength = CType(0, Short)
        Me._mskEndDay_5.Name = "_mskEndDay_5"
        Me._mskEndDay_5.PasswordChar = Nothing
        Me._mskEndDay_5.PromptInclude = True
        Me._mskEndDay_5.Size = New System.Drawing.Size(65, 23)
        Me._mskEndDay_5.TabIndex = 31
        Me._mskEndDay_5.UpperLower = True
        '
        '_mskStartDay_6
        '
        Me._mskStartDay_6.BackColor = System.Drawing.SystemColors.Window
        Me._mskStartDay_6.BorderStyle = CType(1, Short)
        Me._mskStartDay_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mskStartDay_6.FontBold = False
        Me._mskStartDay_6.FontSize = CType(10, Short)
        Me._mskStartDay_6.GEnabled = True
        Me._mskStartDay_6.Location = New System.Drawing.Point(333, 279)
        Me._mskStartDay_6.Mask = "##:##"
        Me._mskStartDay_6.MaxLength = CType(0, Short)
        Me._mskStartDay_6.Name = "_mskStartDay_6"
        Me._mskStartDay_6.PasswordChar = Nothing
        Me._mskStartDay_6.PromptInclude = True
        Me._mskStartDay_6.Size = New System.Drawing.Size(65, 23)
        Me._mskStartDay_6.TabIndex = 34
        Me._mskStartDay_6.UpperLower = True
        '
        '_mskEndDay_6
        '
        Me._mskEndDay_6.BackColor = System.Drawing.SystemColors.Window
        Me._mskEndDay_6.BorderStyle = CType(1, Short)
        Me._mskEndDay_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mskEndDay_6.FontBold = False
        Me._mskEndDay_6.FontSize = CType(10, Short)
        Me._mskEndDay_6.GEnabled = True
        Me._mskEndDay_6.Location = New System.Drawing.Point(560, 280)
        Me._mskEndDay_6.Mask = "##:##"
        Me._mskEndDay_6.MaxLength = CType(0, Short)
        Me._mskEndDay_6.Name = "_mskEndDay_6"
        Me._mskEndDay_6.PasswordChar = Nothing
        Me._mskEndDay_6.PromptInclude = True
        Me._mskEndDay_6.Size = New System.Drawing.Size(65, 23)
        Me._mskEndDay_6.TabIndex = 36
        Me._mskEndDay_6.UpperLower = True
        '
        '_mskStartDay_7
        '
        Me._mskStartDay_7.BackColor = System.Drawing.SystemColors.Window
        Me._mskStartDay_7.BorderStyle = CType(1, Short)
        Me._mskStartDay_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mskStartDay_7.FontBold = False
        Me._mskStartDay_7.FontSize = CType(10, Short)
        Me._mskStartDay_7.GEnabled = True
        Me._mskStartDay_7.Location = New System.Drawing.Point(333, 311)
        Me._mskStartDay_7.Mask = "##:##"
        Me._mskStartDay_7.MaxLength = CType(0, Short)
        Me._mskStartDay_7.Name = "_mskStartDay_7"
        Me._mskStartDay_7.PasswordChar = Nothing
        Me._mskStartDay_7.PromptInclude = True
        Me._mskStartDay_7.Size = New System.Drawing.Size(65, 23)
        Me._mskStartDay_7.TabIndex = 39
        Me._mskStartDay_7.UpperLower = True
        '
        '_mskEndDay_7
        '
        Me._mskEndDay_7.BackColor = System.Drawing.SystemColors.Window
        Me._mskEndDay_7.BorderStyle = CType(1, Short)
        Me._mskEndDay_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mskEndDay_7.FontBold = False
        Me._mskEndDay_7.FontSize = CType(10, Short)
        Me._mskEndDay_7.GEnabled = True
        Me._mskEndDay_7.Location = New System.Drawing.Point(560, 312)
        Me._mskEndDay_7.Mask = "##:##"
        Me._mskEndDay_7.MaxLength = CType(0, Short)
        Me._mskEndDay_7.Name = "_mskEndDay_7"
        Me._mskEndDay_7.PasswordChar = Nothing
        Me._mskEndDay_7.PromptInclude = True
        Me._mskEndDay_7.Size = New System.Drawing.Size(65, 23)
        Me._mskEndDay_7.TabIndex = 41
        Me._mskEndDay_7.UpperLower = True
        '
        'lblPeriod
        '
        Me.lblPeriod.BackColor = System.Drawing.SystemColors.Control
        Me.lblPeriod.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPeriod.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPeriod.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPeriod.Location = New System.Drawing.Point(41, 75)
        Me.lblPeriod.Name = "lblPeriod"
        Me.lblPeriod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPeriod.Size = New System.Drawing.Size(65, 17)
        Me.lblPeriod.TabIndex = 5
        Me.lblPeriod.Text = "lblPeriod :"
        '
        '_lblEndDay_7
        '
        Me._lblEndDay_7.AutoSize = True
        Me._lblEndDay_7.BackColor = System.Drawing.SystemColors.Control
        Me._lblEndDay_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblEndDay_7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblEndDay_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndDay.SetIndex(Me._lblEndDay_7, CType(7, Short))
        Me._lblEndDay_7.Location = New System.Drawing.Point(512, 317)
        Me._lblEndDay_7.Name = "_lblEndDay_7"
        Me._lblEndDay_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblEndDay_7.Size = New System.Drawing.Size(34, 16)
        Me._lblEndDay_7.TabIndex = 40
        Me._lblEndDay_7.Text = "Fin :"
        '
        '_lblStartDay_7
        '
        Me._lblStartDay_7.BackColor = System.Drawing.SystemColors.Control
        Me._lblStartDay_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStartDay_7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStartDay_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartDay.SetIndex(Me._lblStartDay_7, CType(7, Short))
        Me._lblStartDay_7.Location = New System.Drawing.Point(233, 315)
        Me._lblStartDay_7.Name = "_lblStartDay_7"
        Me._lblStartDay_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStartDay_7.Size = New System.Drawing.Size(58, 17)
        Me._lblStartDay_7.TabIndex = 38
        Me._lblStartDay_7.Text = "lblStartDay"
        '
        '_lblEndDay_6
        '
        Me._lblEndDay_6.AutoSize = True
        Me._lblEndDay_6.BackColor = System.Drawing.SystemColors.Control
        Me._lblEndDay_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblEndDay_6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblEndDay_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndDay.SetIndex(Me._lblEndDay_6, CType(6, Short))
        Me._lblEndDay_6.Location = New System.Drawing.Point(512, 285)
        Me._lblEndDay_6.Name = "_lblEndDay_6"
        Me._lblEndDay_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblEndDay_6.Size = New System.Drawing.Size(34, 16)
        Me._lblEndDay_6.TabIndex = 35
        Me._lblEndDay_6.Text = "Fin :"
        '
        '_lblStartDay_6
        '
        Me._lblStartDay_6.BackColor = System.Drawing.SystemColors.Control
        Me._lblStartDay_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStartDay_6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStartDay_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartDay.SetIndex(Me._lblStartDay_6, CType(6, Short))
        Me._lblStartDay_6.Location = New System.Drawing.Point(233, 283)
        Me._lblStartDay_6.Name = "_lblStartDay_6"
        Me._lblStartDay_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStartDay_6.Size = New System.Drawing.Size(58, 17)
        Me._lblStartDay_6.TabIndex = 33
        Me._lblStartDay_6.Text = "lblStartDay"
        '
        '_lblEndDay_5
        '
        Me._lblEndDay_5.AutoSize = True
        Me._lblEndDay_5.BackColor = System.Drawing.SystemColors.Control
        Me._lblEndDay_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblEndDay_5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblEndDay_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndDay.SetIndex(Me._lblEndDay_5, CType(5, Short))
        Me._lblEndDay_5.Location = New System.Drawing.Point(512, 252)
        Me._lblEndDay_5.Name = "_lblEndDay_5"
        Me._lblEndDay_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblEndDay_5.Size = New System.Drawing.Size(34, 16)
        Me._lblEndDay_5.TabIndex = 30
        Me._lblEndDay_5.Text = "Fin :"
        '
        '_lblStartDay_5
        '
        Me._lblStartDay_5.BackColor = System.Drawing.SystemColors.Control
        Me._lblStartDay_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStartDay_5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStartDay_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartDay.SetIndex(Me._lblStartDay_5, CType(5, Short))
        Me._lblStartDay_5.Location = New System.Drawing.Point(233, 251)
        Me._lblStartDay_5.Name = "_lblStartDay_5"
        Me._lblStartDay_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStartDay_5.Size = New System.Drawing.Size(56, 17)
        Me._lblStartDay_5.TabIndex = 28
        Me._lblStartDay_5.Text = "lblStartDay"
        '
        '_lblEndDay_4
        '
        Me._lblEndDay_4.AutoSize = True
        Me._lblEndDay_4.BackColor = System.Drawing.SystemColors.Control
        Me._lblEndDay_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblEndDay_4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblEndDay_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndDay.SetIndex(Me._lblEndDay_4, CType(4, Short))
        Me._lblEndDay_4.Location = New System.Drawing.Point(512, 220)
        Me._lblEndDay_4.Name = "_lblEndDay_4"
        Me._lblEndDay_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblEndDay_4.Size = New System.Drawing.Size(34, 16)
        Me._lblEndDay_4.TabIndex = 25
        Me._lblEndDay_4.Text = "Fin :"
        '
        '_lblStartDay_4
        '
        Me._lblStartDay_4.BackColor = System.Drawing.SystemColors.Control
        Me._lblStartDay_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStartDay_4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStartDay_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartDay.SetIndex(Me._lblStartDay_4, CType(4, Short))
        Me._lblStartDay_4.Location = New System.Drawing.Point(233, 219)
        Me._lblStartDay_4.Name = "_lblStartDay_4"
        Me._lblStartDay_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStartDay_4.Size = New System.Drawing.Size(55, 17)
        Me._lblStartDay_4.TabIndex = 23
        Me._lblStartDay_4.Text = "lblStartDay"
        '
        '_lblEndDay_3
        '
        Me._lblEndDay_3.AutoSize = True
        Me._lblEndDay_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblEndDay_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblEndDay_3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblEndDay_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndDay.SetIndex(Me._lblEndDay_3, CType(3, Short))
        Me._lblEndDay_3.Location = New System.Drawing.Point(512, 188)
        Me._lblEndDay_3.Name = "_lblEndDay_3"
        Me._lblEndDay_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblEndDay_3.Size = New System.Drawing.Size(34, 16)
        Me._lblEndDay_3.TabIndex = 20
        Me._lblEndDay_3.Text = "Fin :"
        '
        '_lblStartDay_3
        '
        Me._lblStartDay_3.BackColor = System.Drawing.SystemColors.Control
        Me._lblStartDay_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStartDay_3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStartDay_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartDay.SetIndex(Me._lblStartDay_3, CType(3, Short))
        Me._lblStartDay_3.Location = New System.Drawing.Point(233, 187)
        Me._lblStartDay_3.Name = "_lblStartDay_3"
        Me._lblStartDay_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStartDay_3.Size = New System.Drawing.Size(56, 17)
        Me._lblStartDay_3.TabIndex = 18
        Me._lblStartDay_3.Text = "lblStartDay"
        '
        '_lblEndDay_2
        '
        Me._lblEndDay_2.AutoSize = True
        Me._lblEndDay_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblEndDay_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblEndDay_2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblEndDay_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndDay.SetIndex(Me._lblEndDay_2, CType(2, Short))
        Me._lblEndDay_2.Location = New System.Drawing.Point(512, 155)
        Me._lblEndDay_2.Name = "_lblEndDay_2"
        Me._lblEndDay_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblEndDay_2.Size = New System.Drawing.Size(34, 16)
        Me._lblEndDay_2.TabIndex = 15
        Me._lblEndDay_2.Text = "Fin :"
        '
        '_lblStartDay_2
        '
        Me._lblStartDay_2.BackColor = System.Drawing.SystemColors.Control
        Me._lblStartDay_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStartDay_2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStartDay_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartDay.SetIndex(Me._lblStartDay_2, CType(2, Short))
        Me._lblStartDay_2.Location = New System.Drawing.Point(233, 155)
        Me._lblStartDay_2.Name = "_lblStartDay_2"
        Me._lblStartDay_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStartDay_2.Size = New System.Drawing.Size(53, 17)
        Me._lblStartDay_2.TabIndex = 13
        Me._lblStartDay_2.Text = "lblStartDay"
        '
        '_lblEndDay_1
        '
        Me._lblEndDay_1.AutoSize = True
        Me._lblEndDay_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblEndDay_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblEndDay_1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblEndDay_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndDay.SetIndex(Me._lblEndDay_1, CType(1, Short))
        Me._lblEndDay_1.Location = New System.Drawing.Point(512, 123)
        Me._lblEndDay_1.Name = "_lblEndDay_1"
        Me._lblEndDay_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblEndDay_1.Size = New System.Drawing.Size(34, 16)
        Me._lblEndDay_1.TabIndex = 10
        Me._lblEndDay_1.Text = "Fin :"
        '
        '_lblStartDay_1
        '
        Me._lblStartDay_1.BackColor = System.Drawing.SystemColors.Control
        Me._lblStartDay_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStartDay_1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblStartDay_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartDay.SetIndex(Me._lblStartDay_1, CType(1, Short))
        Me._lblStartDay_1.Location = New System.Drawing.Point(233, 123)
        Me._lblStartDay_1.Name = "_lblStartDay_1"
        Me._lblStartDay_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStartDay_1.Size = New System.Drawing.Size(52, 17)
        Me._lblStartDay_1.TabIndex = 8
        Me._lblStartDay_1.Text = "lblStartDay :"
        '
        'frmCalendarAutoDays
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(884, 562)
        Me.Controls.Add(Me._chkDay_1)
        Me.Controls.Add(Me._chkDay_2)
        Me.Controls.Add(Me._chkDay_3)
        Me.Controls.Add(Me._chkDay_4)
        Me.Controls.Add(Me._chkDay_5)
        Me.Controls.Add(Me._chkDay_6)
        Me.Controls.Add(Me._chkDay_7)
        Me.Controls.Add(Me.GComboPT)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.fraDate)
        Me.Controls.Add(Me._mskStartDay_1)
        Me.Controls.Add(Me._mskEndDay_1)
        Me.Controls.Add(Me._mskStartDay_2)
        Me.Controls.Add(Me._mskEndDay_2)
        Me.Controls.Add(Me._mskStartDay_3)
        Me.Controls.Add(Me._mskEndDay_3)
        Me.Controls.Add(Me._mskStartDay_4)
        Me.Controls.Add(Me._mskEndDay_4)
        Me.Controls.Add(Me._mskStartDay_5)
        Me.Controls.Add(Me._mskEndDay_5)
        Me.Controls.Add(Me._mskStartDay_6)
        Me.Controls.Add(Me._mskEndDay_6)
        Me.Controls.Add(Me._mskStartDay_7)
        Me.Controls.Add(Me._mskEndDay_7)
        Me.Controls.Add(Me.lblPeriod)
        Me.Controls.Add(Me._lblEndDay_7)
        Me.Controls.Add(Me._lblEndDay_6)
        Me.Controls.Add(Me._lblEndDay_5)
        Me.Controls.Add(Me._lblEndDay_4)
        Me.Controls.Add(Me._lblEndDay_3)
        Me.Controls.Add(Me._lblEndDay_2)
        Me.Controls.Add(Me._lblEndDay_1)
        Me.Controls.Add(Me._lblStartDay_7)
        Me.Controls.Add(Me._lblStartDay_6)
        Me.Controls.Add(Me._lblStartDay_5)
        Me.Controls.Add(Me._lblStartDay_4)
        Me.Controls.Add(Me._lblStartDay_3)
        Me.Controls.Add(Me._lblStartDay_2)
        Me.Controls.Add(Me._lblStartDay_1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCalendarAutoDays"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "frmCalendarAutoDays"
        CType(Me.GComboPT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraDate.ResumeLayout(False)
        CType(Me.mskDateDeb, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskDateEnd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mskStartDay_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mskEndDay_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mskStartDay_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mskEndDay_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mskStartDay_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mskEndDay_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mskStartDay_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mskEndDay_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mskStartDay_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mskEndDay_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mskStartDay_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mskEndDay_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mskStartDay_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mskEndDay_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkDay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblEndDay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblStartDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    'UPGRADE_NOTE: Form overrides dispose to clean up component list. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A198DF6A-9D13-4A26-BA76-3026B59D8354"'
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents _chkDay_1 As System.Windows.Forms.CheckBox
    Public WithEvents _chkDay_2 As System.Windows.Forms.CheckBox
    Public WithEvents _chkDay_3 As System.Windows.Forms.CheckBox
    Public WithEvents _chkDay_4 As System.Windows.Forms.CheckBox
    Public WithEvents _chkDay_5 As System.Windows.Forms.CheckBox
    Public WithEvents _chkDay_6 As System.Windows.Forms.CheckBox
    Public WithEvents _chkDay_7 As System.Windows.Forms.CheckBox
    Public WithEvents GComboPT As GXCombo.GCombo
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents mskDateDeb As GXMask.GMask
    Public WithEvents mskDateEnd As GXMask.GMask
    Public WithEvents lblDeb As System.Windows.Forms.Label
    Public WithEvents lblEnd As System.Windows.Forms.Label
    Public WithEvents fraDate As System.Windows.Forms.GroupBox
    Public WithEvents _mskStartDay_1 As GXMask.GMask
    Public WithEvents _mskEndDay_1 As GXMask.GMask
    Public WithEvents _mskStartDay_2 As GXMask.GMask
    Public WithEvents _mskEndDay_2 As GXMask.GMask
    Public WithEvents _mskStartDay_3 As GXMask.GMask
    Public WithEvents _mskEndDay_3 As GXMask.GMask
    Public WithEvents _mskStartDay_4 As GXMask.GMask
    Public WithEvents _mskEndDay_4 As GXMask.GMask
    Public WithEvents _mskStartDay_5 As GXMask.GMask
    Public WithEvents _mskEndDay_5 As GXMask.GMask
    Public WithEvents _mskStartDay_6 As GXMask.GMask
    Public WithEvents _mskEndDay_6 As GXMask.GMask
    Public WithEvents _mskStartDay_7 As GXMask.GMask
    Public WithEvents _mskEndDay_7 As GXMask.GMask
    Public WithEvents lblPeriod As System.Windows.Forms.Label
    Public WithEvents _lblEndDay_7 As System.Windows.Forms.Label
    Public WithEvents _lblStartDay_7 As System.Windows.Forms.Label
    Public WithEvents _lblEndDay_6 As System.Windows.Forms.Label
    Public WithEvents _lblStartDay_6 As System.Windows.Forms.Label
    Public WithEvents _lblEndDay_5 As System.Windows.Forms.Label
    Public WithEvents _lblStartDay_5 As System.Windows.Forms.Label
    Public WithEvents _lblEndDay_4 As System.Windows.Forms.Label
    Public WithEvents _lblStartDay_4 As System.Windows.Forms.Label
    Public WithEvents _lblEndDay_3 As System.Windows.Forms.Label
    Public WithEvents _lblStartDay_3 As System.Windows.Forms.Label
    Public WithEvents _lblEndDay_2 As System.Windows.Forms.Label
    Public WithEvents _lblStartDay_2 As System.Windows.Forms.Label
    Public WithEvents _lblEndDay_1 As System.Windows.Forms.Label
    Public WithEvents _lblStartDay_1 As System.Windows.Forms.Label
    Public WithEvents chkDay As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
    Public WithEvents lblEndDay As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents lblStartDay As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
#End Region
End Class
