using System;
using System.Globalization;
using System.Threading;

using TorvoZo.Common;
using TorvoZo.Common.Identifications;
using TorvoZo.Common.Time;
using TorvoZo.DataCarriers;
using TorvoZo.Devices;
using TorvoZo.Diagnostics;

namespace TorvoZo.TicketProduction
{
    /// <summary>
    /// common base class to encapsulate the access
    /// to all TorvoZo coding devices
    /// </summary>
    public class TicketProducerBase : IDisposable
    {
        /// <summary>
        /// _device stays null and no handlers are attached; Claim, IsClaimed and CheckClaimed throw
        /// InvalidOperationException until a device is set.
        /// </summary>
        protected TicketProducerBase ()
        {
        }
        

        /// <summary>
        /// _config keeps the default instance from its field initializer, so no automatic claim
        /// happens with this constructor.
        /// </summary>
        protected TicketProducerBase (Device device)
        {
			if (device == null)
			{
				throw new ArgumentNullException ("device", "specified device instance must not be null! ");
			}

            _device = device;

            // attach event handler
            _device.NotifySent += new EventHandler<NotifySentEventArgs> (Device_NotifySent);
            _device.StateChanged += new EventHandler <StateChangedEventArgs> (Device_StateChanged);
            _device.ErrorDetected += new EventHandler <ErrorDetectedEventArgs> (Device_ErrorDetected);
        }


        protected TicketProducerBase (Device device, TicketProducerConfig config)
        {
			if (device == null)
			{
				throw new ArgumentNullException ("device", "specified device instance must not be null! ");
			}
			if (config == null)
			{
				throw new ArgumentNullException ("config", "config instance must not be null! ");
			}

            _device = device;
            _config = config;

            // attach event handler
            _device.NotifySent += new EventHandler<NotifySentEventArgs> (Device_NotifySent);
            _device.StateChanged += new EventHandler <StateChangedEventArgs> (Device_StateChanged);
            _device.ErrorDetected += new EventHandler <ErrorDetectedEventArgs> (Device_ErrorDetected);

            // optional the underlying device will be claimed by the ticket producer instance
            if (_config.AutoClaiming)
            {
                // Handlers are attached first, so events raised during the claim are already
                // forwarded. The boolean result is discarded; callers must use IsClaimed to learn
                // whether the claim succeeded.
                _device.Claim ();
            }
        }


        /// <summary>
        /// retrieves the power state of the underlying device
        /// </summary>
        /// <returns>Offline, Online or PowerSave</returns>
        public PowerState RetrieveCodingDeviceStatus ()
        {
            return _device.PowerState;
        }


        /// <summary>
        /// retrieves the firmware version of the underlying device
        /// </summary>
        /// <returns></returns>
        public Version RetrieveCodingDeviceVersion ()
        {
            return _device.Version;
        }


        /// <summary>
        /// retrieves the firmware version of the underlying device
        /// </summary>
        /// <returns></returns>
        public string RetrieveCodingDeviceVersionString ()
        {
            return _device.VersionString;
        }


        /// <summary>
        /// retrieves the serial number of the coding device
        /// </summary>
        /// <returns></returns>
        public string RetrieveCodingDeviceSerialNumber ()
        {
            return _device.SerialNumber;
        }


        /// <summary>
        /// retrieves the tray count of the underlying device
        /// </summary>
        /// <returns></returns>
        public int RetrieveCodingDeviceTrayCount ()
        {
            DeviceCapabilities deviceCapabilities = _device.Capabilities;
            return deviceCapabilities.TrayCount;
        }


        /// <summary>
        /// retrieves the capabilites of the underlying device as a mask
        /// </summary>
        /// <returns></returns>
        public DeviceCapabilities RetrieveCodingDeviceCapabilities()
        {
            return _device.Capabilities;
        }


        #region configuration of the ticket producer object
        /// <summary>
        /// gets the current configuration of the ticket producer.
        /// </summary>
        public TicketProducerConfig Config
        {
            get
            {
                return _config;
            }
        }

