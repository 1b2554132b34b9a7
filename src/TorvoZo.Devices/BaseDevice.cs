using System;
using System.Collections.Generic;
using System.Windows.Forms;

using TorvoZo.Communications;
using TorvoZo.Diagnostics;

namespace TorvoZo.Devices
{
	/// <summary>
	/// This class is the base class for all devices.
	/// It provides all 'general' device attributes, that are
	/// not specific to a certain kind of device.<br/>
	/// 
	/// All device interface instance (e.g. <see cref="DeviceAdapter"/> or
	/// <see cref="IDynamicBarcodeReaderDevice"/>) must use an instance of a
	/// <see cref="BaseDevice"/> derived class as base class.
	/// </summary>
	public abstract class BaseDevice : IDisposable
	{
		// members

		private TorvoZo.Communications.Communication _comm = null;

		private bool													_disposed = false;
		private DeviceState _deviceState;
		private ConnectionState _connectionState;

		private Synchronizer _synchronizer = new Synchronizer();

		private bool _bootKernel = false;
		private Synchronizer _versionInfoSynchronizer = new Synchronizer();
		private string _deviceName = String.Empty;
		private string _deviceTypeName = String.Empty;
		private string _deviceBoardId = String.Empty;
		private string _deviceSerialNumber = String.Empty;
		private Version _firmwareVersion = new Version(0,0,0);
		private DateTime _firmwareVersionDate = new DateTime(1970,1,1);
		private string _versionString = String.Empty;
		private DeviceTypeInformation _deviceTypeInformation = new DeviceTypeInformation();

		private List<SerialNumberInfo> _serialNumberInfo = new List<SerialNumberInfo>();


		//events

		/// <summary>
		/// This event is raise when the device connection state changes.
		/// </summary>
		public event EventHandler<ConnectionChangedEventArgs> ConnectionChanged;

		/// <summary>
		/// This event is raised when the device detects an error condition.
		/// The client requests are suspended until this event has returned
		/// with an appropriate <see cref="DialogResult"/> value.
		/// </summary>
		public event EventHandler<ErrorDetectedEventArgs> ErrorDetected;

		/// <summary>
		/// This event is raised after the device has sent a 'notify'
		/// message to the client.
		/// </summary>
		/// <seealso cref="DeviceAdapter.IsPollFlagsSupported"/>
		public event EventHandler<NotifySentEventArgs> NotifySent;

		
		// constructors, destructor and overloads

		/// <summary>
		/// Initializes a new instance of the <see cref="BaseDevice"/> class.
		/// </summary>
		protected BaseDevice()
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="BaseDevice"/> class.
		/// </summary>
		/// <exception cref="ArgumentNullException"><paramref name="comm"/> is null.</exception>
		protected BaseDevice(TorvoZo.Communications.Communication comm)
		{
			if (comm == null)
			{
				// The parameterless constructor leaves the communication null until the internal
				// setter assigns one.
				throw new ArgumentNullException( "comm", "The specified communication instance must not be null!");
			}
			this._comm = comm;
		}

		
		/// <summary>
		/// Returns a <see cref="T:System.String"/> that represents the current <see cref="T:System.Object"/>.
		/// </summary>
		/// <returns>
		/// A <see cref="T:System.String"/> that represents the current <see cref="T:System.Object"/>.
		/// </returns>
		public override string ToString()
		{
			// This is empty until version information has been applied, and again after
			// ResetVersionInformation.
			return DeviceName;
		}


		/// <summary>
		/// Gets the value containing the communication
		/// instance uses by the device.
		/// </summary>
		/// <value>The communication.</value>
		public Communication Communication
		{
			get { return this._comm; }
			internal set
			{
				if (value == null)
				{
					// Once assigned, the communication can only be replaced, never cleared, except
					// by Dispose.
					throw new ArgumentNullException("value");
				}
				this._comm = value;
			}
		}

		/// <summary>
		/// Gets the innermost communication instance used by
		/// the device instance.
		/// </summary>
		/// <value>The innermost communication.</value>
		public Communication InnermostCommunication
		{
			get { return CommunicationHelper.ExtractInnermostCommunication(this._comm); }
		}

