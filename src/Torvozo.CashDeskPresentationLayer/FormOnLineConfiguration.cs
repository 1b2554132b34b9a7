/*
 * Edits an on-line connection setup held by a manager object: the standard and extended server
 * settings, the client credentials and the key-login reader and port, spread over four tabs. The
 * manager holds the values. Assigning Manager hooks its PropertyChanged and CloseWindowRequired
 * events and pushes each value into the controls through Manager_PropertyChanged, and each
 * control's change handler writes the edited value back to the manager. Server edits also call
 * UpdateDisplay, which keeps each service's settings and the shared server fields in step and then
 * rebuilds the two service lists. On closing with OK, OnClosing asks the manager to validate; on
 * failure it keeps the form open and sets FocusedControl, which flows back through the same
 * PropertyChanged handler to move focus. The constructor must create the controls before the
 * manager is assigned.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using TorvoZo.Windows.Forms;

using Torvozo.Internationalization;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer
{
	/// <summary>
	/// <para>
	/// See <see cref="FormOnLineConfiguration()"/>, <see cref="FormOnLineConfiguration(IOnLineConfigurationWindowManager)"/>,
	/// <see cref="SecondaryWindowForm.Manager"/>
	/// </para>
	/// </summary>
	public class FormOnLineConfiguration : SecondaryWindowForm
	{
		#region Enum definitions

		/// <summary>
		/// <para>
		/// See <see cref="FormOnLineConfiguration"/>
		/// </para>
		/// </summary>
		private enum LocalizationEnum : int
		{
			/// <summary>
			/// Members take implicit values from 0 in declaration order, and FindMessage passes
			/// that value as the text number. Inserting or reordering a member therefore shifts the
			/// caption of every later member. Server is 0, Standard is 1 and KeyLoginPort, the
			/// last, is 16.
			/// </summary>
			Server,
			Standard,
			ServerIPAddress,
			UseSecuredProtocol,
			PortNumber,
			Timeout,
			Customization,
			ExtendedServer,
			ClientSettings,
			ClientShortName,
			ClientUserShortName,
			ClientUserPassword,
			PointOfSaleShortName,
			KeyLogin,
			UseKeyLogin,
			KeyLoginReaderType,
			KeyLoginPort
		}

		#endregion
		#region Constant and readonly definitions

		/// <summary>
		/// <para>
		/// See <see cref="FindMessage"/>
		/// </para>
		/// </summary>
		private const int _cLocalizationDomain = 30;

		#endregion
		#region Local members

		/// <summary>
		/// <para>
		/// See property <see cref="Manager"/>
		/// </para>
		/// </summary>
		private IOnLineConfigurationWindowManager _manager = null;

		#endregion

		#region Methods
		/// <summary>
		/// Reads a caption from the localization file by domain and text number, with the domain
		/// fixed at 30 for this form. For example, Timeout is the sixth member, so it is requested
		/// as number 5 in domain 30.
		/// </summary>
		private static string FindMessage(LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
		}

		#endregion
		#region Constructors

		/// <summary>
		/// <para>
		/// See <see cref="FormOnLineConfiguration(IOnLineConfigurationWindowManager)"/>
		/// </para>
		/// </summary>
		public FormOnLineConfiguration()
			: this(null)
		{
		}

		/// <summary>
		/// <para>
		/// See <see cref="Manager"/>
		/// </para>
		/// </summary>
		public FormOnLineConfiguration(IOnLineConfigurationWindowManager manager)
		{
			// Creates every control and attaches the change handlers declared below. From here on,
			// those handlers can run while no manager is set, which is why each of them checks
			// Manager for null before writing to it.
			InitializeComponent();

			// Skipped in the designer, where the localization lookup has nothing to read; the
			// designer then shows the literal texts set in InitializeComponent.
			if (!this.DesignMode)
			{
				// Tab captions are set alongside their fields, and each caption replaces the
				// literal English text that the designer code assigned.
				tabPageServer.Text = FindMessage(LocalizationEnum.Server);
				radioButtonStandard.Text = FindMessage(LocalizationEnum.Standard);
				// The colon format is given an empty second argument so each label reads as the
				// localized caption followed by the separator, with no trailing value.
				labelServerIPAddress.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.ServerIPAddress), string.Empty);
				checkBoxUseSecuredProtocol.Text = FindMessage(LocalizationEnum.UseSecuredProtocol);
				labelPortNumber.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.PortNumber), string.Empty);
				labelTimeout.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Timeout), string.Empty);
				radioButtonCustomization.Text = FindMessage(LocalizationEnum.Customization);

				tabPageExtendedServer.Text = FindMessage(LocalizationEnum.ExtendedServer);
				// The extended tab reuses the same text numbers as the server tab, so both tabs
				// show identical captions. Its server label gets the IP address caption instead of
				// the designer's "Server:".
				radioButtonEStandard.Text = FindMessage(LocalizationEnum.Standard);
				labelEServer.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.ServerIPAddress), string.Empty);
				checkBoxEUseSecuredProtocol.Text = FindMessage(LocalizationEnum.UseSecuredProtocol);
				labelEPortNumber.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.PortNumber), string.Empty);
				labelETimeOut.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Timeout), string.Empty);
				radioButtonECustomization.Text = FindMessage(LocalizationEnum.Customization);

				// Client settings captions. The short name label may be replaced later by a
				// manager-supplied text in Manager_PropertyChanged.
				tabPageClientSettings.Text = FindMessage(LocalizationEnum.ClientSettings);
				labelClientShortName.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.ClientShortName), string.Empty);
				labelClientUserShortName.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.ClientUserShortName), string.Empty);
				labelClientUserPassword.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.ClientUserPassword), string.Empty);
				labelPointOfSaleShortName.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.PointOfSaleShortName), string.Empty);

				// Key login captions. The reader and port lists under them start disabled until
				// the check box is ticked.
				tabPageKeyLogin.Text = FindMessage(LocalizationEnum.KeyLogin);
				checkBoxKeyLogin.Text = FindMessage(LocalizationEnum.UseKeyLogin);
				labelKeyLoginReaderType.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.KeyLoginReaderType), string.Empty);
				labelKeyLoginPort.Text = string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.KeyLoginPort), string.Empty);
			}

			// Assigned after InitializeComponent because the setter fills the controls, which must
			// already exist.
			Manager = manager;
		}

		#endregion
		#region Overriden methods

		/// <summary>
		/// <para>
		/// See <see cref="Manager"/>
		/// </para>
		/// </summary>
		public IOnLineConfigurationWindowManager Manager
		{
			// Returns the form's own field. SecondaryWindowForm keeps a separate reference, which
			// the setter keeps equal to this one.
			get
			{
				return _manager;
			}
			// A null value only unhooks the old manager and leaves the controls showing its last
			// values; Dispose relies on this. Reassigning the same manager unhooks and rehooks it,
			// so its handlers are never attached twice, and it still triggers a full refresh.
			set
			{
				// Unhook from the previous manager before replacing it, so a form that is
				// reassigned or disposed stops receiving its close and change events and is not
				// kept alive by them.
				if (Manager != null)
				{
					// Removing through a new delegate instance works because delegate removal
					// compares the target and method, not the instance.
					Manager.CloseWindowRequired -= new EventHandler(Manager_CloseWindowRequired);
					Manager.PropertyChanged -= new PropertyChangedEventHandler(Manager_PropertyChanged);
				}

				// The field is replaced only after the old manager has been unhooked, because the
				// checks above read the old value through the property.
				_manager = value;
				// The base form keeps its own reference; both must point at the same manager or
				// the shared behaviour of SecondaryWindowForm would act on a stale one.
				base.Manager = _manager;

				if (Manager != null)
				{
					// Hooks the new manager before the refresh below, so any change that the
					// refresh itself provokes in the manager is also reflected in the controls.
					Manager.CloseWindowRequired += new EventHandler(Manager_CloseWindowRequired);
					Manager.PropertyChanged += new PropertyChangedEventHandler(Manager_PropertyChanged);

					// Pushes every manager value into the controls at once; the "AllProperties"
					// name matches every branch of Manager_PropertyChanged, so the form is fully
					// in sync right after assignment.
					Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
				}
			}
		}

		/// <summary>
		/// <para>
		/// See <see cref="Form.OnShown"/>
		/// </para>
		/// </summary>
		protected override void OnShown(EventArgs e)
		{
			// The base runs first so that its own Shown handling finishes before focus is moved
			// here.
			base.OnShown(e);

			// A manager that already asks for a particular control wins over the default first
			// field, for example when the form is reopened after a refused validation.
			if (Manager != null && Manager.FocusedControl != Controls4OnLineConfigurationWindowEnum.None)
			{
				// Goes through the same FocusedControl branch that validation uses, so the right
				// tab is selected before its control is focused.
				Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("FocusedControl"));
			}
			else if (textBoxServer.CanSelect && textBoxServer.CanFocus)
			{
				// Select and Focus are both called, the same pair used in the FocusedControl
				// branch.
				textBoxServer.Select();
				textBoxServer.Focus();
			}
			else
			{
				// The server box can be disabled when customization is chosen, so focus moves to
				// the next selectable control instead.
				SelectNextControl(textBoxServer, true, true, true, true);
			}
		}

		/// <summary>
		/// <para>
		/// See <see cref="SecondaryWindowForm.OnClosing"/>
		/// </para>
		/// </summary>
		protected override void OnClosing(CancelEventArgs e)
		{
			// The base handling may already set e.Cancel; the validation below is skipped in that
			// case.
			base.OnClosing(e);

			if (Manager != null)
			{
				// The manager is told the dialog result before validation so
				// IsOnLineConfigurationValid and other listeners see whether the user confirmed or
				// cancelled.
				Manager.DialogResult = DialogResult;
			}

			// Validation runs only on OK and only if nothing earlier in the chain has already
			// cancelled the close; Cancel or the close box always closes.
			if (!e.Cancel && Manager != null && Manager.DialogResult == DialogResult.OK)
			{
				// The previous cursor is saved so that it is put back after validation, whatever
				// the outcome.
				Cursor oldCursor = Cursor;
				Cursor = Cursors.WaitCursor;

				// The manager performs the validation and returns one result; the wait cursor
				// covers the time it takes.
				OnLineConfigurationValidityEnum onLineConfigurationValidityEnum = Manager.IsOnLineConfigurationValid();
				// Starts at None so that a result with no matching case leaves focus where it is.
				Controls4OnLineConfigurationWindowEnum controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.None;
				// Each validity result maps to the control that holds the faulty value; results
				// without a case leave the target as None, so the form stays open but focus does
				// not move.
				switch (onLineConfigurationValidityEnum)
				{
					case OnLineConfigurationValidityEnum.UseStandardConfigurationIsNotSupported:
						controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.UseStandardConfiguration;
						break;
					case OnLineConfigurationValidityEnum.StandardConfigurationServerIsNotValid:
						controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.StandardConfigurationServer;
						break;
					case OnLineConfigurationValidityEnum.StandardConfigurationPortNumberIsNotValid:
						controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.StandardConfigurationPortNumber;
						break;
					case OnLineConfigurationValidityEnum.StandardConfigurationUseSecuredProtocolIsNotValid:
						controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.StandardConfigurationUseSecuredProtocol;
						break;
					case OnLineConfigurationValidityEnum.StandardConfigurationTimeoutInSecondsIsNotValid:
						controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.StandardConfigurationTimeoutInSeconds;
						break;
					case OnLineConfigurationValidityEnum.StandardConfigurationOnLineServicesAreNotValid:
						controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.StandardConfigurationOnLineServices;
						break;
					case OnLineConfigurationValidityEnum.UseExtendedConfigurationIsNotSupported:
						controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.UseExtendedConfiguration;
						break;
					case OnLineConfigurationValidityEnum.ExtendedConfigurationServerIsNotValid:
						controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.ExtendedConfigurationServer;
						break;
					case OnLineConfigurationValidityEnum.ExtendedConfigurationPortNumberIsNotValid:
						controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.ExtendedConfigurationPortNumber;
						break;
					case OnLineConfigurationValidityEnum.ExtendedConfigurationUseSecuredProtocolIsNotValid:
						controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.ExtendedConfigurationUseSecuredProtocol;
						break;
					case OnLineConfigurationValidityEnum.ExtendedConfigurationTimeoutInSecondsIsNotValid:
						controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.ExtendedConfigurationTimeoutInSeconds;
						break;
					case OnLineConfigurationValidityEnum.ExtendedConfigurationOnLineServicesAreNotValid:
						controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.ExtendedConfigurationOnLineServices;
						break;
					// The client-settings results map one-to-one onto the fields of the Client
					// Settings tab.
					case OnLineConfigurationValidityEnum.ClientShortNameIsNotValid:
						controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.ClientShortName;
						break;
					case OnLineConfigurationValidityEnum.ClientUserShortNameIsNotValid:
						controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.ClientUserShortName;
						break;
					case OnLineConfigurationValidityEnum.ClientUserPasswordIsNotValid:
						controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.ClientUserPassword;
						break;
					case OnLineConfigurationValidityEnum.PointOfSaleShortNameIsNotValid:
						controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.PointOfSaleShortName;
						break;
					// The reader type and port have focus targets in Manager_PropertyChanged, but
					// no validity result maps to them here. They are reached only when the manager
					// sets FocusedControl itself.
					case OnLineConfigurationValidityEnum.UseKeyLoginIsNotValid:
						controls4OnLineConfigurationWindowEnum = Controls4OnLineConfigurationWindowEnum.UseKeyLogin;
						break;
				}

				// Any result other than AllIsOK refuses the close, including results that have no
				// case above.
				if (onLineConfigurationValidityEnum != OnLineConfigurationValidityEnum.AllIsOK)
				{
					// Keeps the form open so the user can correct the entry.
					e.Cancel = true;
					// Reset to None first so that setting the same control again still raises a
					// change and refocuses it, even when it was already the requested one.
					Manager.FocusedControl = Controls4OnLineConfigurationWindowEnum.None;
					// A result without a matching control leaves FocusedControl at None, and the
					// form stays open.
					if (controls4OnLineConfigurationWindowEnum != Controls4OnLineConfigurationWindowEnum.None)
					{
						Manager.FocusedControl = controls4OnLineConfigurationWindowEnum;
					}
				}

				// Restored on every path through this branch, including when the close is refused.
				Cursor = oldCursor;
			}
		}

		#endregion

		#region Event handling methods

		/// <summary>
		/// <para>
		/// See <see cref="Manager"/>
		/// </para>
		/// </summary>
		private void Manager_CloseWindowRequired(object sender, EventArgs e)
		{
			// Lets the manager close the window itself; the usual OnClosing checks still run.
			Close();
		}

		/// <summary>
		/// <para>
		/// See <see cref="Manager"/>
		/// </para>
		/// </summary>
		private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			// Each branch reacts to its own property name or to "AllProperties", so one handler
			// serves both single updates and the full refresh.
			if (e.PropertyName == "UseStandardConfiguration" || e.PropertyName == "AllProperties")
			{
				// The buttons are set opposite each other. Each assignment that changes a button
				// raises its CheckedChanged handler, which writes back to the manager, toggles the
				// field states and calls UpdateDisplay.
				radioButtonStandard.Checked = Manager.UseStandardConfiguration;
				radioButtonCustomization.Checked = !Manager.UseStandardConfiguration;
			}

			if (e.PropertyName == "StandardConfigurationServer" || e.PropertyName == "AllProperties")
			{
				// Assigning the text raises textBoxServer_TextChanged when the text differs, which
				// writes the same value back and calls UpdateDisplay.
				textBoxServer.Text = Manager.StandardConfigurationServer;
			}

			if (e.PropertyName == "StandardConfigurationPortNumber" || e.PropertyName == "AllProperties")
			{
				// The integer is written as text, the same way the designer sets the initial "0".
				numericBoxPortNumber.Text = Manager.StandardConfigurationPortNumber.ToString();
			}

			if (e.PropertyName == "StandardConfigurationUseSecuredProtocol" || e.PropertyName == "AllProperties")
			{
				checkBoxUseSecuredProtocol.Checked = Manager.StandardConfigurationUseSecuredProtocol;
			}

			if (e.PropertyName == "StandardConfigurationTimeoutInSeconds" || e.PropertyName == "AllProperties")
			{
				numericBoxTimeout.Text = Manager.StandardConfigurationTimeoutInSeconds.ToString();
			}

			// Only this branch adds or removes a tab page. The other branches just set control
			// values.
			if (e.PropertyName == "IsExtendedConfigurationAllowed" || e.PropertyName == "AllProperties")
			{
				// The extended tab is taken out of the tab control rather than hidden, and put
				// back directly after the server tab, so the tab order stays the same whenever it
				// is allowed again.
				if (Manager.IsExtendedConfigurationAllowed && !tabControl.TabPages.Contains(tabPageExtendedServer))
				{
					// IndexOf plus one puts the page directly after the server tab. With the
					// server tab at 0, the extended tab goes to index 1, ahead of Client Settings.
					tabControl.TabPages.Insert(tabControl.TabPages.IndexOf(tabPageServer) + 1, tabPageExtendedServer);
				}
				else if (!Manager.IsExtendedConfigurationAllowed && tabControl.TabPages.Contains(tabPageExtendedServer))
				{
					// The Contains checks make both operations idempotent, so repeated
					// notifications neither add a second copy nor remove a missing page.
					tabControl.TabPages.Remove(tabPageExtendedServer);
				}
			}

			if (e.PropertyName == "UseExtendedConfiguration" || e.PropertyName == "AllProperties")
			{
				// A true UseExtendedConfiguration checks the extended Standard button, which
				// matches the standard tab, where a true UseStandardConfiguration checks Standard.
				radioButtonEStandard.Checked = Manager.UseExtendedConfiguration;
				radioButtonECustomization.Checked = !Manager.UseExtendedConfiguration;
			}

			if (e.PropertyName == "ExtendedConfigurationServer" || e.PropertyName == "AllProperties")
			{
				textBoxEServer.Text = Manager.ExtendedConfigurationServer;
			}

			if (e.PropertyName == "ExtendedConfigurationPortNumber" || e.PropertyName == "AllProperties")
			{
				numericBoxEPortNumber.Text = Manager.ExtendedConfigurationPortNumber.ToString();
			}

			if (e.PropertyName == "ExtendedConfigurationUseSecuredProtocol" || e.PropertyName == "AllProperties")
			{
				checkBoxEUseSecuredProtocol.Checked = Manager.ExtendedConfigurationUseSecuredProtocol;
			}

			if (e.PropertyName == "ExtendedConfigurationTimeoutInSeconds" || e.PropertyName == "AllProperties")
			{
				numericBoxETimeOut.Text = Manager.ExtendedConfigurationTimeoutInSeconds.ToString();
			}

			if (e.PropertyName == "OnLineServices" || e.PropertyName == "AllProperties")
			{
				// Rebuilds both service lists and also reconciles the shared server fields with
				// the services.
				UpdateDisplay();
			}

			if (e.PropertyName == "ClientShortNameLabel" || e.PropertyName == "AllProperties")
			{
				// An empty label from the manager keeps the localized caption set in the
				// constructor.
				if (!string.IsNullOrEmpty(Manager.ClientShortNameLabel))
				{
					// Uses the same colon format as the constructor's caption, so a
					// manager-supplied label looks like the localized one.
					labelClientShortName.Text = string.Format(LocalizedText.StringConcatenationColon, Manager.ClientShortNameLabel, string.Empty);
				}
			}

			if (e.PropertyName == "ClientShortName" || e.PropertyName == "AllProperties")
			{
				textBoxClientShortName.Text = Manager.ClientShortName;
			}

			if (e.PropertyName == "ClientUserShortName" || e.PropertyName == "AllProperties")
			{
				textBoxClientUserShortName.Text = Manager.ClientUserShortName;
			}

			if (e.PropertyName == "ClientUserPassword" || e.PropertyName == "AllProperties")
			{
				// The box masks its characters on screen, but the manager's full text is copied
				// into it.
				textBoxClientUserPassword.Text = Manager.ClientUserPassword;
			}

			if (e.PropertyName == "PointOfSaleShortName" || e.PropertyName == "AllProperties")
			{
				textBoxPointOfSaleShortName.Text = Manager.PointOfSaleShortName;
			}

			if (e.PropertyName == "UseKeyLogin" || e.PropertyName == "AllProperties")
			{
				checkBoxKeyLogin.Checked = Manager.UseKeyLogin;
			}

			if (e.PropertyName == "AvailableKeyLoginReaderTypes" || e.PropertyName == "AllProperties")
			{
				// The current choice is read before the list is refilled, because refilling can
				// change the selection and, through the changed event, write a different value
				// back to the manager.
				OneToOneRelationStruct keyLoginReaderType = Manager.KeyLoginReaderType;
				// The list is refilled from the manager's available reader types, then the reader
				// type saved above is reselected.
				oneToOneRelationKeyLoginReaderType.FillValuesList(Manager.AvailableKeyLoginReaderTypes);
				oneToOneRelationKeyLoginReaderType.SelectedObject = keyLoginReaderType;
			}

			// This branch comes after the list refill, so during a full refresh the selection is
			// applied to a list that has already been filled.
			if (e.PropertyName == "KeyLoginReaderType" || e.PropertyName == "AllProperties")
			{
				oneToOneRelationKeyLoginReaderType.SelectedObject = Manager.KeyLoginReaderType;
			}

			if (e.PropertyName == "AvailableKeyLoginPorts" || e.PropertyName == "AllProperties")
			{
				// Same order as for the reader type: remember the port, refill the list, then
				// reselect it.
				OneToOneRelationStruct keyLoginPort = Manager.KeyLoginPort;
				// The list is refilled from the manager's available ports, then the port saved
				// above is reselected.
				oneToOneRelationKeyLoginPort.FillValuesList(Manager.AvailableKeyLoginPorts);
				oneToOneRelationKeyLoginPort.SelectedObject = keyLoginPort;
			}

			if (e.PropertyName == "KeyLoginPort" || e.PropertyName == "AllProperties")
			{
				oneToOneRelationKeyLoginPort.SelectedObject = Manager.KeyLoginPort;
			}

			if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
			{
				// Touch keyboards are attached to or detached from every editable field together;
				// Dispose detaches the same set.
				if (Manager.UseTouchScreenExtension)
				{
					TouchScreenExtension.Add(textBoxServer, PresentationLayerHelper.PadKeyboard);
					TouchScreenExtension.Add(numericBoxPortNumber, PresentationLayerHelper.NumericPadKeyboard);
					TouchScreenExtension.Add(numericBoxTimeout, PresentationLayerHelper.NumericPadKeyboard);
					// The service lists are attached without a keyboard argument, unlike the text
					// and numeric boxes.
					TouchScreenExtension.Add(oneToNRelation);

					TouchScreenExtension.Add(textBoxEServer, PresentationLayerHelper.PadKeyboard);
					TouchScreenExtension.Add(numericBoxEPortNumber, PresentationLayerHelper.NumericPadKeyboard);
					TouchScreenExtension.Add(numericBoxETimeOut, PresentationLayerHelper.NumericPadKeyboard);
					TouchScreenExtension.Add(oneToNRelationExtended);

					TouchScreenExtension.Add(textBoxClientShortName, PresentationLayerHelper.PadKeyboard);
					TouchScreenExtension.Add(textBoxClientUserShortName, PresentationLayerHelper.PadKeyboard);
					TouchScreenExtension.Add(textBoxClientUserPassword, PresentationLayerHelper.PadKeyboard);
					TouchScreenExtension.Add(textBoxPointOfSaleShortName, PresentationLayerHelper.PadKeyboard);

					TouchScreenExtension.Add(oneToOneRelationKeyLoginReaderType);
					TouchScreenExtension.Add(oneToOneRelationKeyLoginPort);
				}
				else
				{
					// The same controls are detached as are attached above, so switching the
					// extension off leaves none of them attached.
					TouchScreenExtension.Remove(textBoxServer);
					TouchScreenExtension.Remove(numericBoxPortNumber);
					TouchScreenExtension.Remove(numericBoxTimeout);
					TouchScreenExtension.Remove(oneToNRelation);

					TouchScreenExtension.Remove(textBoxEServer);
					TouchScreenExtension.Remove(numericBoxEPortNumber);
					TouchScreenExtension.Remove(numericBoxETimeOut);
					TouchScreenExtension.Remove(oneToNRelationExtended);

					TouchScreenExtension.Remove(textBoxClientShortName);
					TouchScreenExtension.Remove(textBoxClientUserShortName);
					TouchScreenExtension.Remove(textBoxClientUserPassword);
					TouchScreenExtension.Remove(textBoxPointOfSaleShortName);

					TouchScreenExtension.Remove(oneToOneRelationKeyLoginReaderType);
					TouchScreenExtension.Remove(oneToOneRelationKeyLoginPort);
				}
			}

			if (e.PropertyName == "FocusedControl" || e.PropertyName == "AllProperties")
			{
				// Both stay null when FocusedControl is None or has no case below, and then
				// neither the tab nor the focus changes.
				TabPage focusedTabPage = null;
				Control focusedControl = null;
				switch (Manager.FocusedControl)
				{
					case Controls4OnLineConfigurationWindowEnum.UseStandardConfiguration:
						focusedTabPage = tabPageServer;
						focusedControl = radioButtonStandard;
						break;
					case Controls4OnLineConfigurationWindowEnum.StandardConfigurationServer:
						focusedTabPage = tabPageServer;
						focusedControl = textBoxServer;
						break;
					case Controls4OnLineConfigurationWindowEnum.StandardConfigurationPortNumber:
						focusedTabPage = tabPageServer;
						focusedControl = numericBoxPortNumber;
						break;
					case Controls4OnLineConfigurationWindowEnum.StandardConfigurationUseSecuredProtocol:
						focusedTabPage = tabPageServer;
						focusedControl = checkBoxUseSecuredProtocol;
						break;
					case Controls4OnLineConfigurationWindowEnum.StandardConfigurationTimeoutInSeconds:
						focusedTabPage = tabPageServer;
						focusedControl = numericBoxTimeout;
						break;
					case Controls4OnLineConfigurationWindowEnum.StandardConfigurationOnLineServices:
						focusedTabPage = tabPageServer;
						focusedControl = oneToNRelation;
						break;
					case Controls4OnLineConfigurationWindowEnum.UseExtendedConfiguration:
						// The extended targets select the extended tab page even though it can be
						// taken out of the tab control by the IsExtendedConfigurationAllowed
						// branch.
						focusedTabPage = tabPageExtendedServer;
						focusedControl = radioButtonEStandard;
						break;
					case Controls4OnLineConfigurationWindowEnum.ExtendedConfigurationServer:
						focusedTabPage = tabPageExtendedServer;
						focusedControl = textBoxEServer;
						break;
					case Controls4OnLineConfigurationWindowEnum.ExtendedConfigurationPortNumber:
						focusedTabPage = tabPageExtendedServer;
						focusedControl = numericBoxEPortNumber;
						break;
					case Controls4OnLineConfigurationWindowEnum.ExtendedConfigurationUseSecuredProtocol:
						focusedTabPage = tabPageExtendedServer;
						focusedControl = checkBoxEUseSecuredProtocol;
						break;
					case Controls4OnLineConfigurationWindowEnum.ExtendedConfigurationTimeoutInSeconds:
						focusedTabPage = tabPageExtendedServer;
						focusedControl = numericBoxETimeOut;
						break;
					case Controls4OnLineConfigurationWindowEnum.ExtendedConfigurationOnLineServices:
						focusedTabPage = tabPageExtendedServer;
						focusedControl = oneToNRelationExtended;
						break;
					case Controls4OnLineConfigurationWindowEnum.ClientShortName:
						focusedTabPage = tabPageClientSettings;
						focusedControl = textBoxClientShortName;
						break;
					case Controls4OnLineConfigurationWindowEnum.ClientUserShortName:
						focusedTabPage = tabPageClientSettings;
						focusedControl = textBoxClientUserShortName;
						break;
					case Controls4OnLineConfigurationWindowEnum.ClientUserPassword:
						focusedTabPage = tabPageClientSettings;
						focusedControl = textBoxClientUserPassword;
						break;
					case Controls4OnLineConfigurationWindowEnum.PointOfSaleShortName:
						focusedTabPage = tabPageClientSettings;
						focusedControl = textBoxPointOfSaleShortName;
						break;
					case Controls4OnLineConfigurationWindowEnum.UseKeyLogin:
						focusedTabPage = tabPageKeyLogin;
						focusedControl = checkBoxKeyLogin;
						break;
					case Controls4OnLineConfigurationWindowEnum.KeyLoginReaderType:
						focusedTabPage = tabPageKeyLogin;
						focusedControl = oneToOneRelationKeyLoginReaderType;
						break;
					case Controls4OnLineConfigurationWindowEnum.KeyLoginPort:
						focusedTabPage = tabPageKeyLogin;
						focusedControl = oneToOneRelationKeyLoginPort;
						break;
				}

				// The tab is selected before the control because a control on a hidden tab cannot
				// take focus.
				if (focusedTabPage != null)
				{
					// Selecting the tab first lets the CanSelect and CanFocus checks below see the
					// control on a visible page.
					tabControl.SelectedTab = focusedTabPage;
				}

				if (focusedControl != null)
				{
					// Fields can be disabled by the standard or customization choice or by key
					// login being off; then focus goes to the next selectable control instead.
					if (focusedControl.CanSelect && focusedControl.CanFocus)
					{
						focusedControl.Select();
						focusedControl.Focus();
					}
					else
					{
						SelectNextControl(focusedControl, true, true, true, true);
					}
				}
			}
		}

		/// <summary>
		/// Keeps the per-service settings and the shared server fields consistent, then rebuilds
		/// both service lists. In standard mode the shared server, port, protocol and timeout are
		/// copied into every service; in customization mode the first service's values are copied
		/// back into the shared fields. Does nothing without a manager.
		/// </summary>
		private void UpdateDisplay()
		{
			// Without a manager there is nothing to reconcile or list. Handlers that run before a
			// manager is set end here.
			if (Manager == null)
			{
				return;
			}

			// In standard mode every service gets the shared values. For example, a shared server
			// "srv" and port 8080 are written into each service, so all rows show the same
			// address.
			if (Manager.UseStandardConfiguration && Manager.StandardConfigurationOnLineServices != null)
			{
				foreach (OnLineService onLineService in Manager.StandardConfigurationOnLineServices)
				{
					onLineService.Server = Manager.StandardConfigurationServer;
					onLineService.PortNumber = Manager.StandardConfigurationPortNumber;
					onLineService.UseSecuredProtocol = Manager.StandardConfigurationUseSecuredProtocol;
					onLineService.TimeoutInSeconds = Manager.StandardConfigurationTimeoutInSeconds;
				}
			}
			else if (!Manager.UseStandardConfiguration && Manager.StandardConfigurationOnLineServices != null && Manager.StandardConfigurationOnLineServices.Length > 0)
			{
				// In customization mode only the first service is read, and its four values become
				// the shared fields that the standard controls show when the mode is switched
				// back.
				OnLineService onLineService = Manager.StandardConfigurationOnLineServices[0];
				if (onLineService != null)
				{
					Manager.StandardConfigurationServer = onLineService.Server;
					Manager.StandardConfigurationPortNumber = onLineService.PortNumber;
					Manager.StandardConfigurationUseSecuredProtocol = onLineService.UseSecuredProtocol;
					Manager.StandardConfigurationTimeoutInSeconds = onLineService.TimeoutInSeconds;
				}
			}

			// The list is emptied before being filled so the control does not redraw for each
			// changed row.
			oneToNRelation.FillListView(new OneToNRelationStruct[0]); // To accelerate the update of the display
			// Without a service array the list stays empty after the clearing call above.
			if (Manager.StandardConfigurationOnLineServices != null)
			{
				// One slot per service, so the array length matches the number of rows.
				OneToNRelationStruct[] relatedObjectProperties = new OneToNRelationStruct[Manager.StandardConfigurationOnLineServices.Length];
				// A default struct has no related object, which marks "no first row yet" in the
				// loop.
				OneToNRelationStruct first = new OneToNRelationStruct();
				int index = 0;
				foreach (OnLineService onLineService in Manager.StandardConfigurationOnLineServices)
				{
					index++;
					// Row captions are numbered from 1; for example the second service reads "2. "
					// followed by its name, " -> " and its full address.
					OneToNRelationStruct current = new OneToNRelationStruct(onLineService, index.ToString() + ". " + onLineService.Name + " -> " + Manager.GetOnLineServiceFullAddress(onLineService));
					// Remembers the first row so it can be selected after filling; a service that
					// is null would fail on its Name before this point.
					if (first.RelatedObject == null)
					{
						first = current;
					}
					// index was already raised, so index - 1 places row 1 in slot 0.
					relatedObjectProperties[index - 1] = current;
				}
				// The filled array replaces the empty one in a single call.
				oneToNRelation.FillListView(relatedObjectProperties);
				if (first.RelatedObject != null)
				{
					// Selects the first row whenever at least one row exists. A single-element
					// array keeps the selection to that row.
					oneToNRelation.SelectedObjects = new object[] { first };
				}
			}

			// The extended list follows the same two rules, reading the extended flag and the
			// extended shared fields.
			if (Manager.UseExtendedConfiguration && Manager.ExtendedConfigurationOnLineServices != null)
			{
				foreach (OnLineService onLineService in Manager.ExtendedConfigurationOnLineServices)
				{
					onLineService.Server = Manager.ExtendedConfigurationServer;
					onLineService.PortNumber = Manager.ExtendedConfigurationPortNumber;
					onLineService.UseSecuredProtocol = Manager.ExtendedConfigurationUseSecuredProtocol;
					onLineService.TimeoutInSeconds = Manager.ExtendedConfigurationTimeoutInSeconds;
				}
			}
			else if (!Manager.UseExtendedConfiguration && Manager.ExtendedConfigurationOnLineServices != null && Manager.ExtendedConfigurationOnLineServices.Length > 0)
			{
				OnLineService onLineService = Manager.ExtendedConfigurationOnLineServices[0];
				if (onLineService != null)
				{
					Manager.ExtendedConfigurationServer = onLineService.Server;
					Manager.ExtendedConfigurationPortNumber = onLineService.PortNumber;
					Manager.ExtendedConfigurationUseSecuredProtocol = onLineService.UseSecuredProtocol;
					Manager.ExtendedConfigurationTimeoutInSeconds = onLineService.TimeoutInSeconds;
				}
			}

			// Same steps as for the standard list, applied to the extended services.
			oneToNRelationExtended.FillListView(new OneToNRelationStruct[0]); // To accelerate the update of the display
			if (Manager.ExtendedConfigurationOnLineServices != null)
			{
				OneToNRelationStruct[] relatedObjectProperties = new OneToNRelationStruct[Manager.ExtendedConfigurationOnLineServices.Length];
				OneToNRelationStruct first = new OneToNRelationStruct();
				int index = 0;
				foreach (OnLineService onLineService in Manager.ExtendedConfigurationOnLineServices)
				{
					index++;
					OneToNRelationStruct current = new OneToNRelationStruct(onLineService, index.ToString() + ". " + onLineService.Name + " -> " + Manager.GetOnLineServiceFullAddress(onLineService));
					if (first.RelatedObject == null)
					{
						first = current;
					}
					relatedObjectProperties[index - 1] = current;
				}
				oneToNRelationExtended.FillListView(relatedObjectProperties);
				if (first.RelatedObject != null)
				{
					oneToNRelationExtended.SelectedObjects = new object[] { first };
				}
			}
		}

		/// <summary>
		/// Opens the focused service in its own dialog; the lists are rebuilt only when that dialog
		/// returns OK.
		/// </summary>
		private void oneToNRelation_OpenClicked(object sender, EventArgs e)
		{
			// Does nothing when no row is focused.
			if (oneToNRelation.FocusedObject != null)
			{
				Cursor oldCursor = Cursor;
				Cursor = Cursors.WaitCursor;

				// The list holds only OnLineService objects, because UpdateDisplay fills it with
				// them.
				OnLineService onLineService = (OnLineService)oneToNRelation.FocusedObject;
				// The dialog receives the manager and a one-element array holding the focused
				// service. The using block disposes the dialog once it closes.
				using (FormOnLineService formOnLineService = new FormOnLineService(Manager, new OnLineService[] { onLineService }))
				{
					// Setting the owner keeps the child dialog tied to this form.
					formOnLineService.Owner = this;
					// Creating the handle while the wait cursor shows lets the costly set-up
					// happen before the dialog appears.
					formOnLineService.CreateControl();

					// The normal cursor is shown while the user works in the child dialog.
					Cursor = Cursors.Default;
					DialogResult dialogResult = formOnLineService.ShowDialog(this);

					Cursor = Cursors.WaitCursor;
					// Lets pending paint messages run after the child dialog closes, before the
					// list is rebuilt under the wait cursor.
					Application.DoEvents();
					// Cancelling the child dialog leaves the list as it was; OK rebuilds both
					// lists so the row caption shows the edited address.
					if (dialogResult == DialogResult.OK)
					{
						UpdateDisplay();
					}
				}

				// Restores the cursor saved before the dialog was opened.
				Cursor = oldCursor;
			}
		}

		/// <summary>
		/// Same steps as oneToNRelation_OpenClicked, applied to the focused row of the extended
		/// services list.
		/// </summary>
		private void oneToNRelationExtended_OpenClicked(object sender, EventArgs e)
		{
			if (oneToNRelationExtended.FocusedObject != null)
			{
				Cursor oldCursor = Cursor;
				Cursor = Cursors.WaitCursor;

				OnLineService onLineService = (OnLineService)oneToNRelationExtended.FocusedObject;
				using (FormOnLineService formOnLineService = new FormOnLineService(Manager, new OnLineService[] { onLineService }))
				{
					formOnLineService.Owner = this;
					formOnLineService.CreateControl();

					Cursor = Cursors.Default;
					DialogResult dialogResult = formOnLineService.ShowDialog(this);

					Cursor = Cursors.WaitCursor;
					Application.DoEvents();
					if (dialogResult == DialogResult.OK)
					{
						UpdateDisplay();
					}
				}

				Cursor = oldCursor;
			}
		}

		/// <summary>
		/// The two radio buttons are kept opposite by hand because they sit in different group
		/// boxes and are not grouped by Windows Forms.
		/// </summary>
		private void radioButtonStandard_CheckedChanged(object sender, EventArgs e)
		{
			// Runs both when the user clicks and when Manager_PropertyChanged sets the button from
			// the manager.
			if (Manager != null)
			{
				// The manager is updated first so UpdateDisplay reads the new mode.
				Manager.UseStandardConfiguration = radioButtonStandard.Checked;
			}

			// Setting the other button runs its handler, which sets this button to the value it
			// already has. CheckedChanged fires only on a change, so the exchange stops there.
			radioButtonCustomization.Checked = !radioButtonStandard.Checked;

			// The shared server fields are editable only in standard mode; per-service editing is
			// enabled by the customization handler.
			textBoxServer.Enabled = radioButtonStandard.Checked;
			numericBoxPortNumber.Enabled = radioButtonStandard.Checked;
			checkBoxUseSecuredProtocol.Enabled = radioButtonStandard.Checked;
			numericBoxTimeout.Enabled = radioButtonStandard.Checked;

			// Called after the manager flag is set, so the list reflects the newly chosen mode.
			UpdateDisplay();
		}

		/// <summary>
		/// Runs on each change of the customization button, whether the user clicked it or the
		/// standard handler set it.
		/// </summary>
		private void radioButtonCustomization_CheckedChanged(object sender, EventArgs e)
		{
			// Setting the standard button here runs its handler, which also updates the manager
			// and calls UpdateDisplay.
			radioButtonStandard.Checked = !radioButtonCustomization.Checked;

			// The service list can be edited only in customization mode, the opposite of the
			// shared fields.
			oneToNRelation.Enabled = radioButtonCustomization.Checked;

			UpdateDisplay();
		}

		private void textBoxServer_TextChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				// Every edit of a shared field calls UpdateDisplay, which in standard mode copies
				// the new value into all standard services at once.
				Manager.StandardConfigurationServer = textBoxServer.Text;
			}

			// Rebuilds the list even without a manager; UpdateDisplay then returns at once.
			UpdateDisplay();
		}

		private void numericBoxPortNumber_ValueChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				// The numeric box value is cast to int before storage; the manager decides what
				// range it accepts.
				Manager.StandardConfigurationPortNumber = (int)numericBoxPortNumber.Value;
			}

			// A new port shows at once in every row's address while standard mode copies it into
			// each service.
			UpdateDisplay();
		}

		private void checkBoxUseSecuredProtocol_CheckedChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				Manager.StandardConfigurationUseSecuredProtocol = checkBoxUseSecuredProtocol.Checked;
			}

			// The protocol flag follows the same path as the server text.
			UpdateDisplay();
		}

		private void numericBoxTimeout_ValueChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				Manager.StandardConfigurationTimeoutInSeconds = (int)numericBoxTimeout.Value;
			}

			// The timeout follows the same path as the port number.
			UpdateDisplay();
		}

		/// <summary>
		/// The client fields only write through to the manager. They feed no service, so
		/// UpdateDisplay is not called.
		/// </summary>
		private void textBoxClientShortName_TextChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				Manager.ClientShortName = textBoxClientShortName.Text;
			}
		}

		private void textBoxClientUserShortName_TextChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				Manager.ClientUserShortName = textBoxClientUserShortName.Text;
			}
		}

		private void textBoxClientUserPassword_TextChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				Manager.ClientUserPassword = textBoxClientUserPassword.Text;
			}
		}

		private void textBoxPointOfSaleShortName_TextChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				Manager.PointOfSaleShortName = textBoxPointOfSaleShortName.Text;
			}
		}

		/// <summary>
		/// Also runs when the manager's UseKeyLogin is pushed into the check box, so the list
		/// states follow the manager as well.
		/// </summary>
		private void checkBoxKeyLogin_CheckedChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				Manager.UseKeyLogin = checkBoxKeyLogin.Checked;
			}

			// The reader and port choices are usable only while key login is on.
			oneToOneRelationKeyLoginReaderType.Enabled = checkBoxKeyLogin.Checked;
			oneToOneRelationKeyLoginPort.Enabled = checkBoxKeyLogin.Checked;
		}

		private void oneToOneRelationKeyLoginReaderType_SelectedObjectChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				// An empty selection is cast to the struct; the casts assume the control never
				// holds null, which the designer setting WithNullObject = false is meant to keep.
				Manager.KeyLoginReaderType = (OneToOneRelationStruct)oneToOneRelationKeyLoginReaderType.SelectedObject;
			}
		}

		private void oneToOneRelationKeyLoginPort_SelectedObjectChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				// Cast the same way as the reader type selection above.
				Manager.KeyLoginPort = (OneToOneRelationStruct)oneToOneRelationKeyLoginPort.SelectedObject;
			}
		}

		/// <summary>
		/// Mirrors radioButtonStandard_CheckedChanged for the extended server; the extended manager
		/// flag follows the extended standard button.
		/// </summary>
		private void radioButtonEStandard_CheckedChanged(object sender, EventArgs e)
		{
			// The extended flag is written before the rebuild, so UpdateDisplay reads the new
			// extended mode.
			if (Manager != null)
			{
				Manager.UseExtendedConfiguration = radioButtonEStandard.Checked;
			}

			// Keeps the extended pair opposite in the same way as the standard pair.
			radioButtonECustomization.Checked = !radioButtonEStandard.Checked;

			textBoxEServer.Enabled = radioButtonEStandard.Checked;
			numericBoxEPortNumber.Enabled = radioButtonEStandard.Checked;
			checkBoxEUseSecuredProtocol.Enabled = radioButtonEStandard.Checked;
			numericBoxETimeOut.Enabled = radioButtonEStandard.Checked;

			UpdateDisplay();
		}

		/// <summary>
		/// Setting the extended Standard button runs its handler, which updates the manager's
		/// extended flag and the extended field states.
		/// </summary>
		private void radioButtonECustomization_CheckedChanged(object sender, EventArgs e)
		{
			radioButtonEStandard.Checked = !radioButtonECustomization.Checked;

			// The extended service list can be edited only in extended customization mode.
			oneToNRelationExtended.Enabled = radioButtonECustomization.Checked;

			UpdateDisplay();
		}

		private void textBoxEServer_TextChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				// In extended standard mode the new server is copied into every extended service
				// when UpdateDisplay runs.
				Manager.ExtendedConfigurationServer = textBoxEServer.Text;
			}

			UpdateDisplay();
		}

		private void numericBoxEPortNumber_ValueChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				// Same path as the standard port number, writing the extended port.
				Manager.ExtendedConfigurationPortNumber = (int)numericBoxEPortNumber.Value;
			}

			UpdateDisplay();
		}

		private void checkBoxEUseSecuredProtocol_CheckedChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				// Same path as the standard protocol flag, writing the extended flag.
				Manager.ExtendedConfigurationUseSecuredProtocol = checkBoxEUseSecuredProtocol.Checked;
			}

			UpdateDisplay();
		}

		private void numericBoxETimeOut_ValueChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				// Same path as the standard timeout, writing the extended timeout.
				Manager.ExtendedConfigurationTimeoutInSeconds = (int)numericBoxETimeOut.Value;
			}

			UpdateDisplay();
		}

		#endregion
		#region Auto-generated methods

		/// <summary>
		/// <para>
		/// See <see cref="Component.Dispose"/>
		/// </para>
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Only an explicit disposal detaches keyboards and disposes components.
			if (disposing)
			{
				// Touch keyboards are detached before the controls go away so the extension holds
				// no reference to disposed controls.
				TouchScreenExtension.Remove(textBoxServer);
				TouchScreenExtension.Remove(numericBoxPortNumber);
				TouchScreenExtension.Remove(numericBoxTimeout);
				TouchScreenExtension.Remove(oneToNRelation);

				TouchScreenExtension.Remove(textBoxEServer);
				TouchScreenExtension.Remove(numericBoxEPortNumber);
				TouchScreenExtension.Remove(numericBoxETimeOut);
				TouchScreenExtension.Remove(oneToNRelationExtended);

				TouchScreenExtension.Remove(textBoxClientShortName);
				TouchScreenExtension.Remove(textBoxClientUserShortName);
				TouchScreenExtension.Remove(textBoxClientUserPassword);
				TouchScreenExtension.Remove(textBoxPointOfSaleShortName);

				TouchScreenExtension.Remove(oneToOneRelationKeyLoginReaderType);
				TouchScreenExtension.Remove(oneToOneRelationKeyLoginPort);

				// InitializeComponent never assigns components, so this check is what keeps the
				// call from running on null.
				if (components != null)
				{
					components.Dispose();
				}
			}

			// The base disposal runs before the manager is cleared.
			base.Dispose(disposing);
			// Clearing the manager last unhooks its events, so a manager that lives longer does
			// not call into a disposed form.
			Manager = null;
		}

		#endregion
		#region Windows Form Designer generated code

		/// <summary>
		/// Left null by InitializeComponent, which creates its controls directly.
		/// </summary>
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Shows the standard services, one row per service. It is enabled only in customization
		/// mode.
		/// </summary>
		private TorvoZo.Windows.Forms.OneToNRelation oneToNRelation;
		private System.Windows.Forms.TabControl tabControl;
		private System.Windows.Forms.TabPage tabPageServer;
		private System.Windows.Forms.GroupBox groupBoxStandard;
		private System.Windows.Forms.TabPage tabPageClientSettings;
		private System.Windows.Forms.Panel panelStandard;
		private System.Windows.Forms.RadioButton radioButtonStandard;
		private System.Windows.Forms.Panel panelCustomization;
		private System.Windows.Forms.GroupBox groupBoxCustomization;
		private System.Windows.Forms.RadioButton radioButtonCustomization;
		private TorvoZo.Windows.Forms.NumericBox numericBoxTimeout;
		private TorvoZo.Windows.Forms.NumericBox numericBoxPortNumber;
		private System.Windows.Forms.TextBox textBoxServer;
		private System.Windows.Forms.Label labelTimeout;
		private System.Windows.Forms.Label labelPortNumber;
		private System.Windows.Forms.Label labelServerIPAddress;
		private System.Windows.Forms.CheckBox checkBoxUseSecuredProtocol;
		private System.Windows.Forms.TextBox textBoxClientUserPassword;
		private System.Windows.Forms.Label labelClientUserPassword;
		private System.Windows.Forms.TextBox textBoxClientUserShortName;
		private System.Windows.Forms.Label labelClientUserShortName;
		private System.Windows.Forms.TextBox textBoxClientShortName;
		private System.Windows.Forms.Label labelClientShortName;
		private System.Windows.Forms.CheckBox checkBoxKeyLogin;
		private System.Windows.Forms.TabPage tabPageExtendedServer;
		private System.Windows.Forms.Panel panelExtended;
		private System.Windows.Forms.GroupBox groupBoxExtended;
		private TorvoZo.Windows.Forms.NumericBox numericBoxETimeOut;
		private TorvoZo.Windows.Forms.NumericBox numericBoxEPortNumber;
		private System.Windows.Forms.TextBox textBoxEServer;
		private System.Windows.Forms.Label labelETimeOut;
		private System.Windows.Forms.Label labelEPortNumber;
		private System.Windows.Forms.Label labelEServer;
		private System.Windows.Forms.CheckBox checkBoxEUseSecuredProtocol;
		private System.Windows.Forms.RadioButton radioButtonEStandard;
		private System.Windows.Forms.GroupBox groupBoxECustomize;
		private System.Windows.Forms.RadioButton radioButtonECustomization;
		/// <summary>
		/// The extended counterpart of oneToNRelation, rebuilt by the second half of UpdateDisplay.
		/// </summary>
		private TorvoZo.Windows.Forms.OneToNRelation oneToNRelationExtended;
		private System.Windows.Forms.TextBox textBoxPointOfSaleShortName;
		private System.Windows.Forms.Label labelPointOfSaleShortName;
		private System.Windows.Forms.Panel panelECustomization;
		private System.Windows.Forms.TabPage tabPageKeyLogin;
		private System.Windows.Forms.Label labelKeyLoginPort;
		private System.Windows.Forms.Label labelKeyLoginReaderType;
		/// <summary>
		/// The reader and port lists are set by the designer to start disabled and to carry no null
		/// entry.
		/// </summary>
		private TorvoZo.Windows.Forms.OneToOneRelation oneToOneRelationKeyLoginPort;
		private TorvoZo.Windows.Forms.OneToOneRelation oneToOneRelationKeyLoginReaderType;
		private System.Windows.Forms.GroupBox groupBoxCredentials;

		/// <summary>
		/// <para>
		/// See <see cref="FormOnLineConfiguration()"/>, <see cref="FormOnLineConfiguration(IOnLineConfigurationWindowManager)"/>,
		/// <see cref="SecondaryWindowForm.Manager"/>
		/// </para>
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormOnLineConfiguration));
			this.oneToNRelation = new TorvoZo.Windows.Forms.OneToNRelation();
			this.tabControl = new System.Windows.Forms.TabControl();
			this.tabPageServer = new System.Windows.Forms.TabPage();
			this.panelCustomization = new System.Windows.Forms.Panel();
			this.groupBoxCustomization = new System.Windows.Forms.GroupBox();
			this.radioButtonCustomization = new System.Windows.Forms.RadioButton();
			this.panelStandard = new System.Windows.Forms.Panel();
			this.groupBoxStandard = new System.Windows.Forms.GroupBox();
			this.numericBoxTimeout = new TorvoZo.Windows.Forms.NumericBox();
			this.numericBoxPortNumber = new TorvoZo.Windows.Forms.NumericBox();
			this.textBoxServer = new System.Windows.Forms.TextBox();
			this.labelTimeout = new System.Windows.Forms.Label();
			this.labelPortNumber = new System.Windows.Forms.Label();
			this.labelServerIPAddress = new System.Windows.Forms.Label();
			this.checkBoxUseSecuredProtocol = new System.Windows.Forms.CheckBox();
			this.radioButtonStandard = new System.Windows.Forms.RadioButton();
			this.tabPageExtendedServer = new System.Windows.Forms.TabPage();
			this.panelECustomization = new System.Windows.Forms.Panel();
			this.groupBoxECustomize = new System.Windows.Forms.GroupBox();
			this.radioButtonECustomization = new System.Windows.Forms.RadioButton();
			this.oneToNRelationExtended = new TorvoZo.Windows.Forms.OneToNRelation();
			this.panelExtended = new System.Windows.Forms.Panel();
			this.groupBoxExtended = new System.Windows.Forms.GroupBox();
			this.numericBoxETimeOut = new TorvoZo.Windows.Forms.NumericBox();
			this.numericBoxEPortNumber = new TorvoZo.Windows.Forms.NumericBox();
			this.textBoxEServer = new System.Windows.Forms.TextBox();
			this.labelETimeOut = new System.Windows.Forms.Label();
			this.labelEPortNumber = new System.Windows.Forms.Label();
			this.labelEServer = new System.Windows.Forms.Label();
			this.checkBoxEUseSecuredProtocol = new System.Windows.Forms.CheckBox();
			this.radioButtonEStandard = new System.Windows.Forms.RadioButton();
			this.tabPageClientSettings = new System.Windows.Forms.TabPage();
			this.groupBoxCredentials = new System.Windows.Forms.GroupBox();
			this.textBoxClientUserShortName = new System.Windows.Forms.TextBox();
			this.textBoxClientUserPassword = new System.Windows.Forms.TextBox();
			this.labelClientUserShortName = new System.Windows.Forms.Label();
			this.labelClientUserPassword = new System.Windows.Forms.Label();
			this.labelClientShortName = new System.Windows.Forms.Label();
			this.textBoxPointOfSaleShortName = new System.Windows.Forms.TextBox();
			this.textBoxClientShortName = new System.Windows.Forms.TextBox();
			this.labelPointOfSaleShortName = new System.Windows.Forms.Label();
			this.tabPageKeyLogin = new System.Windows.Forms.TabPage();
			this.oneToOneRelationKeyLoginPort = new TorvoZo.Windows.Forms.OneToOneRelation();
			this.oneToOneRelationKeyLoginReaderType = new TorvoZo.Windows.Forms.OneToOneRelation();
			this.labelKeyLoginPort = new System.Windows.Forms.Label();
			this.labelKeyLoginReaderType = new System.Windows.Forms.Label();
			this.checkBoxKeyLogin = new System.Windows.Forms.CheckBox();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
			this.panelHeader.SuspendLayout();
			this.panelMain.SuspendLayout();
			this.panelUserControl.SuspendLayout();
			this.tabControl.SuspendLayout();
			this.tabPageServer.SuspendLayout();
			this.panelCustomization.SuspendLayout();
			this.groupBoxCustomization.SuspendLayout();
			this.panelStandard.SuspendLayout();
			this.groupBoxStandard.SuspendLayout();
			this.tabPageExtendedServer.SuspendLayout();
			this.panelECustomization.SuspendLayout();
			this.groupBoxECustomize.SuspendLayout();
			this.panelExtended.SuspendLayout();
			this.groupBoxExtended.SuspendLayout();
			this.tabPageClientSettings.SuspendLayout();
			this.groupBoxCredentials.SuspendLayout();
			this.tabPageKeyLogin.SuspendLayout();
			this.SuspendLayout();
			// 
			// labelGlossaryDefinition
			// 
			this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 410);
			this.labelGlossaryDefinition.Size = new System.Drawing.Size(260, 52);
			// 
			// pictureBoxObjectImage
			// 
			this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 417);
			// 
			// panelHeader
			// 
			this.panelHeader.Size = new System.Drawing.Size(492, 26);
			// 
			// panelMain
			// 
			this.panelMain.Size = new System.Drawing.Size(492, 406);
			// 
			// panelUserControl
			// 
			this.panelUserControl.Controls.Add(this.tabControl);
			this.panelUserControl.Size = new System.Drawing.Size(492, 380);
			// 
			// oneToNRelation
			// 
			this.oneToNRelation.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.oneToNRelation.Customization = TorvoZo.Windows.Forms.OneToNRelationCustomization.AllOnlyOne;
			this.oneToNRelation.Enabled = false;
			this.oneToNRelation.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.oneToNRelation.Location = new System.Drawing.Point(6, 20);
			this.oneToNRelation.Name = "oneToNRelation";
			this.oneToNRelation.SelectedObjects = new object[0];
			this.oneToNRelation.Size = new System.Drawing.Size(456, 183);
			this.oneToNRelation.TabIndex = 1;
			this.oneToNRelation.OpenClicked += new System.EventHandler(this.oneToNRelation_OpenClicked);
			// 
			// tabControl
			// 
			this.tabControl.Controls.Add(this.tabPageServer);
			this.tabControl.Controls.Add(this.tabPageExtendedServer);
			this.tabControl.Controls.Add(this.tabPageClientSettings);
			this.tabControl.Controls.Add(this.tabPageKeyLogin);
			this.tabControl.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tabControl.Location = new System.Drawing.Point(0, 0);
			this.tabControl.Name = "tabControl";
			this.tabControl.Padding = new System.Drawing.Point(20, 8);
			this.tabControl.SelectedIndex = 0;
			this.tabControl.Size = new System.Drawing.Size(492, 380);
			this.tabControl.TabIndex = 0;
			// 
			// tabPageServer
			// 
			this.tabPageServer.BackColor = System.Drawing.SystemColors.Control;
			this.tabPageServer.Controls.Add(this.panelCustomization);
			this.tabPageServer.Controls.Add(this.panelStandard);
			this.tabPageServer.Location = new System.Drawing.Point(4, 32);
			this.tabPageServer.Name = "tabPageServer";
			this.tabPageServer.Padding = new System.Windows.Forms.Padding(3);
			this.tabPageServer.Size = new System.Drawing.Size(484, 344);
			this.tabPageServer.TabIndex = 0;
			this.tabPageServer.Text = "Server";
			// 
			// panelCustomization
			// 
			this.panelCustomization.Controls.Add(this.groupBoxCustomization);
			this.panelCustomization.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelCustomization.Location = new System.Drawing.Point(3, 122);
			this.panelCustomization.Name = "panelCustomization";
			this.panelCustomization.Padding = new System.Windows.Forms.Padding(5);
			this.panelCustomization.Size = new System.Drawing.Size(478, 219);
			this.panelCustomization.TabIndex = 0;
			// 
			// groupBoxCustomization
			// 
			this.groupBoxCustomization.Controls.Add(this.radioButtonCustomization);
			this.groupBoxCustomization.Controls.Add(this.oneToNRelation);
			this.groupBoxCustomization.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxCustomization.Location = new System.Drawing.Point(5, 5);
			this.groupBoxCustomization.Name = "groupBoxCustomization";
			this.groupBoxCustomization.Size = new System.Drawing.Size(468, 209);
			this.groupBoxCustomization.TabIndex = 0;
			this.groupBoxCustomization.TabStop = false;
			// 
			// radioButtonCustomization
			// 
			this.radioButtonCustomization.AutoSize = true;
			this.radioButtonCustomization.Location = new System.Drawing.Point(10, -1);
			this.radioButtonCustomization.Name = "radioButtonCustomization";
			this.radioButtonCustomization.Size = new System.Drawing.Size(90, 17);
			this.radioButtonCustomization.TabIndex = 0;
			this.radioButtonCustomization.TabStop = true;
			this.radioButtonCustomization.Text = "Customization";
			this.radioButtonCustomization.UseVisualStyleBackColor = true;
			this.radioButtonCustomization.CheckedChanged += new System.EventHandler(this.radioButtonCustomization_CheckedChanged);
			// 
			// panelStandard
			// 
			this.panelStandard.Controls.Add(this.groupBoxStandard);
			this.panelStandard.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelStandard.Location = new System.Drawing.Point(3, 3);
			this.panelStandard.Name = "panelStandard";
			this.panelStandard.Padding = new System.Windows.Forms.Padding(5, 5, 5, 10);
			this.panelStandard.Size = new System.Drawing.Size(478, 119);
			this.panelStandard.TabIndex = 0;
			// 
			// groupBoxStandard
			// 
			this.groupBoxStandard.Controls.Add(this.numericBoxTimeout);
			this.groupBoxStandard.Controls.Add(this.numericBoxPortNumber);
			this.groupBoxStandard.Controls.Add(this.textBoxServer);
			this.groupBoxStandard.Controls.Add(this.labelTimeout);
			this.groupBoxStandard.Controls.Add(this.labelPortNumber);
			this.groupBoxStandard.Controls.Add(this.labelServerIPAddress);
			this.groupBoxStandard.Controls.Add(this.checkBoxUseSecuredProtocol);
			this.groupBoxStandard.Controls.Add(this.radioButtonStandard);
			this.groupBoxStandard.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxStandard.Location = new System.Drawing.Point(5, 5);
			this.groupBoxStandard.Name = "groupBoxStandard";
			this.groupBoxStandard.Size = new System.Drawing.Size(468, 104);
			this.groupBoxStandard.TabIndex = 0;
			this.groupBoxStandard.TabStop = false;
			// 
			// numericBoxTimeout
			// 
			this.numericBoxTimeout.Location = new System.Drawing.Point(174, 74);
			this.numericBoxTimeout.Name = "numericBoxTimeout";
			this.numericBoxTimeout.Size = new System.Drawing.Size(83, 21);
			this.numericBoxTimeout.TabIndex = 7;
			this.numericBoxTimeout.Text = "0";
			this.numericBoxTimeout.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.numericBoxTimeout.Value = 0;
			this.numericBoxTimeout.ValueChanged += new System.EventHandler(this.numericBoxTimeout_ValueChanged);
			// 
			// numericBoxPortNumber
			// 
			this.numericBoxPortNumber.Location = new System.Drawing.Point(174, 47);
			this.numericBoxPortNumber.Name = "numericBoxPortNumber";
			this.numericBoxPortNumber.Size = new System.Drawing.Size(83, 21);
			this.numericBoxPortNumber.TabIndex = 4;
			this.numericBoxPortNumber.Text = "0";
			this.numericBoxPortNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.numericBoxPortNumber.Value = 0;
			this.numericBoxPortNumber.ValueChanged += new System.EventHandler(this.numericBoxPortNumber_ValueChanged);
			// 
			// textBoxServer
			// 
			this.textBoxServer.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxServer.Location = new System.Drawing.Point(174, 20);
			this.textBoxServer.Name = "textBoxServer";
			this.textBoxServer.Size = new System.Drawing.Size(288, 21);
			this.textBoxServer.TabIndex = 2;
			this.textBoxServer.TextChanged += new System.EventHandler(this.textBoxServer_TextChanged);
			// 
			// labelTimeout
			// 
			this.labelTimeout.AutoSize = true;
			this.labelTimeout.Location = new System.Drawing.Point(7, 77);
			this.labelTimeout.Name = "labelTimeout";
			this.labelTimeout.Size = new System.Drawing.Size(49, 13);
			this.labelTimeout.TabIndex = 6;
			this.labelTimeout.Text = "Timeout:";
			// 
			// labelPortNumber
			// 
			this.labelPortNumber.AutoSize = true;
			this.labelPortNumber.Location = new System.Drawing.Point(7, 50);
			this.labelPortNumber.Name = "labelPortNumber";
			this.labelPortNumber.Size = new System.Drawing.Size(71, 13);
			this.labelPortNumber.TabIndex = 3;
			this.labelPortNumber.Text = "Port Number:";
			// 
			// labelServerIPAddress
			// 
			this.labelServerIPAddress.AutoSize = true;
			this.labelServerIPAddress.Location = new System.Drawing.Point(7, 23);
			this.labelServerIPAddress.Name = "labelServerIPAddress";
			this.labelServerIPAddress.Size = new System.Drawing.Size(98, 13);
			this.labelServerIPAddress.TabIndex = 1;
			this.labelServerIPAddress.Text = "Server IP Address:";
			// 
			// checkBoxUseSecuredProtocol
			// 
			this.checkBoxUseSecuredProtocol.AutoSize = true;
			this.checkBoxUseSecuredProtocol.Location = new System.Drawing.Point(263, 49);
			this.checkBoxUseSecuredProtocol.Name = "checkBoxUseSecuredProtocol";
			this.checkBoxUseSecuredProtocol.Size = new System.Drawing.Size(130, 17);
			this.checkBoxUseSecuredProtocol.TabIndex = 5;
			this.checkBoxUseSecuredProtocol.Text = "Use Secured Protocol";
			this.checkBoxUseSecuredProtocol.UseVisualStyleBackColor = true;
			this.checkBoxUseSecuredProtocol.CheckedChanged += new System.EventHandler(this.checkBoxUseSecuredProtocol_CheckedChanged);
			// 
			// radioButtonStandard
			// 
			this.radioButtonStandard.AutoSize = true;
			this.radioButtonStandard.Checked = true;
			this.radioButtonStandard.Location = new System.Drawing.Point(10, -1);
			this.radioButtonStandard.Name = "radioButtonStandard";
			this.radioButtonStandard.Size = new System.Drawing.Size(68, 17);
			this.radioButtonStandard.TabIndex = 0;
			this.radioButtonStandard.TabStop = true;
			this.radioButtonStandard.Text = "Standard";
			this.radioButtonStandard.UseVisualStyleBackColor = true;
			this.radioButtonStandard.CheckedChanged += new System.EventHandler(this.radioButtonStandard_CheckedChanged);
			// 
			// tabPageExtendedServer
			// 
			this.tabPageExtendedServer.BackColor = System.Drawing.SystemColors.Control;
			this.tabPageExtendedServer.Controls.Add(this.panelECustomization);
			this.tabPageExtendedServer.Controls.Add(this.panelExtended);
			this.tabPageExtendedServer.Location = new System.Drawing.Point(4, 32);
			this.tabPageExtendedServer.Name = "tabPageExtendedServer";
			this.tabPageExtendedServer.Padding = new System.Windows.Forms.Padding(3);
			this.tabPageExtendedServer.Size = new System.Drawing.Size(484, 344);
			this.tabPageExtendedServer.TabIndex = 2;
			this.tabPageExtendedServer.Text = "Extended Server";
			// 
			// panelECustomization
			// 
			this.panelECustomization.Controls.Add(this.groupBoxECustomize);
			this.panelECustomization.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelECustomization.Location = new System.Drawing.Point(3, 122);
			this.panelECustomization.Name = "panelECustomization";
			this.panelECustomization.Padding = new System.Windows.Forms.Padding(5);
			this.panelECustomization.Size = new System.Drawing.Size(478, 219);
			this.panelECustomization.TabIndex = 1;
			// 
			// groupBoxECustomize
			// 
			this.groupBoxECustomize.Controls.Add(this.radioButtonECustomization);
			this.groupBoxECustomize.Controls.Add(this.oneToNRelationExtended);
			this.groupBoxECustomize.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxECustomize.Location = new System.Drawing.Point(5, 5);
			this.groupBoxECustomize.Name = "groupBoxECustomize";
			this.groupBoxECustomize.Size = new System.Drawing.Size(468, 209);
			this.groupBoxECustomize.TabIndex = 0;
			this.groupBoxECustomize.TabStop = false;
			// 
			// radioButtonECustomization
			// 
			this.radioButtonECustomization.AutoSize = true;
			this.radioButtonECustomization.Location = new System.Drawing.Point(10, -1);
			this.radioButtonECustomization.Name = "radioButtonECustomization";
			this.radioButtonECustomization.Size = new System.Drawing.Size(90, 17);
			this.radioButtonECustomization.TabIndex = 0;
			this.radioButtonECustomization.TabStop = true;
			this.radioButtonECustomization.Text = "Customization";
			this.radioButtonECustomization.UseVisualStyleBackColor = true;
			this.radioButtonECustomization.CheckedChanged += new System.EventHandler(this.radioButtonECustomization_CheckedChanged);
			// 
			// oneToNRelationExtended
			// 
			this.oneToNRelationExtended.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.oneToNRelationExtended.Customization = TorvoZo.Windows.Forms.OneToNRelationCustomization.AllOnlyOne;
			this.oneToNRelationExtended.Enabled = false;
			this.oneToNRelationExtended.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.oneToNRelationExtended.Location = new System.Drawing.Point(6, 20);
			this.oneToNRelationExtended.Name = "oneToNRelationExtended";
			this.oneToNRelationExtended.SelectedObjects = new object[0];
			this.oneToNRelationExtended.Size = new System.Drawing.Size(456, 183);
			this.oneToNRelationExtended.TabIndex = 1;
			this.oneToNRelationExtended.OpenClicked += new System.EventHandler(this.oneToNRelationExtended_OpenClicked);
			// 
			// panelExtended
			// 
			this.panelExtended.Controls.Add(this.groupBoxExtended);
			this.panelExtended.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelExtended.Location = new System.Drawing.Point(3, 3);
			this.panelExtended.Name = "panelExtended";
			this.panelExtended.Padding = new System.Windows.Forms.Padding(5, 5, 5, 10);
			this.panelExtended.Size = new System.Drawing.Size(478, 119);
			this.panelExtended.TabIndex = 0;
			// 
			// groupBoxExtended
			// 
			this.groupBoxExtended.Controls.Add(this.numericBoxETimeOut);
			this.groupBoxExtended.Controls.Add(this.numericBoxEPortNumber);
			this.groupBoxExtended.Controls.Add(this.textBoxEServer);
			this.groupBoxExtended.Controls.Add(this.labelETimeOut);
			this.groupBoxExtended.Controls.Add(this.labelEPortNumber);
			this.groupBoxExtended.Controls.Add(this.labelEServer);
			this.groupBoxExtended.Controls.Add(this.checkBoxEUseSecuredProtocol);
			this.groupBoxExtended.Controls.Add(this.radioButtonEStandard);
			this.groupBoxExtended.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxExtended.Location = new System.Drawing.Point(5, 5);
			this.groupBoxExtended.Name = "groupBoxExtended";
			this.groupBoxExtended.Size = new System.Drawing.Size(468, 104);
			this.groupBoxExtended.TabIndex = 0;
			this.groupBoxExtended.TabStop = false;
			// 
			// numericBoxETimeOut
			// 
			this.numericBoxETimeOut.Location = new System.Drawing.Point(174, 74);
			this.numericBoxETimeOut.Name = "numericBoxETimeOut";
			this.numericBoxETimeOut.Size = new System.Drawing.Size(83, 21);
			this.numericBoxETimeOut.TabIndex = 7;
			this.numericBoxETimeOut.Text = "0";
			this.numericBoxETimeOut.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.numericBoxETimeOut.Value = 0;
			this.numericBoxETimeOut.ValueChanged += new System.EventHandler(this.numericBoxETimeOut_ValueChanged);
			// 
			// numericBoxEPortNumber
			// 
			this.numericBoxEPortNumber.Location = new System.Drawing.Point(174, 47);
			this.numericBoxEPortNumber.Name = "numericBoxEPortNumber";
			this.numericBoxEPortNumber.Size = new System.Drawing.Size(83, 21);
			this.numericBoxEPortNumber.TabIndex = 4;
			this.numericBoxEPortNumber.Text = "0";
			this.numericBoxEPortNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.numericBoxEPortNumber.Value = 0;
			this.numericBoxEPortNumber.ValueChanged += new System.EventHandler(this.numericBoxEPortNumber_ValueChanged);
			// 
			// textBoxEServer
			// 
			this.textBoxEServer.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxEServer.Location = new System.Drawing.Point(174, 20);
			this.textBoxEServer.Name = "textBoxEServer";
			this.textBoxEServer.Size = new System.Drawing.Size(288, 21);
			this.textBoxEServer.TabIndex = 2;
			this.textBoxEServer.TextChanged += new System.EventHandler(this.textBoxEServer_TextChanged);
			// 
			// labelETimeOut
			// 
			this.labelETimeOut.AutoSize = true;
			this.labelETimeOut.Location = new System.Drawing.Point(7, 77);
			this.labelETimeOut.Name = "labelETimeOut";
			this.labelETimeOut.Size = new System.Drawing.Size(49, 13);
			this.labelETimeOut.TabIndex = 6;
			this.labelETimeOut.Text = "Timeout:";
			// 
			// labelEPortNumber
			// 
			this.labelEPortNumber.AutoSize = true;
			this.labelEPortNumber.Location = new System.Drawing.Point(7, 50);
			this.labelEPortNumber.Name = "labelEPortNumber";
			this.labelEPortNumber.Size = new System.Drawing.Size(71, 13);
			this.labelEPortNumber.TabIndex = 3;
			this.labelEPortNumber.Text = "Port Number:";
			// 
			// labelEServer
			// 
			this.labelEServer.AutoSize = true;
			this.labelEServer.Location = new System.Drawing.Point(7, 23);
			this.labelEServer.Name = "labelEServer";
			this.labelEServer.Size = new System.Drawing.Size(43, 13);
			this.labelEServer.TabIndex = 1;
			this.labelEServer.Text = "Server:";
			// 
			// checkBoxEUseSecuredProtocol
			// 
			this.checkBoxEUseSecuredProtocol.AutoSize = true;
			this.checkBoxEUseSecuredProtocol.Location = new System.Drawing.Point(263, 49);
			this.checkBoxEUseSecuredProtocol.Name = "checkBoxEUseSecuredProtocol";
			this.checkBoxEUseSecuredProtocol.Size = new System.Drawing.Size(130, 17);
			this.checkBoxEUseSecuredProtocol.TabIndex = 5;
			this.checkBoxEUseSecuredProtocol.Text = "Use Secured Protocol";
			this.checkBoxEUseSecuredProtocol.UseVisualStyleBackColor = true;
			this.checkBoxEUseSecuredProtocol.CheckedChanged += new System.EventHandler(this.checkBoxEUseSecuredProtocol_CheckedChanged);
			// 
			// radioButtonEStandard
			// 
			this.radioButtonEStandard.AutoSize = true;
			this.radioButtonEStandard.Checked = true;
			this.radioButtonEStandard.Location = new System.Drawing.Point(10, -1);
			this.radioButtonEStandard.Name = "radioButtonEStandard";
			this.radioButtonEStandard.Size = new System.Drawing.Size(68, 17);
			this.radioButtonEStandard.TabIndex = 0;
			this.radioButtonEStandard.TabStop = true;
			this.radioButtonEStandard.Text = "Standard";
			this.radioButtonEStandard.UseVisualStyleBackColor = true;
			this.radioButtonEStandard.CheckedChanged += new System.EventHandler(this.radioButtonEStandard_CheckedChanged);
			// 
			// tabPageClientSettings
			// 
			this.tabPageClientSettings.BackColor = System.Drawing.SystemColors.Control;
			this.tabPageClientSettings.Controls.Add(this.groupBoxCredentials);
			this.tabPageClientSettings.Controls.Add(this.labelClientShortName);
			this.tabPageClientSettings.Controls.Add(this.textBoxPointOfSaleShortName);
			this.tabPageClientSettings.Controls.Add(this.textBoxClientShortName);
			this.tabPageClientSettings.Controls.Add(this.labelPointOfSaleShortName);
			this.tabPageClientSettings.Location = new System.Drawing.Point(4, 32);
			this.tabPageClientSettings.Name = "tabPageClientSettings";
			this.tabPageClientSettings.Padding = new System.Windows.Forms.Padding(3);
			this.tabPageClientSettings.Size = new System.Drawing.Size(484, 344);
			this.tabPageClientSettings.TabIndex = 1;
			this.tabPageClientSettings.Text = "Client Settings";
			// 
			// groupBoxCredentials
			// 
			this.groupBoxCredentials.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.groupBoxCredentials.Controls.Add(this.textBoxClientUserShortName);
			this.groupBoxCredentials.Controls.Add(this.textBoxClientUserPassword);
			this.groupBoxCredentials.Controls.Add(this.labelClientUserShortName);
			this.groupBoxCredentials.Controls.Add(this.labelClientUserPassword);
			this.groupBoxCredentials.Location = new System.Drawing.Point(146, 33);
			this.groupBoxCredentials.Name = "groupBoxCredentials";
			this.groupBoxCredentials.Size = new System.Drawing.Size(330, 76);
			this.groupBoxCredentials.TabIndex = 2;
			this.groupBoxCredentials.TabStop = false;
			// 
			// textBoxClientUserShortName
			// 
			this.textBoxClientUserShortName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxClientUserShortName.Location = new System.Drawing.Point(111, 20);
			this.textBoxClientUserShortName.Name = "textBoxClientUserShortName";
			this.textBoxClientUserShortName.Size = new System.Drawing.Size(213, 21);
			this.textBoxClientUserShortName.TabIndex = 1;
			this.textBoxClientUserShortName.TextChanged += new System.EventHandler(this.textBoxClientUserShortName_TextChanged);
			// 
			// textBoxClientUserPassword
			// 
			this.textBoxClientUserPassword.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxClientUserPassword.Location = new System.Drawing.Point(111, 47);
			this.textBoxClientUserPassword.Name = "textBoxClientUserPassword";
			this.textBoxClientUserPassword.Size = new System.Drawing.Size(213, 21);
			this.textBoxClientUserPassword.TabIndex = 3;
			this.textBoxClientUserPassword.UseSystemPasswordChar = true;
			this.textBoxClientUserPassword.TextChanged += new System.EventHandler(this.textBoxClientUserPassword_TextChanged);
			// 
			// labelClientUserShortName
			// 
			this.labelClientUserShortName.AutoSize = true;
			this.labelClientUserShortName.Location = new System.Drawing.Point(6, 23);
			this.labelClientUserShortName.Name = "labelClientUserShortName";
			this.labelClientUserShortName.Size = new System.Drawing.Size(33, 13);
			this.labelClientUserShortName.TabIndex = 0;
			this.labelClientUserShortName.Text = "User:";
			// 
			// labelClientUserPassword
			// 
			this.labelClientUserPassword.AutoSize = true;
			this.labelClientUserPassword.Location = new System.Drawing.Point(6, 50);
			this.labelClientUserPassword.Name = "labelClientUserPassword";
			this.labelClientUserPassword.Size = new System.Drawing.Size(57, 13);
			this.labelClientUserPassword.TabIndex = 2;
			this.labelClientUserPassword.Text = "Password:";
			// 
			// labelClientShortName
			// 
			this.labelClientShortName.AutoSize = true;
			this.labelClientShortName.Location = new System.Drawing.Point(8, 9);
			this.labelClientShortName.Name = "labelClientShortName";
			this.labelClientShortName.Size = new System.Drawing.Size(67, 13);
			this.labelClientShortName.TabIndex = 0;
			this.labelClientShortName.Text = "Short Name:";
			// 
			// textBoxPointOfSaleShortName
			// 
			this.textBoxPointOfSaleShortName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxPointOfSaleShortName.Location = new System.Drawing.Point(147, 121);
			this.textBoxPointOfSaleShortName.Name = "textBoxPointOfSaleShortName";
			this.textBoxPointOfSaleShortName.Size = new System.Drawing.Size(330, 21);
			this.textBoxPointOfSaleShortName.TabIndex = 4;
			this.textBoxPointOfSaleShortName.TextChanged += new System.EventHandler(this.textBoxPointOfSaleShortName_TextChanged);
			// 
			// textBoxClientShortName
			// 
			this.textBoxClientShortName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxClientShortName.Location = new System.Drawing.Point(146, 6);
			this.textBoxClientShortName.Name = "textBoxClientShortName";
			this.textBoxClientShortName.Size = new System.Drawing.Size(330, 21);
			this.textBoxClientShortName.TabIndex = 1;
			this.textBoxClientShortName.TextChanged += new System.EventHandler(this.textBoxClientShortName_TextChanged);
			// 
			// labelPointOfSaleShortName
			// 
			this.labelPointOfSaleShortName.AutoSize = true;
			this.labelPointOfSaleShortName.Location = new System.Drawing.Point(9, 125);
			this.labelPointOfSaleShortName.Name = "labelPointOfSaleShortName";
			this.labelPointOfSaleShortName.Size = new System.Drawing.Size(101, 13);
			this.labelPointOfSaleShortName.TabIndex = 3;
			this.labelPointOfSaleShortName.Text = "Point of Sale Name:";
			// 
			// tabPageKeyLogin
			// 
			this.tabPageKeyLogin.BackColor = System.Drawing.SystemColors.Control;
			this.tabPageKeyLogin.Controls.Add(this.oneToOneRelationKeyLoginPort);
			this.tabPageKeyLogin.Controls.Add(this.oneToOneRelationKeyLoginReaderType);
			this.tabPageKeyLogin.Controls.Add(this.labelKeyLoginPort);
			this.tabPageKeyLogin.Controls.Add(this.labelKeyLoginReaderType);
			this.tabPageKeyLogin.Controls.Add(this.checkBoxKeyLogin);
			this.tabPageKeyLogin.Location = new System.Drawing.Point(4, 32);
			this.tabPageKeyLogin.Name = "tabPageKeyLogin";
			this.tabPageKeyLogin.Padding = new System.Windows.Forms.Padding(3);
			this.tabPageKeyLogin.Size = new System.Drawing.Size(484, 344);
			this.tabPageKeyLogin.TabIndex = 3;
			this.tabPageKeyLogin.Text = "Key Login";
			// 
			// oneToOneRelationKeyLoginPort
			// 
			this.oneToOneRelationKeyLoginPort.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.oneToOneRelationKeyLoginPort.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationKeyLoginPort.ButtonBrowseImage")));
			this.oneToOneRelationKeyLoginPort.ButtonBrowseVisible = false;
			this.oneToOneRelationKeyLoginPort.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationKeyLoginPort.ButtonEditImage")));
			this.oneToOneRelationKeyLoginPort.ButtonEditVisible = false;
			this.oneToOneRelationKeyLoginPort.Enabled = false;
			this.oneToOneRelationKeyLoginPort.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.oneToOneRelationKeyLoginPort.Location = new System.Drawing.Point(72, 56);
			this.oneToOneRelationKeyLoginPort.Name = "oneToOneRelationKeyLoginPort";
			this.oneToOneRelationKeyLoginPort.SelectedObject = null;
			this.oneToOneRelationKeyLoginPort.Size = new System.Drawing.Size(404, 21);
			this.oneToOneRelationKeyLoginPort.TabIndex = 4;
			this.oneToOneRelationKeyLoginPort.WithNullObject = false;
			this.oneToOneRelationKeyLoginPort.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationKeyLoginPort_SelectedObjectChanged);
			// 
			// oneToOneRelationKeyLoginReaderType
			// 
			this.oneToOneRelationKeyLoginReaderType.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.oneToOneRelationKeyLoginReaderType.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationKeyLoginReaderType.ButtonBrowseImage")));
			this.oneToOneRelationKeyLoginReaderType.ButtonBrowseVisible = false;
			this.oneToOneRelationKeyLoginReaderType.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationKeyLoginReaderType.ButtonEditImage")));
			this.oneToOneRelationKeyLoginReaderType.ButtonEditVisible = false;
			this.oneToOneRelationKeyLoginReaderType.Enabled = false;
			this.oneToOneRelationKeyLoginReaderType.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.oneToOneRelationKeyLoginReaderType.Location = new System.Drawing.Point(72, 29);
			this.oneToOneRelationKeyLoginReaderType.Name = "oneToOneRelationKeyLoginReaderType";
			this.oneToOneRelationKeyLoginReaderType.SelectedObject = null;
			this.oneToOneRelationKeyLoginReaderType.Size = new System.Drawing.Size(404, 21);
			this.oneToOneRelationKeyLoginReaderType.TabIndex = 2;
			this.oneToOneRelationKeyLoginReaderType.WithNullObject = false;
			this.oneToOneRelationKeyLoginReaderType.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationKeyLoginReaderType_SelectedObjectChanged);
			// 
			// labelKeyLoginPort
			// 
			this.labelKeyLoginPort.AutoSize = true;
			this.labelKeyLoginPort.Location = new System.Drawing.Point(5, 56);
			this.labelKeyLoginPort.Name = "labelKeyLoginPort";
			this.labelKeyLoginPort.Size = new System.Drawing.Size(31, 13);
			this.labelKeyLoginPort.TabIndex = 3;
			this.labelKeyLoginPort.Text = "Port:";
			// 
			// labelKeyLoginReaderType
			// 
			this.labelKeyLoginReaderType.AutoSize = true;
			this.labelKeyLoginReaderType.Location = new System.Drawing.Point(5, 29);
			this.labelKeyLoginReaderType.Name = "labelKeyLoginReaderType";
			this.labelKeyLoginReaderType.Size = new System.Drawing.Size(46, 13);
			this.labelKeyLoginReaderType.TabIndex = 1;
			this.labelKeyLoginReaderType.Text = "Reader:";
			// 
			// checkBoxKeyLogin
			// 
			this.checkBoxKeyLogin.AutoSize = true;
			this.checkBoxKeyLogin.Location = new System.Drawing.Point(8, 6);
			this.checkBoxKeyLogin.Name = "checkBoxKeyLogin";
			this.checkBoxKeyLogin.Size = new System.Drawing.Size(95, 17);
			this.checkBoxKeyLogin.TabIndex = 0;
			this.checkBoxKeyLogin.Text = "Use Key Login";
			this.checkBoxKeyLogin.UseVisualStyleBackColor = true;
			this.checkBoxKeyLogin.CheckedChanged += new System.EventHandler(this.checkBoxKeyLogin_CheckedChanged);
			// 
			// FormOnLineConfiguration
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.ClientSize = new System.Drawing.Size(492, 466);
			this.Name = "FormOnLineConfiguration";
			this.Text = "FormOnLineConfiguration";
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
			this.panelHeader.ResumeLayout(false);
			this.panelHeader.PerformLayout();
			this.panelMain.ResumeLayout(false);
			this.panelUserControl.ResumeLayout(false);
			this.tabControl.ResumeLayout(false);
			this.tabPageServer.ResumeLayout(false);
			this.panelCustomization.ResumeLayout(false);
			this.groupBoxCustomization.ResumeLayout(false);
			this.groupBoxCustomization.PerformLayout();
			this.panelStandard.ResumeLayout(false);
			this.groupBoxStandard.ResumeLayout(false);
			this.groupBoxStandard.PerformLayout();
			this.tabPageExtendedServer.ResumeLayout(false);
			this.panelECustomization.ResumeLayout(false);
			this.groupBoxECustomize.ResumeLayout(false);
			this.groupBoxECustomize.PerformLayout();
			this.panelExtended.ResumeLayout(false);
			this.groupBoxExtended.ResumeLayout(false);
			this.groupBoxExtended.PerformLayout();
			this.tabPageClientSettings.ResumeLayout(false);
			this.tabPageClientSettings.PerformLayout();
			this.groupBoxCredentials.ResumeLayout(false);
			this.groupBoxCredentials.PerformLayout();
			this.tabPageKeyLogin.ResumeLayout(false);
			this.tabPageKeyLogin.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion
	}
}
