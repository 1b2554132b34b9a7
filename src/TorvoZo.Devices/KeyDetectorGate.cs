using System;
using System.Collections.Generic;

using TorvoZo.Common;
using TorvoZo.Communications;
using TorvoZo.Diagnostics;
using System.Diagnostics.CodeAnalysis;

namespace TorvoZo.Devices 
{
	/// <summary>
	/// Key detector device; its keyboard buffer is driven by two-byte KeyboardInput commands.
	/// </summary>
	public class KeyDetectorGate : TicketReaderFamily
		{
		#region KeyboardOption
		/// <summary>
		/// Each value is the option byte sent after the function id. Enable and EmptyBuffer share
		/// 0, so enabling also empties the buffer, and the two cannot be told apart after a cast
		/// back.
		/// </summary>
		public enum KeyboardOption
			{
			/// <summary> Enable keyboard</summary>
			Enable       = 0,
			/// <summary> Erase keyboard buffer. New data are accumulated after this command</summary>
			EmptyBuffer  = 0,
			/// <summary>Read and empty keyboard buffer</summary>
			GetBuffer    = 1,
			/// <summary> Disable keyboard, data are discarded</summary>
			Disable      = 2,
			/// <summary> send buffer on events, don't erase on read request</summary>
			EnableAutoSend = 3,

			/// <summary> Erase keyboard buffer. New data are accumulated after this command. FIFO mode.</summary>
			EmptyFIFOBuffer  = 0x10,
			/// <summary>Read and empty keyboard buffer. FIFO mode.</summary>
			GetFIFOBuffer    = 0x11,
			}
		#endregion

		#region constructor
		protected KeyDetectorGate() : base()
			{
			}

		public KeyDetectorGate(Communication comm) : base(comm)
			{
			}
		#endregion constructor

		#region overriden properties and methods


		#region connect & init
		protected override DeviceTypeInformation CreateTypeInformation()
			{
			return new DeviceTypeInformation("KeyDetector.Gate", "Main", "KDDuo");
			}

		protected override IList<SerialNumberInfo> CreateSerialNumberInfoCollection()
			{
			List<SerialNumberInfo> infos = new List<SerialNumberInfo>();
			// has been successfully read              
			if (! string.IsNullOrEmpty(SerialNumber))
				{
				infos.Add(new SerialNumberInfo("KeyDetector.Gate", "RFID", SerialNumber));
				}
			return infos;
			}

		protected override IList<VersionInfo> CreateVersionInfoCollection()
			{
			List<VersionInfo> infos = new List<VersionInfo>();
			// has been successfully read              
			if (BootloaderVersionInfo != null)
				{
				// Entries are added only for versions that were read, so the list may be empty;
				// the suffixes b70, o70 and p70 mark boot, application and script.
				infos.Add(new VersionInfo("KeyDetector.Gate", "RFID", BootloaderVersionInfo.BoardId, "Boot", BootloaderVersionInfo.FwVersion, "KC", "b70"));
				}
			if (ApplicationVersionInfo != null)
				{
				infos.Add(new VersionInfo("KeyDetector.Gate", "RFID", ApplicationVersionInfo.BoardId, "Appl", ApplicationVersionInfo.FwVersion, "KC", "o70"));
				}
			if (ScriptPackageVersionInfo != null)
				{
				infos.Add(new VersionInfo("KeyDetector.Gate", "RFID", ScriptPackageVersionInfo.BoardId, "Script", ScriptPackageVersionInfo.FwVersion, ScriptPackageVersionInfo.PackagePrefix, "p70"));
				}
			return infos;
			}

		protected override void CheckDeviceType(string fullProgramVersion)
			{
			if (string.IsNullOrEmpty(fullProgramVersion))
				{
				throw new ArgumentNullException("fullProgramVersion");
				}
			// The program version must start with "VKC", ignoring case; anything else is rejected
			// as a different device.
			if (! fullProgramVersion.StartsWith("VKC", StringComparison.OrdinalIgnoreCase))
				{
				throw new DeviceException("physical device is not a 'KeyDetectorGate' device!");
				}
			}

		protected override bool DetermineBootKernelMode(Bll4.SioVersionInfo sioVersionInfo)
			{
			if(sioVersionInfo == null)
			   {
				throw new ArgumentNullException("sioVersionInfo");
			   }
			// Boot kernel mode holds if the firmware type is "B" or the version string is exactly
			// "020200".
			return sioVersionInfo.FwType.Equals("B", StringComparison.OrdinalIgnoreCase)
				|| sioVersionInfo.Version.Equals("020200", StringComparison.OrdinalIgnoreCase);
			}