		/// <summary>
		/// Gets the synchronizer object that is used by all device methods
		/// to synchronize for block read, write and notify, etc.
		/// </summary>
		/// <value>The synchronizer.</value>
		public Object		Synchronizer
		{
			// This is exposed so that clients can lock the same object as the device methods.
			// While a client holds it, ConnectionState, IsConnected and SetConnectionState block.
			get { return this._synchronizer; }
		}

		/// <summary>
		/// Indicates that this instance is disposed.
		/// </summary>
		///<!-- This value must not be examined by the user. -->
		protected bool Disposed
		{
			get { return _disposed; }
		}
		#region IDisposable Members

		/// <summary>
		/// Releases all resources used by this instance.
		/// </summary>
		public void Dispose()
		{
			Dispose( true);
			// Finalization is suppressed because the managed cleanup above has already run.
			GC.SuppressFinalize( this);
		}

		protected virtual void Dispose( bool disposing)
		{
			if (!this._disposed)
			{
				// Disconnect runs before the communication is disposed so that it can still use
				// it. Derived Disconnect methods must therefore tolerate being called when no
				// connection is open.
				if ( disposing)
				{
					// close the communication interface if possible

					Disconnect();

					// dispose the communication instance

					if (this._comm != null)
					{
						// After this, Communication returns null, and a second Dispose skips this
						// block because _disposed is set.
						this._comm.Dispose();
						this._comm = null;
					}
				}
			}
			// This is also set on the finalizer path, where managed members such as _comm are left
			// untouched because they may already have been finalized.
			this._disposed = true;
		}
		~BaseDevice()
		{
			// The finalizer only marks the instance disposed. It never disconnects or disposes the
			// communication.
			Dispose( false);
		}
		#endregion

		
		/// <summary>
		/// This method checks whether the device is still alive.
		/// </summary>
		/// <returns>true</returns>
		/// <returns>
		/// false                       
		/// </returns>
		public abstract bool IsAlive();


		/// <summary>
		/// Opens a connection to the device.
		/// </summary>
		public abstract void Connect();

		/// <summary>
		/// Closes the connection to the device.
		/// </summary>
		public abstract void Disconnect();


		/// <summary>
		/// Gets an enumeration value that represents the current
		/// device state.
		/// </summary>
		/// <value>The device state.</value>
		public DeviceState DeviceState
		{
			get { return _deviceState; }
		}

		/// <summary>
		/// Sets the device state member variable to <see cref="DeviceState.Download"/>
		/// or <see cref="DeviceState.Application"/>, depending on whether
		/// ther bootKernel flag is true or false.
		/// </summary>
		protected void SetDeviceState(bool bootKernel)
		{
			// true means the device runs its boot kernel and is in the Download state. false means
			// Application.
			DeviceState ds = bootKernel ? DeviceState.Download : DeviceState.Application;

			SetDeviceState( ds);
		}

		/// <summary>
		/// Updates the device state with <paramref name="newState"/>.
		/// </summary>
		protected void SetDeviceState( DeviceState newState)
		{
			// A repeated state is ignored, so only real transitions are traced.
			if (newState != this._deviceState)
			{
				Trace.Write( "BaseDevice.SetDeviceState(): from " + this._deviceState + " -> " + newState, TraceLevel.Info, "Device", "CDL");
				this._deviceState = newState;
			}
		}

		/// <summary>
		/// Gets an enumeration value that represents the current
		/// connection state of the device.
		/// </summary>
		public ConnectionState ConnectionState
		{
			get
			{
				ConnectionState connState;

				// The lock gives readers the value last written by SetConnectionState on another
				// thread.
				lock (this.Synchronizer)
				{
					connState = this._connectionState;
				}
				return connState;
			}
		}

