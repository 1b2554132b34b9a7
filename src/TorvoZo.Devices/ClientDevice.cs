namespace TorvoZo.Devices
{
    using System;
    using System.Collections.Generic;
    using System.Diagnostics.CodeAnalysis;
    using System.Threading;

    using TorvoZo.Common.Time;
    using TorvoZo.Communications;
    using TorvoZo.Diagnostics;

    /// <summary>
    /// Abstract base for client handles. A non-null _deviceSO is what "initialized" means
    /// throughout this class, and every state and version getter falls back to a placeholder when
    /// it is null. Both synchronizers are used with Monitor, which is reentrant, so the nested
    /// checks below can re-enter a lock the same thread already holds without blocking.
    /// </summary>
    public abstract class ClientDevice : Device
    {
        #region Fields

        /// <summary>
        /// Synchronizes access to <see cref="_deviceSO"/>.
        /// </summary>
        private Synchronizer _deviceSOSynchronizer = new Synchronizer();

        /// <summary>
        /// Synchronizes claiming access to <see cref="_deviceSO"/>.
        /// </summary>
        private Synchronizer _claimingSynchronizer = new Synchronizer();

        /// <summary>
        /// The attached device service object.
        /// </summary>
        private DeviceSO _deviceSO;

        /// <summary>
        /// The device initialization options.
        /// </summary>
        private DeviceInitializeOptions _deviceInitOptions;

        /// <summary>
        /// The finish <see cref="AsyncCallback"/> delegate.
        /// </summary>
        private AsyncCallback _initializeFinishedCallback;

        /// <summary>
        /// The <see cref="Device.Initialize()"/> finish event.
        /// </summary>
        private ManualResetEvent _initializeFinishedEvent;

        /// <summary>
        /// Counts <see cref="Claim()"/> calls and residual <see cref="Release()"/> calls. 
        /// </summary>
        private int _claimCount;

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="ClientDevice"/> class.
        /// </summary>
        protected ClientDevice()
            : base()
        {
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Releases the unmanaged resources used by the ClientDevice and optionally
        /// releases the managed resources.
        /// </summary>
        /// <param name="disposing">
        /// True to release both managed and unmanaged resources; false to release only 
        /// unmanaged resources.
        /// </param>
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (!Disposed)
                {
                    if (disposing)
                    {
                        // Only the initialization event is released here. base.Dispose runs even
                        // if closing it throws.
                        if (_initializeFinishedEvent != null)
                        {
                            _initializeFinishedEvent.Close();
                            _initializeFinishedEvent = null;
                        }
                    }
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// Derived classes supply the concrete service object for the primary and secondary
        /// communication links.
        /// </summary>
        public abstract DeviceSO CreateServiceObject(Communication primaryComm, Communication secondaryComm);

        /// <summary>
        /// Called from DeviceSOManager when the attached DeviceSO changes state.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="args"><see cref="StateChangedEventArgs"/>.</param>
        private void DeviceSO_StateChanged(object sender, StateChangedEventArgs args)
        {
            OnStateChanged(args);
        }

        /// <summary>
        /// Called from DeviceSOManager when the attached DeviceSO detects an error.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="args"><see cref="ErrorDetectedEventArgs"/>.</param>
        private void DeviceSO_ErrorDetected(object sender, ErrorDetectedEventArgs args)
        {
            OnErrorDetected(args);
        }

        /// <summary>
        /// Called from the attached DeviceSO when the DeviceSO send device notifications.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="args"><see cref="NotifySentEventArgs"/>.</param>
        private void DeviceSO_NotifySent(object sender, NotifySentEventArgs args)
        {
            OnNotifySent(args);
        }

        private void DeviceSO_ConnectionChanged(object sender, ConnectionChangedEventArgs args)
        {
            if (args.ConnectionState == ConnectionState.Connected)
            {
            }
        }

        #endregion

        #region Public properties

        /// <summary>
        /// Gets or sets the device service object (Must be in a reentrant monitor zone)
        /// </summary>
        public DeviceSO DeviceSO
        {
            get
            {
                DeviceSO deviceSO;

                Monitor.Enter(_deviceSOSynchronizer);
                try
                {
                    deviceSO = _deviceSO;
                }
                finally
                {
                    Monitor.Exit(_deviceSOSynchronizer);
                }

                return deviceSO;
            }

            set
            {
                Monitor.Enter(_deviceSOSynchronizer);
                try
                {
                    _deviceSO = value;
                }
                finally
                {
                    Monitor.Exit(_deviceSOSynchronizer);
                }
            }
        }

        /// <summary>
        /// Gets the current state of the device power.
        /// </summary>
        /// <value>
        /// <see cref="PowerState"/>
        /// </value>
        public override PowerState PowerState
        {
            get
            {
                // Unknown when no service object is attached, that is, before initialization or
                // after shutdown.
                PowerState powerState = PowerState.Unknown; 

                DeviceSO deviceSO = this.DeviceSO;
                if (deviceSO != null)
                {
                    powerState = deviceSO.PowerState;
                }

                return powerState;
            }
        }

        /// <summary>
        /// Gets the current busy state of the device.
        /// </summary>
        /// <value>
        /// <see cref="DeviceBusyState"/>
        /// </value>
        public override DeviceBusyState DeviceBusyState
        {
            get
            {
                DeviceBusyState deviceBusyState = DeviceBusyState.Unknown;

                DeviceSO deviceSO = this.DeviceSO;
                if (deviceSO != null)
                {
                    deviceBusyState = deviceSO.DeviceBusyState;
                }

                return deviceBusyState;
            }
        }

        /// <summary>
        /// Gets the current state of the device.
        /// </summary>
        /// <value>
        /// <see cref="DeviceState"/>
        /// </value>
        public override DeviceState DeviceState
        {
            get
            {
                DeviceState deviceState = DeviceState.Unknown;

                DeviceSO deviceSO = this.DeviceSO;
                if (deviceSO != null)
                {
                    deviceState = deviceSO.DeviceState;
                }

                return deviceState;
            }
        }

        /// <summary> 
        /// Checks if the Device is online (no error indicated).
        /// </summary>
        /// <returns>
        /// TRUE if the ckecked device is online otherwise FALSE.
        /// </returns>
        /// <remarks>Exceptions: none</remarks>
		public override bool IsOnline()
		{
            bool isOnline;

            Monitor.Enter(_deviceSOSynchronizer);

            try
            {
                // A detached device reports false instead of throwing.
                isOnline = (_deviceSO != null) ? _deviceSO.IsOnline() : false;
            }
            finally 
            {
                Monitor.Exit(_deviceSOSynchronizer);
            }

			return isOnline;
		}

        /// <summary> 
        /// Checks if the Device is online (no error indicated) and throws a
        /// exception if not.
        /// </summary>
        /// <remarks>
        /// Exceptions: <see cref="DeviceException"/> if  (<see cref="DeviceErrorCode.DeviceNotReady"/>)
        /// </remarks>
        protected void CheckOnline()
        {
            Monitor.Enter(_deviceSOSynchronizer);

            try
            {
                // IsOnline takes _deviceSOSynchronizer again on this thread, which Monitor allows.
                if (!IsOnline())
                {
                    throw new DeviceException(DeviceErrorCode.DeviceNotReady);
                }
            }
            finally
            {
                Monitor.Exit(_deviceSOSynchronizer);
            }
        }
		
        /// <summary>
        /// Initializes and activates a <see cref="Device"/> instance.
        /// </summary>
        /// <param name="deviceInitOptions">The device initialization options.</param>
        /// <exception cref="DeviceException">
        /// From this method:
        ///    <see cref="DeviceErrorCode.DeviceAlreadyInitialized"/>
        ///    <see cref="DeviceErrorCode.DeviceInitializationError"/>
        /// 
        /// From device service operation:
        ///    <see cref="DeviceErrorCode.DeviceNotInitialized"/>
        ///    <see cref="DeviceErrorCode.DeviceNotReady"/>
        ///    <see cref="DeviceErrorCode.DeviceFatalError"/>
        ///    <see cref="DeviceErrorCode.DeviceNotClaimed"/>
        ///    <see cref="DeviceErrorCode.DeviceClaimError"/>
        /// </exception>
        public override void Initialize(DeviceInitializeOptions deviceInitOptions)
        {
            if (IsInitialized())
            {
                throw new DeviceException(DeviceErrorCode.DeviceAlreadyInitialized);
            }
            Trace.Write("ClientDevice.Initialize() entered", TraceLevel.API, "Device", "CDL");

            // The whole sequence runs under the lock. Other threads that query state therefore
            // wait until the device is either fully set up or rolled back.
            Monitor.Enter(_deviceSOSynchronizer);
            try
            {
                _deviceInitOptions = deviceInitOptions;

                try
                {
                    // Initialization runs in a fixed order: attach, then keep-alive, then the
                    // exclusive claim, then the service object's own initialization. Each failing
                    // step undoes the steps before it and rethrows DeviceInitializationError with
                    // the original exception as the inner exception.
                    DeviceSOManager.AttachToServiceObject(this, Configuration, false);
                }
                catch (Exception e)
                {
                    Trace.WriteException("Error on ClientDevice.Initialize()", e, "Device", "CDL");

                    // The attach may have set _deviceSO before it failed. Detaching in that case
                    // makes IsInitialized report false again, so Initialize can be retried.
                    if (_deviceSO != null)
                    {
                        DeviceSOManager.DetachFromServiceObject(this);
                    }

                    throw new DeviceException(DeviceErrorCode.DeviceInitializationError, e);
                }

                try
                {
                    if ((_deviceInitOptions & DeviceInitializeOptions.EnableKeepAlive) != 0)
                    {
                        _deviceSO.ActivateKeepAliveService();
                    }
                }
                catch (Exception e)
                {
                    Trace.WriteException("Error on ClientDevice.Initialize()", e, "Device", "CDL");

                    if (_deviceSO != null)
                    {
                        DeviceSOManager.DetachFromServiceObject(this);
                    }

                    throw new DeviceException(DeviceErrorCode.DeviceInitializationError, e);
                }

                if ((_deviceInitOptions & DeviceInitializeOptions.ExclusiveAccess) != 0)
                {
                    try
                    {
                        // Claim(int) reports a claim that did not succeed as false instead of
                        // throwing. CheckClaimedOnly turns that result into an exception, so the
                        // cleanup below runs and the device is never left attached but unclaimed.
                        Claim();

                        CheckClaimedOnly();
                    }
                    catch (Exception e)
                    {
                        Trace.WriteException("Error on ClientDevice.Initialize()", e, "Device", "CDL");

                        // Claim always increments the counter, even when it fails. This Release
                        // brings the counter back down before the detach.
                        Release();

                        DeviceSOManager.DetachFromServiceObject(this);

                        throw new DeviceException(DeviceErrorCode.DeviceInitializationError, e);
                    }
                }

                try
                {
                    // The service object is initialized last, so with ExclusiveAccess the claim is
                    // already held while the unit initializes.
                    _deviceSO.Initialize();
                }
                catch (Exception e)
                {
                    Trace.WriteException("Error on ClientDevice.Initialize()", e, "Device", "CDL");

                    // Shutdown releases any claim and detaches. It re-enters
                    // _deviceSOSynchronizer, which this thread already holds.
                    Shutdown();

                    throw new DeviceException(DeviceErrorCode.DeviceInitializationError, e);
                }
            }
            finally
            {
                Monitor.Exit(_deviceSOSynchronizer);
            }

            Trace.Write("ClientDevice.Initialize() finished", TraceLevel.API, "Device", "CDL");
        }

        /// <summary>
        /// Terminates and deactivates a <see cref="Device"/> instance.
        /// </summary>
        public override void Shutdown()
        {
            Trace.Write("ClientDevice.Shutdown() entered", TraceLevel.API, "Device", "CDL");

            if (_initializeFinishedEvent != null)
            {
                // A pending BeginInitialize gets up to 10 seconds to complete before the claim is
                // torn down. Shutdown continues after the timeout even if it never completed.
                _initializeFinishedEvent.WaitOne(10000, false);
            }
            
            Monitor.Enter(_deviceSOSynchronizer);
            Monitor.Enter(_claimingSynchronizer);
            try
            {
                if (IsClaimed())
                {
                    // This undoes the claim Initialize took for ExclusiveAccess. Any count left
                    // after it comes from Claim calls the caller never released.
                    if ((_deviceInitOptions & DeviceInitializeOptions.ExclusiveAccess) != 0)
                    {
                        Release();
                    }
                    
                    if (_claimCount != 0)
                    {
                        Trace.Write(string.Format("ClientDevice.Shutdown() - Claim() without Release() detected - Release count is {0}, but should be 0!", _claimCount), TraceLevel.ERROR, "Device", "CDL");
                    }

                    // The release is forced and the counter reset regardless of leftover claims,
                    // so the unit is not kept claimed after shutdown.
                    _deviceSO.ReleaseDevice(this);
                    _claimCount = 0;
                }
            }
            finally
            {
                Monitor.Exit(_claimingSynchronizer);
                Monitor.Exit(_deviceSOSynchronizer);
            }
            
            Monitor.Enter(_deviceSOSynchronizer);
            try
            {
                if (_deviceSO != null)
                {
                    DeviceSOManager.DetachFromServiceObject(this);

                    // Listeners are told every state is Unknown. This matches what the getters
                    // return once _deviceSO is null.
                    OnStateChanged(new PowerStateChangedEventArgs(this, PowerState.Unknown));
                    OnStateChanged(new ActivityStateChangedEventArgs(this, DeviceBusyState.Unknown));
                    OnStateChanged(new DeviceStateChangedEventArgs(this, DeviceState.Unknown));
                }
            }
            finally
            {
                Monitor.Exit(_deviceSOSynchronizer);
            }
                
            if (_initializeFinishedEvent != null)
            {
                _initializeFinishedEvent.Close();
                _initializeFinishedEvent = null;
            }

            Trace.Write("ClientDevice.Shutdown() finished", TraceLevel.API, "Device", "CDL");
        }

        /// <summary>
        /// Begins an asynchronous <see cref="Device"/> initialization operation.
        /// </summary>
        /// <param name="deviceInitOptions">The device initialization options.</param>
        /// <param name="finishedCallback">An optional asynchronous callback function.</param>
        /// <returns>
        /// An <see cref="IAsyncResult"/> instance that represents the status of the asynchronous operation.
        /// </returns>
        /// <exception cref="DeviceException">
        /// From this method:
        ///    <see cref="DeviceErrorCode.DeviceAlreadyInitialized"/>
        ///    <see cref="DeviceErrorCode.DeviceInitializationError"/>
        /// 
        /// From device service operation:
        ///    <see cref="DeviceErrorCode.DeviceNotInitialized"/>
        ///    <see cref="DeviceErrorCode.DeviceNotReady"/>
        ///    <see cref="DeviceErrorCode.DeviceFatalError"/>
        ///    <see cref="DeviceErrorCode.DeviceNotClaimed"/>
        ///    <see cref="DeviceErrorCode.DeviceClaimError"/>
        /// </exception>
        public override IAsyncResult BeginInitialize(DeviceInitializeOptions deviceInitOptions, AsyncCallback finishedCallback)
        {
            if (IsInitialized())
            {
                throw new DeviceException(DeviceErrorCode.DeviceAlreadyInitialized);
            }
            Trace.Write("ClientDevice.BeginInitialize() entered", TraceLevel.API, "Device", "CDL");

            IAsyncResult ar = null;

            // The event is created before the attach, so Shutdown and WaitUntilInitialized can
            // wait on it while the service object initializes.
            _initializeFinishedEvent = new ManualResetEvent(false);

            Monitor.Enter(_deviceSOSynchronizer);
            try
            {
                _deviceInitOptions = deviceInitOptions;
                _initializeFinishedCallback = finishedCallback;
            
                try
                {
                    DeviceSOManager.AttachToServiceObject(this, Configuration, false);
                }
                catch (Exception e)
                {
                    Trace.WriteException("Error on ClientDevice.BeginInitialize()", e, "Device", "CDL");

                    if (_deviceSO != null)
                    {
                        DeviceSOManager.DetachFromServiceObject(this);
                    }

                    throw new DeviceException(DeviceErrorCode.DeviceInitializationError, e);
                }

                try
                {
                    if ((_deviceInitOptions & DeviceInitializeOptions.EnableKeepAlive) != 0)
                    {
                        _deviceSO.ActivateKeepAliveService();
                    }
                }
                catch (Exception e)
                {
                    Trace.WriteException("Error on ClientDevice.BeginInitialize()", e, "Device", "CDL");

                    if (_deviceSO != null)
                    {
                        DeviceSOManager.DetachFromServiceObject(this);
                    }

                    throw new DeviceException(DeviceErrorCode.DeviceInitializationError, e);
                }

                if ((_deviceInitOptions & DeviceInitializeOptions.ExclusiveAccess) != 0)
                {
                    try
                    {
                        // Unlike Initialize, a claim that returns false is not checked here.
                        // Asynchronous initialization then goes ahead without the claim.
                        Claim();
                    }
                    catch (Exception e)
                    {
                        Trace.WriteException("Error on ClientDevice.BeginInitialize()", e, "Device", "CDL");

                        Release();

                        DeviceSOManager.DetachFromServiceObject(this);

                        throw new DeviceException(DeviceErrorCode.DeviceInitializationError, e);
                    }
                }

                // Completion is routed through DeviceSO_InitializeFinished, which runs the
                // caller's callback and signals _initializeFinishedEvent.
                ar = _deviceSO.BeginInitialize(_deviceSOSynchronizer, deviceInitOptions, 
                        new AsyncCallback(DeviceSO_InitializeFinished));
            }
            catch
            {
                if (_initializeFinishedEvent != null)
                {
                    _initializeFinishedEvent.Set();
                    _initializeFinishedEvent.Close();
                    _initializeFinishedEvent = null;
                }

                throw;
            }
            finally
            {
                Monitor.Exit(_deviceSOSynchronizer);
            }

            Trace.Write("ClientDevice.BeginInitialize() finished", TraceLevel.API, "Device", "CDL");

            return ar;
        }

        /// <summary>
        /// Ends an asynchronous device initialization operation.
        /// </summary>
        /// <param name="ar">An <see cref="IAsyncResult"/> instance that represents the status of the asynchronous operation.</param>
        /// <remarks>Exceptions <see cref="DeviceException"/></remarks>
        public override void EndInitialize(IAsyncResult ar)
        {
            // EndInitialize requires the device to still be attached and a BeginInitialize to have
            // created the event.
            if (!IsInitialized())
            {
                throw new DeviceException(DeviceErrorCode.DeviceNotInitialized);
            }

            if (_initializeFinishedEvent == null)
            {
                throw new InvalidOperationException("no 'EndInitialize()' without 'BeginInitialize()'!");
            }
            
            Trace.Write("ClientDevice.EndInitialize() entered", TraceLevel.API, "Device", "CDL");

            // Waits up to 15 seconds for the completion callback. EndInitialize goes on after the
            // timeout whether or not the callback has run.
            _initializeFinishedEvent.WaitOne(15000, false);

            AsyncOperation operation = ar as AsyncOperation;
            if (operation == null)
            {
                throw new InvalidOperationException("Wrong async result!");
            }

            try
            {
                Monitor.Enter(_deviceSOSynchronizer);
                try
                {
                    // Operation offered by the device are NOT done asynchronous
                    // so check if there is a clean up needed.
                    try
                    {
                        _deviceSO.EndInitialize(ar);
                    }
                    catch (Exception e)
                    {
                        Trace.WriteException("Error on ClientDevice.EndInitialize()", e, "Device", "CDL");

                        Shutdown();

                        throw new DeviceException(DeviceErrorCode.DeviceInitializationError, e);
                    }
                }
                finally
                {
                    Monitor.Exit(_deviceSOSynchronizer);
                }
            }
            finally
            {
                // The operation and the event are disposed on both success and failure, so a
                // second EndInitialize for the same BeginInitialize hits the
                // InvalidOperationException above.
                operation.Dispose();
                operation = null;
                
                if (_initializeFinishedEvent != null)
                {
                    _initializeFinishedEvent.Close();
                    _initializeFinishedEvent = null;
                }
            }
            
            Trace.Write("ClientDevice.EndInitialize() finished", TraceLevel.API, "Device", "CDL");
        }

        /// <summary>
        /// Called by derived class when <see cref="Device.Initialize()"/> finished asynchronous.
        /// </summary>
        /// <param name="result">
        /// An <see cref="IAsyncResult"/> that stores state information and any context for the 
        /// asynchronous operation.
		/// </param>
        private void DeviceSO_InitializeFinished(IAsyncResult result)
        {
            if (result == null)
            {
                throw new ArgumentNullException("result");
            }

            InitializeAsyncOperation operation = result as InitializeAsyncOperation;
            if (operation == null)
            {
                throw new InvalidOperationException("Wrong async result!");
            }

            // Give other threads a chance to proceed, eg. SerialDevice.EndInitialize().
            if (operation.Exception != null)
            {
                Thread.Sleep(200);
            }
            
            Monitor.Enter(_deviceSOSynchronizer);
            try
            {
                // The caller's callback runs while _deviceSOSynchronizer is held. It can call back
                // into this device on the same thread, but other threads using the device wait
                // until it returns. The event is set before the callback runs, so EndInitialize can
                // be called from within the callback.
                if (_initializeFinishedEvent != null)
                {
                    _initializeFinishedEvent.Set();
                }

                if (_initializeFinishedCallback != null)
                {
                    _initializeFinishedCallback(result);
                }
            }
            finally
            {
                Monitor.Exit(_deviceSOSynchronizer);
            }
        }

        /// <summary>
        /// Waits until the device power is online and the device is idle.
        /// </summary>
        /// <param name="timeout">Timeout in milliseconds.</param>
        /// <returns>TRUE if the device is initialized.</returns>
        public override bool WaitUntilInitialized(int timeout)
        {
            Trace.Write("ClientDevice.WaitUntilInitialized() entered", TraceLevel.API, "Device", "CDL");

            bool claimed = false;
            bool gotPowerOnline = false;

            if (_initializeFinishedEvent != null)
            {
                // The first wait may use up the whole timeout. Polling starts its clock only after
                // that wait, so the total can reach about twice the timeout. With 5000, that is up
                // to 5 s here plus up to 5 s of polling.
                _initializeFinishedEvent.WaitOne(timeout, false);
            }

            DateTime start = DateTime.Now;
                    
            // A do-while, so the state is checked at least once even with a timeout of 0. Polling
            // runs every 150 ms.
            do
            {
                if (PowerState == PowerState.Online)
                {
                    gotPowerOnline = true; 

                    break;
                }
                Thread.Sleep(150);
            } while (!TimeHelper.IsTimeExpired(start, timeout));

            if (gotPowerOnline)
            {
                // This loop reuses the same start as the power loop, so reaching online power and
                // reaching idle share one timeout budget.
                do
                {
                    if (DeviceBusyState == DeviceBusyState.Idle)
                    {
                        claimed = true;

                        break;
                    }
                    Thread.Sleep(150);
                } while (!TimeHelper.IsTimeExpired(start, timeout));
            }

            Trace.Write("ClientDevice.WaitUntilInitialized() finished", TraceLevel.API, "Device", "CDL");

            // True only when power came online and the device then went idle within the budget.
            if (gotPowerOnline)
            {
                return claimed;
            }

            return false;
        }

        /// <summary>
        /// Checks if device is initialized and <b>not</b> throws an exception if device is not initialized.
        /// </summary>
        /// <returns>TRUE if the device is initialized otherwise FALSE.</returns>
        /// <remarks>Exceptions: none</remarks>
        public override bool IsInitialized()
        {
            bool isInitialized;
            
            Monitor.Enter(_deviceSOSynchronizer);
            try
            {
                isInitialized = (_deviceSO != null);
            }
            finally
            {
                Monitor.Exit(_deviceSOSynchronizer);
            }

            return isInitialized;
        }
        
        /// <summary>
        /// Checks if device is initialized and throws an exception if device is not initialized.
        /// </summary>
        /// <exception cref="DeviceException"><see cref="DeviceErrorCode.DeviceNotInitialized"/></exception>
        public override void CheckInitialized()
        {
            Monitor.Enter(_deviceSOSynchronizer);
            try
            {
                if (!IsInitialized())
                {
                    throw new DeviceException(DeviceErrorCode.DeviceNotInitialized);
                }
            }
            finally
            {
                Monitor.Exit(_deviceSOSynchronizer);
            }
        }

        /// <summary>
        /// Checks if device is alive and returns true if device is alive.
        /// </summary>
        /// <returns>
        /// TRUE if the check device is alive otherwise FALSE.
        /// </returns>
        public override bool IsAlive()
        {
            bool isAlive;
            
            Monitor.Enter(_deviceSOSynchronizer);
            try
            {
                isAlive = (_deviceSO != null) ? _deviceSO.IsAlive() : false;
            }
            finally
            {
                Monitor.Exit(_deviceSOSynchronizer);
            }

            return isAlive;
        }

        /// <summary>
        /// Activates the keep live service.
        /// </summary>
        /// <exception cref="DeviceException"><see cref="DeviceErrorCode.DeviceNotInitialized"/></exception>
        public override void ActivateKeepAliveService()
        {
            Monitor.Enter(_deviceSOSynchronizer);
            try
            {
                CheckInitialized();

                _deviceSO.ActivateKeepAliveService();
            }
            finally
            {
                Monitor.Exit(_deviceSOSynchronizer);
            }
        }

        /// <summary>
        /// Deactivates the keep live service.
        /// </summary>
        public override void DeactivateKeepAliveService()
        {
            Monitor.Enter(_deviceSOSynchronizer);
            try
            {
                if (IsInitialized())
                {
                    _deviceSO.DeactivateKeepAliveService();
                }
            }
            finally
            {
                Monitor.Exit(_deviceSOSynchronizer);
            }
        }

        /// <summary>
        /// Increments the claim counter.
        /// </summary>
        private void IncrementClaimCount()
        {
            // Synchronize access to IsClaimed() and Claim()|Release()
            Monitor.Enter(_claimingSynchronizer);
            try
            {
                _claimCount++;
            }
            finally
            {
                Monitor.Exit(_claimingSynchronizer);
            }
        }

        private void DecrementClaimCount()
        {
            // Synchronize access to IsClaimed() and Claim()|Release()
            Monitor.Enter(_claimingSynchronizer);
            try
            {
                // The counter never goes below zero, so extra Release calls do not change it.
                if (_claimCount > 0)
                {
                    _claimCount--;
                }
            }
            finally
            {
                Monitor.Exit(_claimingSynchronizer);
            }
        }

        /// <summary>
        /// Attempts to claim the device, waiting the specified time before giving up.
        /// </summary>
        /// <param name="timeout">Timeout in milliseconds.</param>
        /// <returns>TRUE if the device was claimed otherwise FALSE.</returns>
        /// <exception cref="DeviceException">
        /// From this method:
        ///    <see cref="DeviceErrorCode.DeviceClaimError"/>
        /// 
        /// From device service operation:
        ///    <see cref="DeviceErrorCode.DeviceNotInitialized"/>
        ///    <see cref="DeviceErrorCode.DeviceNotReady"/>
        ///    <see cref="DeviceErrorCode.DeviceFatalError"/>
        /// </exception>
        public override bool Claim(int timeout)
        {
            Trace.Write("ClientDevice.Claim(...) entered", TraceLevel.API, "Device", "CDL");

            bool claimed = false;

            // Throws before the counter changes, so a Claim on an uninitialized device needs no
            // matching Release.
            CheckInitialized();

            // Synchronize access to IsClaimed() and Claim()|Release()
            Monitor.Enter(_deviceSOSynchronizer);
            Monitor.Enter(_claimingSynchronizer);
            try
            {
                // Every call that gets past CheckInitialized increments the counter, including
                // calls that fail or return false. Each such call must be paired with a Release.
                IncrementClaimCount();

                // Nested claims do not reach the service object again. Only the first real claim
                // activates the configuration and raises OnDeviceClaimed.
                if (IsClaimed())
                {
                    claimed = true;
                }
                else
                {
                    try
                    {
                        bool success = _deviceSO.ClaimDevice(this, timeout);
                        if (success)
                        {
                            // The configuration is activated only after the claim succeeds, so a
                            // claim that does not succeed leaves the unit's configuration
                            // untouched.
                            _deviceSO.ActivateDeviceConfig(Configuration);

                            OnDeviceClaimed(DeviceClaimOptions.All);
                        }

                        claimed = success;
                    }
                    catch (Exception e)
                    {
                        // The counter has already been incremented when this is thrown. The caller
                        // is still expected to call Release.
                        throw new DeviceException(DeviceErrorCode.DeviceClaimError, e);
                    }
                }
            }
            finally
            {
                Monitor.Exit(_claimingSynchronizer);
                Monitor.Exit(_deviceSOSynchronizer);
            }

            Trace.Write("ClientDevice.Claim(...) finished, claim state is " + claimed.ToString(), TraceLevel.API, "Device", "CDL");
            return claimed;
        }
        
        /// <summary>
        /// Releases a claimed device.
        /// </summary>
        public override void Release()
        {
            Trace.Write("ClientDevice.Release() entered", TraceLevel.API, "Device", "CDL");

            // Synchronize access to IsClaimed() and Claim()|Release()
            Monitor.Enter(_deviceSOSynchronizer);
            Monitor.Enter(_claimingSynchronizer);
            try
            {
                DecrementClaimCount();

                // The unit is released only when the last outstanding claim is released. For
                // example, Claim, Claim, Release leaves a count of 1 and the device claimed; a
                // second Release brings it to 0 and calls ReleaseImpl.
                if (IsClaimed() && _claimCount == 0)
                {
                    ReleaseImpl();
                }
            }
            finally
            {
                Monitor.Exit(_claimingSynchronizer);
                Monitor.Exit(_deviceSOSynchronizer);
            }

            Trace.Write("ClientDevice.Release() finished, claim state is " + IsClaimed().ToString(), TraceLevel.API, "Device", "CDL");
        }

        /// <summary>
        /// Exceptions are swallowed so that Release and Shutdown always complete. If ReleaseDevice
        /// throws, OnDeviceReleased is not raised.
        /// </summary>
        private void ReleaseImpl()
        {     
            try
            {
                _deviceSO.ReleaseDevice(this);

                OnDeviceReleased();
            }
            catch
            {
                // eat all exceptions to ensure proper shutdown
            }
        }

        /// <summary>
        /// Checks if device is claimed.
        /// </summary>
        /// <remarks>
        /// Exceptions: none.
        /// </remarks>
        /// <returns>
        /// TRUE if the device was claimed otherwise FALSE.
        /// </returns>
        public override bool IsClaimed()
        {
            bool isClaimed;
            
            Monitor.Enter(_deviceSOSynchronizer);
            try
            {
                // The claim state comes from the service object for this instance, not from
                // _claimCount. The two can differ, for example after an unbalanced Release.
                isClaimed = (_deviceSO != null) ? _deviceSO.IsClaimed(this) : false;
            }
            finally
            {
                Monitor.Exit(_deviceSOSynchronizer);
            }

            return isClaimed;
        }

        /// <summary>
        /// Checks if device is initialized, online and claimed and throws an exception if not.
        /// </summary>
        /// <exception cref="DeviceException">
        /// From this method:
        ///    <see cref="DeviceErrorCode.DeviceNotInitialized"/>
        ///    <see cref="DeviceErrorCode.DeviceNotReady"/>
        ///    <see cref="DeviceErrorCode.DeviceNotClaimed"/>
        /// </exception>
        public override void CheckClaimed()
        {
            Monitor.Enter(_deviceSOSynchronizer);
            try
            {
                // The order of the checks decides the error code: a detached device reports
                // DeviceNotInitialized rather than DeviceNotReady or DeviceNotClaimed.
                if (!IsInitialized())
                {
                    throw new DeviceException(DeviceErrorCode.DeviceNotInitialized);
                }
            
                if (!IsOnline())
                {
                    throw new DeviceException(DeviceErrorCode.DeviceNotReady);
                }
            
                if (!IsClaimed())
                {
                    throw new DeviceException(DeviceErrorCode.DeviceNotClaimed);
                }
            }
            finally
            {
                Monitor.Exit(_deviceSOSynchronizer);
            }
        }

        /// <summary>
        /// Checks if device is initialized, online and claimed and throws an exception if not.
        /// </summary>
        /// <exception cref="DeviceException">
        /// From this method:
        ///    <see cref="DeviceErrorCode.DeviceNotInitialized"/>
        ///    <see cref="DeviceErrorCode.DeviceNotReady"/>
        ///    <see cref="DeviceErrorCode.DeviceNotClaimed"/>
        /// </exception>
        public override void CheckInitializedAndReadyAndClaimed()
        {
            Monitor.Enter(_deviceSOSynchronizer);
            try
            {
                // Same checks and the same order as CheckClaimed.
                if (!IsInitialized())
                {
                    throw new DeviceException(DeviceErrorCode.DeviceNotInitialized);
                }
                if (!IsOnline())
                {
                    throw new DeviceException(DeviceErrorCode.DeviceNotReady);
                }
                if (!IsClaimed())
                {
                    throw new DeviceException(DeviceErrorCode.DeviceNotClaimed);
                }
            }
            finally
            {
                Monitor.Exit(_deviceSOSynchronizer);
            }
        }

        /// <summary>
        /// Checks if device is claimed and throws an exception if not.
        /// </summary>
        /// <exception cref="DeviceException">
        /// From this method:
        ///    <see cref="DeviceErrorCode.DeviceNotClaimed"/>
        /// </exception>
        protected void CheckClaimedOnly()
        {
            Monitor.Enter(_deviceSOSynchronizer);
            try
            {
                if (!IsClaimed())
                {
                    throw new DeviceException(DeviceErrorCode.DeviceNotClaimed);
                }
            }
            finally
            {
                Monitor.Exit(_deviceSOSynchronizer);
            }
        }

        #endregion

        #region Protected methods

        /// <summary>
        /// Called when device claim state changed to claimed.
        /// </summary>
        /// <param name="options">The device claim options.</param>
        protected override void OnDeviceClaimed(DeviceClaimOptions options)
        {
            base.OnDeviceClaimed(options);
        }
        
        /// <summary>
        /// Called when device claim state changed to released.
        /// </summary>
        protected override void OnDeviceReleased()
        {
            base.OnDeviceReleased();
		}

		#endregion

        #region Internal methods
        
        /// <summary>
        /// Attach  a <see cref="Device"/> instance to a <see cref="DeviceSO"/> instance (Must be in a reentrant monitor zone).
        /// </summary>
		/// <param name="deviceSO">device service object class instance</param>
		internal void AttachToDeviceSO(DeviceSO deviceSO)
		{
            OnDeviceAttach(deviceSO);
		}
        
        /// <summary>
        /// Attach a <see cref="Device"/> instance to a <see cref="DeviceSO"/> instance.
        /// </summary>
        /// <param name="deviceSO">device service object class instance</param>
        protected virtual void OnDeviceAttach(DeviceSO deviceSO)
        {
            if (deviceSO == null)
            {
                throw new ArgumentNullException("deviceSO");
            }

            // The four handlers added here must match the ones removed in OnDeviceDetach, or the
            // service object keeps this device alive and keeps raising events into it.
            _deviceSO = deviceSO;
            deviceSO.StateChanged += new EventHandler<StateChangedEventArgs>(DeviceSO_StateChanged);
            deviceSO.ConnectionChanged += new EventHandler<ConnectionChangedEventArgs>(DeviceSO_ConnectionChanged);
            deviceSO.NotifySent += new EventHandler<NotifySentEventArgs>(DeviceSO_NotifySent);
            deviceSO.ErrorDetected += new EventHandler<ErrorDetectedEventArgs>(DeviceSO_ErrorDetected);
        }
        
        /// <summary>
        /// Detach a <see cref="Device"/> instance to a <see cref="DeviceSO"/> instance (Must be in a reentrant monitor zone).
        /// </summary>
		/// <param name="deviceSO">device service object class instance</param>
        internal void DetachFromDeviceSO(DeviceSO deviceSO)
        {
            OnDeviceDetach(deviceSO);
		}

        /// <summary>
        /// Detach a <see cref="Device"/> instance to a <see cref="DeviceSO"/> instance.
        /// </summary>
        /// <param name="deviceSO">device service object class instance</param>
        protected virtual void OnDeviceDetach(DeviceSO deviceSO)
        {
            if (deviceSO == null)
            {
                throw new ArgumentNullException("deviceSO");
            }

            // Detaching is allowed only from the service object currently attached. Any other
            // instance throws, and this device's state is left unchanged.
            if (_deviceSO != deviceSO)
            {
                throw new InvalidOperationException("wrong service object");
            }

            _deviceSO = null;
            // Removing with a new delegate instance works because delegate equality compares the
            // target and the method.
            deviceSO.StateChanged -= new EventHandler<StateChangedEventArgs>(DeviceSO_StateChanged);
            deviceSO.ConnectionChanged -= new EventHandler<ConnectionChangedEventArgs>(DeviceSO_ConnectionChanged);
            deviceSO.NotifySent -= new EventHandler<NotifySentEventArgs>(DeviceSO_NotifySent);
            deviceSO.ErrorDetected -= new EventHandler<ErrorDetectedEventArgs>(DeviceSO_ErrorDetected);
        }

		#endregion

        #region All the information from DeviceSO
        /// <summary>
        /// Each getter in this region returns a fixed placeholder while detached: an empty string,
        /// version 0.0.0, a fixed placeholder date, serial "0000", "unknown" type information,
        /// empty lists or default capabilities.
        /// </summary>
        public override string DeviceType
        {
            get
            {
                string result = String.Empty;
                if (IsInitialized())
                {
                    result = _deviceSO.DeviceType;
                }
                return result;
            }
        }

        public override string BoardId
        {
            get
            {
                string result = String.Empty;
                if (IsInitialized())
                {
                    result = _deviceSO.BoardId;
                }
                return result;
            }
        }

        public override Version Version
        {
            get
            {
                Version result = new Version(0,0,0);
                if (IsInitialized())
                {
                    result = _deviceSO.Version;
                }
                return result;
            }
        }

        public override DateTime VersionDate
        {
            get
            {
                DateTime result = new DateTime(1970, 1, 1);
                if (IsInitialized())
                {
                    result = _deviceSO.VersionDate;
                }
                return result;
            }
        }

        public override string VersionString
        {
            get
            {
                string result = String.Empty;
                if (IsInitialized())
                {
                    result = _deviceSO.VersionString;
                }
                return result;
            }
        }
        
        public override string SerialNumber
        {
            get
            {
                string result = "0000";
                if (IsInitialized())
                {
                    result = _deviceSO.SerialNumber;
                }
                return result;
            }
        }

        public override DeviceTypeInformation TypeInformation
        {
            get
            {
                DeviceTypeInformation result = new DeviceTypeInformation("unknown", "unknown", "unknown");
                if (IsInitialized())
                {
                    result = _deviceSO.TypeInformation;
                }
                return result;
            }    
        }

        public override IList<SerialNumberInfo> SerialNumberInfo
        {
            get 
            {
                // While detached, each call returns a new empty list, so changes a caller makes to
                // it are not kept.
                IList<SerialNumberInfo> result = new List<SerialNumberInfo>();
                if (IsInitialized())
                {
                    result = _deviceSO.SerialNumberInfo;
                }
                return result;
            }        
        }

        public override IList<VersionInfo> VersionInfo
        {
            get 
            {
                IList<VersionInfo> result = new List<VersionInfo>();
                if (IsInitialized())
                {
                    result = _deviceSO.VersionInfo;
                }
                return result;
            }        
        }
        
        public override DeviceCapabilities Capabilities
        {
            get 
            {
                DeviceCapabilities result = new DeviceCapabilities();
                if (IsInitialized())
                {
                    result = _deviceSO.Capabilities;
                }
                return result;
            }        
        }
        #endregion

        #region Implementation of Advanced Device 2.0 interface
        [SuppressMessage("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")]
        public override bool SupportsInterface(Type interfaceType)
        {
            if (interfaceType == null)
            {
                throw new ArgumentNullException("interfaceType");
            }

            bool result = false;

            // Lookup is by simple name only, so an implemented interface with the same name from
            // another namespace also yields true. GetInterface throws AmbiguousMatchException if
            // more than one implemented interface has that name.
            Type type = GetType().GetInterface(interfaceType.Name);
            result = type != null;
            
            return result;
        }
        #endregion
    }
}
