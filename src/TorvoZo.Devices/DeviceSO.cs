/*
 * Wraps a BaseDevice supplied by a subclass, forwarding its version data and events, and tracks
 * connection, power, busy and device states, each under its own lock, raising change events only
 * on real transitions. Initialize and Shutdown take an exclusive lock on the instance and drive
 * InitializeImpl and ShutdownImpl, which connect or disconnect the BaseDevice, apply the active
 * DeviceConfig and set all four states together. A thread timer started in the constructor first
 * fires after 8.5 seconds and then every 1.6 seconds. Each tick disposes async operations that
 * completed longer than the 15000 lease ago and, when keep-alive is on, probes the device and
 * reconnects it if it no longer answers. A claim field lets one caller own the device at a time,
 * and a list records client IDevice objects.
 */
namespace TorvoZo.Devices {
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Diagnostics.CodeAnalysis;
    using System.Text;
    using System.Threading;
    using System.Windows.Forms;

    using TorvoZo.Communications;
    using TorvoZo.Common.Time;

    using Trace = TorvoZo.Diagnostics.Trace;

    /// <summary>
    /// Subclasses supply BaseDevice and may override the virtual hooks (the Create methods,
    /// ApplyConfig, the BaseDevice wrappers and the OnDevice methods); locking, timer and state
    /// handling stay here.
    /// </summary>
    public abstract class DeviceSO : IVersionInfoProvider, IDisposable {
        /// <summary>
        /// Read and written only under _deviceConnectionStateSynchronizer; it holds the enum's
        /// default value until InitializeImpl, ShutdownImpl or the keep-alive check sets it.
        /// </summary>
        private ConnectionState _deviceConnectionState;
        private Synchronizer _deviceConnectionStateSynchronizer = new Synchronizer();

        public ConnectionState ConnectionState {
            get {
                lock (_deviceConnectionStateSynchronizer) {
                    return _deviceConnectionState;
                }
            }
        }

        protected void SetConnectionState(ConnectionState newState) {
            bool change = false;
            lock (_deviceConnectionStateSynchronizer) {
                // Comparing under the lock makes a repeated call with the same state silent: no
                // trace and no event.
                if (_deviceConnectionState != newState) {
                    Trace.Write("BaseDevice.SetConnectionState: from " + _deviceConnectionState.ToString() + " -> " + newState.ToString(), Diagnostics.TraceLevel.Verbose, "Device", "CDL");
                    _deviceConnectionState = newState;
                    change = true;
                }
            }
            // The event is raised after leaving the lock, so handler code does not run while the
            // state lock is held. OnConnectionChanged throws if a handler stored an exception in
            // the args, and that exception reaches whoever called SetConnectionState.
            if (change) {
                ConnectionChangedEventArgs args = new ConnectionChangedEventArgs(_deviceConnectionState);
                OnConnectionChanged(args);
            }
        }

        /// <summary>
        /// Cleared after the first successful InitializeImpl, so OnDeviceInitialized runs at most
        /// once per instance; ShutdownImpl clears it as well.
        /// </summary>
        private volatile bool _firstInitialization = true;
        /// <summary>
        /// The list itself is the lock for every access. Entries leave only through
        /// RemoveAsyncOperation, the timer's lease-based release, or the shutdown path.
        /// </summary>
        private List<AsyncOperation> _asyncOperationsRunning = new List<AsyncOperation>();

        private Synchronizer _connectionCheckSynchronizer = new Synchronizer();
        private bool _connectionCheckEnabled = false;
        /// <summary>
        /// With ticks every 1600 ms, a check at 0 is skipped at 1600 (not past 2345) and runs again
        /// at 3200, so the device is probed on about every second tick.
        /// </summary>
        private TimeSpan _connectionCheckInterval = new TimeSpan(0, 0, 0, 0, 2345); // 2.345 secs
        /// <summary>
        /// MinValue makes the interval count as elapsed at once, so the first check after
        /// keep-alive is enabled runs on the next tick.
        /// </summary>
        private DateTime _connectionCheckLastCheck = DateTime.MinValue;
        private List<IDevice> _connectedClients = new List<IDevice>();

        /// <summary>
        /// The current owner, or null when unclaimed; ReleaseDevice and IsClaimed compare it with
        /// == on object, which is reference identity.
        /// </summary>
        private volatile object _claimingDevice = null;
        private Synchronizer _claimingDeviceSynchronizer = new Synchronizer();

        private PowerState _devicePowerState = TorvoZo.Devices.PowerState.Unknown;
        private Synchronizer _devicePowerStateSynchronizer = new Synchronizer();

        private DeviceBusyState _deviceBusyState = TorvoZo.Devices.DeviceBusyState.Unknown;
        private Synchronizer _deviceBusyStateSynchronizer = new Synchronizer();

        private DeviceState _deviceState = TorvoZo.Devices.DeviceState.Unknown;
        private Synchronizer _deviceStateSynchronizer = new Synchronizer();

