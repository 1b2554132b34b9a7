using System;
using System.Globalization;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace TorvoZo.Devices.Gui {
    /// <summary>
    /// Form to show firmware update progress.<para/>
    /// It uses a background worker to call device method UpdateFirmware(...).
    /// </summary>
    public partial class FirmwareUpdateForm : Form {
        #region Private Fields

        private Device _device;
        private string _firmwareFileName;
        private int? _subDeviceId;
        private System.ComponentModel.BackgroundWorker _backgroundWorker;
        private CultureInfo _cultureInfo;

        #endregion

        #region Constructors

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="device">Device which supports updatable firmware</param>
        /// <param name="firmwareFileName">name of firmware file to update</param>
        public FirmwareUpdateForm(
            Device device, string firmwareFileName, int? subDeviceId) {
            // A null device or file name fails here; an empty file name is accepted but makes the
            // worker skip the update.
            if ( device == null ) {
                throw new ArgumentNullException("device");
            }
            if ( firmwareFileName == null ) {
                throw new ArgumentNullException("firmwareFileName");
            }

            _device = device;
            _firmwareFileName = firmwareFileName;
            // save UI culture of main/actual thread to set it in back ground thread
            _cultureInfo = Thread.CurrentThread.CurrentUICulture;

            InitializeComponent();

            _subDeviceId = subDeviceId;

            // Setup background worker.
            _backgroundWorker = new System.ComponentModel.BackgroundWorker();
            _backgroundWorker.WorkerReportsProgress = true;
            _backgroundWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(backgroundWorker_DoWork);
            _backgroundWorker.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(backgroundWorker_RunWorkerCompleted);
        }

        #endregion

        #region GUI event methods

        /// <summary>
        /// Called after from is shown and visible to start
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void FirmwareUpdateForm_Shown(object sender, EventArgs e) {
            // Shown fires once, after the dialog is first displayed, so the update starts only
            // once and only after the dialog is visible.
            _backgroundWorker.RunWorkerAsync();
        }

        #endregion

        #region Thread methods

        /// <summary>
        /// Executes device function to update firmware in background.
        /// </summary>
        /// <param name="sender">Sender object.</param>
        /// <param name="args">EventArgs argument.</param>
        private void backgroundWorker_DoWork(
            object sender, System.ComponentModel.DoWorkEventArgs args) {
            // set same UI culture as in main thread
            Thread.CurrentThread.CurrentUICulture = _cultureInfo;

            // Start firmware update of device.
            bool success = false;
            // A device without IUpdatable or an empty file name skips the update; the result stays
            // false and the dialog closes with No.
            IUpdatable updatable = _device as IUpdatable;
            if ( updatable != null && !string.IsNullOrEmpty(_firmwareFileName) ) {
                try {
                    // register for notification sent
                    _device.NotifySent += device_NotificationSent;

                    if ( _subDeviceId.HasValue ) {
                        updatable.UpdateFirmware(_firmwareFileName, _subDeviceId.Value);
                    } else {
                        updatable.UpdateFirmware(_firmwareFileName);
                    }
                    // Reached only when UpdateFirmware returned without throwing.
                    success = true;
                } catch ( System.Exception e ) {
                    // Failures are reported here and swallowed, so the worker completes normally
                    // with a false result rather than with args.Error.
                    StringBuilder sb = new StringBuilder();
                    sb.Append(Properties.Resources.FirmwareUpdateFailed);
                    sb.Append(" - ");
                    sb.Append(
                        String.Format(Properties.Resources.ShowExceptionDetails,
                        e.GetType(),
                        e.Source,
                        e.Message));

                    MessageBox.Show(sb.ToString(),
                        Properties.Resources.FirmwareUpdateErrorDlgCaption,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error);
                } finally {
                    // Runs on success and failure alike, so no later device notification reaches
                    // this form.
                    _device.NotifySent -= device_NotificationSent;
                }
            }
            // return whether device firmware update was successfull
            args.Result = success;
        }

        /// <summary>
        /// Called when background worker has completed.
        /// </summary>
        /// <param name="sender">Sender object.</param>
        /// <param name="args">EventArgs argument.</param>
        private void backgroundWorker_RunWorkerCompleted(
            object sender, System.ComponentModel.RunWorkerCompletedEventArgs args) {
            // Set only by exceptions escaping DoWork; UpdateFirmware failures are already handled
            // there.
            if ( args.Error != null ) {
                throw args.Error;
            }

            // OK means the update succeeded; No covers both a skipped and a failed update.
            DialogResult = (bool)args.Result ? DialogResult.OK : DialogResult.No;

            // close form
            Close();
        }

        /// <summary>
        /// Notification sent from device
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        private void device_NotificationSent(object sender, NotifySentEventArgs args) {
            // controls may only be updated on the UI thread
            if ( InvokeRequired ) {
                Invoke((MethodInvoker)delegate { device_NotificationSent(sender, args); });
                return;
            }

            // handle device notification upload
            DownloadNotifyEventArgs downArgs = args as DownloadNotifyEventArgs;
            if ( downArgs != null ) {
                // During erasing only the hints change; the progress bar keeps its last value.
                if ( downArgs.DownloadState == DownloadNotifyEventArgs.State.Erasing ) {
                    // toggle "manual power on" hint while in firmware erase progress

                    // show hint until erase progress is smaller than 50%
                    // now we don't know anymore if power switch was turned on
                    if ( downArgs.StatePercentage < 50.0 ) {
                        lblHintManualSwitchOn.Visible = true;
                        lblHint.Visible = false;
                    } else {
                        lblHintManualSwitchOn.Visible = false;
                        lblHint.Visible = true;
                    }

                    Application.DoEvents();
                    return;
                }

                // update progress
                int percentage = (int) downArgs.PercentageDone;
                progressBarUpdate.Value = percentage;
                lblProgress.Text = percentage.ToString() + " %";
            }
        }

        #endregion
    }
}