		/// <summary>
		/// Updates the <see cref="TorvoZo.Devices.BaseDevice.ConnectionState"/>
		/// property and raises the <see cref="TorvoZo.Devices.BaseDevice.ConnectionChanged"/>
		/// event, when the connection state has changed.
		/// </summary>
		protected void SetConnectionState( ConnectionState newState)
		{
			bool raiseEvent = false;
			lock (this.Synchronizer)
			{
				// Setting the same state again is a no-op: nothing is traced and no event is
				// raised.
				if (this._connectionState != newState)
				{
					Trace.Write(	"BaseDevice.SetConnectionState(): from " + this._connectionState + " -> " + newState,
						TraceLevel.Info, "Device", "CDL");

					this._connectionState = newState;
					raiseEvent = true;
				}
			}

			if (raiseEvent)
			{
				// The event is raised after the lock is released, so handlers never run while
				// Synchronizer is held. The state passed is the one stored under the lock above.
				OnConnectionChanged( new ConnectionChangedEventArgs(newState));
			}
		}

		/// <summary>
		/// This method checks whether the device is still connected.
		/// </summary>
		/// <returns>true</returns>
		/// <returns>
		/// false                       
		/// </returns>
		public bool IsConnected()
		{
			bool isConnected;
			
			lock (Synchronizer)
			{
				isConnected = (this._connectionState == ConnectionState.Connected);
			}
			return isConnected;
		}


		#region events

		/// <summary>
		/// Raises the <see cref="TorvoZo.Devices.BaseDevice.ConnectionChanged"/>
		/// event and throws the exception contained in the event args, if the exception 
		/// has not yet been consumed in the event handler or re-thrown.
		/// </summary>
		/// <seealso cref="TorvoZo.Devices.ConnectionChangedEventArgs.Exception"/>
		protected virtual void OnConnectionChanged( ConnectionChangedEventArgs args)
		{
			EventsHelper.Fire( ConnectionChanged, this, args);

			// if the exception has not been consumed (marked as 'handled')
			// in the event handler, throw it again

			if (args.Exception != null)
			{
				// A handler that consumes the exception must clear args.Exception. Otherwise it is
				// thrown out of SetConnectionState after the state has already been stored.
				throw args.Exception;
			}
		}
		#endregion


		/// <summary>
		/// Uses all device type factories to create complete version
		/// string including other version informations than just
		/// these contained in the device class itself.<br/>
		/// 
		/// The default implementation just returns <see cref="TorvoZo.Devices.BaseDevice.VersionString"/>,
		/// that means just the version informations that are part of the
		/// device object itself. Various device type factories may overwrite
		/// this method to include additional information.
		/// </summary>
		protected virtual string CreateCompleteVersionString()
		{
			string versionString;

			// The string is read under the version lock so it matches the rest of the applied
			// version data.
			lock (this._versionInfoSynchronizer)
			{
				versionString = this._versionString;
			}
		
			return versionString;
		}

		/// <summary>
		/// Applies a lock on the the device synchronizer object to prevent
		/// accesses to the device during the check in order to avioid
		/// mutual interferrence between client and the following device methods
		/// that would also access the device.
		/// </summary>
		/// <exception cref="System.TimeoutException">A timeout occurred while waiting for the
		/// lock with a lock timeout of 3500 milliseconds.</exception>
		public void CheckAliveStatus()
		{
			// IsAlive runs while the Synchronizer lock is held for up to 3500 ms of waiting. A
			// TimeoutException means the lock was busy, and a DeviceException means the device did
			// not answer.
			using (ObjectLocker locker = new ObjectLocker( this.Synchronizer, 3500))
			{
				locker.CheckLock( new TimeoutException( "CheckAliveStatus(): could not acquire lock within timeout!"));

				if (!IsAlive())
				{
					throw new DeviceException( DeviceErrorCode.DeviceNotConnected);
				}
			}
		}

