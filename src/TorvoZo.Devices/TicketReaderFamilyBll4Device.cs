using System;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Represents the BLL4 interface for an devices of the KeyDetector family using the new
    /// communication stack technology.
    /// </summary>
    /// 
    public class TicketReaderFamilyBll4Device
            : Bll4BaseDevice
    {
        /// <summary>
        /// Only for use by the parameterless construction path; it leaves the message communication
        /// and synchronizer unset.
        /// </summary>
        protected TicketReaderFamilyBll4Device() // do not call from inheriting classes!!!
        {
        }

        public TicketReaderFamilyBll4Device(IBll4MessageCommunication msgComm, object synchronizer)
                : base(msgComm, synchronizer)
        {
        }

        /// <summary>
        /// Creates a firmware filenames prefix for this device family by using the extended version 
        /// information passed in <paramref name="extVersionInfo"/>as base information.
        /// This prefix combined with device type specific information are elements for build the 
        /// filenames of the several device part filenames.
        /// </summary>
        /// <param name="extVersionInfo"></param>
        public override string CreateFirmwareFilePrefix(ExtendedVersionInfo extVersionInfo) 
        {
            // DeviceType must also be non-null, because the Equals calls below are made on it.
            if (extVersionInfo == null) throw new ArgumentNullException("versionInfo");

            // A device type that is not listed below gets an empty prefix rather than an
            // exception.
            string result = String.Empty;

            // The comparison ignores case, so "sd605" also gives "KM". One prefix can serve
            // several device models; the device-type-specific parts of the filename tell them
            // apart.
            if (extVersionInfo.DeviceType.Equals("SD605", StringComparison.OrdinalIgnoreCase))
            {
                // SD605 KeyDetectorGateDevice: "KM"
                // SD605 KeyDetectorDuo+:       "KM"
                result = "KM";
            }
            else if (extVersionInfo.DeviceType.Equals("SD705", StringComparison.OrdinalIgnoreCase))
            {
                // SD705 KeyDetectorDuoDevice:  "KX"
                result = "KX";
            }
            else if (extVersionInfo.DeviceType.Equals("SD803", StringComparison.OrdinalIgnoreCase))
            {
                // SD803 KeyDetectorGateDevice: "KB"
                result = "KB";
            }
            else if (extVersionInfo.DeviceType.Equals("SD804", StringComparison.OrdinalIgnoreCase))
            {
                // SD804 KeyDetectorGateDevice: "KC"
                result = "KC";
            }
            else if (extVersionInfo.DeviceType.Equals("SD805", StringComparison.OrdinalIgnoreCase))
            {
                // SD805 CashSaleValidatorDevice: "KD"
                result = "KD";
            }

            return result; 
        }

    }
}