        private System.Threading.Timer _timer = null;
        private volatile Synchronizer _timerSynchronizer = new Synchronizer();
        /// <summary>
        /// Read by the tick under _timerSynchronizer; a callback already queued when StopTimer runs
        /// finds it false and does nothing.
        /// </summary>
        private bool _timerEnabled = false;

        /// <summary>
        /// First tick after 8500 ms, then every 1600 ms. The timer starts before any subclass
        /// constructor body runs, but a tick only reaches BaseDevice once keep-alive has been
        /// enabled.
        /// </summary>
        protected DeviceSO() {
            StartTimer(8500, 1600);
        }

        /// <summary>
        /// Every version property, connect, disconnect and liveness call goes through this object,
        /// and its Synchronizer is the lock IsAlive and the keep-alive check take.
        /// </summary>
        protected abstract BaseDevice BaseDevice {
            get;
        }

        #region IVersionInfoProvider Members

        public string DeviceType {
            get {
                return this.BaseDevice.DeviceType;
            }
        }
        public string BoardId {
            get {
                return this.BaseDevice.BoardId;
            }
        }
        public Version Version {
            get {
                return this.BaseDevice.Version;
            }
        }
        public DateTime VersionDate {
            get {
                return this.BaseDevice.VersionDate;
            }
        }
        /// <summary>
        /// VersionString, SerialNumberInfo and VersionInfo go through virtual Create methods so a
        /// subclass can replace them; the other properties read BaseDevice directly.
        /// </summary>
        public string VersionString {
            get {
                return this.CreateCompleteVersionString();
            }
        }
        public string SerialNumber {
            get {
                return this.BaseDevice.SerialNumber;
            }
        }
        public DeviceTypeInformation TypeInformation {
            get {
                return this.BaseDevice.TypeInformation;
            }
        }
        public IList<SerialNumberInfo> SerialNumberInfo {
            get {
                return this.CreateSerialNumberInfoCollection();
            }
        }
        public IList<VersionInfo> VersionInfo {
            get {
                return this.CreateVersionInfoCollection();
            }
        }
        #endregion

        protected virtual string CreateCompleteVersionString() {
            return this.BaseDevice.CompleteVersionString;
        }

        protected virtual IList<SerialNumberInfo> CreateSerialNumberInfoCollection() {
            return this.BaseDevice.SerialNumberInfo;
        }

        protected virtual IList<VersionInfo> CreateVersionInfoCollection() {
            return this.BaseDevice.VersionInfo;
        }

        #region Functions
        public void Initialize() {
            Trace.Write("DeviceSO.Initialize() entered", Diagnostics.TraceLevel.Verbose, "Device", "CDL");

            // Cheap check before waiting for the instance lock, so an already connected device
            // returns at once.
            if (ConnectionState == ConnectionState.Connected) {
                return;
            }

            // Locks this instance with a wait limit of 5000; the keep-alive check tries the same
            // object for only 10, so it skips its tick while an initialization holds it.
            using (ObjectLocker locker = new ObjectLocker(this, 5000)) {
                try {
                    locker.CheckLock(new DeviceException(DeviceErrorCode.DeviceError, "Cannot aquire exclusive lock!"));
                    // Checked again inside the lock because another thread may have connected
                    // while this one was waiting.
                    if (ConnectionState == ConnectionState.Connected) {
                        return;
                    }
                    this.InitializeImpl();

                } catch (DeviceException ex) {
                    DeviceHelper.TraceException("DeviceSO.Initialize()", ex, "Device", "CDL");
                    if (ex.Error == DeviceErrorCode.DeviceConnectError) {
                        throw;
                    } else {
                        throw new DeviceException(DeviceErrorCode.DeviceConnectError, ex);
                    }
                }
            }

            Trace.Write("DeviceSO.Initialize() finished", Diagnostics.TraceLevel.Verbose, "Device", "CDL");
        }

        /// <summary>
        /// Takes the same instance lock as Initialize with a 10000 limit; ShutdownImpl swallows its
        /// own exceptions, so once the lock is held this returns normally.
        /// </summary>
        internal void Shutdown() {
            Trace.Write("DeviceSO.Shutdown() entered", Diagnostics.TraceLevel.Verbose, "Device", "CDL");

            using (ObjectLocker locker = new ObjectLocker(this, 10000)) {
                locker.CheckLock(new DeviceException(DeviceErrorCode.DeviceError, "Cannot aquire exclusive lock!"));
                this.ShutdownImpl();
            }

            Trace.Write("DeviceSO.Shutdown() finished", Diagnostics.TraceLevel.Verbose, "Device", "CDL");
        }

