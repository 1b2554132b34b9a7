/*
 * Drives the coding unit maintenance window: thermo-head cleaning and testing, and firmware
 * updates of the issuing device. The constructor queries the device capabilities and the login's
 * update right to enable each action, and fills in serial number and version. OnUpdateFirmware
 * builds a file filter from the firmware files known to the service and maps each extension to its
 * sub-device. After the user confirms, the update runs on a background thread. The waiting form
 * polls progress once a second through FirmwareUpdateThreadHelper, whose ValidationView carries
 * the result back to the window.
 */
using System;
using System.Drawing;
using System.IO;
using System.Threading;
using System.Collections.Generic;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.Internationalization;
using Torvozo.CashDeskApplication.Properties;
using Torvozo.CashDeskServices;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.PresentationLayer;
using Torvozo.Application;
using Torvozo.Services;
using LoginView = Torvozo.CashDeskServices.LoginView;

namespace Torvozo.CashDeskApplication
{
    public class CoderMaintenanceWindowManager : Torvozo.CashDeskPresentationLayer.CoderMaintenanceWindowManager
    {
        #region private members

        #region private const

        /// <summary>
        /// Localization domain passed with every lookup in FindMessage.
        /// </summary>
        private const int _cLocalizationDomain = 64;
        /// <summary>
        /// The icon and the bitmap made from it belong to this instance and are released in
        /// Dispose.
        /// </summary>
        private Icon _defaultIcon;
        private Image _defaultImage;

        #endregion private const

        private Context _currentContext;

        #endregion private members

        #region private types

        #region enums

        #region private enums

        /// <summary>
        /// Implicit values from 0 upward are cast to int in FindMessage, so reordering members
        /// changes which text each one fetches.
        /// </summary>
        private enum LocalizationEnum
        {
            TitleText,
            DefinitionText,
            AllFiles,
            FirmwaresUpdateConfirmation,
            Firmware,
            UpdatingCodingUnitFirmware
        }

        #endregion private enums

        #endregion

        #region class handling the Firmare update thread

        /// <summary>
        /// Shares one login, one firmware description and one waiting task between the update
        /// thread (UpdateFirmware) and the progress loop (ReportProgressForFirmwareUpdate). The
        /// loop watches OwnerThread to know when the update has finished.
        /// </summary>
        private class FirmwareUpdateThreadHelper
        {
            #region private members

            private LoginView _login;
            private FirmwareUpdateView _firmware;
            private AbortableTask _abortableTask;

            #endregion private members

            #region method FirmwareUpdateThreadHelper

            /// <summary>
            /// Constructor
            /// </summary>
            /// <param name="login">Login</param>
            /// <param name="firmware">Firmware</param>
            /// <param name="abortableTask">AbortableTask</param>
            public FirmwareUpdateThreadHelper(LoginView login, FirmwareUpdateView firmware, AbortableTask abortableTask)
            {
                _login = login;
                _firmware = firmware;
                _abortableTask = abortableTask;
            }
            #endregion

            #region properties

            /// <summary>
            /// Must be set before the waiting form starts the progress loop; while it is null the
            /// loop returns at once.
            /// </summary>
            public Thread OwnerThread { get; set; }
            /// <summary>
            /// Stays null until UpdateFirmware completes, and stays null if the service call
            /// throws.
            /// </summary>
            public ValidationView ValidationView { get; private set; }
                
            

            #endregion

            #region public methods

            #region method UpdateFirmware

            /// <summary>
            /// Update firmware of the issuing device (coding unit) and save the validation view from results
            /// </summary>
            public void UpdateFirmware()
            {
                try
                {
                    // Runs on the background thread; any exception is caught and reported as a
                    // null ValidationView, so the caller sees no exception.
                    ValidationView = IssuingServiceManager.MyInstance.UpdateFirmware(_login, _firmware);
                }
                catch (Exception)
                {
                    ValidationView = null;
                }
            }

            #endregion

            #region method ReportProgressForFirmwareUpdate

            /// <summary>
            /// Show waiting form and progress of the firmware update
            /// </summary>
            public void ReportProgressForFirmwareUpdate()
            {
                if (OwnerThread == null)
                {
                    return;
                }

                // Polls until the update thread ends. At 42 % the waiting text becomes the
                // localized updating message followed by " 42%", and the bar value is 42.
                while (OwnerThread.IsAlive)
                {
                    int firmwareUpdateProgress = IssuingServiceManager.MyInstance.GetFirmwareUpdateProgress(_login, _firmware);
                    // FindMessage and LocalizationEnum here resolve to the enclosing class's
                    // private members, which a nested class may use.
                    _abortableTask.UpdateWaitingForm(FindMessage(LocalizationEnum.UpdatingCodingUnitFirmware) + " " + firmwareUpdateProgress.ToString() + "%", firmwareUpdateProgress);               
                
                    // One-second interval between progress queries; after the update ends the loop
                    // exits at the next check.
                    Thread.Sleep(1000);
                }
            }

            #endregion

            #endregion

        }

