/*
 * Provides the dialog for editing customer display settings, keeping its controls and an
 * ICustomerDisplayConfigurationWindowManager in step in both directions. Manager_PropertyChanged
 * copies manager values into the controls. The control change handlers write user edits back into
 * the manager and call UpdateContext, which enables or disables the configuration panel and the OK
 * action. Assigning Manager moves the event subscriptions from the old manager to the new one and
 * reloads every control. When the dialog closes with OK, the manager's validity check can cancel
 * the close. Dispose removes the touch-screen registrations and detaches the manager.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Torvozo.Internationalization;
using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer
{
	/// <summary>
	/// Dialog where the user will be able to enter or to change configuration linked to the customer display.
	/// </summary>
	public class FormCustomerDisplayConfiguration : SecondaryWindowForm
	{
		/// <summary>
		/// Builds an instance of the dialog.
		/// </summary>
		public FormCustomerDisplayConfiguration()
			: this(new CustomerDisplayConfigurationWindowManager())
		{
		}


		/// <summary>
		/// Builds a new instance given its view manager.
		/// </summary>
		/// <param name="manager">The view manager</param>
		public FormCustomerDisplayConfiguration(ICustomerDisplayConfigurationWindowManager manager)
		{
			// InitializeComponent must run before the captions and the Manager assignment, because
			// both write to controls that it creates.
			InitializeComponent();

			// Localized captions are only looked up outside the designer; in design mode the
			// placeholder texts set by InitializeComponent stay.
			if (!DesignMode)
			{
				// The colon is appended to every label caption except the checkbox caption.
				string colon = LocalizedText.Colon;

				chkCustomerDisplayEnabled.Text = FindMessage(LocalizationEnum.chkCustomerDisplayEnabled);
				labelCommunicationChannel.Text = FindMessage(LocalizationEnum.labelCommunicationChannel) + colon;
				labelDisplayType.Text = FindMessage(LocalizationEnum.labelDisplayType) + colon;
				grpEndTransactionMessage.Text = FindMessage(LocalizationEnum.grpEndTransactionMessage) + colon;
				labelLine1.Text = FindMessage(LocalizationEnum.labelLine1) + colon;
				labelLine2.Text = FindMessage(LocalizationEnum.labelLine2) + colon;
				labelDisplayTime.Text = FindMessage(LocalizationEnum.labelDisplayTime) + colon;
			}

			// Assigning through the property rather than the field makes the constructor subscribe
			// to the manager's events and load every control from it.
			Manager = manager;
		}


		#region LocalizableDialog members

		/// <summary>
		/// Gets or sets the view manager linked to the current dialog.
		/// </summary>
		public ICustomerDisplayConfigurationWindowManager Manager
		{
			get
			{
				return (_manager);
			}
			set
			{
				#region Unregistering from events

				// Handlers are removed from the previous manager first, so a replaced manager no
				// longer drives this form, and assigning the same manager twice does not subscribe
				// twice.
				if (this.Manager != null)
				{
					this.Manager.CloseWindowRequired -= Manager_CloseWindowRequired;
					this.Manager.PropertyChanged -= Manager_PropertyChanged;
				}

				#endregion

				_manager = value;
				// The base form is given the same manager, so both levels share one instance, or
				// null.
				base.Manager = _manager;

				#region Registering to events

				if (this.Manager != null)
				{
					this.Manager.CloseWindowRequired += Manager_CloseWindowRequired;
					this.Manager.PropertyChanged += Manager_PropertyChanged;

					// "AllProperties" is matched by every branch of Manager_PropertyChanged, so
					// each control is refreshed from the new manager in one call.
					Manager_PropertyChanged(this.Manager, new PropertyChangedEventArgs("AllProperties"));
				}

				#endregion
			}
		}


		/// <summary>
		/// Occures after the dialog has been built and displayed.
		/// </summary>
		/// <param name="e">The related arguments</param>
		protected override void OnShown(EventArgs e)
		{
			base.OnShown(e);

			// Each call is made only when the checkbox allows it, giving the enable checkbox the
			// initial focus.
			if (this.chkCustomerDisplayEnabled.CanSelect)
			{
				this.chkCustomerDisplayEnabled.Select();
			}

			if (this.chkCustomerDisplayEnabled.CanFocus)
			{
				this.chkCustomerDisplayEnabled.Focus();
			}

			// Recomputes the panel state and the OK action from the values that were loaded before
			// the dialog was shown.
			UpdateContext();
		}


        /// <summary>
        /// Occures when closing the dialog. Is responsible for sending the dialog result value
        /// to the view manager and update the view manager accordingly.
        /// </summary>
        /// <param name="e">The related arguments</param>
        protected override void OnClosing(CancelEventArgs e)
        {
            base.OnClosing(e);

            if (this.Manager != null)
            {
                // The manager receives the dialog result before validation, whichever way the
                // close ends.
                this.Manager.DialogResult = this.DialogResult;
            }

            // Only an OK close is validated; any other result closes without checks.
            if (Manager != null && Manager.DialogResult == DialogResult.OK)
            {
                Cursor oldCursor = Cursor;
                // The wait cursor is shown during validation and restored on both exit paths
                // below.
                Cursor = Cursors.WaitCursor;
                
                CustomerDisplayConfigurationValidityEnum validity = Manager.IsCustomerDisplayConfigurationValid();
                
                // Only an invalid communication channel keeps the dialog open; every other result
                // lets it close.
                if (validity == CustomerDisplayConfigurationValidityEnum.CommunicationChannelIsNotValid)
                {
                    if (this.oneToOneCommunicationChannel.CanSelect)
                    {
                        this.oneToOneCommunicationChannel.Select();
                    }

                    if (this.oneToOneCommunicationChannel.CanFocus)
                    {
                        this.oneToOneCommunicationChannel.Focus();
                    }
                    
                    // Cancelling the close keeps the dialog open with the channel selector
                    // selected and focused, so the user can correct it.
                    e.Cancel = true;
                    Cursor = oldCursor;
                    return;
                }
                
                // Clears any cancel that was set earlier in this method chain, for example by
                // base.OnClosing.
                e.Cancel = false;
                Cursor = oldCursor;
            }
        }


		#endregion


		#region Localization

		/// <summary>
		/// Message codes of the Glossary for the localization process using Microsoft Access.
		/// </summary>
		enum LocalizationEnum
		{
			/// <summary>
			/// Message for the communication channel
			/// </summary>
			labelCommunicationChannel = 0,

			/// <summary>
			/// Message for the display type
			/// </summary>
			labelDisplayType = 1,

			/// <summary>
			/// Message for the group box containing the end transaction message parameters
			/// </summary>
			grpEndTransactionMessage = 2,

			/// <summary>
			/// Message for the first line of the message to display at the end of transaction
			/// </summary>
			labelLine1 = 3,

			/// <summary>
			/// Message for the second line of the message to display at the end of transaction
			/// </summary>
			labelLine2 = 4,

			/// <summary>
			/// Message for the display time of the message to display at the end of transaction
			/// </summary>
			labelDisplayTime = 5,

			/// <summary>
			/// Message for the chkCustomerDisplayEnabled
			/// </summary>
			chkCustomerDisplayEnabled = 6
		}


		/// <summary>
		/// The localization domain is passed with each message code to the text lookup; the
		/// LocalizationEnum values are the codes within this domain.
		/// </summary>
		private const int _cLocalizationDomain = 36;

		/// <summary>
		/// Converts the enum member to its integer code and fetches the localized text for this
		/// form's domain.
		/// </summary>
		private static string FindMessage(LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, FormCustomerDisplayConfiguration._cLocalizationDomain, (int)localizationNumber);
		}


		#endregion

		/// <summary>
		/// Backing field for Manager; it is null before construction finishes and again after
		/// Dispose.
		/// </summary>
		private ICustomerDisplayConfigurationWindowManager _manager;

		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Label labelCommunicationChannel;
		private System.Windows.Forms.Panel panelConfig;
		private System.Windows.Forms.CheckBox chkCustomerDisplayEnabled;
		private System.Windows.Forms.GroupBox grpEndTransactionMessage;
		private System.Windows.Forms.TextBox textBoxLine1;
		private System.Windows.Forms.Label labelLine2;
		private System.Windows.Forms.TextBox textBoxLine2;
		private System.Windows.Forms.Label labelLine1;
		private TorvoZo.Windows.Forms.OneToOneRelation oneToOneDisplayType;
		private System.Windows.Forms.Label labelDisplayType;
		private TorvoZo.Windows.Forms.OneToOneRelation oneToOneCommunicationChannel;
		private System.Windows.Forms.Label labelDisplayTime;
		private TorvoZo.Windows.Forms.NumericBox numericBoxDisplayTime;


		/// <summary>
		/// Routes a close requested by the manager through Close, so OnClosing and its OK
		/// validation still run.
		/// </summary>
		private void Manager_CloseWindowRequired(object sender, EventArgs e)
		{
			this.Close();
		}


		/// <summary>
		/// Each block refreshes one control, either when that property name is raised or for the
		/// "AllProperties" pseudo name.
		/// </summary>
		private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			if ((e.PropertyName == ("CustomerDisplayEnabled")) || (e.PropertyName == ("AllProperties")))
			{
				chkCustomerDisplayEnabled.Checked = Manager.CustomerDisplayEnabled;
			}

			if ((e.PropertyName == ("AvailableDisplayTypes")) || (e.PropertyName == ("AllProperties")))
			{
				// The current choice is saved before the list is refilled and restored afterwards.
				// A refill that clears the selection would otherwise be written back into the
				// manager by the selection-changed handler.
				OneToOneRelationStruct savedDisplayType = Manager.DisplayType;

				oneToOneDisplayType.FillValuesList(Manager.AvailableDisplayTypes);
				oneToOneDisplayType.SelectedObject = savedDisplayType;
			}

			if ((e.PropertyName == ("DisplayType")) || (e.PropertyName == ("AllProperties")))
			{
				oneToOneDisplayType.SelectedObject = Manager.DisplayType;
			}

			if ((e.PropertyName == ("AvailableCommunicationChannels")) || (e.PropertyName == ("AllProperties")))
			{
				OneToOneRelationStruct savedCommunicationChannel = Manager.CommunicationChannel;

				oneToOneCommunicationChannel.FillValuesList(Manager.AvailableCommunicationChannels);
				oneToOneCommunicationChannel.SelectedObject = savedCommunicationChannel;
			}

			if ((e.PropertyName == ("CommunicationChannel")) || (e.PropertyName == ("AllProperties")))
			{
				oneToOneCommunicationChannel.SelectedObject = Manager.CommunicationChannel;
			}

			if ((e.PropertyName == ("EndTransactionMessageLine1")) || (e.PropertyName == ("AllProperties")))
			{
				textBoxLine1.Text = Manager.EndTransactionMessageLine1;
			}

			if ((e.PropertyName == ("EndTransactionMessageLine2")) || (e.PropertyName == ("AllProperties")))
			{
				textBoxLine2.Text = Manager.EndTransactionMessageLine2;
			}

			if ((e.PropertyName == ("DisplayTimeEndTransactionMessage")) || (e.PropertyName == ("AllProperties")))
			{
				// The manager's integer becomes the box's numeric value;
				// numericBoxDisplayTime_ValueChanged converts it back.
				numericBoxDisplayTime.Value = Manager.DisplayTimeEndTransactionMessage;
			}

			if ((e.PropertyName == ("UseTouchScreenExtension")) || (e.PropertyName == ("AllProperties")))
			{
				// In touch mode, both text lines use the pad keyboard, the display time uses the
				// numeric pad, and the two selectors are added without a keyboard type.
				if (Manager.UseTouchScreenExtension)
				{
					TouchScreenExtension.Add(this.oneToOneDisplayType);
					TouchScreenExtension.Add(this.oneToOneCommunicationChannel);
					TouchScreenExtension.Add(this.textBoxLine1, Torvozo.PresentationLayer.PresentationLayerHelper.PadKeyboard);
					TouchScreenExtension.Add(this.textBoxLine2, Torvozo.PresentationLayer.PresentationLayerHelper.PadKeyboard);
					TouchScreenExtension.Add(this.numericBoxDisplayTime, Torvozo.PresentationLayer.PresentationLayerHelper.NumericPadKeyboard);
				}
				else
				{
					TouchScreenExtension.Remove(this.oneToOneDisplayType);
					TouchScreenExtension.Remove(this.oneToOneCommunicationChannel);
					TouchScreenExtension.Remove(this.textBoxLine1);
					TouchScreenExtension.Remove(this.textBoxLine2);
					TouchScreenExtension.Remove(this.numericBoxDisplayTime);
				}
			}
		}


		/// <summary>
		/// Writes the checkbox state into the manager. It then recomputes the panel and OK state,
		/// which depend on this checkbox.
		/// </summary>
		private void chkCustomerDisplayEnabled_CheckedChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				Manager.CustomerDisplayEnabled = chkCustomerDisplayEnabled.Checked;
			}

			UpdateContext();
		}


		private void txtLine1_TextChanged(object sender, System.EventArgs e)
		{
			if (Manager != null)
			{
				Manager.EndTransactionMessageLine1 = textBoxLine1.Text;
			}
		}


		private void txtLine2_TextChanged(object sender, System.EventArgs e)
		{
			if (Manager != null)
			{
				Manager.EndTransactionMessageLine2 = textBoxLine2.Text;
			}
		}


		private void numericBoxDisplayTime_ValueChanged(object sender, System.EventArgs e)
		{
			if (Manager != null)
			{
				// The cast drops any fractional part, for example 2.7 becomes 2.
				Manager.DisplayTimeEndTransactionMessage = (int)(numericBoxDisplayTime.Value);
			}
		}


		private void oneToOneDisplayType_SelectedObjectChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				// After storing the selection, UpdateContext runs because the OK action needs both
				// selectors to hold a value.
				Manager.DisplayType = (TorvoZo.Windows.Forms.OneToOneRelationStruct)oneToOneDisplayType.SelectedObject;
			}

			UpdateContext();
		}


		private void oneToOneCommunicationChannel_SelectedObjectChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				Manager.CommunicationChannel = (TorvoZo.Windows.Forms.OneToOneRelationStruct)oneToOneCommunicationChannel.SelectedObject;
			}

			UpdateContext();
		}


		/// <summary>
		/// OK is allowed when the display is disabled, or when both selectors hold a value. For
		/// example, checked with a display type but no channel removes ActionOK. The |= and &amp;=
		/// ~ operations change only the ActionOK flag and leave the other actions as they are.
		/// </summary>
		private void UpdateContext()
		{
			// Disabling the panel also disables every configuration control it contains.
			panelConfig.Enabled = chkCustomerDisplayEnabled.Checked;

			if (Manager != null)
			{
				if ((!(chkCustomerDisplayEnabled.Checked)) || ((oneToOneDisplayType.SelectedObject != null) && (oneToOneCommunicationChannel.SelectedObject != null)))
				{
					Manager.AvailableActions |= SecondaryWindowForm.EnabledActionsEnum.ActionOK;
				}
				else
				{
					Manager.AvailableActions &= ~SecondaryWindowForm.EnabledActionsEnum.ActionOK;
				}
			}
		}


		/// <summary>
		/// Disposes the forms.
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// The five controls are unregistered from TouchScreenExtension unconditionally,
				// whether or not touch mode ever added them.
				TouchScreenExtension.Remove(this.oneToOneCommunicationChannel);
				TouchScreenExtension.Remove(this.textBoxLine1);
				TouchScreenExtension.Remove(this.textBoxLine2);
				TouchScreenExtension.Remove(this.oneToOneDisplayType);
				TouchScreenExtension.Remove(this.numericBoxDisplayTime);

				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);

			// Clearing Manager after base disposal unsubscribes from the manager's events and also
			// sets the base form's manager to null.
			this.Manager = null;
		}


		#region Windows Form Designer generated code

		/// <summary>
		/// Designer-generated layout. The change handlers are attached here, but each one checks
		/// Manager for null, so events raised before Manager is assigned do not reach a manager.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormCustomerDisplayConfiguration));
			this.labelCommunicationChannel = new System.Windows.Forms.Label();
			this.chkCustomerDisplayEnabled = new System.Windows.Forms.CheckBox();
			this.panelConfig = new System.Windows.Forms.Panel();
			this.oneToOneCommunicationChannel = new TorvoZo.Windows.Forms.OneToOneRelation();
			this.labelDisplayType = new System.Windows.Forms.Label();
			this.oneToOneDisplayType = new TorvoZo.Windows.Forms.OneToOneRelation();
			this.grpEndTransactionMessage = new System.Windows.Forms.GroupBox();
			this.numericBoxDisplayTime = new TorvoZo.Windows.Forms.NumericBox();
			this.labelDisplayTime = new System.Windows.Forms.Label();
			this.textBoxLine1 = new System.Windows.Forms.TextBox();
			this.labelLine2 = new System.Windows.Forms.Label();
			this.textBoxLine2 = new System.Windows.Forms.TextBox();
			this.labelLine1 = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
			this.panelHeader.SuspendLayout();
			this.panelMain.SuspendLayout();
			this.panelUserControl.SuspendLayout();
			this.panelConfig.SuspendLayout();
			this.grpEndTransactionMessage.SuspendLayout();
			this.SuspendLayout();
			// 
			// labelGlossaryDefinition
			// 
			this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 259);
			this.labelGlossaryDefinition.Size = new System.Drawing.Size(197, 52);
			// 
			// pictureBoxObjectImage
			// 
			this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 266);
			// 
			// panelHeader
			// 
			this.panelHeader.Size = new System.Drawing.Size(429, 26);
			this.panelHeader.TabIndex = 0;
			// 
			// panelMain
			// 
			this.panelMain.Size = new System.Drawing.Size(429, 255);
			// 
			// panelUserControl
			// 
			this.panelUserControl.Controls.Add(this.panelConfig);
			this.panelUserControl.Controls.Add(this.chkCustomerDisplayEnabled);
			this.panelUserControl.Size = new System.Drawing.Size(429, 229);
			// 
			// labelCommunicationChannel
			// 
			this.labelCommunicationChannel.AutoSize = true;
			this.labelCommunicationChannel.Location = new System.Drawing.Point(15, 39);
			this.labelCommunicationChannel.Name = "labelCommunicationChannel";
			this.labelCommunicationChannel.Size = new System.Drawing.Size(125, 13);
			this.labelCommunicationChannel.TabIndex = 2;
			this.labelCommunicationChannel.Text = "Communication Channel:";
			// 
			// chkCustomerDisplayEnabled
			// 
			this.chkCustomerDisplayEnabled.AutoSize = true;
			this.chkCustomerDisplayEnabled.Location = new System.Drawing.Point(12, 6);
			this.chkCustomerDisplayEnabled.Name = "chkCustomerDisplayEnabled";
			this.chkCustomerDisplayEnabled.Size = new System.Drawing.Size(160, 17);
			this.chkCustomerDisplayEnabled.TabIndex = 0;
			this.chkCustomerDisplayEnabled.Text = "chkCustomerDisplayEnabled";
			this.chkCustomerDisplayEnabled.UseVisualStyleBackColor = true;
			this.chkCustomerDisplayEnabled.CheckedChanged += new System.EventHandler(this.chkCustomerDisplayEnabled_CheckedChanged);
			// 
			// panelConfig
			// 
			this.panelConfig.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.panelConfig.Controls.Add(this.oneToOneCommunicationChannel);
			this.panelConfig.Controls.Add(this.labelDisplayType);
			this.panelConfig.Controls.Add(this.oneToOneDisplayType);
			this.panelConfig.Controls.Add(this.grpEndTransactionMessage);
			this.panelConfig.Controls.Add(this.labelCommunicationChannel);
			this.panelConfig.Location = new System.Drawing.Point(0, 29);
			this.panelConfig.Name = "panelConfig";
			this.panelConfig.Size = new System.Drawing.Size(429, 185);
			this.panelConfig.TabIndex = 1;
			// 
			// oneToOneCommunicationChannel
			// 
			this.oneToOneCommunicationChannel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.oneToOneCommunicationChannel.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneCommunicationChannel.ButtonBrowseImage")));
			this.oneToOneCommunicationChannel.ButtonBrowseVisible = false;
			this.oneToOneCommunicationChannel.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneCommunicationChannel.ButtonEditImage")));
			this.oneToOneCommunicationChannel.ButtonEditVisible = false;
			this.oneToOneCommunicationChannel.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.oneToOneCommunicationChannel.Location = new System.Drawing.Point(185, 35);
			this.oneToOneCommunicationChannel.Name = "oneToOneCommunicationChannel";
			this.oneToOneCommunicationChannel.SelectedObject = null;
			this.oneToOneCommunicationChannel.Size = new System.Drawing.Size(232, 21);
			this.oneToOneCommunicationChannel.Sorted = false;
			this.oneToOneCommunicationChannel.TabIndex = 3;
			this.oneToOneCommunicationChannel.WithNullObject = false;
			this.oneToOneCommunicationChannel.SelectedObjectChanged += new System.EventHandler(this.oneToOneCommunicationChannel_SelectedObjectChanged);
			// 
			// labelDisplayType
			// 
			this.labelDisplayType.AutoSize = true;
			this.labelDisplayType.Location = new System.Drawing.Point(15, 12);
			this.labelDisplayType.Name = "labelDisplayType";
			this.labelDisplayType.Size = new System.Drawing.Size(87, 13);
			this.labelDisplayType.TabIndex = 0;
			this.labelDisplayType.Text = "labelDisplayType";
			// 
			// oneToOneDisplayType
			// 
			this.oneToOneDisplayType.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.oneToOneDisplayType.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneDisplayType.ButtonBrowseImage")));
			this.oneToOneDisplayType.ButtonBrowseVisible = false;
			this.oneToOneDisplayType.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneDisplayType.ButtonEditImage")));
			this.oneToOneDisplayType.ButtonEditVisible = false;
			this.oneToOneDisplayType.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.oneToOneDisplayType.Location = new System.Drawing.Point(185, 8);
			this.oneToOneDisplayType.Name = "oneToOneDisplayType";
			this.oneToOneDisplayType.SelectedObject = null;
			this.oneToOneDisplayType.Size = new System.Drawing.Size(233, 21);
			this.oneToOneDisplayType.Sorted = false;
			this.oneToOneDisplayType.TabIndex = 1;
			this.oneToOneDisplayType.WithNullObject = false;
			this.oneToOneDisplayType.SelectedObjectChanged += new System.EventHandler(this.oneToOneDisplayType_SelectedObjectChanged);
			// 
			// grpEndTransactionMessage
			// 
			this.grpEndTransactionMessage.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.grpEndTransactionMessage.Controls.Add(this.numericBoxDisplayTime);
			this.grpEndTransactionMessage.Controls.Add(this.labelDisplayTime);
			this.grpEndTransactionMessage.Controls.Add(this.textBoxLine1);
			this.grpEndTransactionMessage.Controls.Add(this.labelLine2);
			this.grpEndTransactionMessage.Controls.Add(this.textBoxLine2);
			this.grpEndTransactionMessage.Controls.Add(this.labelLine1);
			this.grpEndTransactionMessage.Location = new System.Drawing.Point(9, 68);
			this.grpEndTransactionMessage.Name = "grpEndTransactionMessage";
			this.grpEndTransactionMessage.Size = new System.Drawing.Size(412, 106);
			this.grpEndTransactionMessage.TabIndex = 4;
			this.grpEndTransactionMessage.TabStop = false;
			this.grpEndTransactionMessage.Text = "grpEndTransactionMessage";
			// 
			// numericBoxDisplayTime
			// 
			this.numericBoxDisplayTime.Location = new System.Drawing.Point(176, 74);
			this.numericBoxDisplayTime.Name = "numericBoxDisplayTime";
			this.numericBoxDisplayTime.Size = new System.Drawing.Size(83, 21);
			this.numericBoxDisplayTime.TabIndex = 11;
			this.numericBoxDisplayTime.Text = "0";
			this.numericBoxDisplayTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.numericBoxDisplayTime.Value = 0D;
			this.numericBoxDisplayTime.ValueChanged += new System.EventHandler(this.numericBoxDisplayTime_ValueChanged);
			// 
			// labelDisplayTime
			// 
			this.labelDisplayTime.AutoSize = true;
			this.labelDisplayTime.Location = new System.Drawing.Point(6, 78);
			this.labelDisplayTime.Name = "labelDisplayTime";
			this.labelDisplayTime.Size = new System.Drawing.Size(73, 13);
			this.labelDisplayTime.TabIndex = 4;
			this.labelDisplayTime.Text = "lblDisplayTime";
			// 
			// textBoxLine1
			// 
			this.textBoxLine1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.textBoxLine1.Location = new System.Drawing.Point(176, 20);
			this.textBoxLine1.MaxLength = 20;
			this.textBoxLine1.Name = "textBoxLine1";
			this.textBoxLine1.Size = new System.Drawing.Size(230, 21);
			this.textBoxLine1.TabIndex = 1;
			this.textBoxLine1.TextChanged += new System.EventHandler(this.txtLine1_TextChanged);
			// 
			// labelLine2
			// 
			this.labelLine2.AutoSize = true;
			this.labelLine2.Location = new System.Drawing.Point(6, 50);
			this.labelLine2.Name = "labelLine2";
			this.labelLine2.Size = new System.Drawing.Size(42, 13);
			this.labelLine2.TabIndex = 2;
			this.labelLine2.Text = "lblLine2";
			// 
			// textBoxLine2
			// 
			this.textBoxLine2.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.textBoxLine2.Location = new System.Drawing.Point(176, 47);
			this.textBoxLine2.MaxLength = 20;
			this.textBoxLine2.Name = "textBoxLine2";
			this.textBoxLine2.Size = new System.Drawing.Size(230, 21);
			this.textBoxLine2.TabIndex = 3;
			this.textBoxLine2.TextChanged += new System.EventHandler(this.txtLine2_TextChanged);
			// 
			// labelLine1
			// 
			this.labelLine1.AutoSize = true;
			this.labelLine1.Location = new System.Drawing.Point(6, 23);
			this.labelLine1.Name = "labelLine1";
			this.labelLine1.Size = new System.Drawing.Size(42, 13);
			this.labelLine1.TabIndex = 0;
			this.labelLine1.Text = "lblLine1";
			// 
			// FormCustomerDisplayConfiguration
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.ClientSize = new System.Drawing.Size(429, 315);
			this.MinimumSize = new System.Drawing.Size(415, 317);
			this.Name = "FormCustomerDisplayConfiguration";
			this.Text = "FormCustomerDisplayConfiguration";
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
			this.panelHeader.ResumeLayout(false);
			this.panelHeader.PerformLayout();
			this.panelMain.ResumeLayout(false);
			this.panelUserControl.ResumeLayout(false);
			this.panelUserControl.PerformLayout();
			this.panelConfig.ResumeLayout(false);
			this.panelConfig.PerformLayout();
			this.grpEndTransactionMessage.ResumeLayout(false);
			this.grpEndTransactionMessage.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion
	}
}
