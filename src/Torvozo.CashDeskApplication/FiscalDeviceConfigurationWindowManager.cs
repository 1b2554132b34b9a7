/*
 * Sets up the fiscal device configuration dialog, checks the chosen communication channel with the
 * fiscal device service, and opens the device's service dialog. The constructor fills the channel
 * list from the payment terminal port list, copies the channel and device id from the given view,
 * and sets titles, icon and touch-screen mode. IsFiscalDeviceConfigurationValid writes the channel
 * into the shared view, validates it, and on failure restores the view from a reflection snapshot
 * and shows the message. OnFiscalDeviceServiceDialogRequired initializes the device with the
 * window's current values before showing the service dialog, then re-initializes with the stored
 * configuration when the tried values differ.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

using Torvozo.Application;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;
using LoginView = Torvozo.CashDeskServices.LoginView;
using Object = System.Object;

namespace Torvozo.CashDeskApplication
{
	#region Enums ***************************************************************

	#endregion

	#region Classes =============================================================

	#region FiscalDeviceConfigurationWindowManager -----------------------------------------

	public class FiscalDeviceConfigurationWindowManager : CashDeskPresentationLayer.FiscalDeviceConfigurationWindowManager
	{
		#region Consts ------------------------------------------------------------

		/// <summary>
		/// Text domain used by FindMessage; the enum value is the text number inside it.
		/// </summary>
		private const Int32 _cLocalizationDomain = 59;

		#endregion

		#region Fields ------------------------------------------------------------

		/// <summary>
		/// The caller's view, kept by reference; validation writes into it and rolls it back on
		/// failure.
		/// </summary>
		private FiscalDeviceConfigurationView _fiscalDeviceConfiguration;
		/// <summary>
		/// Login passed to every device initialization in OnFiscalDeviceServiceDialogRequired.
		/// </summary>
		private LoginView _login;

		#endregion

		#region Business Methods --------------------------------------------------

		private static String FindMessage(LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (Int32)localizationNumber);
		}

		#region Enums -------------------------------------------------------------

		/// <summary>
		/// Numbered explicitly from 1, so TitleText reads text 1 and DefinitionText text 2 in
		/// domain 59.
		/// </summary>
		private enum LocalizationEnum
		{
			TitleText = 1,
			DefinitionText = 2
		}

		#endregion

		#endregion

		#region Constructors and Destructor ---------------------------------------

		private Icon _defaultIcon = ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.FiscalPrinter-Configuration");
		private Image _defaultImage = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.FiscalPrinter-Configuration", 32, 32);

		/// <summary>
		/// Creates the window with no view, login or header, so the channel list and the channel
		/// and device id are not filled in.
		/// </summary>
		public FiscalDeviceConfigurationWindowManager() : this(null, null, null) { }

		public FiscalDeviceConfigurationWindowManager(FiscalDeviceConfigurationView fiscalDeviceConfiguration, LoginView login, String additionalInfo)
			: base()
		{
			ValidationView touchScreenRightsView = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
			// Touch-screen support is on when no right is returned or its Value is true.
			this.UseTouchScreenExtension = touchScreenRightsView == null || touchScreenRightsView.Value;

			this.TitleIcon = this._defaultIcon;
			this.TitleText = FindMessage(LocalizationEnum.TitleText);
			this.ControlHeader = String.Empty;
			this.DefinitionText = FindMessage(LocalizationEnum.DefinitionText);
			this.DefinitionImage = _defaultImage;

			this._fiscalDeviceConfiguration = fiscalDeviceConfiguration;
			this._login = login;

			if (this._fiscalDeviceConfiguration != null)
			{
				if (!String.IsNullOrEmpty(additionalInfo))
				{
					this.ControlHeader = additionalInfo;
				}

				// The channel choices come from the payment terminal port list and are loaded only
				// when a view is given.
				ListItemView[] availableCommunicationChannels = PaymentTerminalConfigurationServiceManager.MyInstance.GetPaymentTerminalConfigurationPorts();

				// With a null list UseAvailableCommunicationChannels is false; otherwise each port
				// becomes an id/text pair, e.g. three ports give three entries and the flag is
				// true.
				if (availableCommunicationChannels != null)
				{
					List<OneToOneRelationStruct> tmpCommunicationChannels = new List<OneToOneRelationStruct>();
					foreach (ListItemView tmpAvailableCommunicationChannel in availableCommunicationChannels)
					{
						tmpCommunicationChannels.Add(new OneToOneRelationStruct(tmpAvailableCommunicationChannel.Id, tmpAvailableCommunicationChannel.StringRepresentation));
					}
					this.AvailableCommunicationChannels = tmpCommunicationChannels.ToArray();
					this.UseAvailableCommunicationChannels = true;
				}
				else
				{
					this.UseAvailableCommunicationChannels = false;
				}

				this.CommunicationChannel = this._fiscalDeviceConfiguration.CommunicationChannel;
				this.DeviceId = this._fiscalDeviceConfiguration.DeviceId;
			}

			// Cancel stays the result unless another one is set later.
			this.DialogResult = DialogResult.Cancel;
		}

		protected override void Dispose(Boolean disposing)
		{
			if (disposing)
			{
				if (this._defaultIcon != null)
				{
					this._defaultIcon.Dispose();
				}
				if (this._defaultImage != null)
				{
					this._defaultImage.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#endregion

		#region Methods -----------------------------------------------------------

		public override FiscalDeviceConfigurationValidityEnum IsFiscalDeviceConfigurationValid()
		{
			Cursor currentCursor = this.Cursor;
			this.Cursor = Cursors.WaitCursor;

			Dictionary<PropertyInfo, Object> currentValues = new Dictionary<PropertyInfo, Object>();
			// Snapshot of every public instance property so a failed validation leaves the
			// caller's view as it was.
			PropertyInfo[] properties = this._fiscalDeviceConfiguration.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance);

			if ((properties != null) && (properties.Length > 0))
			{
				foreach (PropertyInfo property in properties)
				{
					currentValues[property] = property.GetValue(this._fiscalDeviceConfiguration, null);
				}
			}

			// Only the communication channel is copied into the view before validation; the device
			// id is left as the view already holds it.
			this._fiscalDeviceConfiguration.CommunicationChannel = this.CommunicationChannel;

			FiscalDeviceConfigurationValidationView missingFillValidationView = FiscalDeviceConfigurationServiceManager.MyInstance.ValidateFiscalDeviceConfiguration(_fiscalDeviceConfiguration);
			// A null result from the service counts as valid.
			if (missingFillValidationView != null && missingFillValidationView.Value != FiscalDeviceConfigurationValidationValueEnum.Valid)
			{
				if ((properties != null) && (properties.Length > 0))
				{
					foreach (PropertyInfo property in properties)
					{
						if (property.CanWrite)
						{
							property.SetValue(this._fiscalDeviceConfiguration, currentValues[property], null);
						}
					}
				}

				this.DialogResult = DialogResult.Cancel;

				// A message box is shown only when the service supplied text; the default cursor
				// is used while it is open and the previous one afterwards.
				if (!String.IsNullOrEmpty(missingFillValidationView.Message))
				{
					StandardMessageBoxEventArgs standardMessageBoxEventArgs = HelperClass.GetStandardMessageBoxEventArgs(missingFillValidationView.Message, String.Empty);
					standardMessageBoxEventArgs.Parameters.StandardMessageBoxIcon = StandardMessageBoxIcon.Error;
					standardMessageBoxEventArgs.Parameters.StandardMessageBoxButtons = StandardMessageBoxButtons.OK;
					this.Cursor = Cursors.Default;
					PresentationLayerHelper.ShowStandardMessageBox(this, standardMessageBoxEventArgs);
					this.Cursor = currentCursor;
				}
				this.Cursor = currentCursor;

				// Maps the two named failures onto their matching results.
				if (missingFillValidationView.Value == FiscalDeviceConfigurationValidationValueEnum.MissingDeviceId)
				{
					return FiscalDeviceConfigurationValidityEnum.MissingDeviceId;
				}
				if (missingFillValidationView.Value == FiscalDeviceConfigurationValidationValueEnum.MissingCommunicationChannel)
				{
					return FiscalDeviceConfigurationValidityEnum.MissingCommunicationChannel;
				}
			}

			this.Cursor = currentCursor;
			return FiscalDeviceConfigurationValidityEnum.Valid;
		}

		public override void OnFiscalDeviceServiceDialogRequired(IntPtr windowsHandle)
		{
			// A temporary view at the stored view's settings level, or Unknown when there is none,
			// carries the window's unsaved channel and device id, so the trial leaves the stored
			// view untouched.
			FiscalDeviceConfigurationView tmpFiscalDeviceConfiguration = new FiscalDeviceConfigurationView(_fiscalDeviceConfiguration != null ? _fiscalDeviceConfiguration.Level : SettingsLevelEnum.Unknown);
			tmpFiscalDeviceConfiguration.CommunicationChannel = this.CommunicationChannel;
			tmpFiscalDeviceConfiguration.DeviceId = this.DeviceId;

			// The service dialog is opened only after initialization with these values succeeds;
			// otherwise only the initialization message is shown.
			ValidationView initializationValidationView = FiscalDeviceConfigurationServiceManager.MyInstance.InitializeFiscalDevice(_login, tmpFiscalDeviceConfiguration);
			if (!initializationValidationView.Value)
			{
				HelperClass.ShowValidationViewMessage(this, initializationValidationView);
			}
			else
			{
				initializationValidationView = FiscalDeviceConfigurationServiceManager.MyInstance.ShowServiceDialog(windowsHandle);
				// Whatever the service dialog returns is passed on to the message helper.
				HelperClass.ShowValidationViewMessage(this, initializationValidationView);
				// If the tried channel or device id differs from the stored view, the device is
				// initialized again with the stored configuration, e.g. trying channel B while the
				// view holds A ends with an initialization using A.
				if ((_fiscalDeviceConfiguration != null) &&
					((tmpFiscalDeviceConfiguration.CommunicationChannel != _fiscalDeviceConfiguration.CommunicationChannel) ||
					(tmpFiscalDeviceConfiguration.DeviceId != _fiscalDeviceConfiguration.DeviceId)))
				{
					FiscalDeviceConfigurationServiceManager.MyInstance.InitializeFiscalDevice(_login, _fiscalDeviceConfiguration);
				}
			}
		}

		#endregion
	}

	#endregion

	#endregion
}