        #endregion class handling the Firmare update thread

        #endregion

        #region method FindMessage

        /// <summary>
        /// Find Message for Localization Number
        /// </summary>
        /// <param name="localizationNumber">Namber of localized message</param>
        /// <returns>Localized Message</returns>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            // The enum value is cast to its int number and looked up in the given domain of the
            // localization file.
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        #endregion

        #region method CoderMaintenance

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="context">Application Context</param>
        public CoderMaintenanceWindowManager(Context context)
            : base()
        {
            _defaultIcon = Properties.Resources.CoderMaintenance;
            _defaultImage = Properties.Resources.CoderMaintenance.ToBitmap();

            _currentContext = context;

            // A null answer enables the touch-screen extension, as does a right whose Value is
            // true.
            ValidationView touchScreenRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            UseTouchScreenExtension = touchScreenRight == null || touchScreenRight.Value;

            TitleIcon = _defaultIcon;
            TitleText = FindMessage(LocalizationEnum.TitleText);
            ControlHeader = string.Empty;
            DefinitionText = FindMessage(LocalizationEnum.DefinitionText);
            DefinitionImage = _defaultImage;
            DialogResult = DialogResult.Cancel;

            IssuingDeviceCapabilityEnum deviceCapabilities = IssuingServiceManager.MyInstance.GetIssuingDeviceCapabilities();
            // Each capability is tested as a bit mask, so a device can offer any combination of
            // clean, test and firmware update.
            CleanThermoHeadEnabled = (deviceCapabilities & IssuingDeviceCapabilityEnum.CanCleanThermoHead) == IssuingDeviceCapabilityEnum.CanCleanThermoHead;
            TestThermoHeadEnabled = (deviceCapabilities & IssuingDeviceCapabilityEnum.CanTestThermoHead) == IssuingDeviceCapabilityEnum.CanTestThermoHead;

            // Firmware update needs both the device capability and a non-null, true answer from
            // the login's update check; either missing disables it.
            if ((deviceCapabilities & IssuingDeviceCapabilityEnum.CanUpdateFirmware) == IssuingDeviceCapabilityEnum.CanUpdateFirmware)
            {
                ValidationView firmwareUpdateAllowed = IssuingServiceManager.MyInstance.IsFirmwareUpdateAllowed(_currentContext.Login);
                UpdateFirmwareEnabled = (firmwareUpdateAllowed != null && firmwareUpdateAllowed.Value);
            }
            else
            {
                UpdateFirmwareEnabled = false;
            }
            IssuingDeviceInformationView deviceInformation = IssuingServiceManager.MyInstance.GetIssuingDeviceInformations();
            // Without device information the serial number and version are left unset.
            if (deviceInformation != null)
            {
                DeviceSerialNumber = deviceInformation.SerialNumber;
                DeviceVersion = deviceInformation.VersionString;
            }
        }

        #endregion
        #region method Dispose

        /// <summary>
        /// Releases the owned icon and bitmap only on explicit disposal, then lets the base class
        /// release its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Release all really disposable instance variables

                if (_defaultIcon != null)
                {
                    _defaultIcon.Dispose();
                }