		/// <summary>
		/// Applies a lock on the the device synchronizer object to prevent
		/// accesses to the device during the check in order to avioid
		/// mutual interferrence between client and the following device methods
		/// that would also access the device.
		/// </summary>
		/// <param name="timeout">Specifies the maximum time in milliseconds that the
		/// device method waits for the synchronizer lock to return
		/// before it must terminate and return an error.</param>
		/// <exception cref="System.TimeoutException">A timeout occurred while waiting for the
		/// lock within <paramref name="timeout"/>.</exception>
		public void CheckAliveStatus( int timeout)
		{
			// Same check as the parameterless overload, but the wait for the lock is bounded by
			// the caller's timeout in milliseconds.
			using (ObjectLocker locker = new ObjectLocker( this.Synchronizer, timeout))
			{
				locker.CheckLock( new TimeoutException( "CheckAliveStatus(): could not acquire lock within timeout!"));

				if (!IsAlive())
				{
					throw new DeviceException( DeviceErrorCode.DeviceNotConnected);
				}
			}
		}

		#region safe getter/setter for device infos

		/// <summary>
		/// Gets the combination STW device type and number of the device, e.g SID86510-001.
		/// </summary>
		public string DeviceName
		{
			get
			{
				return _deviceName;
			}
		}

		/// <summary>
		/// Gets the 10 or 8 digits STW device type, e.g SID86510.
		/// </summary>
		public string DeviceType
		{
			get
			{
				return _deviceTypeName;
			}
		}

		/// <summary>
		/// Gets the (hardware) device and board id, e.g 533.
		/// Please note that this id can either mean the device id or board id.
		/// </summary>
		public string BoardId
		{
			get
			{
				return _deviceBoardId;
			}
		}

		/// <summary>
		/// Gets the serial number of the device, e.g. 001.
		/// </summary>
		public string SerialNumber
		{
			get
			{
				return _deviceSerialNumber;
			}
		}

		/// <summary>
		/// Gets the version a <see cref="System.Version"/> value that represents
		/// Device version, release, update, revision numbers
		/// e.g 10.11.0000.0000
		/// </summary>
		public Version Version
		{
			get
			{
				return _firmwareVersion;
			}
		}

		/// <summary>
		/// Gets the <see cref="System.DateTime"/> value that corresponds the device version date, e.g. 2005-06-09. 
		/// </summary>
		public DateTime VersionDate
		{
			get
			{
				return _firmwareVersionDate;
			}
		}

		/// <summary>
		/// Gets the version string that represents
		/// Device version and revision number, e.g. V10.11.
		/// If a Dynamic Update message is found, this string will also contain e.g. HW1.
		/// </summary>
		public string VersionString
		{
			get
			{
				return _versionString;
			}
		}

		/// <summary>
		/// Gets an object that represents the device type informations,
		/// such as applicable menu codes, data formats, and so on.
		/// </summary>
		public DeviceTypeInformation TypeInformation
		{
			get
			{
				return _deviceTypeInformation;
			}
		}

		/// <summary>
		/// Gets the boolean that represents the status of the device firmware :
		/// - <b>false</b> if the device firmware is valid, eg. operational
		/// - <b>true</b> if the device firmware is a boot kernel.
		/// </summary>
		public bool BootKernel
		{
			get
			{
				return _bootKernel;
			}
		}

		/// <summary>
		/// Gets information about the application version.
		/// </summary>
		/// <value>The application version info.</value>
		public virtual ApplicationVersionInfo ApplicationVersionInfo
		{
			get
			{
				ApplicationVersionInfo appVersionInfo;

				// All fields are copied under the same lock that ApplyVersionInformation and
				// ResetVersionInformation take, so the snapshot never mixes old and new version
				// data.
				lock (this._versionInfoSynchronizer)
				{
					appVersionInfo = new ApplicationVersionInfo();
					appVersionInfo.DeviceType			= this.DeviceType;
					appVersionInfo.BoardId				= this.BoardId;
					appVersionInfo.SerialNumber		= this.SerialNumber;
					// Each component is cast to byte, so values above 255 wrap unless checked
					// arithmetic is enabled, e.g. 300 becomes 44. A Version built with only two
					// parts has Build == -1, which becomes 255 in Revision. For 10.11.3 this gives
					// HwVersion 10, Release 10, Update 11 and Revision 3.
					appVersionInfo.HwVersion			= (byte)Version.Major; // not Version.Revision because Revision is INT16, and Major+Minor is INT8
					appVersionInfo.Release				= (byte)Version.Major;
					appVersionInfo.Update				= (byte)Version.Minor;
					appVersionInfo.Revision				= (byte)Version.Build;
					appVersionInfo.VersionDate		= this.VersionDate;
					// This comes from DeviceState, not from the BootKernel property, so the two
					// can disagree when ApplyVersionInformation and SetDeviceState were given
					// different flags.
					appVersionInfo.BootKernel			= (this.DeviceState == DeviceState.Download);
					appVersionInfo.VersionString	= this.VersionString;
				}
				
				return appVersionInfo;
			}
		}

