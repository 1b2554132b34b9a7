/*
 * Holds the state and actions behind the coder maintenance window. It carries a serial number, a
 * version text and three flags that FormCoderMaintenance shows as a label, a read-only text box
 * and visible buttons. The form's button clicks call the three virtual actions. Two protected
 * raisers let the manager ask the hosting form for a waiting form or an open-file dialog.
 */
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;

using TorvoZo.Windows.Forms.CrystalReportControls;

namespace Torvozo.CashDeskPresentationLayer
{
    public class CoderMaintenanceWindowManager : TorvoZo.Windows.Forms.SecondaryWindowManager, ICoderMaintenanceWindowManager
    {
        /// <summary>
        /// Uses the big secondary window size, with validation buttons right-aligned.
        /// </summary>
        public CoderMaintenanceWindowManager()
        {
            Size = PresentationLayerHelper.cSecondaryWindowBigSize;
            ValidationLayout = TorvoZo.Windows.Forms.SecondaryWindowForm.ValidationLayoutEnum.ButtonsRightAligned;
        }
        public string DeviceSerialNumber { get; set; }
        public string DeviceVersion { get; set; }
        public bool CleanThermoHeadEnabled { get; set; }
        public bool TestThermoHeadEnabled { get; set; }
        public bool UpdateFirmwareEnabled { get; set; }

        /// <summary>
        /// Empty here; FormCoderMaintenance's update, test and clean buttons call these three, so
        /// overriding them is where a click takes effect.
        /// </summary>
        public virtual void OnUpdateFirmware()
        {

        }
        public virtual void OnTestThermoHead()
        {

        }
        public virtual void OnCleanThermoHead()
        {

        }

        public event WaitingFormEventHandler WaitingFormRequired;
        protected virtual void OnWaitingFormRequired(WaitingFormEventArgs e)
        {
            // Once Disposed is set, a request throws ObjectDisposedException instead of reaching a
            // form. With no subscriber, nothing happens.
            if (Disposed)
            {
                throw new System.ObjectDisposedException(GetType().Name);
            }
            if (WaitingFormRequired != null)
            {
                WaitingFormRequired(this, e);
            }
        }

        public event OpenFileDialogEventHandler OpenFileDialogRequired;
        protected virtual void OnOpenFileDialogRequired(OpenFileDialogEventArgs e)
        {
            if (Disposed)
            {
                throw new System.ObjectDisposedException(GetType().Name);
            }
            if (OpenFileDialogRequired != null)
            {
                OpenFileDialogRequired(this, e);
            }
        }
    }
}
