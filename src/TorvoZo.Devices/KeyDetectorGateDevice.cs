using System;

using TorvoZo.Communications;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Class for the KeyDetectorGate client device.
    /// </summary>
    /// 
    public class KeyDetectorGateDevice
            : TicketReaderFamilyDevice
            , IKeyDetectorGateDevice
    {
        //=========================================================================================
        #region Construction and Destruction 

        /// <summary>
        /// Creates a new instance of the KeyDetectorGateDevice object.
        /// </summary>
        /// 
        public KeyDetectorGateDevice()
        {
        }

        /// <summary>
        /// Creates a new instance of the KeyDetectorGateDevice object from the given
        /// KeyDetectorGateConfig object.
        /// </summary>
        /// <param name="config"></param>
        /// 
        public KeyDetectorGateDevice(KeyDetectorGateConfig config)
        {
            // Configuration and name both come from the passed config, so the device starts out
            // with that config's name rather than a default.
            if (config == null) throw new ArgumentNullException("config");

            Configuration = config;
            Name = config.Name;
        }

        /// <summary>
        /// Supplies the configuration type this device works with when none is passed to the
        /// constructor.
        /// </summary>
        protected override DeviceConfig CreateDefaultConfig()
        {
            return new KeyDetectorGateConfig();
        }

        protected override void Dispose
            (
            bool disposing
            )
        {
            // Base disposal sits in finally so it still runs if cleanup in this class throws.
            try
            {
                if (!Disposed)
                {
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        #endregion

        //=========================================================================================
        #region DeviceSO life cycle handling

        public override DeviceSO CreateServiceObject(Communication primaryComm, Communication secondaryComm)
        {
            // Only the primary link is handed to the service object; the secondary link is
            // accepted for the override's signature but not used here.
            return new KeyDetectorGateDeviceSO(primaryComm);
        }

        /// <summary>
        /// The attach check below only lets a KeyDetectorGateDeviceSO through, so this cast holds
        /// while the device is attached.
        /// </summary>
        KeyDetectorGateDeviceSO SO
        {
            get { return (KeyDetectorGateDeviceSO)DeviceSO; }
        }

        #region protected virtual void OnDeviceAttach(DeviceSO deviceSO)         [CA1800:DoNotCastUnnecessarily]

        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", 
            "CA1800:DoNotCastUnnecessarily")]

        protected override void OnDeviceAttach(DeviceSO deviceSO)
        {
            if (deviceSO == null) throw new ArgumentNullException("deviceSO");
            // The type check comes before the base call, so a wrong service object is rejected
            // before any base state is changed.
            if (!(deviceSO is KeyDetectorGateDeviceSO)) throw new ArgumentException("Wrong device type, must be of type KeyDetectorGateDeviceSO", "deviceSO");

            base.OnDeviceAttach(deviceSO); // Call OnDeviceAttach of base class as the last action
                                           // to guarantee the necessary device state already in place.

            var so = (KeyDetectorGateDeviceSO)deviceSO;
        }

        #endregion
        #region protected virtual void OnDeviceDetach(DeviceSO deviceSO)         [CA1800:DoNotCastUnnecessarily]

        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance",
            "CA1800:DoNotCastUnnecessarily")]

        protected override void OnDeviceDetach(DeviceSO deviceSO)
        {
            if (deviceSO == null) throw new ArgumentNullException("deviceSO");
            // Checked before the base detach runs, so a wrong service object leaves the device
            // state untouched.
            if (!(deviceSO is KeyDetectorGateDeviceSO)) throw new ArgumentException("Wrong device type, must be of type KeyDetectorGateDeviceSO", "deviceSO");

            var so = (KeyDetectorGateDeviceSO)deviceSO;

            base.OnDeviceDetach(deviceSO); // Call OnDeviceDetach of base class as the last action
                                           // to guarantee the necessary device state are still in place.
        }

        #endregion
        #region protected virtual void OnDeviceClaimed(DeviceClaimOptions options)

        /// <summary>
        /// Override in derived classes to perform any action that is required after the device has 
        /// been claimed.
        /// </summary>
        /// 
        protected override void OnDeviceClaimed(DeviceClaimOptions options)
        {
            base.OnDeviceClaimed(options);
        }

        #endregion
        #region protected virtual void OnDeviceReleased()

        /// <summary>
        /// Override in derived classes to perform any action that is required after the device has 
        /// been released.
        /// </summary>
        /// 
        protected override void OnDeviceReleased()
        {
            base.OnDeviceReleased();
        }

        #endregion

        #endregion

        //=========================================================================================
        #region Public Service Control Methods
        //=========================================================================================
        #region public byte[] ReadKeyboardBuffer(char termination, int timeout)

        /// <summary>
        /// Services manual data carrier reading
        /// </summary>
        /// <returns></returns>
        public byte[] ReadKeyboardBuffer
            (
            char termination,
            int timeout
            )
        {
            // Every public service call checks the claim first, so the shared service object is
            // only driven by the client that holds the claim.
            CheckClaimed();

            return SO.ReadKeyboardBuffer(termination, timeout);
        }

        #endregion

        public InputPortStatus GetInputPortStatus()
        {
            // Same claim rule as ReadKeyboardBuffer; the status comes directly from the service
            // object.
            CheckClaimed();

            return SO.GetInputPortStatus();
        }

        public void SetOutputPort(int port, bool onOff, int duration)
        {
            // Port number, state and duration go to the service object unchanged; no range is
            // checked here.
            CheckClaimed();

            SO.SetOutputPort(port, onOff, duration);
        }

        #endregion
    }
}