		/// <summary>
		/// Gets information about the bootloader version.
		/// </summary>
		public BootloaderVersionInfo BootloaderVersionInfo
		{
			get;
			internal set;
		}

		/// <summary>
		/// Gets information about the script package version.
		/// </summary>
		public ScriptPackageVersionInfo ScriptPackageVersionInfo
		{
			get;
			internal set;
		}

		/// <summary>
		/// Gets a collection serial number informations.
		/// </summary>
		/// <value>The serial number infos.</value>
		public virtual IList<SerialNumberInfo> SerialNumberInfo
		{
			// A new collection is built by the derived class on every read, so repeated reads
			// return different instances.
			get { return CreateSerialNumberInfoCollection(); }
		}
		#endregion

		/// <summary>
		/// Creates the serial number info collection.
		/// </summary>
		protected abstract IList<SerialNumberInfo> CreateSerialNumberInfoCollection();

		/// <summary>
		/// Gets a collection of version informations.
		/// </summary>
		/// <value>The version infos.</value>
		public virtual IList<VersionInfo> VersionInfo
		{
			// The collection is rebuilt on every read, the same as SerialNumberInfo.
			get { return CreateVersionInfoCollection(); }
		}

		/// <summary>
			/// Creates the version info collection.
			/// </summary>
		protected abstract IList<VersionInfo> CreateVersionInfoCollection();



		/// <summary>
		/// Gets the complete version string.
		/// </summary>
		public string CompleteVersionString
		{
			get { return CreateCompleteVersionString(); }
		}

		/// <summary>
		/// Creates the device type information.
		/// </summary>
		protected abstract DeviceTypeInformation CreateTypeInformation();

		/// <summary>
		/// Makes the specified version info public by setting the corresponding member
		/// variables and taking care about synchronization issues.
		/// </summary>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1720:IdentifiersShouldNotContainTypeNames", MessageId = "string")]
		protected void ApplyVersionInformation(
			string deviceTypeName,
			string deviceBoardId,
			string deviceSerialNumber,
			Version firmwareVersion,
			DateTime firmwareVersionDate,
			string versionString,
			DeviceTypeInformation typeInformation,
			bool bootKernel)
		{
			// This overload uses the type name as the device name too, so DeviceName and
			// DeviceType become equal.
			ApplyVersionInformation( 
				deviceTypeName,
				deviceTypeName,
				deviceBoardId,
				deviceSerialNumber,
				firmwareVersion,
				firmwareVersionDate,
				versionString,
				typeInformation,
				bootKernel);
		}

