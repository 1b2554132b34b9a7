/*
 * Drives a family of ticket readers by sending short byte commands through _msgComm while holding
 * the shared Synchronizer lock; the first byte of each command is a DeviceCommand code.
 * CheckResponse turns an error frame into a KeyDetectorDuoDeviceException. Each query then checks
 * that the reply echoes its command byte before decoding the rest as ASCII text or as a
 * Bll4.SioVersionInfo. Two connect routines open the channel, let the derived class verify the
 * device type through CheckDeviceType, and gather firmware version, date, detector ID and
 * boot-kernel flag. They hand that data to the base class before the state becomes Connected, and
 * any failure closes the channel again.
 */
using System;
using System.Diagnostics;
using System.Globalization;
using System.Threading;
using TorvoZo.Communications;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Gate Key Detector Family Device <para/>
	/// O posibili exceptions (DeviceException, <see cref="KeyDetectorDuoDeviceException"/>), wenn ein Befehl einen oder mehrere Kommunikationsfehler ausfuehrt, einen Rueckmeldungsfehler (ErrorCode) meldet, oder die Rueckmeldung unerwartet ist..
	/// </summary>
	public abstract class TicketReaderFamily : BaseDevice
	{

		#region Internal Command-Codes

		/// <summary>
		/// TicketReaderFamily DeviceCommandCodes
		/// </summary>
		protected enum DeviceCommand
		{
			/// <summary>
			/// Flash Command
			/// </summary>
			Flash = 5,

			/// <summary>
			/// GetNewVersion Command
			/// </summary>
			GetNewVersion = 10,

			/// <summary>
			/// SetOutputPorts Command
			/// </summary>
			SetOutputPins = 66,

			/// <summary>
			/// GetStatus Command
			/// </summary>
			GetStatus = 83,

			/// <summary>
			/// SetBuzzer Command
			/// </summary>
			SetBuzzer = 84,

			/// <summary>
			/// SetTrafficLight Command
			/// </summary>
			SetTrafficLight = 85,

			/// <summary>
			/// GetKeyboardInput Command
			/// </summary>
			GetKeyboardInput = 86,

			/// <summary>
			/// GetInputPinStatus Command
			/// </summary>
			GetInputPinStatus = 87,

			/// <summary>
			/// SetKeyboardLight Command
			/// </summary>
			SetKeyboardLight = 0x75, // 117

			/// <summary>
			/// Prefix byte for a sub-command group. GetScriptPackageIdentifier sends it first, then
			/// Scripting, then a ScriptingCommand byte, and expects the same three bytes echoed at
			/// the start of the reply.
			/// </summary>
			PrintSpecificCommandGroup = 0xFE,	// 254

			/// <summary>
			/// Sent as the second byte after PrintSpecificCommandGroup rather than as a command of
			/// its own.
			/// </summary>
			Scripting = 0x13, // 19
		}

		/// <summary>
		/// Third byte of a scripting request, after PrintSpecificCommandGroup and Scripting.
		/// </summary>
		protected enum ScriptingCommand
		{
			GetPackageDirectory = 0x44, // 68

			GetPackageId = 0x49, // 73

			DeactivateScript = 0x64, // 100
		}

		/// <summary>
		/// Second byte of a Flash command. EnterBoot and ExitBoot are sent without reply checking;
		/// SendRecord is sent with it.
		/// </summary>
		internal enum FlashCommand
		{
			/// <summary>
			/// EnterBoot Command
			/// </summary>
			EnterBoot = 0,  //(0)

			/// <summary>
			/// ExitBoot Command
			/// </summary>
			ExitBoot = 2,

			/// <summary>
			/// SendRecord Command
			/// </summary>
			SendRecord = 5
		}

		#endregion

		#region Public Enums

		/// <summary>
		/// TicketReaderFamily SoundControl
		/// </summary>
		public enum SoundControl
		{
			/// <summary>
			/// Off
			/// </summary>
			Off = 0,

			/// <summary>
			/// On
			/// </summary>
			On = 1
		}

		/// <summary>
		/// TicketReaderFamily Light Color
		/// </summary>
		public enum LightColor
		{
			/// <summary>
			/// Orange
			/// </summary>
			Orange = 0,

			/// <summary>
			/// Green
			/// </summary>
			Green = 1,

			/// <summary>
			/// Red
			/// </summary>
			Red = 2,

			/// <summary>
			/// Off
			/// </summary>
			Off = 15
		}

		/// <summary>
		/// LightControl
		/// </summary>
		public enum LightControl
		{
			/// <summary>
			/// OrangeOrange
			/// </summary>
			OrangeOrange = 0,

			/// <summary>
			/// GreenGreen
			/// </summary>
			GreenGreen = 1,

			/// <summary>
			/// RedRed
			/// </summary>
			RedRed = 2,

			/// <summary>
			/// GreenRed
			/// </summary>
			GreenRed = 3,

			/// <summary>
			/// GreenOrange
			/// </summary>
			GreenOrange = 4,

			/// <summary>
			/// RedOrange
			/// </summary>
			RedOrange = 5,

			/// <summary>
			/// OffRed
			/// </summary>
			OffRed = 6,

			/// <summary>
			/// OffGreen
			/// </summary>
			OffGreen = 7,

			/// <summary>
			/// OffOrange
			/// </summary>
			OffOrange = 8,

			/// <summary>
			/// Off
			/// </summary>
			Off = 15
		}

		/// <summary>
		/// TicketReaderFamily StatusRequest Values
		/// </summary>
		public enum StatusRequest
		{
			/// <summary>
			/// ProgramVersion
			/// </summary>
			ProgramVersion = 0,

			/// <summary>
			/// ChangeDate
			/// </summary>
			ChangeDate = 1,

			/// <summary>
			/// FullProgramVersion
			/// </summary>
			FullProgramVersion = 4,

			/// <summary>
			/// FpgaVersion
			/// </summary>
			FpgaVersion = 5,

			/// <summary>
			/// Connected Antennas
			/// </summary>
			ConnectedAntennas = 8,

			/// <summary>
			/// Add-On module (e.g. SD805)
			/// </summary>
			AddOnModule = 10,

			/// <summary>
			/// Charge State of RFID reader
			/// </summary>
			ChargeState = 67
		}

		/// <summary>
		/// TicketReaderFamilyVersion NewVersionRequest Values
		/// </summary>
		public enum NewVersionRequest
		{
			/// <summary>
			/// Application
			/// </summary>
			Application = 1,

			/// <summary>
			/// BootLoader
			/// </summary>
			BootLoader = 2,

			/// <summary>
			/// LCA
			/// </summary>
			LCA = 3,

			/// <summary>
			/// Hardware
			/// </summary>
			Hardware = 4,

			/// <summary>
			/// BuildDate
			/// </summary>
			BuildDate = 5,

			/// <summary>
			/// VersionDate
			/// </summary>
			VersionDate = 6,
		}

		/// <summary>
		/// Optional third byte of a GetNewVersion request, selecting which module's version is
		/// read.
		/// </summary>
		public enum SubModule
		{
			BasePrint = 11,

			AddOnModule1 = 30,

			AddOnModule2 = 31
		}

		#endregion

		#region Fields

		/// <summary>
		/// Channel for all command traffic of this class. It is set only by the public constructor,
		/// so it stays null after the parameterless constructor unless a derived class assigns it.
		/// </summary>
		protected TicketReaderFamilyIO _msgComm;
		/// <summary>
		/// Low-level device that supplies the detector ID. It is built on its own
		/// TicketReaderFamilyIO over the same Communication.
		/// </summary>
		Bll4 _bll4Device;
		
		#endregion

		#region Abstract methods

		/// <summary>
		/// Abstract method to be called when device type have to be compared.
		/// </summary>
		/// <param name="fullProgramVersion">The full program version.</param>
		protected abstract void CheckDeviceType( string fullProgramVersion );

		/// <summary>
		/// Abstract method to be called when device type have to be compared for SD80x.
		/// </summary>
		/// <param name="sioVersionInfo">sioVersion</param>
		protected abstract void CheckDeviceType( Bll4.SioVersionInfo sioVersionInfo );

		/// <summary>
		/// Abstract method to determine IO communication technology, CAN or UART
		/// </summary>
		/// <returns>true for CAN, false for UART</returns>
		public abstract bool IsWirelessConnection();


		#endregion

		#region Properties

		/// <summary>
		/// Gets the low-level 'Bll4' device used for inherited devices.
		/// </summary>
		public Bll4 Bll4Device
		{
			get
			{
				return _bll4Device;
			}
		}
		#endregion

		#region Constructors

		/// <summary>
		/// Constructor for TicketReaderFamily using auto initialization.
		/// </summary>
		protected TicketReaderFamily() { }

		/// <summary>
		/// Constructor for TicketReaderFamily auto initialization optional.
		/// </summary>
		public TicketReaderFamily(Communication comm)
			: base(comm)
		{
			_msgComm = new TicketReaderFamilyIO(comm);
			// The Bll4 device receives the same Synchronizer object that the methods of this class
			// lock on, and its IO object wraps the same Communication as _msgComm.
			_bll4Device = new TicketReaderFamilyBll4Device(new TicketReaderFamilyIO(comm), Synchronizer);
		}
		#endregion

		#region IDevice Support

		/// <summary>
		/// Dispose all opened resources like databases, windows etc. Do NOT
		/// call this method directly, this will happen implicitly!
		/// </summary>
		/// <param name="disposing">Set to TRUE to ensure that exceptions to be risen!</param>
		protected override void Dispose(bool disposing)
		{
			// Disconnect runs only for an explicit dispose of a device not yet disposed. The
			// finally makes base.Dispose run even if that step throws.
			try
			{
				if (!this.Disposed)
				{
					if (disposing)
					{
						Disconnect();
					}
				}
			}
			finally
			{
				base.Dispose(disposing);
			}
		}

		/// <summary>
		/// Returns the Is-Alive state of the device.
		/// </summary>
		/// <returns><b>True</b> if the device is alive, otherwise <b>False</b></returns>
		/// <remarks>This method can be called also when the device is not connected.</remarks>
		public override bool IsAlive()
		{
			// Alive means a ProgramVersion status query completed. Any exception, whether from
			// communication, an error frame or an unexpected reply, is swallowed and yields false.
			bool isAlive = false;
			try
			{
				this.GetStatusInfo( StatusRequest.ProgramVersion );
				isAlive = true;
			}
			catch { }
			return isAlive;
		}
		#endregion

		#region Shared methods

		/// <summary>
		/// Resets everything version-related this class publishes: the base-class data via
		/// ResetVersionInformation and both optional info objects.
		/// </summary>
		private void ClearVersionInformation()
		{
			ResetVersionInformation();
			this.BootloaderVersionInfo = null;
			this.ScriptPackageVersionInfo = null;
		}

		/// <summary>
		/// Opens the communication channel to the device.
		/// </summary>
		protected void ConnectToSD705( string deviceTypeName, string circuitBoardId )
		{
			// Holding Synchronizer for the whole sequence keeps other commands from interleaving
			// with the connect queries. An already connected device returns at once without
			// re-reading any version data.
			lock (Synchronizer)
			{
				if (ConnectionState == ConnectionState.Connected)
				{
					return;
				}

				TorvoZo.Diagnostics.Trace.Write(
					"TicketReaderFamily.ConnectToSD70x() entered",
					Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );

				try
				{
					Communication.Connect();

					// check the correct device type
					string fullProgramVersion = GetStatusInfo( StatusRequest.FullProgramVersion );
					// Runs right after the channel opens, so a wrong device type aborts before
					// anything else is read. The throw lands in the catch below, which closes the
					// channel.
					CheckDeviceType( fullProgramVersion );

					// read program version in order to determine the "ShortUnl" of the OEM (get the other info as well)
					string progVer = GetStatusInfo( StatusRequest.ProgramVersion );
					// The version text is split on 'V' and '.', so "V1.2.3" yields {"", "1", "2",
					// "3"} and elements 1 to 3 become Version 1.2.3. A text with fewer parts or
					// non-numeric parts throws and fails the connect.
					string[] progVerSplit = progVer.Split( new char[] { 'V', '.' } );
					Version firmwareVersion = new Version(
						int.Parse( progVerSplit[1], CultureInfo.InvariantCulture ),
						int.Parse( progVerSplit[2], CultureInfo.InvariantCulture ),
						int.Parse( progVerSplit[3], CultureInfo.InvariantCulture ) );

					string changeDateStr = GetStatusInfo( StatusRequest.ChangeDate );
					// The change date must be three dash-separated numbers in year, month, day
					// order; anything else throws and fails the connect.
					string[] changeDateSplit = changeDateStr.Split( new char[] { '-' } );
					DateTime versionDate = new DateTime(
						int.Parse( changeDateSplit[0], CultureInfo.InvariantCulture ),
						int.Parse( changeDateSplit[1], CultureInfo.InvariantCulture ),
						int.Parse( changeDateSplit[2], CultureInfo.InvariantCulture ) );

					// Boot-kernel mode is recognised by the full program version ending in b60 or
					// b70, ignoring case.
					bool bootKernelMode = fullProgramVersion.EndsWith( "b60", StringComparison.OrdinalIgnoreCase )
						|| fullProgramVersion.EndsWith( "b70", StringComparison.OrdinalIgnoreCase );

					string infoText = progVer + " / " + changeDateStr + " / ShortUnl / " + fullProgramVersion;
					if (bootKernelMode)
					{
						infoText = infoText + " / Bootkernel";
					}

					// The detector ID is optional: if reading it fails, the connect continues with
					// an empty string.
					string detectorId = "";
					try
					{
						detectorId = GetKeyDetectorId().ToString( CultureInfo.InvariantCulture );
					}
					catch {	}

					DeviceTypeInformation deviceTypeInfo = this.CreateTypeInformation();
					// Version data is published before the connection state changes, so once
					// ConnectionState reads Connected the version information is already in place.
					ApplyVersionInformation( deviceTypeName, circuitBoardId, detectorId, firmwareVersion, versionDate, infoText, deviceTypeInfo, bootKernelMode );
					SetDeviceState( bootKernelMode );
					SetConnectionState( ConnectionState.Connected );
				}
				catch (Exception ex)
				{
					// Any failure closes the channel and is wrapped, so callers see only
					// DeviceException with DeviceConnectError. SetConnectionState(Connected) is
					// the last step of the try and is not reached.
					Communication.Disconnect();
					throw new DeviceException( DeviceErrorCode.DeviceConnectError, ex );
				}

				TorvoZo.Diagnostics.Trace.Write(
					"TicketReaderFamily.ConnectToSD70x() finished",
					Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );
			}
		}

		/// <summary>
		/// Variant for devices that answer the new-version query. The type check and boot-kernel
		/// flag come from the application SioVersionInfo. The reported name and board ID come from
		/// its product ID inside RefreshVersionInformationSD80x.
		/// </summary>
		protected void ConnectToSD80x( string deviceTypeName, string circuitBoardId )
		{
			if (deviceTypeName == null)
				throw new ArgumentNullException( "deviceType" );
			if (circuitBoardId == null)
				throw new ArgumentNullException( "circuitBoardId" );

			lock (Synchronizer)
			{
				if (ConnectionState == ConnectionState.Connected)
				{
					return;
				}

				TorvoZo.Diagnostics.Trace.Write(
					"TicketReaderFamily.ConnectToSD80x() entered",
					Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );

				try
				{
					Communication.Connect();

					Bll4.SioVersionInfo sioVersionAppl = GetNewVersionInfo( NewVersionRequest.Application );

					// check the correct device type
					CheckDeviceType( sioVersionAppl );

					bool bootKernelMode = DetermineBootKernelMode( sioVersionAppl );

					RefreshVersionInformationSD80x( sioVersionAppl );
					SetDeviceState( bootKernelMode );

					SetConnectionState( ConnectionState.Connected );
				}
				catch (Exception ex)
				{
					Communication.Disconnect();
					throw new DeviceException( DeviceErrorCode.DeviceConnectError, ex );
				}

				TorvoZo.Diagnostics.Trace.Write(
					"TicketReaderFamily.ConnectToSD80x() finished",
					Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );
			}
		}

		private void RefreshVersionInformationSD80x( Bll4.SioVersionInfo sioVersionAppl )
		{
			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.RefreshVersionInformationSD80x() entered",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );

			// Clearing first means bootloader and script-package info from an earlier connect does
			// not survive if those queries fail this time.
			ClearVersionInformation();

			// read program version in order to determine the "ShortUnl" of the OEM (get the other info as well)
			string progVer = GetStatusInfo( StatusRequest.ProgramVersion );
			// Same parsing rules as the other connect path: elements 1 to 3 of the 'V'/'.' split
			// form the Version.
			string[] progVerSplit = progVer.Split( new char[] { 'V', '.' } );
			Version firmwareVersion = new Version(
				int.Parse( progVerSplit[1], CultureInfo.InvariantCulture ),
				int.Parse( progVerSplit[2], CultureInfo.InvariantCulture ),
				int.Parse( progVerSplit[3], CultureInfo.InvariantCulture ) );

			string changeDateStr = GetStatusInfo( StatusRequest.ChangeDate );
			string[] changeDateSplit = changeDateStr.Split( new char[] { '-' } );
			DateTime versionDate = new DateTime(
				int.Parse( changeDateSplit[0], CultureInfo.InvariantCulture ),
				int.Parse( changeDateSplit[1], CultureInfo.InvariantCulture ),
				int.Parse( changeDateSplit[2], CultureInfo.InvariantCulture ) );

			// Read only for the info text; the caller has already checked the device type from the
			// SioVersionInfo.
			string fullProgramVersion = GetStatusInfo( StatusRequest.FullProgramVersion );

			bool bootKernelMode = DetermineBootKernelMode( sioVersionAppl );

			// Unlike the other connect path, the product ID from the version info fills the third
			// slot of the text.
			string infoText = progVer + " / " + changeDateStr + " / " + sioVersionAppl.ProductID + " / " + fullProgramVersion;
			if (bootKernelMode)
			{
				infoText = infoText + " / Bootkernel";
			}

			string detectorId = "";
			try
			{
				detectorId = GetKeyDetectorId().ToString( CultureInfo.InvariantCulture );
			}
			catch {	}

			// Unknown product IDs keep these defaults, the name TicketReader and an empty board
			// ID. The three known IDs below are compared ignoring case.
			string dscName = "TicketReader";
			string dscBoardId = String.Empty;
			if (sioVersionAppl.ProductID.Equals( "TRmobile", StringComparison.OrdinalIgnoreCase ))
			{
				dscName = "MobileReader.Gate";
				dscBoardId = "SD803";
			}
			else if (sioVersionAppl.ProductID.Equals( "TRwaldsk", StringComparison.OrdinalIgnoreCase ))
			{
				dscName = "KeyDetector.Gate";
				dscBoardId = "SD804";
			}
			else if (sioVersionAppl.ProductID.Equals( "TRunlimd", StringComparison.OrdinalIgnoreCase ))
			{
				dscName = "SD805";
				dscBoardId = "SD805";
			}

			// Runs before ApplyVersionInformation, so BootloaderVersionInfo and
			// ScriptPackageVersionInfo are already filled when the base version data is published.
			FillExtendVersionInfo( dscName, dscBoardId, detectorId, versionDate, bootKernelMode );

			DeviceTypeInformation deviceTypeInfo = this.CreateTypeInformation();
			ApplyVersionInformation( dscName, dscBoardId, detectorId, firmwareVersion, versionDate, infoText, deviceTypeInfo, bootKernelMode );

			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.RefreshVersionInformationSD80x() finished",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );
		}

		public override void Disconnect()
		{
			// Failures are swallowed. The state updates follow Communication.Disconnect in the
			// same try, so a throw there leaves DeviceState and ConnectionState unchanged.
			lock (Synchronizer)
			{
				TorvoZo.Diagnostics.Trace.Write(
					"TicketReaderFamily.Disconnect() entered",
					Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );

				try
				{
					Communication.Disconnect();
					SetDeviceState( DeviceState.Unknown );
					SetConnectionState( ConnectionState.Disconnected );
				}
				catch { }

				TorvoZo.Diagnostics.Trace.Write(
					"TicketReaderFamily.Disconnect() finished",
					Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );
			}
		}

		protected virtual bool DetermineBootKernelMode( Bll4.SioVersionInfo sioVersionInfo )
		{
			if (sioVersionInfo == null)
			{
				throw new ArgumentNullException( "sioVersionInfo" );
			}

			// Boot-kernel mode is signalled by FwType equal to "B", ignoring case; any other value
			// means application mode.
			return (sioVersionInfo.FwType.Equals( "B", StringComparison.OrdinalIgnoreCase ));
		}

		/// <summary>
		/// Fills BootloaderVersionInfo and ScriptPackageVersionInfo from two further queries. Each
		/// block has its own catch, so a failing query leaves that property as it was, which is
		/// null after ClearVersionInformation.
		/// </summary>
		protected virtual void FillExtendVersionInfo( string deviceType, string boardId, string serialNr, DateTime changeDate, bool bootKernelMode )
		{
			if (deviceType == null)
			{
				throw new ArgumentNullException( "deviceType" );
			}
			if (boardId == null)
			{
				throw new ArgumentNullException( "boardId" );
			}
			if (serialNr == null)
			{
				throw new ArgumentNullException( "serialNr" );
			}

			try
			{
				Bll4.SioVersionInfo sioVersionBoot = GetNewVersionInfo( NewVersionRequest.BootLoader );

				BootloaderVersionInfo bvi = new BootloaderVersionInfo();
				bvi.DeviceType = deviceType;
				bvi.BoardId = boardId;
				bvi.SerialNumber = serialNr;
				bvi.HwVersion = byte.Parse( sioVersionBoot.HWVersion );
				bvi.Release = byte.Parse( sioVersionBoot.HWVersion );
				// FWVersion is read as two two-character fields, so "0103" gives Update 1 and
				// Revision 3. byte.Parse reads them as decimal, so a shorter or non-numeric text
				// throws into the catch below.
				bvi.Update = byte.Parse( sioVersionBoot.FWVersion.Substring( 0, 2 ) );
				bvi.Revision = byte.Parse( sioVersionBoot.FWVersion.Substring( 2, 2 ) );
				bvi.VersionDate = changeDate;
				bvi.VersionString = "V" + bvi.FwVersion.ToString();

				BootloaderVersionInfo = bvi;
			}
			catch { };

			try
			{
				string scriptPackageId = GetScriptPackageIdentifier();
				// An empty identifier, which GetScriptPackageIdentifier returns for short replies,
				// skips the script-package info.
				if (!String.IsNullOrEmpty( scriptPackageId ))
				{
					// Format: "63 32 77 70 63 36    01 01 03   10 01 61"
					// Format:	chip ID[6]			  HW     sw-version
					ScriptPackageVersionInfo vi = new ScriptPackageVersionInfo();
					vi.DeviceType = deviceType;
					vi.BoardId = boardId;
					vi.SerialNumber = serialNr;
					// Characters 0 to 5 form the prefix, and the pairs at 6, 8 and 10 are parsed
					// as decimal bytes, so 12 characters are needed. GetScriptPackageIdentifier
					// returns only texts of at least that length or an empty string.
					vi.PackagePrefix = scriptPackageId.Substring( 0, 6 );
					vi.HwVersion = 0;
					vi.Release = byte.Parse( scriptPackageId.Substring( 6, 2 ) );
					vi.Update = byte.Parse( scriptPackageId.Substring( 8, 2 ) );
					vi.Revision = byte.Parse( scriptPackageId.Substring( 10, 2 ) );
					vi.VersionDate = changeDate;
					vi.VersionString = "V" + vi.FwVersion.ToString();

					ScriptPackageVersionInfo = vi;
				}
			}
			catch { };
		}

		protected void Command( byte[] command )
		{
			// Default timeout of 2500, passed on to SendMessage.
			Command( command, 2500 );
		}

		/// <summary>
		/// Sends a command and validates the reply with CheckResponse, then discards the reply.
		/// </summary>
		protected void Command( byte[] command, int timeout )
		{
			lock (Synchronizer)
			{
				byte[] response = _msgComm.SendMessage( command, command.Length, timeout );
				CheckResponse( response );
			}
		}

		/// <summary>
		/// Sends without CheckResponse, so an empty reply or an error frame does not throw;
		/// EnterBoot and ExitBoot use it.
		/// </summary>
		private byte[] RawCommandDirect( byte[] command )
		{
			byte[] response;
			lock (Synchronizer)
			{
				response = _msgComm.SendMessage( command, command.Length, 2500 );
			}
			return response;
		}

		protected byte[] CommandDirect( byte[] command )
		{
			return CommandDirect( command, 2500 );
		}

		/// <summary>
		/// Like Command but returns the reply after CheckResponse. Callers still check the echo
		/// byte and the length themselves.
		/// </summary>
		protected byte[] CommandDirect( byte[] command, int timeout )
		{
			byte[] response;
			lock (Synchronizer)
			{
				response = _msgComm.SendMessage( command, command.Length, timeout );
				CheckResponse( response );
			}
			return response;
		}

		/// <summary>
		/// A null or empty reply throws MessageNoResponse. An error frame carries a
		/// KeyDetectorDuoErrorCode in its second byte; NoError passes and any other code throws.
		/// </summary>
		protected void CheckResponse( byte[] response )
		{
			if (response == null || response.Length == 0)
				throw new DeviceException( DeviceErrorCode.MessageNoResponse );

			if (IsErrorMessage( response ))
			{
				KeyDetectorDuoErrorCode errorCode = (KeyDetectorDuoErrorCode)response[1];
				switch (errorCode)
				{
					case KeyDetectorDuoErrorCode.NoError:
						break;
					default:
						throw new KeyDetectorDuoDeviceException( errorCode );
				}
			}
		}

		protected bool IsErrorMessage( byte[] msg )
		{
			// An error frame is any reply of at least two bytes whose first byte is 0x46.
			return (null != msg && msg.Length > 1 && 0x46 == msg[0]);
		}
		#endregion

		#region Publik methods

		internal void InitBll4()
		{
		}

		/// <summary>
		/// Same as GetNewVersionInfo(), which asks for the Application version.
		/// </summary>
		[Obsolete( "use method 'GetNewVersionInfo()' instead!" )]
		public Bll4.SioVersionInfo GetSioVersionInfo()
		{
			return GetNewVersionInfo();
		}

		public Bll4.SioVersionInfo GetNewVersionInfo()
		{
			return GetNewVersionInfo( NewVersionRequest.Application );
		}

		/// <summary>
		/// The request is GetNewVersion plus the request byte. The reply must echo GetNewVersion
		/// and hold at least six bytes before it is parsed into SioVersionInfo.
		/// </summary>
		public Bll4.SioVersionInfo GetNewVersionInfo( NewVersionRequest request )
		{
			Bll4.SioVersionInfo sioVersionInfo = new Bll4.SioVersionInfo();

			byte[] command = new byte[2];
			command[0] = (byte)DeviceCommand.GetNewVersion;
			command[1] = (byte)request;
			lock (Synchronizer)
			{
				byte[] response = CommandDirect( command );
				if (response[0] != (byte)DeviceCommand.GetNewVersion)
				{
					throw new DeviceException( DeviceErrorCode.MessageUnexpectedResponse );
				}
				if (response.Length <= 5)
				{
					throw new DeviceException( DeviceErrorCode.MessageNotComplete );
				}
				sioVersionInfo = new Bll4.SioVersionInfo( response );
			}
			return sioVersionInfo;
		}

		/// <summary>
		/// Same checks as the overload above, with a third byte selecting the SubModule.
		/// </summary>
		public Bll4.SioVersionInfo GetNewVersionInfo( NewVersionRequest request, SubModule subModule )
		{
			Bll4.SioVersionInfo sioVersionInfo = new Bll4.SioVersionInfo();

			byte[] command = new byte[3];
			command[0] = (byte)DeviceCommand.GetNewVersion;
			command[1] = (byte)request;
			command[2] = (byte)subModule;
			lock (Synchronizer)
			{
				byte[] response = CommandDirect( command );
				if (response[0] != (byte)DeviceCommand.GetNewVersion)
				{
					throw new DeviceException( DeviceErrorCode.MessageUnexpectedResponse );
				}
				if (response.Length <= 5)
				{
					throw new DeviceException( DeviceErrorCode.MessageNotComplete );
				}
				sioVersionInfo = new Bll4.SioVersionInfo( response );
			}
			return sioVersionInfo;
		}

		/// <summary>
		/// Asks for the Application version of one module. Bytes from index 3 on are returned as
		/// ASCII, so the reply needs at least four bytes.
		/// </summary>
		public string GetModuleVersionInfo( SubModule module )
		{
			string value = String.Empty;

			byte[] command = new byte[3];
			command[0] = (byte)DeviceCommand.GetNewVersion;
			command[1] = (byte)NewVersionRequest.Application;
			command[2] = (byte)module;

			lock (Synchronizer)
			{
				byte[] response = CommandDirect( command );
				if (response[0] != (byte)DeviceCommand.GetNewVersion)
				{
					throw new DeviceException( DeviceErrorCode.MessageUnexpectedResponse );
				}
				if (response.Length <= 3)
				{
					throw new DeviceException( DeviceErrorCode.MessageNotComplete );
				}
				value = System.Text.Encoding.ASCII.GetString( response, 3, response.Length - 3 );
			}

			return value;
		}

		public uint GetKeyDetectorId()
		{
			// Delegates to the Bll4 device, which sends over its own IO object on the same
			// channel.
			return _bll4Device.GetId();
		}

		public string GetVersion()
		{
			return GetStatusInfo( StatusRequest.ProgramVersion );
		}

		public string GetChangeDate()
		{
			return GetStatusInfo( StatusRequest.ChangeDate );
		}

		/// <summary>
		/// The reply is the echoed GetStatus byte followed by ASCII text, so a four-byte reply
		/// yields a three-character string. IsAlive and both connect routines depend on this
		/// virtual query.
		/// </summary>
		public virtual string GetStatusInfo( StatusRequest request )
		{
			string value = String.Empty;
			byte[] command = new byte[2];
			command[0] = (byte)DeviceCommand.GetStatus;
			command[1] = (byte)request;
			lock (Synchronizer)
			{
				byte[] response = CommandDirect( command );
				if (response[0] != (byte)DeviceCommand.GetStatus)
				{
					throw new DeviceException( DeviceErrorCode.MessageUnexpectedResponse );
				}
				if (response.Length <= 1)
				{
					throw new DeviceException( DeviceErrorCode.MessageNotComplete );
				}
				value = System.Text.Encoding.ASCII.GetString( response, 1, response.Length - 1 );
			}
			return value;
		}

		/// <summary>
		/// Sets the color of the traffic light.
		/// </summary>
		public void SetLight( LightColor color )
		{
			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.SetLight() entered",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );

			byte[] command = new byte[2];
			command[0] = (byte)DeviceCommand.SetTrafficLight;
			command[1] = (byte)color;
			lock (Synchronizer)
			{
				Command( command );
			}

			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.SetLight() finished",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );
		}

		/// <summary>
		/// Sets the traffic light to flashing.
		/// </summary>
		public void SetLightFlashing( LightControl colors, int pulse, int pause )
		{
			SetLightFlashing( colors, 0, pulse, pause );
		}

		/// <summary>
		/// Sets the traffic lights duration.
		/// </summary>
		public void SetLightFlashing( LightControl colors, int duration, int pulse, int pause )
		{
			// Duration, pause and pulse each travel as one byte in 100 ms units, so 25500 ms (255
			// units) is the largest duration that fits. Values below 100 become 0 and remainders
			// are dropped, so 1550 is sent as 15.
			if (duration > 25500)
				throw new ArgumentException( "duration exceeds maximum value of about 25 seconds!", "duration" );

			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.SetLightFlashing() entered",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );

			byte[] command = new byte[5];
			command[0] = (byte)DeviceCommand.SetTrafficLight;
			command[1] = (byte)colors;
			command[2] = (byte)(duration / 100);
			// Pause goes in byte 3 and pulse in byte 4, the reverse of the parameter order.
			command[3] = (byte)(pause / 100);
			command[4] = (byte)(pulse / 100);

			lock (Synchronizer)
			{
				Command( command );
				// Sleeps for the full duration while holding Synchronizer, so other commands on
				// this device wait until the flashing period has passed.
				Thread.Sleep( duration );
			}

			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.SetLightFlashing() finished",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );
		}

		/// <summary>
		/// Sets the buzz sound (frequency = 440Hz).
		/// </summary>
		public void SetSound( SoundControl soundCtrl )
		{
			SetSound( soundCtrl, 440 );
		}

		/// <summary>
		/// Sets the buzzer to constant sound to specified frequency.
		/// </summary>
		/// <param name="frequency">Buzzer frequency in Herz</param>
		public void SetSound( SoundControl soundCtrl, int frequency )
		{
			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.SetSound() entered",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );

			byte[] command = new byte[7];
			command[0] = (byte)DeviceCommand.SetBuzzer;
			// Continuous sound: the three timing bytes stay zero.
			command[1] = (byte)soundCtrl;
			command[2] = (byte)0;
			command[3] = (byte)0;
			command[4] = (byte)0;
			// Frequency is sent high byte first. On a little-endian host GetBytes(440) gives
			// {0xB8, 0x01}, so bytes 5 and 6 become 0x01 and 0xB8. Only the low 16 bits of the
			// value are sent.
			byte[] buff = BitConverter.GetBytes( (short)frequency );
			command[5] = buff[1];
			command[6] = buff[0];

			lock (Synchronizer)
			{
				Command( command );
			}

			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.SetSound() finished",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );
		}

		/// <summary>
		/// Sets the buzz tone.
		/// </summary>
		/// <param name="duration">Duration in milliseconds.</param>
		/// <param name="onTime">Cycle ON time in milliseconds.</param>
		/// <param name="offTime">Cycle OFF time in milliseconds.</param>
		public void SetSound( int duration, int onTime, int offTime, int frequency )
		{
			if (duration > 25500)
				throw new ArgumentException( "duration exceeds maximum value of about 25 seconds!", "duration" );
			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.SetSound() entered",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );
			byte[] command = new byte[7];
			command[0] = (byte)DeviceCommand.SetBuzzer;
			command[1] = (byte)SoundControl.On;
			// Same 100 ms units as SetLightFlashing; the 25500 limit keeps the duration within one
			// byte.
			command[2] = (byte)(duration / 100);
			command[3] = (byte)(onTime / 100);
			command[4] = (byte)(offTime / 100);
			byte[] buff = BitConverter.GetBytes( (short)frequency );
			command[5] = buff[1];
			command[6] = buff[0];

			lock (Synchronizer)
			{
				Command( command );
				// Blocks for the whole tone duration with the lock held, like SetLightFlashing.
				Thread.Sleep( duration );
			}

			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.SetSound() finished",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );
		}

		public void SetSound( int duration )
		{
			// Duration doubles as the on time with zero off time, giving one tone for the whole
			// duration.
			SetSound( duration, duration, 0, 440 );
		}

		public void SetSound( int duration, int frequency )
		{
			SetSound( duration, duration, 0, frequency );
		}

		/// <summary>
		/// Sets the output port with the specified vaule.
		/// </summary>
		/// <param name="port">The number of the port to be set.</param>
		/// <param name="onOff">The desired state, TRUE for HIGH.</param>
		/// <param name="duration">Duration in milliseconds.</param>
		public void SetOutputPort( int port, bool onOff, int duration )
		{
			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.SetOutputPort() entered",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL");

			byte[] command = new byte[5];
			command[0] = (byte)DeviceCommand.SetOutputPins;
			command[1] = (byte)port;
			command[2] = onOff ? (byte)0 : (byte)1;
			// Duration is sent as two bytes, high byte first, in the same way as the buzzer
			// frequency. Only its low 16 bits are sent.
			byte[] buff = BitConverter.GetBytes((short)duration);
			command[3] = buff[1];
			command[4] = buff[0];

			lock (Synchronizer)
			{
				Command( command );
			}

			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.SetOutputPort() finished",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );
		}

		/// <summary>
		/// Return a mask of all input ports and its values.
		/// </summary>
		public InputPortStatus GetInputPortStatus()
		{
			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.GetInputPortStatus() entered",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );

			InputPortStatus value = new InputPortStatus();

			byte[] command = new byte[2];
			command[0] = (byte)DeviceCommand.GetInputPinStatus;
			command[1] = 0;
			lock (Synchronizer)
			{
				byte[] response = CommandDirect( command );
				CheckResponse( response );
				if (response[0] != (byte)DeviceCommand.GetInputPinStatus)
				{
					throw new DeviceException( DeviceErrorCode.MessageUnexpectedResponse );
				}
				// The reply must be exactly two bytes: the echoed command and the port mask handed
				// to InputPortStatus.
				if (response.Length != 2)
				{
					throw new DeviceException( DeviceErrorCode.MessageNotComplete );
				}
				value = new InputPortStatus( response[1] );
			}

			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.GetInputPortStatus() finished",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );

			return value;
		}

		/// <summary>
		/// Enter the boot kernel.
		/// </summary>
		public void EnterBoot()
		{
			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.EnterBoot() entered",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );

			byte[] command = new byte[2];
			command[0] = (byte)DeviceCommand.Flash;
			// The reply is not examined, so an error frame from the device does not throw here.
			command[1] = (byte)FlashCommand.EnterBoot;

			lock (Synchronizer)
			{
				RawCommandDirect( command );	// Raw no Error check
			}

			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.EnterBoot() finished",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );
		}

		/// <summary>
		/// Exit the boot kernel.
		/// </summary>
		public void ExitBoot()
		{
			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.ExitBoot() entered",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );

			byte[] command = new byte[2];
			command[0] = (byte)DeviceCommand.Flash;
			command[1] = (byte)FlashCommand.ExitBoot;

			lock (Synchronizer)
			{
				RawCommandDirect( command );	// Raw no Error check
			}

			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.ExitBoot() finished",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );
		}

		/// <summary>
		/// Sends the flash kernel.
		/// </summary>
		/// <param name="data">The kernel data to send.</param>
		public void LoadBootData( int address, byte[] data, int length )
		{
			if (data == null)
				throw new ArgumentNullException( "data" );

			// Record layout: Flash, SendRecord, the address as four bytes high byte first
			// (0x00012340 becomes 00 01 23 40), one length byte, then length data bytes.
			byte[] command = new byte[7 + length];
			command[0] = (byte)DeviceCommand.Flash;
			command[1] = (byte)FlashCommand.SendRecord;
			command[2] = (byte)(address >> 24);
			command[3] = (byte)(address >> 16);
			command[4] = (byte)(address >> 8);
			command[5] = (byte)(address);
			command[6] = (byte)length;
			Array.Copy(data, address, command, 7, length);

			lock (Synchronizer)
			{
				// Unlike entering and leaving boot, each record's reply is checked, so a rejected
				// record throws.
				Command( command );
			}
		}

		public string GetScriptPackageIdentifier()
		{
			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.GetScriptPackageIdentifier() entered",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );

			string value = String.Empty;

			// Three-byte request: the group prefix, Scripting, then GetPackageId. The reply must
			// echo all three bytes.
			byte[] command = new byte[3];
			command[0] = (byte)DeviceCommand.PrintSpecificCommandGroup;
			command[1] = (byte)DeviceCommand.Scripting;
			command[2] = (byte)ScriptingCommand.GetPackageId;

			lock (Synchronizer)
			{
				byte[] response = CommandDirect( command );
				CheckResponse( response );
				if (response[0] != (byte)DeviceCommand.PrintSpecificCommandGroup)
				{
					throw new DeviceException( DeviceErrorCode.MessageUnexpectedResponse );
				}
				if (response[1] != (byte)DeviceCommand.Scripting)
				{
					throw new DeviceException( DeviceErrorCode.MessageUnexpectedResponse );
				}
				if (response[2] != (byte)ScriptingCommand.GetPackageId)
				{
					throw new DeviceException( DeviceErrorCode.MessageUnexpectedResponse );
				}
				// Shorter replies are not an error: the method then returns an empty string, which
				// FillExtendVersionInfo treats as no script package.
				if (response.Length >= 15)
				{
					// Format: "63 32 77 70 63 36    01 01 03   10 01 61"
					// Format:	chip ID[6]			  HW     sw-version
					value = System.Text.Encoding.ASCII.GetString( response, 3, response.Length - 3 );
				}
			}

			TorvoZo.Diagnostics.Trace.Write(
				"TicketReaderFamily.GetScriptPackageIdentifier() finished",
				Diagnostics.TraceLevel.Info, "TicketReader", "CDL" );

			return value;
		}
		#endregion
	}
}
