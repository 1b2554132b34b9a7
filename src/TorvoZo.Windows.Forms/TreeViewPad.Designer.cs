namespace TorvoZo.Windows.Forms
{
  partial class TreeViewPad
  {
    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components;

    #region Component Designer generated code

    /// <summary>
    /// Required method for Designer support.
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TreeViewPad));
      this.buttonCheck = new NoActivationActionButton();
      this.timerClick = new System.Windows.Forms.Timer(this.components);
      this.buttonToggleNode = new NoActivationActionButton();
      this.buttonScrollLeft = new NoActivationActionButton();
      this.buttonScrollRight = new NoActivationActionButton();
      this.buttonScrollDown = new NoActivationActionButton();
      this.buttonScrollUp = new NoActivationActionButton();
      this.SuspendLayout();
      // 
      // buttonCheck
      // 
      this.buttonCheck.AutoCloseDropDown = true;
      this.buttonCheck.BackColor = System.Drawing.Color.FromArgb(96, 106, 116);
      this.buttonCheck.ForeColor = System.Drawing.Color.Black;
      this.buttonCheck.Location = new System.Drawing.Point(0, 240);
      this.buttonCheck.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonCheck.Name = "buttonCheck";
      this.buttonCheck.Size = new System.Drawing.Size(48, 48);
      this.buttonCheck.TabIndex = 99;
      this.buttonCheck.UseVisualStyleBackColor = true;
      // 
      // timerClick
      // 
      this.timerClick.Interval = 300;
      // 
      // buttonToggleNode
      // 
      this.buttonToggleNode.AutoCloseDropDown = true;
      this.buttonToggleNode.BackColor = System.Drawing.Color.FromArgb(96, 106, 116);
      this.buttonToggleNode.ForeColor = System.Drawing.Color.Black;
      this.buttonToggleNode.Location = new System.Drawing.Point(0, 192);
      this.buttonToggleNode.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonToggleNode.Name = "buttonToggleNode";
      this.buttonToggleNode.Size = new System.Drawing.Size(48, 48);
      this.buttonToggleNode.TabIndex = 100;
      this.buttonToggleNode.UseVisualStyleBackColor = true;
      // 
      // buttonScrollLeft
      // 
      this.buttonScrollLeft.AutoCloseDropDown = true;
      this.buttonScrollLeft.BackColor = System.Drawing.Color.FromArgb(96, 106, 116);
      this.buttonScrollLeft.ForeColor = System.Drawing.Color.Black;
      this.buttonScrollLeft.Image = ((System.Drawing.Image)(resources.GetObject("buttonScrollLeft.Image")));
      this.buttonScrollLeft.Location = new System.Drawing.Point(0, 144);
      this.buttonScrollLeft.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonScrollLeft.Name = "buttonScrollLeft";
      this.buttonScrollLeft.Size = new System.Drawing.Size(48, 48);
      this.buttonScrollLeft.TabIndex = 109;
      this.buttonScrollLeft.UseVisualStyleBackColor = true;
      // 
      // buttonScrollRight
      // 
      this.buttonScrollRight.AutoCloseDropDown = true;
      this.buttonScrollRight.BackColor = System.Drawing.Color.FromArgb(96, 106, 116);
      this.buttonScrollRight.ForeColor = System.Drawing.Color.Black;
      this.buttonScrollRight.Image = ((System.Drawing.Image)(resources.GetObject("buttonScrollRight.Image")));
      this.buttonScrollRight.Location = new System.Drawing.Point(0, 96);
      this.buttonScrollRight.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonScrollRight.Name = "buttonScrollRight";
      this.buttonScrollRight.Size = new System.Drawing.Size(48, 48);
      this.buttonScrollRight.TabIndex = 108;
      this.buttonScrollRight.UseVisualStyleBackColor = true;
      // 
      // buttonScrollDown
      // 
      this.buttonScrollDown.AutoCloseDropDown = true;
      this.buttonScrollDown.BackColor = System.Drawing.Color.FromArgb(96, 106, 116);
      this.buttonScrollDown.ForeColor = System.Drawing.Color.Black;
      this.buttonScrollDown.Image = ((System.Drawing.Image)(resources.GetObject("buttonScrollDown.Image")));
      this.buttonScrollDown.Location = new System.Drawing.Point(0, 48);
      this.buttonScrollDown.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonScrollDown.Name = "buttonScrollDown";
      this.buttonScrollDown.Size = new System.Drawing.Size(48, 48);
      this.buttonScrollDown.TabIndex = 106;
      this.buttonScrollDown.UseVisualStyleBackColor = true;
      // 
      // buttonScrollUp
      // 
      this.buttonScrollUp.AutoCloseDropDown = true;
      this.buttonScrollUp.BackColor = System.Drawing.Color.FromArgb(96, 106, 116);
      this.buttonScrollUp.ForeColor = System.Drawing.Color.Black;
      this.buttonScrollUp.Image = ((System.Drawing.Image)(resources.GetObject("buttonScrollUp.Image")));
      this.buttonScrollUp.Location = new System.Drawing.Point(0, 0);
      this.buttonScrollUp.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonScrollUp.Name = "buttonScrollUp";
      this.buttonScrollUp.Size = new System.Drawing.Size(48, 48);
      this.buttonScrollUp.TabIndex = 107;
      this.buttonScrollUp.UseVisualStyleBackColor = true;
      // 
      // TreeViewPad
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
      this.Controls.Add(this.buttonCheck);
      this.Controls.Add(this.buttonToggleNode);
      this.Controls.Add(this.buttonScrollLeft);
      this.Controls.Add(this.buttonScrollRight);
      this.Controls.Add(this.buttonScrollDown);
      this.Controls.Add(this.buttonScrollUp);
      this.Name = "TreeViewPad";
      this.Size = new System.Drawing.Size(48, 288);
      this.ResumeLayout(false);
    }

    #endregion

    private NoActivationActionButton buttonCheck;
    private System.Windows.Forms.Timer timerClick;
    private NoActivationActionButton buttonToggleNode;
    private NoActivationActionButton buttonScrollLeft;
    private NoActivationActionButton buttonScrollRight;
    private NoActivationActionButton buttonScrollDown;
    private NoActivationActionButton buttonScrollUp;
  }
}