        /// <summary>
        /// applies the specified configuration to the actual ticket producer
        /// loop object.
        /// Can be uses to overwrite/ change the current configuration
        /// </summary>
        /// <param name="config">configuration instance to apply</param>
        protected void ApplyConfig (TicketProducerConfig config)
        {
            if (config == null)
			{
                throw new ArgumentNullException ("config");
            }

            // Only the reference is swapped; nothing is claimed or released now. A changed
            // AutoClaiming takes effect at Dispose, and a changed ClaimTimeout takes effect at the
            // next Claim().
            _config = config;
        }

        protected TicketProducerConfig _config = new TicketProducerConfig ();
        #endregion configuration of the ticket producer object


        #region claiming services
        /// <summary>
        /// Claiming the underlying device using the configured ClaimTimeout.
        /// </summary>
        /// <returns>true if succeded, otherwise false</returns>
        public bool Claim()
        {
            // The timeout is read from the configuration current at call time.
            return ( Claim (_config.ClaimTimeout) );
        }


        /// <summary>
        /// Operation allows the caller to exclusively access the underlying
        /// device. That means any access by some other application will fail.
        /// (once claimed by this application).
        /// </summary>
        /// <param name="timeout">Claim-Timeout in milliseconds</param>
        /// <returns>true if claim success otherwise false</returns>
        public bool Claim(int timeout)
        {
            if (_device == null)
			{
                throw new InvalidOperationException ("device must be defined!");
            }
            return _device.Claim (timeout);
        }


        /// <summary>
        /// Operation allows the caller to exclusively access the underlying
        /// device. That means any access by some other application will fail.
        /// (once claimed by this application).
        /// </summary>
        /// <param name="options"></param>
        /// <returns>true if claim success otherwise false</returns>
        [ Obsolete ( "do not use any more!!!" ) ]
        public bool Claim(DeviceClaimOptions options)
        {
            // options is ignored; this behaves exactly like Claim().
            return Claim (_config.ClaimTimeout);
        }


        /// <summary>
        /// Operation allows the caller to exclusively access the underlying
        /// device. That means any access by some other application will fail.
        /// (once claimed by this application).
        /// </summary>
        /// <param name="options"></param>
        /// <param name="timeout">Claim-Timeout in milliseconds</param>
        /// <returns>true if claim success otherwise false</returns>
        [Obsolete("do not use any more!!!")]
        public bool Claim(DeviceClaimOptions options, int timeout)
        {
            if (_device == null)
			{
                throw new InvalidOperationException("device must be defined!");
            }
            // options is ignored; only timeout is passed on.
            return _device.Claim (timeout);
        }


        /// <summary>
        /// identifies if the device has been claimed
        /// </summary>
        /// <returns></returns>
        public bool IsClaimed ()
        {
            if (_device == null)
			{
                throw new InvalidOperationException ("device must be defined!");
            }
            return _device.IsClaimed ();
        }


        /// <summary>
        /// provides shortcut
        /// </summary>
        public void CheckClaimed ()
        {
            // Without a device this throws InvalidOperationException from IsClaimed instead of
            // DeviceException.
            if ( !IsClaimed () )
            {
                throw new DeviceException (DeviceErrorCode.DeviceNotClaimed);
            }
        }


        /// <summary>
        /// Release the exclusive access to the underlying device.
        /// </summary>
        public void Release()
        {
            if (_device !=null)
            {
                _device.Release ();
            }
        }
        #endregion claiming services


        #region readiness of the underlying device
        /// <summary>
        /// provides access to the single device
        /// </summary>
        public TorvoZo.Devices.Device Device
        {
            get
            {
                return _device;
            }
        }


        /// <summary>
        /// identifies if the device is readyfor writing remote messages (notifications)
        /// </summary>
        public static bool IsDeviceReady (Device device)
        {
            if (device == null)
			{
                throw new ArgumentNullException ("device");
            }

            // Both conditions must hold, so a device in PowerSave or a busy online device counts
            // as not ready.
            bool bReturnValue = ((device.PowerState == PowerState.Online) &&
                                 (device.DeviceBusyState == DeviceBusyState.Idle));

            return bReturnValue;
        }