        /// <summary>
        /// The operation is registered in the running list before it starts, so a shutdown that
        /// begins in between still finds it, cancels it and waits for it.
        /// </summary>
        public virtual IAsyncResult BeginInitialize(Synchronizer synchronizer, DeviceInitializeOptions initOptions, AsyncCallback finishedCallback) {
            Trace.Write("DeviceSO.BeginInitialize() entered", Diagnostics.TraceLevel.Verbose, "Device", "CDL");

            InitializeAsyncOperation result = new InitializeAsyncOperation(this, synchronizer, finishedCallback);
            this.AddAsyncOperation(result);

            result.BeginOperation();

            Trace.Write("DeviceSO.BeginInitialize() finished", Diagnostics.TraceLevel.Verbose, "Device", "CDL");
            return result;
        }

        /// <summary>
        /// The operation is disposed in the finally even when EndOperation throws. It stays in the
        /// running list until the timer's release pass or a shutdown removes it, and their Disposed
        /// check prevents a second Dispose.
        /// </summary>
        public void EndInitialize(IAsyncResult result) {
            Trace.Write("DeviceSO.EndInitialize() entered", Diagnostics.TraceLevel.Verbose, "Device", "CDL");

            AsyncOperation operation = result as AsyncOperation;
            if (operation == null) {
                throw new InvalidOperationException("Wrong async result!");
            }
            try {
                operation.EndOperation();
            } finally {
                operation.Dispose();
                operation = null;
            }
            Trace.Write("DeviceSO.EndInitialize() finished", Diagnostics.TraceLevel.Verbose, "Device", "CDL");
        }

        protected virtual bool BaseDeviceIsAlive() {
            return this.BaseDevice.IsAlive();
        }

        /// <summary>
        /// OnDeviceConnected runs only after a successful Connect and clears the capabilities
        /// cache; on disconnect the hook runs first, so an override still sees a connected device.
        /// </summary>
        protected virtual void BaseDeviceConnect() {
            this.BaseDevice.Connect();
            OnDeviceConnected();
        }

        protected virtual void BaseDeviceDisconnect() {
            OnDeviceDisconnecting();
            this.BaseDevice.Disconnect();
        }

        /// <summary>
        /// The active config is applied before Connected is reported, so ConnectionChanged handlers
        /// see a configured device.
        /// </summary>
        private void InitializeImpl() {
            try {
                this.BaseDeviceConnect();

                DeviceConfig config = ActiveConfig;
                if (config != null) {
                    this.ApplyConfig(config);
                }

                if (_firstInitialization) {
                    this.OnDeviceInitialized();
                    _firstInitialization = false;
                }

                // SetConnectionState throws if a ConnectionChanged handler set args.Exception;
                // that lands in the catch below and undoes the connection.
                SetConnectionState(ConnectionState.Connected);
                SetPowerState(PowerState.Online);
                SetDeviceBusyState(DeviceBusyState.Idle);
                // Device state is copied from BaseDevice rather than set to a fixed value like the
                // other three.
                SetDeviceState(this.BaseDevice.DeviceState);

                StringBuilder sb = new StringBuilder();
                sb.Append("DeviceSO.InitializeImpl() - Connection established to: ");
                sb.Append(this.DeviceType);
                sb.Append(" / ");
                // The version string may span lines; each CRLF becomes " / " so the trace entry
                // stays on one line.
                sb.Append(this.VersionString.Replace("\r\n", " / "));

                Trace.Write(sb.ToString(), Diagnostics.TraceLevel.Info, "Device", "CDL");

            } catch {
                // On any failure the device is disconnected and the states end as Disconnected,
                // OffOrOffline, Idle and Unknown before the original exception is rethrown.
                this.BaseDeviceDisconnect();

                SetConnectionState(ConnectionState.Disconnected);
                SetPowerState(PowerState.OffOrOffline);
                SetDeviceBusyState(DeviceBusyState.Idle);
                SetDeviceState(DeviceState.Unknown);
                throw;
            }
        }

        /// <summary>
        /// Exceptions from any step are swallowed, and the steps after the failing one are skipped.
        /// </summary>
        private void ShutdownImpl() {
            try {
                // Keep-alive goes off first so a timer tick cannot start a reconnect while the
                // device is being torn down.
                SetConnectionCheckEnabled(false);

                // Cancels, waits for and disposes every registered async operation before the
                // device is disconnected underneath them; the wait has no time limit.
                this.EndAllRunningAsyncOperations();

                this.BaseDeviceDisconnect();

                // States go to Unknown, not Disconnected, and the active config is dropped, so a
                // later initialization applies a config only after ApplyInitialDeviceConfig or
                // ActivateDeviceConfig sets one again.
                SetConnectionState(ConnectionState.Unknown);
                SetPowerState(PowerState.Unknown);
                SetDeviceBusyState(DeviceBusyState.Unknown);
                SetDeviceState(DeviceState.Unknown);
                _actualDeviceConfig = null;

                _firstInitialization = false;
            } catch {
            }
        }

