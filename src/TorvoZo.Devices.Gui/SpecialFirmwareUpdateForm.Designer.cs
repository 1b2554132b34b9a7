using System;
using System.Windows.Forms;

namespace TorvoZo.Devices.Gui
{
   public partial class SpecialFirmwareUpdateForm
   {
      ///<summary>
      /// Required designer variable.
      ///</summary>
      private System.ComponentModel.IContainer components;
      /// <summary>
      /// Clean up any resources being used.
      /// </summary>
      /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
      protected override void Dispose(bool disposing)
      {
         if (disposing && (components != null))
         {
            components.Dispose();
         }
         base.Dispose(disposing);
      }
      #region Windows Form Designer generated code
      /// <summary>
      /// Required method for Designer support - do not modify
      /// the contents of this method with the code editor.
      /// </summary>
      private void InitializeComponent()
      {
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SpecialFirmwareUpdateForm));
         this.progressBarUpdate = new System.Windows.Forms.ProgressBar();
         this.lblHint = new System.Windows.Forms.Label();
         this.lblHeader = new System.Windows.Forms.Label();
         this.SuspendLayout();
         // 
         // progressBarUpdate
         // 
         resources.ApplyResources(this.progressBarUpdate, "progressBarUpdate");
         this.progressBarUpdate.Name = "progressBarUpdate";
         this.progressBarUpdate.Step = 1;
         // 
         // lblHint
         // 
         resources.ApplyResources(this.lblHint, "lblHint");
         this.lblHint.Name = "lblHint";
         // 
         // lblHeader
         // 
         resources.ApplyResources(this.lblHeader, "lblHeader");
         this.lblHeader.Name = "lblHeader";
         // 
         // SpecialFirmwareUpdateForm
         // 
         resources.ApplyResources(this, "$this");
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
         this.ControlBox = false;
         this.Controls.Add(this.lblHeader);
         this.Controls.Add(this.lblHint);
         this.Controls.Add(this.progressBarUpdate);
         this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
         this.MaximizeBox = false;
         this.MinimizeBox = false;
         this.Name = "SpecialFirmwareUpdateForm";
         this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
         this.Shown += new System.EventHandler(this.SpecialFirmwareUpdateForm_Shown);
         this.ResumeLayout(false);
      }
      #endregion
      private ProgressBar progressBarUpdate;
      private Label lblHint;
      private Label lblHeader;
   }
}
