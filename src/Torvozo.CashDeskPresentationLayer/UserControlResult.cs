/*
 * Shows one search result: a link holding the row's Name column and a label holding its
 * Description column, and it raises LinkLabelClick when the link is clicked. Whenever the link
 * label resizes, the description is moved directly under it and the control's height is refitted
 * to both labels plus 10 pixels.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    internal class UserControlResult : UserControl
    {
        private DataRow _resultDataRow;

        public UserControlResult()
        {
            InitializeComponent();
            // Fits the height once before any DataRow is assigned. Later refits come from the
            // link's Resize event, as AutoSize reacts to new text.
            linkLabel_Resize(linkLabel, EventArgs.Empty);
        }

        public DataRow ResultDataRow
        {
            get
            {
                return _resultDataRow;
            }
            set
            {
                if (ResultDataRow != value)
                {
                    _resultDataRow = value;
                    // The row must have columns named "Name" and "Description". A null row clears
                    // both labels, and a DBNull value shows as empty text.
                    linkLabel.Text = (ResultDataRow != null ? ResultDataRow["Name"].ToString() : string.Empty);
                    labelDescription.Text = (ResultDataRow != null ? ResultDataRow["Description"].ToString() : string.Empty);
                }
            }
        }

        # region LinkLabelClick

        public event System.EventHandler LinkLabelClick;

        protected void OnLinkLabelClick()
        {
            if (LinkLabelClick != null)
            {
                // The sender is this control, which FormGlobalSearch casts back to read
                // ResultDataRow.
                LinkLabelClick(this, EventArgs.Empty);
            }
        }

        private void linkLabel_Resize(object sender, System.EventArgs e)
        {
            labelDescription.Top = linkLabel.Bottom;
            // Example: a link height of 13 and a description height of 13 give a client height of
            // 13 + 13 + 10 = 36, with the width unchanged.
            ClientSize = new Size(ClientSize.Width, linkLabel.Height + labelDescription.Height + 10);
        }

        private void linkLabel_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {
            OnLinkLabelClick();
        }

        # endregion

        #region Windows Form Designer generated code
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.LinkLabel linkLabel;
        private System.Windows.Forms.Label labelDescription;

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null) { components.Dispose(); }
            }
            base.Dispose(disposing);
        }

        #region InitializeComponent()
        private void InitializeComponent()
        {
			this.linkLabel = new System.Windows.Forms.LinkLabel();
			this.labelDescription = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// linkLabel
			// 
			this.linkLabel.AutoSize = true;
			this.linkLabel.Location = new System.Drawing.Point(0, 0);
			this.linkLabel.Name = "linkLabel";
			this.linkLabel.Size = new System.Drawing.Size(55, 13);
			this.linkLabel.TabIndex = 0;
			this.linkLabel.TabStop = true;
			this.linkLabel.Text = "linkLabel1";
			this.linkLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabel_LinkClicked);
			this.linkLabel.Resize += new System.EventHandler(this.linkLabel_Resize);
			// 
			// labelDescription
			// 
			this.labelDescription.AutoSize = true;
			this.labelDescription.Location = new System.Drawing.Point(0, 13);
			this.labelDescription.Name = "labelDescription";
			this.labelDescription.Size = new System.Drawing.Size(82, 13);
			this.labelDescription.TabIndex = 1;
			this.labelDescription.Text = "labelDescription";
			// 
			// UserControlResult
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
			this.Controls.Add(this.labelDescription);
			this.Controls.Add(this.linkLabel);
			this.Name = "UserControlResult";
			this.ResumeLayout(false);
			this.PerformLayout();

        }
        #endregion
        #endregion

    }
}