        /// <summary>
        /// provide a shortcat
        /// </summary>
        public void CheckDeviceReady ()
        {
            // If no device is set, IsDeviceReady throws ArgumentNullException rather than
            // DeviceException.
            if (!IsDeviceReady (_device))
            {
                throw new DeviceException (DeviceErrorCode.DeviceNotReady);
            }
        }


        /// <summary>
        /// waits until the device has changed to PowerState.Online
        /// and DeviceBusyState.Idle
        /// </summary>
        protected static bool WaitForDeviceReadyState (Device device, int timeout)
        {
            Trace.Write ("TicketProducer.WaitForDeviceReadyState() entered",
    		             TraceLevel.Info, "TP", "OSS");

            bool bReturnValue = false;
            // The loop is do-while, so readiness is checked at least once even when timeout is
            // zero or already expired. Between checks the calling thread sleeps 15 ms, so the call
            // blocks for up to about timeout plus one poll interval and returns false if the
            // device never became ready.
            DateTime startTime = DateTime.Now;
			do
            {
                if ( IsDeviceReady (device) )
                {
                    bReturnValue = true;
				    break;
				}
				System.Threading.Thread.Sleep (15);

 			} while ( !TimeHelper.IsTimeExpired (startTime, timeout) );

            // calculate delta between sending and getting ready
            Trace.Write (
			    "### TicketProducer.WaitForDeviceReadyState() takes " + TimeHelper.GetElapsedTime (startTime).ToString (CultureInfo.InvariantCulture),
			    TraceLevel.Info, "TP", "OSS");
            Trace.Write ("TicketProducer.WaitForDeviceReadyState() - ready=" + bReturnValue.ToString (),
	                     TraceLevel.Info, "TP", "OSS");
            return bReturnValue;
        }
        #endregion readiness of the underlying device


        #region general considerations
        /// <summary>
        /// identifies if the data carrier is at a position where the
        /// underlying device is able to print it.
        /// </summary>
        /// <param name="dataCarrier">data carrier to print</param>
        protected bool IsDataCarrierInPrintPosition (DataCarrier dataCarrier)
        {
            if (dataCarrier == null)
            {
                throw new ArgumentNullException ("dataCarrier");
            }
            if (_device == null)
            {
                throw new InvalidOperationException ();
            }

			// initialization
            bool bReturnValue = true;

			// simulator always can print
			if (_device is CoderSimulatorDevice)
			{
				bReturnValue = true;
			}
			// printer always can print
			else
			if (_device is WindowsPrinterDevice)
			{
    			bReturnValue = true;
			}
			else
			if (_device is Cox70TDMDevice)
			{
                // Every position except TransferPos counts as printable here, including any
                // position added to the enum later.
                bReturnValue = (dataCarrier.ReadPosition != DataCarrierReadWritePosition.ExternalAntenna);
			}
			else
			if (_device is CoderLightDevice)
			{
                bReturnValue = (dataCarrier.ReadPosition != DataCarrierReadWritePosition.ExternalAntenna);
			}
			else
			if (_device is KeyDetectorDuoDevice)
			{
                // These detector, gate and SD devices never report a printable position, whatever
                // the carrier position.
                bReturnValue = false;
			}
			else
			if (_device is KeyDetectorGateDevice)
			{
                bReturnValue = false;
			}
			else
			if (_device is MobileReaderGateDevice)
			{
                bReturnValue = false;
			}
			else
			if (_device is SD705Device)
			{
                bReturnValue = false;
			}
			else
			if (_device is SD805Device)
			{
                bReturnValue = false;
			}
			else
			if (_device is Cox70TxDevice)
			{
                bReturnValue = ( (dataCarrier.ReadPosition == DataCarrierReadWritePosition.InternalAntenna)
                              || (dataCarrier.ReadPosition == DataCarrierReadWritePosition.BarcodeScanner)
    			               );
			}
			else
			if (_device is Co460Device)
			{
                // Compared with Cox70TxDevice and EvolisPrinterDevice, ReadMagneticPos is also
                // accepted here.
                bReturnValue = ( (dataCarrier.ReadPosition == DataCarrierReadWritePosition.InternalAntenna)
                              || (dataCarrier.ReadPosition == DataCarrierReadWritePosition.BarcodeScanner)
                              || (dataCarrier.ReadPosition == DataCarrierReadWritePosition.MagnetReader)
    			               );
			}
			else
			if (_device is EvolisPrinterDevice)
			{
                bReturnValue = ( (dataCarrier.ReadPosition == DataCarrierReadWritePosition.InternalAntenna)
                              || (dataCarrier.ReadPosition == DataCarrierReadWritePosition.BarcodeScanner)
    			               );
			}
			else
			if (_device.GetType().ToString() == "TorvoZo.Devices.Ski370Device")
			{
                bReturnValue = ( (dataCarrier.ReadPosition == DataCarrierReadWritePosition.InternalAntenna)
                              || (dataCarrier.ReadPosition == DataCarrierReadWritePosition.BarcodeScanner)
                              || (dataCarrier.ReadPosition == DataCarrierReadWritePosition.MagnetReader)
                               );
            }

			return bReturnValue;
		}