        /// <summary>
        /// Returns false both when the device does not answer and when BaseDevice.Synchronizer
        /// cannot be locked within 1400, so a device busy in a long operation reads as not alive.
        /// </summary>
        public bool IsAlive() {
            bool ret = false;

            // use a short lock time (1.4 secs) to test the device
            using (ObjectLocker locker = new ObjectLocker(this.BaseDevice.Synchronizer, 1400)) {
                if (locker.IsLocked()) {
                    ret = this.BaseDeviceIsAlive();
                }
            }

            return ret;
        }
        #endregion

        #region DeviceCapabilities

        private DeviceCapabilities _deviceCapabilitiesCache = null;

        /// <summary>
        /// Created on first read and kept until ClearCapabilitiesCache, which OnDeviceConnected
        /// calls on every connect.
        /// </summary>
        public DeviceCapabilities Capabilities {
            get {
                if (_deviceCapabilitiesCache == null) {
                    _deviceCapabilitiesCache = CreateDeviceCapabilities();
                }
                return _deviceCapabilitiesCache;
            }
        }

        public void ClearCapabilitiesCache() {
            _deviceCapabilitiesCache = null;
        }

        /// <summary>
        /// Default, empty capabilities; subclasses override this to describe their device.
        /// </summary>
        protected virtual DeviceCapabilities CreateDeviceCapabilities() {
            return new DeviceCapabilities();
        }

        #endregion

        #region DeviceConfig
        private DeviceConfig _actualDeviceConfig = null;

        /// <summary>
        /// Stores the config without sending it anywhere; InitializeImpl applies it through
        /// ActiveConfig on the next connect. Null throws ArgumentNullException.
        /// </summary>
        internal void ApplyInitialDeviceConfig(DeviceConfig config) {
            if (config == null) {
                throw new ArgumentNullException("config", "device config instance must not be null instance!");
            }

            // only apply if not yet applied...
            if (this.IsActiveConfig(config) == false) {
                _actualDeviceConfig = config;
            }

        }

        /// <summary>
        /// With no stored config the result is false; otherwise the stored and given configs are
        /// compared with ==.
        /// </summary>
        public bool IsActiveConfig(DeviceConfig config) {
            if (config == null) {
                throw new ArgumentNullException("config", "device config instance must not be null instance!");
            }

            bool ret = false;
            if (_actualDeviceConfig != null && _actualDeviceConfig == config) {
                ret = true;
            }
            return ret;
        }

        /// <summary>
        /// An already active config is ignored. Otherwise it becomes active at once and is applied
        /// now only if BaseDeviceIsAlive answers, else on the next InitializeImpl. This probe runs
        /// without taking BaseDevice.Synchronizer, unlike IsAlive.
        /// </summary>
        public void ActivateDeviceConfig(DeviceConfig config) {
            if (config == null) {
                throw new ArgumentNullException("config");
            }

            if (!this.IsActiveConfig(config)) {
                _actualDeviceConfig = config;

                if (this.BaseDeviceIsAlive()) {
                    // only do if device is already initialized
                    ApplyConfig(config);
                }
            }
        }

        /// <summary>
        /// Does nothing beyond the null check; it is called from InitializeImpl after connecting
        /// and from ActivateDeviceConfig when the device answers.
        /// </summary>
        protected virtual void ApplyConfig(DeviceConfig config) {
            if (config == null) {
                throw new ArgumentNullException("config", "config must not be a null instance");
            }
        }

        public DeviceConfig ActiveConfig {
            get {
                return _actualDeviceConfig;
            }
        }

        #endregion

        #region async operations

        #region AddAsyncOp

        /// <summary>
        /// Null and an operation already listed are ignored, so registering twice leaves one entry.
        /// </summary>
        protected void AddAsyncOperation(AsyncOperation asyncOperation) {
            lock (_asyncOperationsRunning) {
                if (asyncOperation != null && _asyncOperationsRunning.Contains(asyncOperation) == false) {
                    _asyncOperationsRunning.Add(asyncOperation);
                }
            }
        }
        #endregion AddAsyncOp

        #region RemoveAsyncOp

        /// <summary>
        /// An IAsyncResult that is not an AsyncOperation, or is not listed, is ignored.
        /// </summary>
        protected void RemoveAsyncOperation(IAsyncResult ar) {
            lock (_asyncOperationsRunning) {
                AsyncOperation op = ar as AsyncOperation;

                if (op != null && _asyncOperationsRunning.Contains(op)) {
                    _asyncOperationsRunning.Remove(op);
                }
            }
        }

        protected void RemoveAsyncOperation(AsyncOperation asyncOperation) {
            lock (_asyncOperationsRunning) {
                if (asyncOperation != null && _asyncOperationsRunning.Contains(asyncOperation)) {
                    _asyncOperationsRunning.Remove(asyncOperation);
                }
            }
        }