		protected override void CheckDeviceType(Bll4.SioVersionInfo versionInfo)
			{
			if(versionInfo == null)
			   {
				throw new ArgumentNullException("versionInfo");
			   }
			// The product id must match this string exactly, ignoring case.
			if (! versionInfo.ProductID.Equals("TRwaldsk", StringComparison.InvariantCultureIgnoreCase))
				{
				throw new DeviceException("physical device is not a 'KeyDetectorGate' device!");
				}
			}
		#endregion connect & init


		public override bool IsWirelessConnection()
			{
			return false;
			}

		public override void Connect()
			{
			ConnectToSD80x("KeyDetector.Gate", "SD804");
			}

		protected override void Dispose(bool disposing)
			{
			try
				{
				if (! Disposed)
					{
					// Disconnect runs only on an explicit Dispose, not from the finalizer, where
					// the link objects may already be finalized.
					if (disposing)
						{
						Disconnect();
						}
					}
				}
			finally
				{
				// we must call base class dispose to release resources
				base.Dispose(disposing);
				}
			}


		#endregion overriden properties and methods

		#region methods

		/// <summary>
		///  EnableKeyboardInput
		/// </summary>
		public void EnableKeyboardInput()
			{
			// Frame layout: byte 0 is the function id, byte 1 the option.
			byte[] command = new byte[2];
			command[0] = (byte) DeviceCommand.GetKeyboardInput;
			command[1] = (byte)KeyboardOption.Enable; // empty anyway

			// Holding Synchronizer keeps this exchange from interleaving with other commands that
			// take the same lock.
			lock (Synchronizer)
				{
				Command(command);    // simple command
				}
			}

		/// <summary>
		///  Reads the keyboard buffer
		/// </summary>
		/// <returns>
		/// buffer, length 0 is empty.
		/// </returns>
		public byte[] ReadKeyboardBuffer()
			{
			byte[] command = new byte[2];
			command[0] = (byte) DeviceCommand.GetKeyboardInput;
			command[1] = (byte)KeyboardOption.GetBuffer;

			byte[] buf   = new byte[0];
			byte[] resp;
			lock (Synchronizer)
				{
				try
					{
					// if we use the normal Command, we often get an "MessageReadError" because there is no response from the reader;
					// so we now use the CommandDirect here.
					resp = CommandDirect(command);
					// The reply must echo the function id in byte 0.
					if (resp[0] != (byte) DeviceCommand.GetKeyboardInput)
						{
						throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
						}
					if (resp.Length < 2)
						{
						throw new DeviceException(DeviceErrorCode.MessageNotComplete);
						}
					// Byte 1 is the data count and the data starts at byte 2, so {id, 3, a, b, c}
					// yields {a, b, c}; the count is at most 255.
					if(resp[1] > 0)
						{
						buf = new byte[resp[1]];
						Array.Copy(resp, 2, buf, 0, resp[1]);
						}
					}
				catch(DeviceException exc)
					{
					// MessageReadError is only logged and an empty buffer returned; every other
					// DeviceException is rethrown.
					if (exc.Error == DeviceErrorCode.MessageReadError)
						{
						TorvoZo.Diagnostics.Trace.Write("KeyDetectorGate.ReadKeyboardBuffer() - error 'MessageReadError' when reading the keyboard buffer!",
							TraceLevel.Warning, "KDGate", "CDL");
						}
					else
						{
						throw;
						}
					}
				}
			// Never null: an empty array means either no keys or a read error.
			return buf;
			}

		/// <summary>
		///  Disables the keyboard
		/// </summary>
          public void DisableKeyboardInput()
			{
			// All exceptions are swallowed, so disabling never throws to the caller.
			try
				{
				byte[] command = new byte[2];
				command[0] = (byte) DeviceCommand.GetKeyboardInput;
				command[1] = (byte)KeyboardOption.Disable;

				lock (Synchronizer)
					{
					Command(command);    // simple command
					}
				}
			catch
				{
				// catch this since we want to ignore errors here
				// - normally this command never fails unless the device has troubles - but then there is nothing
				//   what we could do to handle it (e.g. restart the device.. that's done by the main device)
				}
			}
		/// <summary>
		///  KeyboardInput
		/// </summary>
		private byte[] KeyboardInputCommand(KeyboardOption option)
			{
			byte[] command = new byte[2];
			command[0] = (byte) DeviceCommand.GetKeyboardInput;
			command[1] = (byte) option;

			byte[] ret = new byte [0];
			lock (Synchronizer)
				{
				// Returns the raw reply including the function id byte, without the checks done in
				// ReadKeyboardBuffer.
				ret = CommandDirect(command);    // simple command
				}
			return ret;
			}
        #endregion methods
		}
	}
