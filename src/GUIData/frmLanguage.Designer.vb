<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmLanguage
#Region "Code généré par le Concepteur Windows Form "
	Inherits System.Windows.Forms.Form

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

	'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
	'Elle peut être modifiée à l'aide du Concepteur Windows Form.
	'Ne la modifiez pas à l'aide de l'éditeur de code.
    Public WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents ListViewLang As System.Windows.Forms.ListView
	Friend WithEvents ImageListLang As System.Windows.Forms.ImageList
    Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public ToolTip1 As System.Windows.Forms.ToolTip
	'NOTE : le composant suivant est requis par le Concepteur Windows Form
	'Il peut être modifié à l'aide du Concepteur Windows Form.
	'Ne le modifiez pas à l'aide de l'éditeur de code.
    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLanguage))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.ListViewLang = New System.Windows.Forms.ListView
        Me.ImageListLang = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(105, 164)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(191, 164)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'ListViewLang
        '
        Me.ListViewLang.FullRowSelect = True
        Me.ListViewLang.Location = New System.Drawing.Point(2, 2)
        Me.ListViewLang.MultiSelect = False
        Me.ListViewLang.Name = "ListViewLang"
        Me.ListViewLang.Size = New System.Drawing.Size(269, 156)
        Me.ListViewLang.SmallImageList = Me.ImageListLang
        Me.ListViewLang.TabIndex = 0
        Me.ListViewLang.UseCompatibleStateImageBehavior = False
        '
        'ImageListLang
        '
        Me.ImageListLang.ImageStream = CType(resources.GetObject("ImageListLang.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListLang.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListLang.Images.SetKeyName(0, "flag_france.png")
        Me.ImageListLang.Images.SetKeyName(1, "flag_spain.png")
        Me.ImageListLang.Images.SetKeyName(2, "flag_great_britain.png")
        Me.ImageListLang.Images.SetKeyName(3, "flag_germany.png")
        Me.ImageListLang.Images.SetKeyName(4, "flag_italy.png")
        Me.ImageListLang.Images.SetKeyName(5, "flag_netherlands.png")
        Me.ImageListLang.Images.SetKeyName(6, "flag_portugal.png")
        Me.ImageListLang.Images.SetKeyName(7, "flag_denmark.png")
        '
        'frmLanguage
        '
        Me.AcceptButton = Me.cmdOK
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(273, 195)
        Me.Controls.Add(Me.ListViewLang)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(5, 24)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLanguage"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmLanguage"
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