        /// <summary>
        /// Loops over a copy because entries are removed during the loop, and removing from a list
        /// being enumerated would throw. RemoveAsyncOperation takes the same lock again, which
        /// Monitor allows on the same thread. Operations not yet completed stay listed.
        /// </summary>
        private void RemoveAllFinishedAsyncOperations() {
            lock (_asyncOperationsRunning) {
                if (_asyncOperationsRunning.Count > 0) {
                    AsyncOperation[] array = new AsyncOperation[_asyncOperationsRunning.Count];

                    _asyncOperationsRunning.CopyTo(array);
                    foreach (AsyncOperation op in array) {
                        if (op.IsCompleted) {
                            this.RemoveAsyncOperation(op);
                            if (op.Disposed == false) {
                                op.Dispose();
                            }
                        }
                    }
                }
            }
        }
        #endregion RemoveAsyncOp

        #region EndAsyncOp

        /// <summary>
        /// Only requests cancellation and does not wait; completed operations are asked too.
        /// </summary>
        private void SignalAllAsyncOperationsToFinish() {
            lock (_asyncOperationsRunning) {
                foreach (AsyncOperation op in _asyncOperationsRunning) {
                    op.CancelAsnyc();
                }
            }
        }

        /// <summary>
        /// Polls every 50 ms and releases the list lock between polls, so other threads can add or
        /// remove entries meanwhile. It returns only when every listed operation reports
        /// IsCompleted, with no timeout.
        /// </summary>
        private void WaitUntilAllAsyncOperationsFinished() {
            while (true) {
                int count = 0;

                lock (_asyncOperationsRunning) {
                    count = 0;
                    foreach (AsyncOperation op in _asyncOperationsRunning) {
                        if (!op.IsCompleted) {
                            count++;
                        }
                    }
                    if (count == 0) {
                        break;
                    }
                }
                Thread.Sleep(50);
            }

        }

        /// <summary>
        /// Only completed operations whose CompletedTimeStamp is leaseTime old by
        /// TimeHelper.IsTimeExpired are removed and disposed. With the 15000 the timer passes, an
        /// operation finished at 10:00:00 stays listed through the ticks until about 10:00:15.
        /// </summary>
        private void ReleaseFinishedAsyncOperations(int leaseTime) {
            lock (_asyncOperationsRunning) {
                if (_asyncOperationsRunning.Count > 0) {
                    AsyncOperation[] arrayOps = new AsyncOperation[_asyncOperationsRunning.Count];
                    _asyncOperationsRunning.CopyTo(arrayOps);

                    DateTime now = DateTime.Now;

                    foreach (AsyncOperation op in arrayOps) {
                        if ((op.IsCompleted) && (TimeHelper.IsTimeExpired(op.CompletedTimeStamp, now, leaseTime))) {
                            this.RemoveAsyncOperation(op);
                            if (op.Disposed == false) {
                                op.Dispose();
                            }
                        }
                    }
                    arrayOps = null;
                }
            }

        }

        /// <summary>
        /// Cancel all, wait for all, then remove and dispose the completed ones; this order keeps a
        /// running operation from being disposed.
        /// </summary>
        protected virtual void EndAllRunningAsyncOperations() {
            this.EndAllStillRunningAsyncOperations();
        }

        private void EndAllStillRunningAsyncOperations() {
            this.SignalAllAsyncOperationsToFinish();

            this.WaitUntilAllAsyncOperationsFinished();

            this.RemoveAllFinishedAsyncOperations();
        }

        #endregion EndAsyncOp

        #endregion async operations

        #region Disposable

        private bool _disposed = false;
        protected bool Disposed {
            get {
                return _disposed;
            }
        }