		/// <summary>
		/// identifies if the data carrier provides information to be restored
		/// </summary>
		/// <param name="dataCarrier">data carrier to prove</param>
		/// <returns>true if restorable, otherwise false</returns>
		public static bool DataCarrierIsRestoreable (DataCarrier dataCarrier)
		{
			bool bReturnValue = false;

			// A null Identification makes "is" false, so such a carrier counts as not restorable;
			// derived descriptor types count as restorable.
			if (dataCarrier.Identification is DataCarrierDescriptor)
			{
				bReturnValue = true;
			}

			return bReturnValue;
        }
        #endregion general considerations
 

		#region dispose pattern of IDisposable
        /// <summary>
        /// identifies if the object has already been disposed
        /// </summary>
        protected bool Disposed
        {
            get
            {
                return _disposed;
            }
        }


        /// <summary>
        /// Solid IDisposable pattern implementation which should/ must
        /// be present in every class that uses non managed ressources.
        ///
        /// This method provides secure way to clean up non managed resources
        /// and cooperates with the garbage collector regarding execution of
        /// the finalizers being set.
        /// </summary>
        public void Dispose ()
        {
            Dispose (true);

		    // suppress finalization to prevent this instance from further finalization
		    // can be used because of fact that previously all non managed ressources
		    // have been cleaned up.
		    GC.SuppressFinalize (this);
        }


        /// <summary>
        /// called by the destructor (~TicketProducerBase()) or
        /// by user code (Dispose()) to release non managed resources.
        /// </summary>
        /// <param name="disposing">true if invoked by user</param>
        protected virtual void Dispose (bool disposing)
        {
            if (!_disposed)
            {
                if (disposing)
                {
					if (_device != null)
					{
    					// Only AutoClaiming decides the release, because that flag is what made
    					// the constructor claim. A claim made through Claim() stays in place when
    					// AutoClaiming is off. The config read here may have been replaced by
    					// ApplyConfig since construction.
    					if (_config.AutoClaiming)
    					{
    						_device.Release ();
    					}

	    				// detach events
    	                _device.NotifySent -= new EventHandler <NotifySentEventArgs> (Device_NotifySent);
        	            // Removing a new delegate instance works because delegates compare equal
        	            // by target and method. Handlers are detached before Shutdown, so events
        	            // the device raises while shutting down no longer reach this producer's
        	            // events.
        	            _device.StateChanged -= new EventHandler <StateChangedEventArgs> (Device_StateChanged);
            	        _device.ErrorDetected -= new EventHandler <ErrorDetectedEventArgs> (Device_ErrorDetected);

						// shutdown command interpreters
                        _device.Shutdown();

						// shutdown object
                        _device.Dispose();

						// forget about the device reference
                        _device = null;
					}
                }
            }
            // This is set outside the check, so a second Dispose, or the finalizer after Dispose,
            // does nothing. After disposal _device is null, so Claim and IsClaimed throw
            // InvalidOperationException and Release does nothing.
            _disposed = true;
        }
        
