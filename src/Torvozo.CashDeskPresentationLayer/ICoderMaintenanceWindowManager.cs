using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>describes the functionality of the coder maintenance window manager</summary>
    public interface ICoderMaintenanceWindowManager : ISecondaryWindowManager
    {
        #region Actions

        /// <summary>gets or sets the device serial number</summary>
        string DeviceSerialNumber { get; set; }

        /// <summary>gets or sets the device version</summary>
        string DeviceVersion { get; set; }

        /// <summary>gets or sets a value indicating whether the CleanThermoHead action is enabled or disabled</summary>
        bool CleanThermoHeadEnabled { get; set; }

        /// <summary>gets or sets a value indicating whether the testhead action is enabled or disabled</summary>
        bool TestThermoHeadEnabled { get; set; }

        /// <summary>gets or sets a value indicating whether the UpdateFirmware action is enabled or disabled</summary>
        bool UpdateFirmwareEnabled { get; set; }

        /// <summary>called when the CleanThermoHead button is clicked</summary>
        void OnCleanThermoHead();

        /// <summary>called when the TestThermoHead button is clicked</summary>
        void OnTestThermoHead();

        /// <summary>called when the UpdateFirmware button is clicked</summary>
        void OnUpdateFirmware();

        /// <summary>occurs when waiting form required</summary>
        event WaitingFormEventHandler WaitingFormRequired;

        /// <summary>occurs when open file dialog requuired</summary>
        event OpenFileDialogEventHandler OpenFileDialogRequired;

        #endregion // Actions
    }
}