        /// <summary>
        /// Explicit disposal stops the timer and disposes BaseDevice; the finalizer path releases
        /// nothing.
        /// </summary>
        public void Dispose() {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The timer is stopped before BaseDevice is disposed, so no later tick probes a disposed
        /// device. _disposed is set on every call, which makes later calls do nothing.
        /// </summary>
        protected virtual void Dispose(bool disposing) {
            if (!this._disposed) {
                if (disposing) {
                    // Free other state (managed objects).
                    this.StopTimer();
                    if (this.BaseDevice != null) {
                        this.BaseDevice.Dispose();
                    }
                }
                // Release your own unmanaged resources here.
                // You should not access any references to managed objects here
                // because they could already have been finalized.
            }
            _disposed = true;
        }

        ~DeviceSO() {
            Dispose(false);
        }
        #endregion Disposable

        #region EventDispatcher
        /// <summary>
        /// NotifySent and StateChanged go out through EventsHelper.FireAsync, ConnectionChanged and
        /// ErrorDetected through Fire, and only the latter two read results back from the args.
        /// </summary>
        public event EventHandler<NotifySentEventArgs> NotifySent;
        public event EventHandler<StateChangedEventArgs> StateChanged;
        public event EventHandler<ConnectionChangedEventArgs> ConnectionChanged;
        public event EventHandler<ErrorDetectedEventArgs> ErrorDetected;

        [SuppressMessage("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")]
        protected virtual void OnNotifySent(NotifySentEventArgs args) {
            EventsHelper.FireAsync<NotifySentEventArgs>(this.NotifySent, this, args);
        }

        [SuppressMessage("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")]
        protected virtual void OnStateChanged(StateChangedEventArgs args) {
            EventsHelper.FireAsync<StateChangedEventArgs>(this.StateChanged, this, args);
        }

        /// <summary>
        /// A handler can make the caller fail by storing an exception in args.Exception, but the
        /// new state is already stored when this runs.
        /// </summary>
        protected virtual void OnConnectionChanged(ConnectionChangedEventArgs args) {
            EventsHelper.Fire<ConnectionChangedEventArgs>(this.ConnectionChanged, this, args);

            if (args.Exception != null) {
                throw args.Exception;
            }
        }

        /// <summary>
        /// Returns the DialogResult the handlers left in the args; with no handler it is whatever
        /// the args held when created.
        /// </summary>
        protected virtual DialogResult OnErrorDetected(ErrorDetectedEventArgs args) {
            EventsHelper.Fire<ErrorDetectedEventArgs>(this.ErrorDetected, this, args);

            return args.DialogResult;
        }

        /// <summary>
        /// Wired to BaseDevice by OnDeviceCreated; the DialogResult from OnErrorDetected is dropped
        /// here.
        /// </summary>
        private void BaseDevice_ErrorDetected(object sender, ErrorDetectedEventArgs args) {
            this.OnErrorDetected(args);
        }

        private void BaseDevice_NotifySent(object sender, NotifySentEventArgs args) {
            this.OnNotifySent(args);
        }

        #endregion EventDispatcher

        #region IDevice

        public Communication Communication {
            get {
                return this.BaseDevice.Communication;
            }
        }

        /// <summary>
        /// The base version accepts any communication; subclasses can narrow it.
        /// </summary>
        public virtual bool IsValidDeviceComm(Communication comm) {
            return true;
        }
        #endregion IDevice

        #region KeepAliveChecker

        protected TimeSpan ConnectionCheckInterval {
            get {
                lock (_connectionCheckSynchronizer) {
                    return _connectionCheckInterval;
                }
            }
        }

        /// <summary>
        /// CheckDeviceConnection calls this in a finally, so even a failed reconnect waits a full
        /// interval before the next attempt.
        /// </summary>
        protected void SetDeviceChecked() {
            lock (_connectionCheckSynchronizer) {
                _connectionCheckLastCheck = DateTime.Now;
            }
        }

        /// <summary>
        /// Elapsed means strictly longer than the interval since the last recorded check.
        /// </summary>
        protected bool IsConnectionCheckIntervalElapsed() {
            TimeSpan span;
            bool ret;
            lock (_connectionCheckSynchronizer) {
                span = DateTime.Now - _connectionCheckLastCheck;
                ret = (span > _connectionCheckInterval);
            }
            return ret;
        }

        internal bool IsConnectionCheckEnabled() {
            bool ret;

            lock (_connectionCheckSynchronizer) {
                ret = _connectionCheckEnabled;
            }

            return ret;
        }

        internal void SetConnectionCheckEnabled(bool enabled) {
            lock (_connectionCheckSynchronizer) {
                _connectionCheckEnabled = enabled;
            }
        }

        /// <summary>
        /// The flag and interval are checked first without any device lock, so a disabled or recent
        /// check costs almost nothing per tick.
        /// </summary>
        private void CheckDeviceConnection() {
            if (IsConnectionCheckEnabled() == false) {
                return;
            }

            if (IsConnectionCheckIntervalElapsed() == false) {
                return;
            }

            // Tries this instance for 10, then BaseDevice.Synchronizer for 100. If either is busy
            // the tick is skipped without calling SetDeviceChecked, so the check is retried on the
            // next tick rather than after another interval.
            using (ObjectLocker myLock = new ObjectLocker(this, 10)) {
                if (myLock.IsLocked())
                    using (ObjectLocker locker = new ObjectLocker(this.BaseDevice.Synchronizer, 100)) {
                        if (locker.IsLocked()) {
                            try {
                                CheckDeviceConnectionImpl();
                            } catch (Exception ex) {
                                Trace.Write("DeviceSO.CheckDeviceConnection() failed: " + ex.Message, Diagnostics.TraceLevel.Warning, "Device", "CDL");
                            } finally {
                                SetDeviceChecked();
                            }
                        }
                    }
            }
        }

        /// <summary>
        /// If the device still answers nothing happens. Otherwise it is disconnected, the states
        /// are reset as after a failed initialization, and after a 300 ms pause InitializeImpl
        /// reconnects; any exception from that is traced as a warning by CheckDeviceConnection.
        /// </summary>
        private void CheckDeviceConnectionImpl() {
            bool bConnected = this.BaseDeviceIsAlive();
            if (bConnected) {
                return;
            }

            Trace.Write("CheckDeviceConnectionImpl() is forcing a reconnect now!", Diagnostics.TraceLevel.Warning, "Device", "CDL");
            this.BaseDeviceDisconnect();
            SetConnectionState(ConnectionState.Disconnected);
            SetPowerState(PowerState.OffOrOffline);
            SetDeviceBusyState(DeviceBusyState.Idle);
            SetDeviceState(DeviceState.Unknown);
            Thread.Sleep(300);
            this.InitializeImpl();
        }

        /// <summary>
        /// Keep-alive starts off; these only flip the flag the timer tick reads.
        /// </summary>
        public void ActivateKeepAliveService() {
            SetConnectionCheckEnabled(true);
        }

        public void DeactivateKeepAliveService() {
            SetConnectionCheckEnabled(false);
        }

        #endregion KeepAliveChecker

        #region DeviceTracker
        public ICollection ConnectedClients {
            get {
                lock (_connectedClients) {
                    return _connectedClients;
                }
            }
        }

        /// <summary>
        /// Null is rejected; the same client may be added more than once, and each
        /// RemoveFromObjectTable call removes one occurrence.
        /// </summary>
        public void AddToObjectTable(IDevice deviceToAdd) {
            if (deviceToAdd == null) {
                throw new ArgumentNullException("deviceToAdd");
            }

            lock (_connectedClients) {
                _connectedClients.Add(deviceToAdd);
            }
        }

        public void RemoveFromObjectTable(IDevice deviceToRemove) {
            lock (_connectedClients) {
                if (_connectedClients.Contains(deviceToRemove)) {
                    _connectedClients.Remove(deviceToRemove);
                }
            }
        }

        #endregion DeviceTracker

        #region Claim Methods
        /// <summary>
        /// Waits up to timeout for a current claim to end, then claims only if the slot is still
        /// empty under the lock; another caller can take it between the wait and the lock, and then
        /// false is returned. A caller already holding the claim also waits out the timeout and
        /// gets false.
        /// </summary>
        public bool ClaimDevice(object claimingDevice, int timeout) {
            bool status = false;

            bool bClaimed = this.WaitUntilReleased(timeout);
            if (bClaimed) {
                lock (_claimingDeviceSynchronizer) {
                    if (_claimingDevice == null) {
                        _claimingDevice = claimingDevice;
                        status = true;
                        Trace.Write("DeviceSO.ClaimDevice(): service object claimed.", Diagnostics.TraceLevel.Verbose, "Device", "CDL");
                    }
                }
            } else {
                Trace.Write("DeviceSO.ClaimDevice: could not acquire lock within timeout!", Diagnostics.TraceLevel.Error, "Device", "CDL");
            }

            if (!status) {
                Trace.Write("DeviceSO.ClaimDevice: Device not claimed!", Diagnostics.TraceLevel.Error, "Device", "CDL");
            }

            return status;
        }

        /// <summary>
        /// Only the current owner, compared by reference, releases the claim; any other argument,
        /// null included, does nothing.
        /// </summary>
        public void ReleaseDevice(Object claimingDevice) {
            lock (_claimingDeviceSynchronizer) {
                if ((_claimingDevice != null) && _claimingDevice == claimingDevice) {
                    _claimingDevice = null;
                    Trace.Write("DeviceSO.ReleaseDevice(): service object released.", Diagnostics.TraceLevel.Verbose, "Device", "CDL");
                }
            }
        }

        public bool IsClaimed() {
            bool ret;

            lock (_claimingDeviceSynchronizer) {
                ret = (_claimingDevice != null);
            }

            return ret;
        }

        public bool IsClaimed(Object clientDevice) {
            bool ret;

            lock (_claimingDeviceSynchronizer) {
                ret = ((_claimingDevice != null) && _claimingDevice == clientDevice);
            }

            return ret;
        }

        /// <summary>
        /// Polls IsClaimed every 222 ms until the claim is free or TimeHelper.IsTimeExpired reports
        /// the timeout passed. True means a free moment was seen; a timeout already expired on
        /// entry returns false without checking.
        /// </summary>
        private bool WaitUntilReleased(int timeout) {
            bool status = false;
            DateTime from = DateTime.Now;

            while (TimeHelper.IsTimeExpired(from, timeout) == false) {
                if (IsClaimed()) {
                    Thread.Sleep(222);
                } else {
                    status = true;
                    break;
                }
            }

            return status;
        }

        #endregion Claim Methods

        #region States

        public PowerState PowerState {
            get {
                lock (_devicePowerStateSynchronizer) {
                    return _devicePowerState;
                }
            }
        }

        /// <summary>
        /// Like the busy and device state setters, raises StateChanged only on a real change and
        /// does so while still holding this state's lock.
        /// </summary>
        protected void SetPowerState(PowerState newPowerState) {
            lock (_devicePowerStateSynchronizer) {
                if (_devicePowerState != newPowerState) {
                    Trace.Write("BaseDevice.SetOnline: from " + _devicePowerState.ToString() + " -> " + newPowerState.ToString(), Diagnostics.TraceLevel.Verbose, "Device", "CDL");
                    _devicePowerState = newPowerState;
                    OnStateChanged(new PowerStateChangedEventArgs(this, _devicePowerState));
                }
            }
        }

        public bool IsOnline() {
            bool ret;

            lock (_devicePowerStateSynchronizer) {
                ret = (_devicePowerState == TorvoZo.Devices.PowerState.Online);
            }

            return ret;
        }

        public DeviceBusyState DeviceBusyState {
            get {
                lock (_deviceBusyStateSynchronizer) {
                    return _deviceBusyState;
                }
            }
        }

        /// <summary>
        /// Public, unlike SetPowerState and SetConnectionState, so code outside the class can mark
        /// the device busy or idle.
        /// </summary>
        public void SetDeviceBusyState(DeviceBusyState newState) {
            lock (_deviceBusyStateSynchronizer) {
                if (newState != _deviceBusyState) {
                    Trace.Write("DeviceSO.SetBusyDeviceState: from " + _deviceBusyState.ToString() + " -> " + newState.ToString(), Diagnostics.TraceLevel.Verbose, "Device", "CDL");
                    _deviceBusyState = newState;
                    this.OnStateChanged(new ActivityStateChangedEventArgs(this, newState));
                }
            }
        }

        public DeviceState DeviceState {
            get {
                lock (_deviceStateSynchronizer) {
                    return _deviceState;
                }
            }
        }

        public void SetDeviceState(DeviceState newState) {
            lock (_deviceStateSynchronizer) {
                if (newState != _deviceState) {
                    Trace.Write("DeviceSO.SetDeviceState: from " + _deviceState.ToString() + " -> " + newState.ToString(), Diagnostics.TraceLevel.Verbose, "Device", "CDL");
                    _deviceState = newState;
                    OnStateChanged(new DeviceStateChangedEventArgs(this, newState));
                }
            }
        }

        #endregion States

        #region General

        /// <summary>
        /// Each call adds another pair of subscriptions; OnDeviceDestroying removes one pair, which
        /// works because delegates for the same method and target compare equal.
        /// </summary>
        protected virtual void OnDeviceCreated() {
            this.BaseDevice.NotifySent += new EventHandler<NotifySentEventArgs>(this.BaseDevice_NotifySent);
            this.BaseDevice.ErrorDetected += new EventHandler<ErrorDetectedEventArgs>(this.BaseDevice_ErrorDetected);
        }

        /// <summary>
        /// Clearing the cache makes the next Capabilities read rebuild it for the newly connected
        /// device.
        /// </summary>
        protected virtual void OnDeviceConnected() {
            this.ClearCapabilitiesCache();
        }

        protected virtual void OnDeviceDisconnecting() {
        }

        internal virtual void OnDeviceDestroying() {
            this.BaseDevice.NotifySent -= new EventHandler<NotifySentEventArgs>(this.BaseDevice_NotifySent);
            this.BaseDevice.ErrorDetected -= new EventHandler<ErrorDetectedEventArgs>(this.BaseDevice_ErrorDetected);
        }

        protected virtual void OnDeviceInitialized() {
        }

        public void RaiseDeviceCreatedEvent() {
            this.OnDeviceCreated();
        }
        #endregion General

        #region Timer

        /// <summary>
        /// A new timer waits dueTime and then repeats every interval; an existing one is restarted
        /// with interval as both delay and period, so dueTime only applies on creation.
        /// </summary>
        protected void StartTimer(int dueTime, int interval) {
            lock (_timerSynchronizer) {
                if (_timer == null) {
                    _timer = new System.Threading.Timer(new TimerCallback(this.Timer_Elapsed), null, dueTime, interval);
                    _timerEnabled = true;

                } else {
                    _timer.Change(interval, interval);
                    _timerEnabled = true;
                }
            }
        }

        /// <summary>
        /// Takes the same lock as the tick, so it waits for a tick running on another thread to
        /// finish before disposing the timer.
        /// </summary>
        protected void StopTimer() {
            lock (_timerSynchronizer) {
                _timerEnabled = false;
                if (_timer != null) {
                    _timer.Dispose();
                    _timer = null;
                }
            }
        }

        /// <summary>
        /// The whole tick runs under _timerSynchronizer, so ticks never overlap even when a
        /// reconnect takes longer than 1600 ms. Exceptions are swallowed so later ticks keep
        /// running.
        /// </summary>
        private void Timer_Elapsed(Object state) {
            lock (_timerSynchronizer) {
                if (_timerEnabled) {
                    try {
                        ReleaseFinishedAsyncOperations(15000);
                        CheckDeviceConnection();
                    } catch {
                    }
                }
            }
        }
        #endregion Timer
    }
}
