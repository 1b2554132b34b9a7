using System;

using TorvoZo.Communications;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Client driver for the Unlimited Coder device
    /// </summary>
    /// 
    public class CoderUnlimitedDevice
            : Co460Device
    {
        //=========================================================================================
        #region Construction and Destruction 

        /// <summary>
        /// Creates a new instance of the CoderUnlimited object.
        /// </summary>
        /// 
        public CoderUnlimitedDevice()
        {
        }


        /// <summary>
        ///  Creates a new instance of the CoderUnlimitedDevice object from the given
        ///  CoderUnlimitedConfig object.
        /// </summary>
        /// <param name="config"></param>
        /// 
        public CoderUnlimitedDevice(CoderUnlimitedConfig config)
        {
            // A null config is rejected; name and configuration are both taken from the passed
            // config.
            if (config == null) throw new ArgumentNullException("config");

            Configuration = config;
            Name = config.Name;
        }

        #endregion



        #region DeviceSO life cycle handling

        public override DeviceSO CreateServiceObject(Communication primaryComm, Communication secondaryComm)
        {
            // Uses the general Co460 service object on the primary link; the secondary link is not
            // used.
            return new Co460DeviceSO(primaryComm);
        }

        #endregion

        protected override DeviceConfig CreateDefaultConfig()
        {
            // Default configuration used when the device is created without one.
            return new CoderUnlimitedConfig();
        }
    }
}