		/// <summary>
		/// Makes the specified version info public by setting the corresponding member
		/// variables and taking care about synchronization issues.
		/// </summary>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1720:IdentifiersShouldNotContainTypeNames", MessageId = "string")]
		protected void ApplyVersionInformation(
			string deviceName,
			string deviceTypeName,
			string deviceBoardId,
			string deviceSerialNumber,
			Version firmwareVersion,
			DateTime firmwareVersionDate,
			string versionString,
			DeviceTypeInformation typeInformation,
			bool bootKernel)
		{
			// All arguments are checked before the lock is taken, so an invalid argument leaves
			// every previously applied value unchanged. firmwareVersionDate is a struct and needs
			// no check.
			if (deviceName == null)
			{
				throw new ArgumentNullException("deviceName");
			}
			if (deviceTypeName == null)
			{
				throw new ArgumentNullException("deviceTypeName");
			}
			if (deviceBoardId == null)
			{
				throw new ArgumentNullException("deviceBoardId");
			}
			if (deviceSerialNumber == null)
			{
				throw new ArgumentNullException("deviceSerialNumber");
			}
			if (firmwareVersion == null)
			{
				throw new ArgumentNullException("firmwareVersion");
			}
			if (versionString == null)
			{
				throw new ArgumentNullException("versionString");
			}
			if (typeInformation == null)
			{
				throw new ArgumentNullException("typeInformation");
			}

			// All fields are replaced in one locked block, so locked readers see either the
			// complete old set or the complete new set.
			lock (this._versionInfoSynchronizer)
			{
				this._deviceName				= deviceName;
				this._deviceTypeName		= deviceTypeName;
				this._deviceBoardId				= deviceBoardId;
				this._deviceSerialNumber	= deviceSerialNumber;
				this._firmwareVersion		= firmwareVersion;
				this._firmwareVersionDate	= firmwareVersionDate;
				this._versionString			= versionString;
				this._deviceTypeInformation	= typeInformation;
				this._bootKernel			= bootKernel;
			}
		}

		/// <summary>
		/// Sets all version and information fields to their default value.
		/// </summary>
		protected void ResetVersionInformation()
		{
			lock (this._versionInfoSynchronizer)
			{
				this._deviceName				= String.Empty;
				this._deviceTypeName			= String.Empty;
				this._deviceBoardId				= String.Empty;
				this._deviceSerialNumber		= String.Empty;
				this._firmwareVersion			= new Version( 0,0,0);
				this._firmwareVersionDate		= new DateTime(1970,1,1);
				this._versionString				= String.Empty;
				this._deviceTypeInformation		= new DeviceTypeInformation();
				this._bootKernel				= false;

				// These are cleared with the rest, so stale bootloader and script package data
				// does not survive a reset.
				this.BootloaderVersionInfo		= null;
				this.ScriptPackageVersionInfo	= null;
			}
		}
		
		
		#region support for events

		/// <summary>
		/// Raises the <see cref="TorvoZo.Devices.BaseDevice.NotifySent"/>
		/// event.
		/// </summary>
		protected virtual void OnNotifySent(NotifySentEventArgs args)
		{
			EventsHelper.Fire( NotifySent, this, args);
		}

		/// <summary>
		/// Raises the <see cref="TorvoZo.Devices.BaseDevice.ErrorDetected"/> event.
		/// </summary>
		/// <returns>The dialog result returned by
		/// attached event handlers.</returns>
		protected virtual DialogResult OnErrorDetected( ErrorDetectedEventArgs args)
		{
			EventsHelper.Fire( ErrorDetected, this, args);
			// Handlers report the operator's choice by setting DialogResult on the args, and the
			// caller receives that value.
			return args.DialogResult;
		}

		/// <summary>
		/// Creates an instance of <see cref="ErrorDetectedEventArgs"/> using
		/// the specified <paramref name="msg"/>, <paramref name="exc"/> and a dialog
		/// box with abort, retry and ignore buttons and raises the <see cref="ErrorDetected"/>
		/// event to notify attached event handlers.<br/>
		/// 
		/// The returned dialog result must be checked if a subsequent action should depend
		/// on which dialog result button is selected by the operator.
		/// </summary>
		/// <param name="exc">Specifies the exception that is related to the event.</param>
		/// <param name="msg">Specifies the message that describes the error condition.</param>
		/// <returns>An instance of <see cref="DialogResult"/> that indicates
		/// which button was clicked by the operator.</returns>
		/// <seealso cref="TorvoZo.Devices.ErrorDetectedEventArgs.DialogResult"/>
		protected DialogResult AbortRetryIgnoreOnError( Exception exc, string msg)
		{
			// The caller must branch on Abort, Retry or Ignore itself. Raising the event performs
			// no action.
			return OnErrorDetected( new ErrorDetectedEventArgs( msg, this, exc, MessageBoxButtons.AbortRetryIgnore));
		}