		protected Device _device;
		private bool _disposed;


        /// <summary>
        /// additional destructor to prevent incorrect handling of non managed ressources.
        /// equals Dispose(false) of IDisposable
        /// </summary>
        ~TicketProducerBase()
        {
			// With disposing false no managed objects are touched; the device is neither released
			// nor disposed on this path.
			Dispose (false);
        }
        #endregion dispose pattern of IDisposable


        #region event management
        /// <summary>
        /// event to inform the application that the device state has changed when it occurs
        /// </summary>
        public event EventHandler<StateChangedEventArgs> DeviceStateChangedEvent;


        /// <summary>
        /// raises the Device state changed event.
        /// </summary>
        /// <param name="args">additional event argument instance to deliver context information</param>
        protected virtual void OnDeviceStateChangedEvent (StateChangedEventArgs args)
        {
            if (DeviceStateChangedEvent != null)
            {
                // The sender is this producer, not the device that raised the original event.
                DeviceStateChangedEvent (this,args);
            }
        }


        /// <summary>
        /// event handler method for handling the platforms device stateChanged event
        /// </summary>
        /// <param name="sender">device object which causes the event</param>
        /// <param name="args">additional event argument instance to deliver context information</param>
        private void Device_StateChanged (object sender, StateChangedEventArgs args)
        {
            OnDeviceStateChangedEvent (args);
        }


        /// <summary>
        /// Notification event has been introduced to enable the ticket produce to
        /// deliver status informs to the application.
        /// Can be used to detect the arbitration of a data carrier.
        /// </summary>
        public event EventHandler<NotifySentEventArgs> DeviceNotificationEvent;


        /// <summary>
        /// raises the Device notification event.
        /// </summary>
        /// <param name="args">additional event argument instance to deliver context information</param>
        protected virtual void OnDeviceNotificationEvent (NotifySentEventArgs args)
        {
            if (DeviceNotificationEvent != null)
            {
                // As with the state event, subscribers receive this producer as the sender.
                DeviceNotificationEvent (this,args);
            }
        }


        /// <summary>
        /// Event handler method to to intercept device notifications.
        /// </summary>
        /// <param name="sender">device object which causes the event</param>
        /// <param name="args">additional event argument instance to deliver context information</param>
        private void Device_NotifySent (object sender, NotifySentEventArgs args)
        {
            OnDeviceNotificationEvent (args);
        }


        /// <summary>
        /// Event which gave information about to the application about an
        /// arising error.
        /// </summary>
        public event EventHandler<ErrorDetectedEventArgs> DeviceErrorDetectedEvent;


        /// <summary>
        /// raises the Device error detected event.
        /// </summary>
        /// <param name="args">additional event argument instance to deliver context information</param>
        protected virtual void OnDeviceErrorDetectedEvent (ErrorDetectedEventArgs args)
        {
            if (DeviceErrorDetectedEvent != null)
            {
                // As with the other events, subscribers receive this producer as the sender.
                DeviceErrorDetectedEvent (this, args);
            }
        }


        /// <summary>
        /// event handler method for intercepting errors of the platforms ticket producer device
        /// </summary>
        /// <param name="sender">device object which causes the event</param>
        /// <param name="args">additional event argument instance to deliver context information</param>
        private void Device_ErrorDetected (object sender, ErrorDetectedEventArgs args)
        {
            OnDeviceErrorDetectedEvent (args);
        }
        #endregion event management


        // if we are printing we won't be able to take the image memory for transfer and vice versa
        protected static Synchronizer _printImageSynchronizer = new Synchronizer ();
    }
}
