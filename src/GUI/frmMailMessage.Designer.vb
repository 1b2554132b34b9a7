<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMailMessage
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMailMessage))
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.txtFrom = New System.Windows.Forms.TextBox()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.txtTo = New System.Windows.Forms.TextBox()
        Me.lblCC = New System.Windows.Forms.Label()
        Me.txtCC = New System.Windows.Forms.TextBox()
        Me.lblBCC = New System.Windows.Forms.Label()
        Me.txtBCC = New System.Windows.Forms.TextBox()
        Me.lblAttach = New System.Windows.Forms.Label()
        Me.txtAttachment = New System.Windows.Forms.TextBox()
        Me.lblSubject = New System.Windows.Forms.Label()
        Me.txtSubject = New System.Windows.Forms.TextBox()
        Me.lblBody = New System.Windows.Forms.Label()
        Me.txtBody = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmbUser = New System.Windows.Forms.ComboBox()
        Me.cmdAddTo = New System.Windows.Forms.Button()
        Me.cmdAddCC = New System.Windows.Forms.Button()
        Me.cmdAddBCC = New System.Windows.Forms.Button()
        Me.chkDeliveryNotification = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(13, 12)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(294, 16)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "Votre message est près avec les éléments suivant"
        '
        'txtFrom
        '
        Me.txtFrom.Location = New System.Drawing.Point(104, 39)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(274, 23)
        Me.txtFrom.TabIndex = 1
        '
        'lblFrom
        '
        Me.lblFrom.AutoSize = True
        Me.lblFrom.Location = New System.Drawing.Point(13, 42)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(43, 16)
        Me.lblFrom.TabIndex = 2
        Me.lblFrom.Text = "From:"
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.Location = New System.Drawing.Point(13, 77)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(28, 16)
        Me.lblTo.TabIndex = 3
        Me.lblTo.Text = "To:"
        '
        'txtTo
        '
        Me.txtTo.Location = New System.Drawing.Point(104, 74)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(454, 23)
        Me.txtTo.TabIndex = 4
        '
        'lblCC
        '
        Me.lblCC.AutoSize = True
        Me.lblCC.Location = New System.Drawing.Point(13, 114)
        Me.lblCC.Name = "lblCC"
        Me.lblCC.Size = New System.Drawing.Size(29, 16)
        Me.lblCC.TabIndex = 5
        Me.lblCC.Text = "CC:"
        '
        'txtCC
        '
        Me.txtCC.Location = New System.Drawing.Point(104, 111)
        Me.txtCC.Name = "txtCC"
        Me.txtCC.Size = New System.Drawing.Size(454, 23)
        Me.txtCC.TabIndex = 6
        '
        'lblBCC
        '
        Me.lblBCC.AutoSize = True
        Me.lblBCC.Location = New System.Drawing.Point(13, 152)
        Me.lblBCC.Name = "lblBCC"
        Me.lblBCC.Size = New System.Drawing.Size(36, 16)
        Me.lblBCC.TabIndex = 7
        Me.lblBCC.Text = "BCC:"
        '
        'txtBCC
        '
        Me.txtBCC.Location = New System.Drawing.Point(104, 149)
        Me.txtBCC.Name = "txtBCC"
        Me.txtBCC.Size = New System.Drawing.Size(454, 23)
        Me.txtBCC.TabIndex = 8
        '
        'lblAttach
        '
        Me.lblAttach.AutoSize = True
        Me.lblAttach.Location = New System.Drawing.Point(13, 191)
        Me.lblAttach.Name = "lblAttach"
        Me.lblAttach.Size = New System.Drawing.Size(85, 16)
        Me.lblAttach.TabIndex = 9
        Me.lblAttach.Text = "Attachement:"
        '
        'txtAttachment
        '
        Me.txtAttachment.Location = New System.Drawing.Point(104, 188)
        Me.txtAttachment.Name = "txtAttachment"
        Me.txtAttachment.Size = New System.Drawing.Size(454, 23)
        Me.txtAttachment.TabIndex = 10
        '
        'lblSubject
        '
        Me.lblSubject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSubject.AutoSize = True
        Me.lblSubject.Location = New System.Drawing.Point(13, 229)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Size = New System.Drawing.Size(56, 16)
        Me.lblSubject.TabIndex = 11
        Me.lblSubject.Text = "Subject:"
        '
        'txtSubject
        '
        Me.txtSubject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSubject.Location = New System.Drawing.Point(104, 226)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(770, 23)
        Me.txtSubject.TabIndex = 12
        '
        'lblBody
        '
        Me.lblBody.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBody.AutoSize = True
        Me.lblBody.Location = New System.Drawing.Point(13, 272)
        Me.lblBody.Name = "lblBody"
        Me.lblBody.Size = New System.Drawing.Size(63, 16)
        Me.lblBody.TabIndex = 13
        Me.lblBody.Text = "Message:"
        '
        'txtBody
        '
        Me.txtBody.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBody.Location = New System.Drawing.Point(104, 269)
        Me.txtBody.Multiline = True
        Me.txtBody.Name = "txtBody"
        Me.txtBody.Size = New System.Drawing.Size(770, 226)
        Me.txtBody.TabIndex = 14
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(799, 501)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(718, 501)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 16
        Me.cmdOK.Text = "Send"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmbUser
        '
        Me.cmbUser.FormattingEnabled = True
        Me.cmbUser.Location = New System.Drawing.Point(638, 73)
        Me.cmbUser.Name = "cmbUser"
        Me.cmbUser.Size = New System.Drawing.Size(236, 24)
        Me.cmbUser.TabIndex = 17
        '
        'cmdAddTo
        '
        Me.cmdAddTo.Location = New System.Drawing.Point(573, 74)
        Me.cmdAddTo.Name = "cmdAddTo"
        Me.cmdAddTo.Size = New System.Drawing.Size(46, 23)
        Me.cmdAddTo.TabIndex = 18
        Me.cmdAddTo.Text = "<=="
        Me.cmdAddTo.UseVisualStyleBackColor = True
        '
        'cmdAddCC
        '
        Me.cmdAddCC.Location = New System.Drawing.Point(573, 111)
        Me.cmdAddCC.Name = "cmdAddCC"
        Me.cmdAddCC.Size = New System.Drawing.Size(46, 23)
        Me.cmdAddCC.TabIndex = 19
        Me.cmdAddCC.Text = "<=="
        Me.cmdAddCC.UseVisualStyleBackColor = True
        '
        'cmdAddBCC
        '
        Me.cmdAddBCC.Location = New System.Drawing.Point(573, 149)
        Me.cmdAddBCC.Name = "cmdAddBCC"
        Me.cmdAddBCC.Size = New System.Drawing.Size(46, 23)
        Me.cmdAddBCC.TabIndex = 20
        Me.cmdAddBCC.Text = "<=="
        Me.cmdAddBCC.UseVisualStyleBackColor = True
        '
        'chkDeliveryNotification
        '
        Me.chkDeliveryNotification.AutoSize = True
        Me.chkDeliveryNotification.Location = New System.Drawing.Point(531, 12)
        Me.chkDeliveryNotification.Name = "chkDeliveryNotification"
        Me.chkDeliveryNotification.Size = New System.Drawing.Size(142, 20)
        Me.chkDeliveryNotification.TabIndex = 21
        Me.chkDeliveryNotification.Text = "Accusé de reception"
        Me.chkDeliveryNotification.UseVisualStyleBackColor = True
        Me.chkDeliveryNotification.Visible = False
        '
        'frmMailMessage
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(886, 536)
        Me.Controls.Add(Me.chkDeliveryNotification)
        Me.Controls.Add(Me.cmdAddBCC)
        Me.Controls.Add(Me.cmdAddCC)
        Me.Controls.Add(Me.cmdAddTo)
        Me.Controls.Add(Me.cmbUser)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.txtBody)
        Me.Controls.Add(Me.lblBody)
        Me.Controls.Add(Me.txtSubject)
        Me.Controls.Add(Me.lblSubject)
        Me.Controls.Add(Me.txtAttachment)
        Me.Controls.Add(Me.lblAttach)
        Me.Controls.Add(Me.txtBCC)
        Me.Controls.Add(Me.lblBCC)
        Me.Controls.Add(Me.txtCC)
        Me.Controls.Add(Me.lblCC)
        Me.Controls.Add(Me.txtTo)
        Me.Controls.Add(Me.lblTo)
        Me.Controls.Add(Me.lblFrom)
        Me.Controls.Add(Me.txtFrom)
        Me.Controls.Add(Me.lblInfo)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "frmMailMessage"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMailMessage"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents txtFrom As System.Windows.Forms.TextBox
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents txtTo As System.Windows.Forms.TextBox
    Friend WithEvents lblCC As System.Windows.Forms.Label
    Friend WithEvents txtCC As System.Windows.Forms.TextBox
    Friend WithEvents lblBCC As System.Windows.Forms.Label
    Friend WithEvents txtBCC As System.Windows.Forms.TextBox
    Friend WithEvents lblAttach As System.Windows.Forms.Label
    Friend WithEvents txtAttachment As System.Windows.Forms.TextBox
    Friend WithEvents lblSubject As System.Windows.Forms.Label
    Friend WithEvents txtSubject As System.Windows.Forms.TextBox
    Friend WithEvents lblBody As System.Windows.Forms.Label
    Friend WithEvents txtBody As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmbUser As System.Windows.Forms.ComboBox
    Friend WithEvents cmdAddTo As System.Windows.Forms.Button
    Friend WithEvents cmdAddCC As System.Windows.Forms.Button
    Friend WithEvents cmdAddBCC As System.Windows.Forms.Button
    Friend WithEvents chkDeliveryNotification As System.Windows.Forms.CheckBox
End Class