		/// <summary>
		/// Creates an instance of <see cref="ErrorDetectedEventArgs"/> using
		/// the specified <paramref name="msg"/>, <paramref name="exc"/> and a dialog
		/// box with retry and cancel buttons and raises the <see cref="ErrorDetected"/>
		/// event to notify attached event handlers.<br/>
		/// 
		/// The returned dialog result must be checked if a subsequent action should depend
		/// on which dialog result button is selected by the operator.
		/// </summary>
		/// <param name="exc">Specifies the exception that is related to the event.</param>
		/// <param name="msg">Specifies the message that describes the error condition.</param>
		/// <returns>An instance of <see cref="DialogResult"/> that indicates
		/// which button was clicked by the operator.</returns>
		/// <seealso cref="TorvoZo.Devices.ErrorDetectedEventArgs.DialogResult"/>
		protected DialogResult RetryOnError( Exception exc, string msg)
		{
			return OnErrorDetected( new ErrorDetectedEventArgs( msg, this, exc, MessageBoxButtons.RetryCancel));
		}

		/// <summary>
		/// Returns an <see cref="IAsyncResult"/> using
		/// the specified <paramref name="msg"/> and a dialog
		/// box with retry and cancel buttons and raises the <see cref="ErrorDetected"/>
		/// event to notify attached event handlers.<br/>
		/// </summary>
		/// <param name="exc">Specifies the exception that is related to the event.</param>
		/// <param name="msg">Specifies the message that describes the error condition.</param>
		/// <returns>An instance of <see cref="IAsyncResult"/> that can be called
		/// to determine the operator's response.</returns>
		protected IAsyncResult AsyncBeginRetryOnError( Exception exc, string msg)
		{
			// The default button set is retry and cancel, matching RetryOnError.
			return AsyncBeginRetryOnError( exc, msg, MessageBoxButtons.RetryCancel);
		}

		protected IAsyncResult AsyncBeginRetryOnError( Exception exc, string msg, MessageBoxButtons buttons)
		{
			Trace.Write( "*** BaseDevice.AsyncBeginRetryOnError() entered", TraceLevel.Info, "Device", "CDL");

			IAsyncResult resultAR = null;

			// trigger the event

			if (ErrorDetected != null)
			{
				ErrorDetectedEventArgs args = new ErrorDetectedEventArgs( msg, this, exc, buttons);
				// The args object is passed as the async state so that AsyncEndRetryOnError can
				// read back the DialogResult that the handler set. With no handler attached this
				// returns null, and that null must not be passed to AsyncEndRetryOnError, which
				// throws on null.
				EventHandler<ErrorDetectedEventArgs> handlers = ErrorDetected;
				EventHandler<ErrorDetectedEventArgs> invoker = delegate( object sender, ErrorDetectedEventArgs e) { handlers( sender, e); };
				resultAR = invoker.BeginInvoke( this, args, null, args);
			}
			return resultAR;
		}

		protected DialogResult AsyncEndRetryOnError( IAsyncResult ar)
		{
			if (ar == null)
			{
				throw new ArgumentNullException( "ar");
			}

			Trace.Write( "*** BaseDevice.AsyncEndRetryOnError() entered", TraceLevel.Info, "Device", "CDL");

			// get the dialog result from event args

			DialogResult dialogResult = DialogResult.None;

			// If every handler detached between the begin and end calls, EndInvoke is skipped and
			// None is returned. Otherwise EndInvoke blocks until the handler returns and rethrows
			// any exception it raised.
			if (ErrorDetected != null)
			{
				((EventHandler<ErrorDetectedEventArgs>)((System.Runtime.Remoting.Messaging.AsyncResult)ar).AsyncDelegate).EndInvoke( ar);

				// This cast holds only for results from AsyncBeginRetryOnError, which stores the
				// ErrorDetectedEventArgs as AsyncState.
				ErrorDetectedEventArgs args = (ErrorDetectedEventArgs)ar.AsyncState;
				dialogResult = args.DialogResult;
			}
			return dialogResult;
		}

		#endregion
	}
}
