using System;
using System.Windows.Forms;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>describes the functionality of the fiscal device configuration window manager</summary>
    public interface IFiscalDeviceConfigurationWindowManager : ISecondaryWindowManager
    {
        /// <summary>gets or sets a communication channel</summary>
        string CommunicationChannel { get; set; }

        /// <summary>gets or sets available communication channels</summary>
        OneToOneRelationStruct[] AvailableCommunicationChannels { get; set; }

        /// <summary>gets or sets a value indicating whether or not to use available communication channels</summary>
        bool UseAvailableCommunicationChannels { get; set; }

        /// <summary>gets or sets the device Id (cash register ID)</summary>
        string DeviceId { get; set; }
                
        /// <summary>Determines the validity of the fiscal device configuration.</summary>
        /// <returns>A enum value describing the validity of the configuration.</returns>
        FiscalDeviceConfigurationValidityEnum IsFiscalDeviceConfigurationValid();

        /// <summary>called when the fiscal device service dialog is required</summary>
        /// <param name="windowsHandle">Windows handle</param>
        void OnFiscalDeviceServiceDialogRequired(IntPtr windowsHandle);
    }
}
