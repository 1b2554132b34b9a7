/*
 * Edits a receipt configuration in a dialog with three tabs: a list of automatic receipt items, a
 * list of on-demand receipt items, and a free-text comment. All data lives in an
 * IReceiptConfigurationWindowManager. Assigning the Manager property wires both list controls to
 * it, subscribes to its events and pushes every current value into the controls. Edits flow back
 * through the manager: the lists write their own arrays, and the comment box writes
 * Manager.Comment on each text change. When the dialog closes with OK, the manager validates the
 * configuration. Closing is cancelled, and the offending tab and control are brought forward,
 * until it reports valid.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using TorvoZo.Windows.Forms.GridControls;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer
{
	/// <summary>
	/// Zusammenfassung für FormReceiptConfiguration.
	/// </summary>
	public class FormReceiptConfiguration : SecondaryWindowForm
	{
		/// <summary>
		/// Dies ist die Lokalisationsdomäne.
		/// </summary>
		private const int _cLocalizationDomain = 32;
        /// <summary>
        /// Each value, cast to int, is the message number passed to the lookup, so Automatic is 0,
        /// OnDemand 1 and Comment 2; reordering the values changes which texts appear.
        /// </summary>
        private enum LocalizationEnum
        {
            Automatic, OnDemand, Comment
        }

        #region Lokalisation
        /// <summary>
        /// Looks up the text for the given message number within localization domain 32 of the
        /// database file named by MyLocalization.MdbFileName.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }
        #endregion

        private IReceiptConfigurationWindowManager _manager;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.TabControl tabControl1;
		private System.Windows.Forms.TabPage tabPageAutomatic;
		private System.Windows.Forms.TabPage tabPageOnDemand;
		private System.Windows.Forms.TabPage tabPageComment;
		private System.Windows.Forms.TextBox textBoxComment;
		private OneToNRelationReceiptItems oneToNAutomatic;
		private OneToNRelationReceiptItems oneToNOnDemand;

        /// <summary>
        /// Without an argument the dialog creates its own window manager.
        /// </summary>
        public FormReceiptConfiguration() : this(new ReceiptConfigurationWindowManager())
		{
		}

		public FormReceiptConfiguration(IReceiptConfigurationWindowManager manager)
		{
			InitializeComponent();
			// Tab captions are localized only at run time; in the designer the literal captions
			// from InitializeComponent stay.
			if(!DesignMode)
			{
				string sColon = Torvozo.Internationalization.LocalizedText.Colon;
                tabPageAutomatic.Text = FindMessage(LocalizationEnum.Automatic);
                tabPageOnDemand.Text = FindMessage(LocalizationEnum.OnDemand);
                tabPageComment.Text = FindMessage(LocalizationEnum.Comment);
                }
			// Assigned after InitializeComponent because the setter needs the list controls and
			// the comment box to exist.
			Manager = manager;
		}


		public IReceiptConfigurationWindowManager Manager
		{
			get { return this._manager; }
			set 
			{
				// Handlers are detached from the previous manager before it is replaced, so a
				// discarded manager no longer closes or updates this window.
				if(Manager != null)
				{
					Manager.CloseWindowRequired -= new EventHandler(Manager_CloseWindowRequired);
					Manager.PropertyChanged -= new PropertyChangedEventHandler(Manager_PropertyChanged);
				}
				this._manager = value;
				base.Manager = _manager;
				if(Manager != null)
				{
					oneToNAutomatic.InitializeSpecificContextOfUsing(Manager, OneToNRelationReceiptItems.ManagedTypeEnum.Automatic);
					oneToNOnDemand.InitializeSpecificContextOfUsing(Manager, OneToNRelationReceiptItems.ManagedTypeEnum.OnDemand);
					Manager.CloseWindowRequired += new EventHandler(Manager_CloseWindowRequired);
					Manager.PropertyChanged += new PropertyChangedEventHandler(Manager_PropertyChanged);
					// "AllProperties" makes the handler refresh both the comment and the
					// touch-screen setting at once.
					Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
				}
			}
		}


		protected override void OnClosing(CancelEventArgs e)
		{
			base.OnClosing (e);
			if(Manager != null)
			{
				// The manager receives the dialog result whether or not it is OK.
				Manager.DialogResult = base.DialogResult;
			}

			if(Manager != null && Manager.DialogResult == DialogResult.OK)
			{
				Cursor cOld = Cursor;
				Cursor = Cursors.WaitCursor;
				ReceiptConfigurationValidityEnum iResult = Manager.IsReceiptConfigurationValid();
				switch(iResult)
				{
					case ReceiptConfigurationValidityEnum.AutomaticReceiptIsNotValid:
						if(tabControl1.SelectedTab != tabPageAutomatic)
						{
							tabControl1.SelectedTab = tabPageAutomatic;
						}
						if(oneToNAutomatic.CanSelect)
						{
							oneToNAutomatic.Select();
					    }
						if(oneToNAutomatic.CanFocus)
						{
							oneToNAutomatic.Focus();
						}
						break;
					case ReceiptConfigurationValidityEnum.OnDemandReceiptIsNotValid:
						if(tabControl1.SelectedTab != tabPageOnDemand)
						{
							tabControl1.SelectedTab = tabPageOnDemand;
						}
						if(oneToNOnDemand.CanSelect)
						{
							oneToNOnDemand.Select();
					    }
						if(oneToNOnDemand.CanFocus)
						{
							oneToNOnDemand.Focus();
						}
						break;
					case ReceiptConfigurationValidityEnum.CommentIsNotValid:
						if(tabControl1.SelectedTab != tabPageComment)
						{
							tabControl1.SelectedTab = tabPageComment;
						}
						if(textBoxComment.CanSelect)
						{
							textBoxComment.Select();
					    }
						if(textBoxComment.CanFocus)
						{
							textBoxComment.Focus();
						}
						break;
					default:
						break;
				}
				// Any result other than ReceiptConfigurationIsValid keeps the window open; for a
				// value with no case above, no control is focused but closing is still cancelled.
				e.Cancel = (iResult != ReceiptConfigurationValidityEnum.ReceiptConfigurationIsValid);
				Cursor = cOld;
			}
		}

		private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			// Setting the text box here can raise TextChanged, which writes the same text back to
			// Manager.Comment.
			if(e.PropertyName == "AllProperties" || e.PropertyName == "Comment")
			{
				textBoxComment.Text = Manager.Comment;
			}
			if(e.PropertyName == "AllProperties" || e.PropertyName == "UseTouchScreenExtension")
			{
				if(Manager.UseTouchScreenExtension)
				{
					TouchScreenExtension.Add(oneToNAutomatic);
					TouchScreenExtension.Add(oneToNOnDemand);
					// The comment box gets the pad keyboard, while the two lists are added with no
					// keyboard argument.
					TouchScreenExtension.Add(textBoxComment, PresentationLayerHelper.PadKeyboard);
				}
				else
				{
					TouchScreenExtension.Remove(oneToNAutomatic);
					TouchScreenExtension.Remove(oneToNOnDemand);
					TouchScreenExtension.Remove(textBoxComment);
				}
			}
		}

		private void Manager_CloseWindowRequired(object sender, EventArgs e)
		{
			// Lets the manager close the window itself.
			base.Close();
		}

		private void textBoxComment_TextChanged(object sender, EventArgs e)
		{
			if(Manager != null)
			{
				Manager.Comment = textBoxComment.Text;
			}
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				TouchScreenExtension.Remove(oneToNAutomatic);
				TouchScreenExtension.Remove(oneToNOnDemand);
				TouchScreenExtension.Remove(textBoxComment);
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
			// Assigning null runs the setter's unsubscribe branch and also clears the base form's
			// manager.
			Manager = null;
		}

		#region Vom Windows Form-Designer generierter Code
		// Hinweis: Die folgenden Prozeduren sind für den Windows Form-Designer erforderlich
		// Sie können den Windows Form-Designer verwenden, um sie zu ändern.
		// Ändern Sie sie nicht mit dem Code-Editor.
		private void InitializeComponent()
		{
			this.tabControl1 = new System.Windows.Forms.TabControl();
			this.tabPageAutomatic = new System.Windows.Forms.TabPage();
			this.oneToNAutomatic = new Torvozo.CashDeskPresentationLayer.OneToNRelationReceiptItems();
			this.tabPageOnDemand = new System.Windows.Forms.TabPage();
			this.oneToNOnDemand = new Torvozo.CashDeskPresentationLayer.OneToNRelationReceiptItems();
			this.tabPageComment = new System.Windows.Forms.TabPage();
			this.textBoxComment = new System.Windows.Forms.TextBox();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
			this.panelHeader.SuspendLayout();
			this.panelMain.SuspendLayout();
			this.panelUserControl.SuspendLayout();
			this.tabControl1.SuspendLayout();
			this.tabPageAutomatic.SuspendLayout();
			this.tabPageOnDemand.SuspendLayout();
			this.tabPageComment.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelHeader
			// 
			this.panelHeader.Size = new System.Drawing.Size(592, 26);
			// 
			// panelMain
			// 
			this.panelMain.Size = new System.Drawing.Size(592, 301);
			// 
			// labelGlossaryDefinition
			// 
			this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 307);
			this.labelGlossaryDefinition.Size = new System.Drawing.Size(235, 52);
			// 
			// pictureBoxObjectImage
			// 
			this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 314);
			// 
			// panelHeader
			// 
			this.panelHeader.Size = new System.Drawing.Size(467, 26);
			// 
			// panelMain
			// 
			this.panelMain.Size = new System.Drawing.Size(467, 303);
			// 
			// panelUserControl
			// 
			this.panelUserControl.Controls.Add(this.tabControl1);
			this.panelUserControl.Size = new System.Drawing.Size(467, 277);
			// 
			// tabControl1
			// 
			this.tabControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.tabControl1.Controls.Add(this.tabPageAutomatic);
			this.tabControl1.Controls.Add(this.tabPageOnDemand);
			this.tabControl1.Controls.Add(this.tabPageComment);
			this.tabControl1.Location = new System.Drawing.Point(0, 2);
			this.tabControl1.Name = "tabControl1";
			this.tabControl1.Padding = new System.Drawing.Point(20, 8);
			this.tabControl1.SelectedIndex = 0;
			this.tabControl1.Size = new System.Drawing.Size(467, 272);
			this.tabControl1.TabIndex = 0;
			// 
			// tabPageAutomatic
			// 
			this.tabPageAutomatic.BackColor = System.Drawing.SystemColors.Control;
			this.tabPageAutomatic.Controls.Add(this.oneToNAutomatic);
			this.tabPageAutomatic.ForeColor = System.Drawing.SystemColors.ControlText;
			this.tabPageAutomatic.Location = new System.Drawing.Point(4, 32);
			this.tabPageAutomatic.Name = "tabPageAutomatic";
			this.tabPageAutomatic.Padding = new System.Windows.Forms.Padding(3);
			this.tabPageAutomatic.Size = new System.Drawing.Size(459, 236);
			this.tabPageAutomatic.TabIndex = 0;
			this.tabPageAutomatic.Text = "Automatic";
			// 
			// oneToNAutomatic
			// 
			this.oneToNAutomatic.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.oneToNAutomatic.Customization = TorvoZo.Windows.Forms.OneToNRelationCustomization.ReorderingAccepted | TorvoZo.Windows.Forms.OneToNRelationCustomization.Adding | TorvoZo.Windows.Forms.OneToNRelationCustomization.Opening;
			this.oneToNAutomatic.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.oneToNAutomatic.Location = new System.Drawing.Point(3, 3);
			this.oneToNAutomatic.Name = "oneToNAutomatic";
			this.oneToNAutomatic.SelectedObjects = new object[0];
			this.oneToNAutomatic.Size = new System.Drawing.Size(456, 230);
			this.oneToNAutomatic.TabIndex = 0;
			// 
			// tabPageOnDemand
			// 
			this.tabPageOnDemand.BackColor = System.Drawing.SystemColors.Control;
			this.tabPageOnDemand.Controls.Add(this.oneToNOnDemand);
			this.tabPageOnDemand.Location = new System.Drawing.Point(4, 32);
			this.tabPageOnDemand.Name = "tabPageOnDemand";
			this.tabPageOnDemand.Padding = new System.Windows.Forms.Padding(3);
			this.tabPageOnDemand.Size = new System.Drawing.Size(459, 236);
			this.tabPageOnDemand.TabIndex = 1;
			this.tabPageOnDemand.Text = "OnDemand";
			// 
			// oneToNOnDemand
			// 
			this.oneToNOnDemand.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.oneToNOnDemand.Customization = TorvoZo.Windows.Forms.OneToNRelationCustomization.ReorderingAccepted | TorvoZo.Windows.Forms.OneToNRelationCustomization.Adding | TorvoZo.Windows.Forms.OneToNRelationCustomization.Opening;
			this.oneToNOnDemand.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.oneToNOnDemand.Location = new System.Drawing.Point(3, 3);
			this.oneToNOnDemand.Name = "oneToNOnDemand";
			this.oneToNOnDemand.SelectedObjects = new object[0];
			this.oneToNOnDemand.Size = new System.Drawing.Size(456, 230);
			this.oneToNOnDemand.TabIndex = 0;
			// 
			// tabPageComment
			// 
			this.tabPageComment.BackColor = System.Drawing.SystemColors.Control;
			this.tabPageComment.Controls.Add(this.textBoxComment);
			this.tabPageComment.Location = new System.Drawing.Point(4, 32);
			this.tabPageComment.Name = "tabPageComment";
			this.tabPageComment.Padding = new System.Windows.Forms.Padding(3);
			this.tabPageComment.Size = new System.Drawing.Size(459, 236);
			this.tabPageComment.TabIndex = 2;
			this.tabPageComment.Text = "Comment";
			// 
			// textBoxComment
			// 
			this.textBoxComment.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxComment.Location = new System.Drawing.Point(3, 3);
			this.textBoxComment.Multiline = true;
			this.textBoxComment.Name = "textBoxComment";
			this.textBoxComment.Size = new System.Drawing.Size(456, 230);
			this.textBoxComment.TabIndex = 0;
			this.textBoxComment.TextChanged += new System.EventHandler(this.textBoxComment_TextChanged);
			// 
			// FormReceiptConfiguration
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.ClientSize = new System.Drawing.Size(467, 363);
			this.Name = "FormReceiptConfiguration";
			this.Text = "FormReceiptConfiguration";
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
			this.panelHeader.ResumeLayout(false);
			this.panelHeader.PerformLayout();
			this.panelMain.ResumeLayout(false);
			this.panelUserControl.ResumeLayout(false);
			this.tabControl1.ResumeLayout(false);
			this.tabPageAutomatic.ResumeLayout(false);
			this.tabPageOnDemand.ResumeLayout(false);
			this.tabPageComment.ResumeLayout(false);
			this.tabPageComment.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

	}
}
