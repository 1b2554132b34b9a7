namespace Torvozo.PresentationLayer
{
  partial class FormEMailConfiguration
  {
    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    ///<summary>
    /// Initializes the components.
    ///</summary>
    private void InitializeComponent()
    {
      this.textBoxShipper = new System.Windows.Forms.TextBox();
      this.labelShipper = new System.Windows.Forms.Label();
      this.labelSMTPServer = new System.Windows.Forms.Label();
      this.labelSMTPPortNumber = new System.Windows.Forms.Label();
      this.labelLogin = new System.Windows.Forms.Label();
      this.labelPassword = new System.Windows.Forms.Label();
      this.textBoxSMTPServer = new System.Windows.Forms.TextBox();
      this.textBoxLogin = new System.Windows.Forms.TextBox();
      this.textBoxPassword = new System.Windows.Forms.TextBox();
      this.maskedTextBoxSMTPPortNumber = new System.Windows.Forms.MaskedTextBox();
      this.checkBoxUseSSLEncryption = new System.Windows.Forms.CheckBox();
      this.labelFeedbackEMailAddress = new System.Windows.Forms.Label();
      this.textBoxFeedbackEMailAddress = new System.Windows.Forms.TextBox();
      this.groupBoxServer = new System.Windows.Forms.GroupBox();
      this.labelEncryption = new System.Windows.Forms.Label();
      this.groupBoxAddressee = new System.Windows.Forms.GroupBox();
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
      this.panelHeader.SuspendLayout();
      this.panelMain.SuspendLayout();
      this.panelUserControl.SuspendLayout();
      this.groupBoxServer.SuspendLayout();
      this.groupBoxAddressee.SuspendLayout();
      this.SuspendLayout();
      // 
      // panelHeader
      // 
      this.panelHeader.Size = new System.Drawing.Size(592, 26);
      // 
      // panelMain
      // 
      this.panelMain.Size = new System.Drawing.Size(592, 301);
      this.panelHeader.TabIndex = 0;
      // 
      // panelUserControl
      // 
      this.panelUserControl.Controls.Add(this.groupBoxAddressee);
      this.panelUserControl.Controls.Add(this.groupBoxServer);
      // 
      // textBoxShipper
      // 
      this.textBoxShipper.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.textBoxShipper.Location = new System.Drawing.Point(180, 20);
      this.textBoxShipper.Name = "textBoxShipper";
      this.textBoxShipper.Size = new System.Drawing.Size(400, 21);
      this.textBoxShipper.TabIndex = 1;
      this.textBoxShipper.TextChanged += new System.EventHandler(this.textBoxShipper_TextChanged);
      // 
      // labelShipper
      // 
      this.labelShipper.AutoSize = true;
      this.labelShipper.Location = new System.Drawing.Point(9, 23);
      this.labelShipper.Name = "labelShipper";
      this.labelShipper.Size = new System.Drawing.Size(85, 13);
      this.labelShipper.TabIndex = 0;
      this.labelShipper.Text = "Default Shipper:";
      // 
      // labelSMTPServer
      // 
      this.labelSMTPServer.AutoSize = true;
      this.labelSMTPServer.Location = new System.Drawing.Point(9, 50);
      this.labelSMTPServer.Name = "labelSMTPServer";
      this.labelSMTPServer.Size = new System.Drawing.Size(114, 13);
      this.labelSMTPServer.TabIndex = 2;
      this.labelSMTPServer.Text = "SMTP Server Address:";
      // 
      // labelSMTPPortNumber
      // 
      this.labelSMTPPortNumber.AutoSize = true;
      this.labelSMTPPortNumber.Location = new System.Drawing.Point(9, 77);
      this.labelSMTPPortNumber.Name = "labelSMTPPortNumber";
      this.labelSMTPPortNumber.Size = new System.Drawing.Size(60, 13);
      this.labelSMTPPortNumber.TabIndex = 4;
      this.labelSMTPPortNumber.Text = "SMTP Port:";
      // 
      // labelLogin
      // 
      this.labelLogin.AutoSize = true;
      this.labelLogin.Location = new System.Drawing.Point(9, 104);
      this.labelLogin.Name = "labelLogin";
      this.labelLogin.Size = new System.Drawing.Size(36, 13);
      this.labelLogin.TabIndex = 6;
      this.labelLogin.Text = "Login:";
      // 
      // labelPassword
      // 
      this.labelPassword.AutoSize = true;
      this.labelPassword.Location = new System.Drawing.Point(9, 131);
      this.labelPassword.Name = "labelPassword";
      this.labelPassword.Size = new System.Drawing.Size(57, 13);
      this.labelPassword.TabIndex = 8;
      this.labelPassword.Text = "Password:";
      // 
      // textBoxSMTPServer
      // 
      this.textBoxSMTPServer.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.textBoxSMTPServer.Location = new System.Drawing.Point(180, 47);
      this.textBoxSMTPServer.Name = "textBoxSMTPServer";
      this.textBoxSMTPServer.Size = new System.Drawing.Size(400, 21);
      this.textBoxSMTPServer.TabIndex = 3;
      this.textBoxSMTPServer.TextChanged += new System.EventHandler(this.textBoxSMTPServer_TextChanged);
      // 
      // textBoxLogin
      // 
      this.textBoxLogin.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.textBoxLogin.Location = new System.Drawing.Point(180, 101);
      this.textBoxLogin.Name = "textBoxLogin";
      this.textBoxLogin.Size = new System.Drawing.Size(400, 21);
      this.textBoxLogin.TabIndex = 7;
      this.textBoxLogin.TextChanged += new System.EventHandler(this.textBoxLogin_TextChanged);
      // 
      // textBoxPassword
      // 
      this.textBoxPassword.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.textBoxPassword.Location = new System.Drawing.Point(180, 128);
      this.textBoxPassword.Name = "textBoxPassword";
      this.textBoxPassword.Size = new System.Drawing.Size(400, 21);
      this.textBoxPassword.TabIndex = 9;
      this.textBoxPassword.UseSystemPasswordChar = true;
      this.textBoxPassword.TextChanged += new System.EventHandler(this.textBoxPassword_TextChanged);
      // 
      // maskedTextBoxSMTPPortNumber
      // 
      this.maskedTextBoxSMTPPortNumber.Culture = new System.Globalization.CultureInfo("fr-FR");
      this.maskedTextBoxSMTPPortNumber.Location = new System.Drawing.Point(180, 74);
      this.maskedTextBoxSMTPPortNumber.Mask = "00000";
      this.maskedTextBoxSMTPPortNumber.Name = "maskedTextBoxSMTPPortNumber";
      this.maskedTextBoxSMTPPortNumber.PromptChar = ' ';
      this.maskedTextBoxSMTPPortNumber.Size = new System.Drawing.Size(83, 21);
      this.maskedTextBoxSMTPPortNumber.TabIndex = 5;
      this.maskedTextBoxSMTPPortNumber.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals;
      this.maskedTextBoxSMTPPortNumber.TextChanged += new System.EventHandler(this.maskedTextBoxSMTPPortNumber_TextChanged);
      // 
      // checkBoxUseSSLEncryption
      // 
      this.checkBoxUseSSLEncryption.AutoSize = true;
      this.checkBoxUseSSLEncryption.Location = new System.Drawing.Point(180, 155);
      this.checkBoxUseSSLEncryption.Name = "checkBoxUseSSLEncryption";
      this.checkBoxUseSSLEncryption.Size = new System.Drawing.Size(121, 17);
      this.checkBoxUseSSLEncryption.TabIndex = 11;
      this.checkBoxUseSSLEncryption.Text = "Use SSL Encryption";
      this.checkBoxUseSSLEncryption.UseVisualStyleBackColor = true;
      this.checkBoxUseSSLEncryption.CheckedChanged += new System.EventHandler(this.checkBoxUseSSLEncryption_CheckedChanged);
      // 
      // labelFeedbackEMailAddress
      // 
      this.labelFeedbackEMailAddress.AutoSize = true;
      this.labelFeedbackEMailAddress.Location = new System.Drawing.Point(9, 23);
      this.labelFeedbackEMailAddress.Name = "labelFeedbackEMailAddress";
      this.labelFeedbackEMailAddress.Size = new System.Drawing.Size(88, 13);
      this.labelFeedbackEMailAddress.TabIndex = 0;
      this.labelFeedbackEMailAddress.Text = "FeedBack e-mail:";
      // 
      // textBoxFeedbackEMailAddress
      // 
      this.textBoxFeedbackEMailAddress.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.textBoxFeedbackEMailAddress.Location = new System.Drawing.Point(176, 20);
      this.textBoxFeedbackEMailAddress.Name = "textBoxFeedbackEMailAddress";
      this.textBoxFeedbackEMailAddress.Size = new System.Drawing.Size(404, 21);
      this.textBoxFeedbackEMailAddress.TabIndex = 1;
      this.textBoxFeedbackEMailAddress.TextChanged += new System.EventHandler(this.textBoxFeedbackEMailAddress_TextChanged);
      // 
      // groupBoxServer
      // 
      this.groupBoxServer.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.groupBoxServer.Controls.Add(this.labelEncryption);
      this.groupBoxServer.Controls.Add(this.textBoxShipper);
      this.groupBoxServer.Controls.Add(this.labelShipper);
      this.groupBoxServer.Controls.Add(this.labelSMTPServer);
      this.groupBoxServer.Controls.Add(this.checkBoxUseSSLEncryption);
      this.groupBoxServer.Controls.Add(this.labelSMTPPortNumber);
      this.groupBoxServer.Controls.Add(this.maskedTextBoxSMTPPortNumber);
      this.groupBoxServer.Controls.Add(this.labelLogin);
      this.groupBoxServer.Controls.Add(this.textBoxPassword);
      this.groupBoxServer.Controls.Add(this.labelPassword);
      this.groupBoxServer.Controls.Add(this.textBoxLogin);
      this.groupBoxServer.Controls.Add(this.textBoxSMTPServer);
      this.groupBoxServer.Location = new System.Drawing.Point(3, 6);
      this.groupBoxServer.Name = "groupBoxServer";
      this.groupBoxServer.Size = new System.Drawing.Size(586, 180);
      this.groupBoxServer.TabIndex = 0;
      this.groupBoxServer.TabStop = false;
      this.groupBoxServer.Text = "EMailServer";
      // 
      // labelEncryption
      // 
      this.labelEncryption.AutoSize = true;
      this.labelEncryption.Location = new System.Drawing.Point(9, 156);
      this.labelEncryption.Name = "labelEncryption";
      this.labelEncryption.Size = new System.Drawing.Size(62, 13);
      this.labelEncryption.TabIndex = 10;
      this.labelEncryption.Text = "Encryption:";
      // 
      // groupBoxAddressee
      // 
      this.groupBoxAddressee.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.groupBoxAddressee.Controls.Add(this.labelFeedbackEMailAddress);
      this.groupBoxAddressee.Controls.Add(this.textBoxFeedbackEMailAddress);
      this.groupBoxAddressee.Location = new System.Drawing.Point(3, 192);
      this.groupBoxAddressee.Name = "groupBoxAddressee";
      this.groupBoxAddressee.Size = new System.Drawing.Size(586, 49);
      this.groupBoxAddressee.TabIndex = 1;
      this.groupBoxAddressee.TabStop = false;
      this.groupBoxAddressee.Text = "Addressee";
      // 
      // FormEMailConfiguration
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
      this.ClientSize = new System.Drawing.Size(592, 366);
      this.Name = "FormEMailConfiguration";
      this.Text = "FormEMailConfiguration";
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
      this.panelHeader.ResumeLayout(false);
      this.panelHeader.PerformLayout();
      this.panelMain.ResumeLayout(false);
      this.panelUserControl.ResumeLayout(false);
      this.groupBoxServer.ResumeLayout(false);
      this.groupBoxServer.PerformLayout();
      this.groupBoxAddressee.ResumeLayout(false);
      this.groupBoxAddressee.PerformLayout();
      this.ResumeLayout(false);
      this.PerformLayout();

    }

    private System.Windows.Forms.TextBox textBoxShipper;
    private System.Windows.Forms.Label labelShipper;
    private System.Windows.Forms.Label labelSMTPServer;
    private System.Windows.Forms.TextBox textBoxPassword;
    private System.Windows.Forms.TextBox textBoxLogin;
    private System.Windows.Forms.TextBox textBoxSMTPServer;
    private System.Windows.Forms.Label labelPassword;
    private System.Windows.Forms.Label labelLogin;
    private System.Windows.Forms.Label labelSMTPPortNumber;
    private System.Windows.Forms.MaskedTextBox maskedTextBoxSMTPPortNumber;
    private System.Windows.Forms.CheckBox checkBoxUseSSLEncryption;
    private System.Windows.Forms.Label labelFeedbackEMailAddress;
    private System.Windows.Forms.TextBox textBoxFeedbackEMailAddress;
    private System.Windows.Forms.GroupBox groupBoxAddressee;
    private System.Windows.Forms.GroupBox groupBoxServer;
    private System.Windows.Forms.Label labelEncryption;
  }
}
