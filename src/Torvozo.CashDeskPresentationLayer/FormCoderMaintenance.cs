/*
 * Maintenance window for a coder device, built on SecondaryWindowForm. It shows the serial number,
 * a version text and buttons to test the thermo head, clean it or update firmware. Label and
 * button texts are localized in the constructor, then the Manager setter hooks the manager's
 * events and fills every control through a pseudo property name. Button clicks call the manager's
 * virtual actions. Waiting forms and the open-file dialog work as in the cash desk form. Dispose
 * clears Manager so the manager's events no longer reach a disposed form.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;

using Torvozo.Internationalization;

namespace Torvozo.CashDeskPresentationLayer
{
    public partial class FormCoderMaintenance : SecondaryWindowForm
    {
        private const int _cLocalizationDomain = 38; //This is the localization domain to get localized strings for the labels and buttons.

        public FormCoderMaintenance() : this((ICoderMaintenanceWindowManager)new CoderMaintenanceWindowManager())
        {
        }
        public FormCoderMaintenance(ICoderMaintenanceWindowManager manager)
        {
            InitializeComponent();
            // Localized texts are loaded only outside the designer. A colon is appended to the two
            // labels but not to the buttons.
            if (!DesignMode)
            {
                string colon = LocalizedText.Colon;
                lblSerialNumber.Text = FindMessage(LocalizationEnum.lblSerialNumber) + colon;
                lblVersion.Text = FindMessage(LocalizationEnum.lblVersionString) + colon;
                cmdCleanThermoHead.Text = FindMessage(LocalizationEnum.cmdCleanThermoHead);
                cmdTestThermoHead.Text = FindMessage(LocalizationEnum.cmdTestThermoHead);
                cmdUpdateFirmware.Text = FindMessage(LocalizationEnum.cmdUpdateFirmware);
            }
            // Set after the texts because the setter immediately writes manager values into the
            // controls.
            Manager = manager;
        }

        private enum LocalizationEnum
        {
            //Do not change these numbers because they are used to find localized strings from database
            lblSerialNumber = 1,
            lblVersionString = 2,
            cmdUpdateFirmware = 3,
            cmdCleanThermoHead = 4,
            cmdTestThermoHead = 5,
        }
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            // Looks up text by database file, domain and number; for example, lblVersionString
            // asks for domain 38, number 2.
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }
        #region ManagerDependencies

        /// <summary>
        ///     Gets the manager of this <see cref="FormCoderMaintenance"/>.
        /// </summary>
        /// <value>
        ///     This <see cref="FormCoderMaintenance"/> uses this manager as view-model.
        /// </value>
        public new ICoderMaintenanceWindowManager Manager
        {
            get
            {
                return _manager;
            }
            set
            {
                if (Manager != null)
                {
                    Manager.CloseWindowRequired -= new EventHandler(Manager_CloseWindowRequired);
                    Manager.PropertyChanged -= new PropertyChangedEventHandler(Manager_PropertyChanged);
                    Manager.WaitingFormRequired -= new WaitingFormEventHandler(Manager_WaitingFormRequired);
                    Manager.OpenFileDialogRequired -= new OpenFileDialogEventHandler(Manager_OpenFileDialogRequired);
                }
                _manager = value;
                // The new property only hides the base one, so base.Manager is set as well so code
                // typed as SecondaryWindowForm sees the same manager.
                base.Manager = _manager;
                if (Manager != null)
                {
                    Manager.CloseWindowRequired += new EventHandler(Manager_CloseWindowRequired);
                    Manager.PropertyChanged += new PropertyChangedEventHandler(Manager_PropertyChanged);
                    // "AllProperties" matches every branch of Manager_PropertyChanged, so one call
                    // fills the label, the text box and all three button visibilities.
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
                    Manager.WaitingFormRequired += new WaitingFormEventHandler(Manager_WaitingFormRequired);
                    Manager.OpenFileDialogRequired += new OpenFileDialogEventHandler(Manager_OpenFileDialogRequired);
                }
            }
        }
        private ICoderMaintenanceWindowManager _manager;

        #endregion

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            // Focus goes to the test button only if it can take it. A button hidden because
            // TestThermoHeadEnabled is false cannot be selected, so it is skipped.
            if (cmdTestThermoHead.CanSelect)
            {
                cmdTestThermoHead.Select();
            }
            if (cmdTestThermoHead.CanFocus)
            {
                cmdTestThermoHead.Focus();
            }
        }
        #region Manager event handling
        private void Manager_CloseWindowRequired(object sender, EventArgs e)
        {
            Close();
        }
        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "DeviceSerialNumber" || e.PropertyName == "AllProperties")
            {
                lblDeviceSerialNumber.Text = Manager.DeviceSerialNumber;
            }
            if (e.PropertyName == "DeviceVersion" || e.PropertyName == "AllProperties")
            {
                txtDeviceVersion.Text = Manager.DeviceVersion;
            }
            if (e.PropertyName == "TestThermoHeadEnabled"|| e.PropertyName == "AllProperties")
            {
                // The flags control Visible rather than Enabled, so an unavailable action is
                // hidden, not greyed out.
                cmdTestThermoHead.Visible = Manager.TestThermoHeadEnabled;
            }
            if (e.PropertyName == "CleanThermoHeadEnabled" || e.PropertyName == "AllProperties")
            {
                cmdCleanThermoHead.Visible = Manager.CleanThermoHeadEnabled;
            }
            if (e.PropertyName == "UpdateFirmwareEnabled" || e.PropertyName == "AllProperties")
            {
                cmdUpdateFirmware.Visible = Manager.UpdateFirmwareEnabled;
            }
        }

        /// <summary>
        /// The designer wires this handler to cmdUpdateFirmware and cmdTestPrint_Click to
        /// cmdTestThermoHead, despite the different names.
        /// </summary>
        private void cmdUpgradeFirmware_Click(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                Manager.OnUpdateFirmware();
            }
        }

        private void cmdTestPrint_Click(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                Manager.OnTestThermoHead();
            }
        }

        private void cmdCleanThermoHead_Click(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                Manager.OnCleanThermoHead();
            }
        }

        #endregion

        private void Manager_WaitingFormRequired(object sender, WaitingFormEventArgs e)
        {
            // The task is hooked only for the duration of the work so its waiting form is owned by
            // this window.
            e.AbortableTask.WaitingFormIsRequired += WaitingFormRequired;
            e.CancelledByUser = e.AbortableTask.DoAbortableWork(e.Worker, e.TimeoutInSeconds, e.ProgressBar, e.CancelButton);
            e.AbortableTask.WaitingFormIsRequired -= WaitingFormRequired;
        }
        private void WaitingFormRequired(object sender, EventArgs e)
        {
            ((AbortableTask)sender).WaitingFormOwner = this;
        }

        /// <summary>
        /// Same flow as the cash desk form: seed the dialog from FileName and Filter, show it
        /// modally, and copy the chosen name back only on OK.
        /// </summary>
        private void Manager_OpenFileDialogRequired(object sender, OpenFileDialogEventArgs e)
        {
            Cursor oldCursor = Cursor;
            Cursor = Cursors.WaitCursor;
            openFileDialog.InitialDirectory = Path.GetDirectoryName(e.FileName);
            openFileDialog.FileName = e.FileName;
            openFileDialog.DefaultExt = Path.GetExtension(e.FileName);
            openFileDialog.Filter = e.Filter;
            Cursor = Cursors.Default;
            e.DialogResult = openFileDialog.ShowDialog(this);
            Cursor = Cursors.WaitCursor;
            Application.DoEvents();
            if (e.DialogResult == DialogResult.OK)
            {
                e.FileName = openFileDialog.FileName;
            }
            Cursor = oldCursor;
        }
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
            // Setting Manager to null after base disposal unhooks all four manager events and
            // clears base.Manager too.
            Manager = null;
        }
    }
}
