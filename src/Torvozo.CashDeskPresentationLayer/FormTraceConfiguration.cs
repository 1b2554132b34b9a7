/*
 * Edits a System.Diagnostics.TraceLevel held by an ITraceConfigurationWindowManager and keeps the
 * combo box and the manager in two-way sync. Assigning Manager moves the event subscriptions from
 * the old manager to the new one and pushes every current value into the controls. A combo
 * selection writes back to the manager, and the manager's PropertyChanged writes to the combo.
 * When the form closes with OK, the manager validates the configuration, and an invalid result
 * cancels the close and focuses the combo.
 */
namespace Torvozo.CashDeskPresentationLayer
{
	using System;
	using System.ComponentModel;
	using System.Diagnostics;
	using System.Windows.Forms;
	using Torvozo.Internationalization;
	using Torvozo.PresentationLayer;
	using TorvoZo.Windows.Forms;

	/// <summary>
	/// Represents the trace configuration window.
	/// </summary>
	public partial class FormTraceConfiguration : SecondaryWindowForm
	{
		#region Fields

		/// <summary>
		/// Paired with each LocalizationEnum value inside FindMessage.
		/// </summary>
		private const int _cLocalizationDomain = 27;
		private ITraceConfigurationWindowManager _manager;

		#endregion

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="FormTraceConfiguration"/> class.
		/// </summary>
		public FormTraceConfiguration() : this(new TraceConfigurationWindowManager())
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="FormTraceConfiguration"/> class.
		/// </summary>
		/// <param name="manager">The manager providing the data source.</param>
		public FormTraceConfiguration(ITraceConfigurationWindowManager manager)
		{
			InitializeComponent();

			if (!DesignMode)
			{
				// The localized label text is applied only when DesignMode is false.
				labelTraceLevel.Text = FindMessage(LocalizationEnum.TraceLevel) + LocalizedText.Colon;
			}

			// Adds the boxed TraceLevel values in enum order: Off, Error, Warning, Info, Verbose.
			// comboBoxTraceLevel_Format supplies their display text.
			foreach (TraceLevel traceLevel in Enum.GetValues(typeof(TraceLevel)))
			{
				comboBoxTraceLevel.Items.Add(traceLevel);
			}

			// Assigned after the items exist, so the initial sync in the setter can select the
			// matching item.
			Manager = manager;
		}

		#endregion

		#region Support methods

		private static string FindMessage(LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Gets or sets the manager providing the data source.
		/// </summary>
		/// <value>The manager providing the data source.</value>
		public ITraceConfigurationWindowManager Manager
		{
			get
			{
				return _manager;
			}
			set
			{
				// Unsubscribes from the old manager first, so a replaced manager can no longer
				// close or update this form.
				if (Manager != null)
				{
					Manager.CloseWindowRequired -= new EventHandler(this.Manager_CloseWindowRequired);
					Manager.PropertyChanged -= new PropertyChangedEventHandler(this.Manager_PropertyChanged);
				}

				_manager = value;
				base.Manager = _manager;

				if (Manager != null)
				{
					Manager.CloseWindowRequired += new EventHandler(this.Manager_CloseWindowRequired);
					Manager.PropertyChanged += new PropertyChangedEventHandler(this.Manager_PropertyChanged);
					// "AllProperties" makes the handler refresh both the trace level and the
					// touch-screen state in one call.
					Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
				}
			}
		}

		#endregion

		#region Overriden standard methods

		/// <summary>
		/// Copies the form's DialogResult into the manager. Only OK triggers validation, and the
		/// wait cursor shown during the check is restored afterwards.
		/// </summary>
		protected override void OnClosing(CancelEventArgs e)
		{
			base.OnClosing(e);

			if (Manager != null)
			{
				Manager.DialogResult = DialogResult;
			}

			if (Manager != null && Manager.DialogResult == DialogResult.OK)
			{
				Cursor restoreCursor = Cursor;
				Cursor = Cursors.WaitCursor;

				if (!(Manager.IsTraceConfigurationValid()))
				{
					if (comboBoxTraceLevel.CanSelect)
					{
						comboBoxTraceLevel.Select();
					}

					if (comboBoxTraceLevel.CanFocus)
					{
						comboBoxTraceLevel.Focus();
					}
	
					// Cancelling keeps the form open with the combo box selected for correction.
					e.Cancel = true;
				}

				Cursor = restoreCursor;
			}
		}

		#endregion

		#region Manager event handlers
		
		private void Manager_CloseWindowRequired(object sender, EventArgs e)
		{
			this.Close();
		}

		/// <summary>
		/// Other property names are ignored. The handler is only reached with a non-null Manager,
		/// through a subscription or the setter.
		/// </summary>
		private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			if (e.PropertyName == "TraceLevel" || e.PropertyName == "AllProperties")
			{
				comboBoxTraceLevel.SelectedItem = Manager.TraceLevel;
			}

			if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
			{
				if (Manager.UseTouchScreenExtension)
				{
					TouchScreenExtension.Add(comboBoxTraceLevel);
				}
				else
				{
					TouchScreenExtension.Remove(comboBoxTraceLevel);
				}
			}
		}

		#endregion

		#region User input handlers

		private void comboBoxTraceLevel_SelectedValueChanged(object sender, EventArgs e)
		{
			if (Manager == null)
			{
				return;
			}

			// Covers a missing selection, such as a null SelectedItem, by mapping it to Off.
			if (!(comboBoxTraceLevel.SelectedItem is TraceLevel))
			{
				Manager.TraceLevel = TraceLevel.Off;
			}
			else
			{
				Manager.TraceLevel = (TraceLevel)comboBoxTraceLevel.SelectedItem;
			}
		}
		private void comboBoxTraceLevel_Format(object sender, ListControlConvertEventArgs e)
		{
			// Formats each entry from its numeric value and its name. For example,
			// TraceLevel.Warning supplies 2 and "Warning" to the format string.
			e.Value = string.Format(LocalizedText.StringConcatenationHyphen, (int)e.ListItem, e.ListItem.ToString());
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// Detaches the combo box from TouchScreenExtension before the controls are
				// disposed.
				TouchScreenExtension.Remove(this.comboBoxTraceLevel);
				if (components != null)
				{
					components.Dispose();
				}
			}

			base.Dispose(disposing);

			// Setting Manager to null unsubscribes both manager events.
			Manager = null;
		}

		private enum LocalizationEnum
		{
			/// <summary>
			/// Only entry 1 of the domain is used by this form.
			/// </summary>
			TraceLevel = 1
		}

		#endregion
	}
}