                if (_defaultImage != null)
                {
                    _defaultImage.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        #endregion

        #region overrides

        #region method OnCleanThermoHead

        public override void OnCleanThermoHead()
        {
            // The service result, success or error, is passed to the shared message helper.
            ValidationView validationView = IssuingServiceManager.MyInstance.CleanThermoHead();
            HelperClass.ShowValidationViewMessage(this, validationView);
        }

        #endregion

        #region method OnTestThermoHead

        public override void OnTestThermoHead()
        {
            ValidationView validationView = IssuingServiceManager.MyInstance.TestThermoHead();
            HelperClass.ShowValidationViewMessage(this, validationView);
        }

        #endregion

        #region method OnUpdateFirmware

        public override void OnUpdateFirmware()
        {
            // Maps each firmware file extension to the sub-device of the first existing file that
            // has it; later files with the same extension are ignored.
            Dictionary<string, string> firmwareUpdateFileExtension = new Dictionary<string, string>();
            FirmwareUpdateView[] firmwareUpdates = IssuingServiceManager.MyInstance.GetFirmwareUpdates(_currentContext.Login);
            // With no firmware updates known to the service, no dialog is shown and nothing
            // happens.
            if (firmwareUpdates != null && firmwareUpdates.Length > 0)
            {
                OpenFileDialogEventArgs openFileDialogEventArgs = new OpenFileDialogEventArgs();

                foreach (FirmwareUpdateView firmwareUpdate in firmwareUpdates)
                {
                    // Files missing on disk contribute neither a filter entry nor a mapping, and
                    // cannot be preselected.
                    if (File.Exists(firmwareUpdate.Filename))
                    {
                        // The first existing file becomes the dialog's preselected file name.
                        if (string.IsNullOrEmpty(openFileDialogEventArgs.FileName))
                        {
                            openFileDialogEventArgs.FileName = firmwareUpdate.Filename;
                        }

                        // Path.GetExtension includes the dot, for example ".bin", and returns an
                        // empty string for a name without extension, which yields the pattern "*".
                        string extension = Path.GetExtension(firmwareUpdate.Filename);

                        if(!firmwareUpdateFileExtension.ContainsKey(extension))
                        {
                            firmwareUpdateFileExtension.Add(extension, firmwareUpdate.SubDeviceId);
                        }

                        // Each extension gets one filter entry; entries are compared whole.
                        if (string.IsNullOrEmpty(openFileDialogEventArgs.Filter) || !new List<string>(openFileDialogEventArgs.Filter.Split('|')).Contains("*" + extension))
                        {
                            if (!string.IsNullOrEmpty(openFileDialogEventArgs.Filter))
                            {
                                openFileDialogEventArgs.Filter += "|";
                            }
                            // Adds a description|pattern pair. Files a.bin, b.bin and c.hex
                            // produce "*.bin|*.bin|*.hex|*.hex", and the all-files pair is
                            // appended after the loop.
                            openFileDialogEventArgs.Filter += "*" + Path.GetExtension(firmwareUpdate.Filename) + "|*" + Path.GetExtension(firmwareUpdate.Filename);
                        }
                    }
                }

                // When no file exists on disk the filter holds only the all-files pair, and no
                // file name is preselected.
                if (!string.IsNullOrEmpty(openFileDialogEventArgs.Filter))
                {
                    openFileDialogEventArgs.Filter += "|";
                }
                // The all-files entry lets the user pick any file, including one whose extension
                // has no sub-device mapping.
                openFileDialogEventArgs.Filter += FindMessage(LocalizationEnum.AllFiles) + "|*.*";

                OnOpenFileDialogRequired(openFileDialogEventArgs);
                if (openFileDialogEventArgs.DialogResult == DialogResult.OK)
                {
                    StandardMessageBoxEventArgs e = new StandardMessageBoxEventArgs();
                    e.Parameters.StandardMessageBoxIcon = StandardMessageBoxIcon.Question;
                    e.Parameters.Caption = ApplicationServiceManager.MyInstance.GetApplicationTitle();
                    // A missing application title falls back to an empty caption.
                    if (e.Parameters.Caption == null)
                    {
                        e.Parameters.Caption = string.Empty;
                    }
                    // The question combines the localized confirmation text, a line break and the
                    // chosen path joined to the Firmware label, using the shared concatenation
                    // formats.
                    e.Parameters.Text = string.Format(LocalizedText.StringConcatenationBrackets, FindMessage(LocalizationEnum.FirmwaresUpdateConfirmation) + "\n", string.Format(LocalizedText.StringConcatenationColon, FindMessage(LocalizationEnum.Firmware), openFileDialogEventArgs.FileName));
                    e.Parameters.StandardMessageBoxButtons = StandardMessageBoxButtons.YesNo;
                    OnStandardMessageBoxRequired(e);
                    if (e.Result == StandardMessageBoxButtons.Yes)
                    {
                        FirmwareUpdateView firmwareUpdateView = new FirmwareUpdateView();
                        firmwareUpdateView.Filename = openFileDialogEventArgs.FileName;

                        string subDeviceId = null;
                        // A file whose extension is not among the known firmware files, or maps to
                        // a null sub-device, leaves SubDeviceId unset.
                        if (firmwareUpdateFileExtension.TryGetValue(Path.GetExtension(openFileDialogEventArgs.FileName), out subDeviceId) && subDeviceId != null)
                        {
                            firmwareUpdateView.SubDeviceId = subDeviceId;
                        }
                        AbortableTask abortableTask = new AbortableTask();
                        // Starts at 0% so the form shows a value before the first progress query.
                        abortableTask.WaitingFormMessage = FindMessage(LocalizationEnum.UpdatingCodingUnitFirmware) + " 0%";
                        FirmwareUpdateThreadHelper threadHelper = new FirmwareUpdateThreadHelper(_currentContext.Login, firmwareUpdateView, abortableTask);
                        Thread firmwareUpdateThread = new Thread(threadHelper.UpdateFirmware);
                        // Set before Start so the progress loop never sees a null owner thread.
                        threadHelper.OwnerThread = firmwareUpdateThread;
                        // The worker gets the caller's culture settings so that texts produced on
                        // it match the UI language.
                        firmwareUpdateThread.CurrentCulture = Thread.CurrentThread.CurrentCulture;
                        firmwareUpdateThread.CurrentUICulture = Thread.CurrentThread.CurrentUICulture;
                        firmwareUpdateThread.Start();
                        // The progress loop runs as the waiting form's work while the update
                        // thread proceeds.
                        OnWaitingFormRequired(new WaitingFormEventArgs(abortableTask, threadHelper.ReportProgressForFirmwareUpdate, 0, true, false));
                        // ValidationView is read after the waiting form call returns; it is null
                        // if the update threw or has not yet finished.
                        HelperClass.ShowValidationViewMessage(this, threadHelper.ValidationView);
                    }
                }
            }
        }

        #endregion
        #endregion

    }
}
