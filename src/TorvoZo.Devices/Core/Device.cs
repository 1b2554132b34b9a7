using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace TorvoZo.Devices
{
    /// <summary>
    /// A device as its users see it: configuration, life cycle (initialise, claim, release,
    /// shut down), version data and the events StateChanged, ErrorDetected and NotifySent.
    /// </summary>
    public abstract class Device : IDevice, IDisposable
    {
        private DeviceConfig _configuration;
        private bool _disposed;

        public event EventHandler<StateChangedEventArgs> StateChanged;
        public event EventHandler<ErrorDetectedEventArgs> ErrorDetected;
        public event EventHandler<NotifySentEventArgs> NotifySent;

        /// <summary>
        /// The configuration; a device made without one gets its default configuration.
        /// </summary>
        public DeviceConfig Configuration
        {
            get
            {
                if (_configuration == null)
                    _configuration = CreateDefaultConfig();
                return _configuration;
            }
            set { _configuration = value; }
        }

        private string _name;

        /// <summary>The device's name; the configuration's name until one is set.</summary>
        public string Name
        {
            get { return _name ?? Configuration.Name; }
            set { _name = value; }
        }

        public virtual string PortName
        {
            get { return string.Empty; }
        }

        protected bool Disposed
        {
            get { return _disposed; }
        }

        protected abstract DeviceConfig CreateDefaultConfig();

        public abstract PowerState PowerState { get; }
        public abstract DeviceBusyState DeviceBusyState { get; }
        public abstract DeviceState DeviceState { get; }
        public abstract bool IsOnline();
        public abstract void Initialize(DeviceInitializeOptions deviceInitOptions);
        public abstract void Shutdown();
        public abstract IAsyncResult BeginInitialize(DeviceInitializeOptions deviceInitOptions, AsyncCallback finishedCallback);

        /// <summary>Starts initializing with no options and no callback.</summary>
        public IAsyncResult BeginInitialize() { return BeginInitialize(DeviceInitializeOptions.None, null); }
        public abstract void EndInitialize(IAsyncResult ar);
        public abstract bool WaitUntilInitialized(int timeout);
        public abstract bool IsInitialized();
        public abstract void CheckInitialized();
        public abstract bool IsAlive();
        public abstract void ActivateKeepAliveService();
        public abstract void DeactivateKeepAliveService();
        public abstract bool Claim(int timeout);

        /// <summary>Claims the device at once, without waiting for another client's release.</summary>
        public bool Claim()
        {
            return Claim(0);
        }
        public abstract void Release();
        public abstract bool IsClaimed();
        public abstract void CheckClaimed();
        public abstract void CheckInitializedAndReadyAndClaimed();
        public abstract string DeviceType { get; }
        public abstract string BoardId { get; }
        public abstract Version Version { get; }
        public abstract DateTime VersionDate { get; }
        public abstract string VersionString { get; }
        public abstract string SerialNumber { get; }
        public abstract DeviceTypeInformation TypeInformation { get; }
        public abstract IList<SerialNumberInfo> SerialNumberInfo { get; }
        public abstract IList<VersionInfo> VersionInfo { get; }
        public abstract DeviceCapabilities Capabilities { get; }
        public abstract bool SupportsInterface(Type interfaceType);

        /// <summary>Initialises with no options.</summary>
        public void Initialize()
        {
            Initialize(DeviceInitializeOptions.None);
        }

        protected virtual void OnStateChanged(StateChangedEventArgs args)
        {
            RaiseOnControlThread(StateChanged, args);
        }

        protected virtual void OnErrorDetected(ErrorDetectedEventArgs args)
        {
            EventHandler<ErrorDetectedEventArgs> handler = ErrorDetected;
            if (handler != null)
                handler(this, args);
        }

        protected virtual void OnNotifySent(NotifySentEventArgs args)
        {
            RaiseOnControlThread(NotifySent, args);
        }

        /// <summary>
        /// Calls each handler; one whose target is a control of a window on another thread runs on
        /// that window's thread (BeginInvoke), and a control that is disposed, also after the call
        /// was queued, takes no more events.
        /// </summary>
        private void RaiseOnControlThread<T>(EventHandler<T> handler, T args) where T : EventArgs
        {
            if (handler == null)
                return;
            foreach (EventHandler<T> single in handler.GetInvocationList())
            {
                Control control = single.Target as Control;
                MethodInvoker call = delegate { if (control == null || !control.IsDisposed) single(this, args); };
                if (control == null || !control.InvokeRequired)
                    call();
                else
                    try { control.BeginInvoke(call); } catch (InvalidOperationException) { } // disposed meanwhile
            }
        }

        protected virtual void OnDeviceClaimed(DeviceClaimOptions options)
        {
        }

        protected virtual void OnDeviceReleased()
        {
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            _disposed = true;
        }

        public override string ToString()
        {
            return Name;
        }
    }

    /// <summary>
    /// Interface of every device; SupportsInterface tells which further interfaces it has.
    /// </summary>
    public interface IDevice
    {
        DeviceConfig Configuration { get; }
        string Name { get; }
        bool SupportsInterface(Type interfaceType);
    }

    /// <summary>
    /// Makes the device that a configuration names, or null for a configuration it does not know.
    /// </summary>
    public interface IDeviceFactory
    {
        Device CreateDevice(DeviceConfig deviceConfig);
        Device CreateDevice(DeviceConfig deviceConfig, bool autoInitialize);
    }

    /// <summary>
    /// The factory for the devices of this library, registered by DeviceConfig.
    /// </summary>
    public class StandardDeviceFactory : IDeviceFactory
    {
        public Device CreateDevice(DeviceConfig deviceConfig)
        {
            if (deviceConfig == null)
                throw new ArgumentNullException("deviceConfig");
            // The most derived configurations are asked first.
            if (deviceConfig is ManualSerialNumberInputDeviceConfig)
                return new SerialNumberInputDevice((ManualSerialNumberInputDeviceConfig)deviceConfig);
            if (deviceConfig is CoderSimulatorConsoleConfig)
                return new CoderSimulatorConsole((CoderSimulatorConsoleConfig)deviceConfig);
            if (deviceConfig is CoderSimulatorGuiConfig)
                return new CoderSimulatorGui((CoderSimulatorGuiConfig)deviceConfig);
            if (deviceConfig is CoderSimulatorConfig)
                return new CoderSimulatorDevice((CoderSimulatorConfig)deviceConfig);
            if (deviceConfig is CoderUnlimitedConfig)
                return new CoderUnlimitedDevice((CoderUnlimitedConfig)deviceConfig);
            if (deviceConfig is Cox70TxConfig)
                return new Cox70TxDevice((Cox70TxConfig)deviceConfig);
            if (deviceConfig is Cox70TDMConfig)
                return new Cox70TDMDevice((Cox70TDMConfig)deviceConfig);
            if (deviceConfig is CoderLightConfig)
                return new CoderLightDevice((CoderLightConfig)deviceConfig);
            if (deviceConfig is EvolisPrinterConfig)
                return new EvolisPrinterDevice((EvolisPrinterConfig)deviceConfig);
            if (deviceConfig is KeyDetectorDuoConfig)
                return new KeyDetectorDuoDevice((KeyDetectorDuoConfig)deviceConfig);
            if (deviceConfig is KeyDetectorGateConfig)
                return new KeyDetectorGateDevice((KeyDetectorGateConfig)deviceConfig);
            if (deviceConfig is MobileReaderGateConfig)
                return new MobileReaderGateDevice((MobileReaderGateConfig)deviceConfig);
            if (deviceConfig is SD805Config)
                return new SD805Device((SD805Config)deviceConfig);
            if (deviceConfig is SD705Config)
                return new SD705Device((SD705Config)deviceConfig);
            if (deviceConfig is WindowsPrinterConfig)
                return new WindowsPrinterDevice((WindowsPrinterConfig)deviceConfig);
            return null;
        }

        public Device CreateDevice(DeviceConfig deviceConfig, bool autoInitialize)
        {
            Device device = CreateDevice(deviceConfig);
            if (device != null && autoInitialize)
                device.Initialize(DeviceInitializeOptions.None);
            return device;
        }
    }

    /// <summary>
    /// Lock object of the device layers.
    /// </summary>
    /// <summary>A lock object; <see cref="Access"/> holds its lock until disposed.</summary>
    public class Synchronizer
    {
        /// <summary>Takes the lock; dispose the result to release it.</summary>
        public IDisposable Access
        {
            get { return new ObjectLocker(this, System.Threading.Timeout.Infinite); }
        }
    }
}
