/*
 * Represents the SD805 ticket reader within TicketReaderFamily, supplying its identity, serial and
 * version records, device-type checks and connect and dispose behaviour. The base class calls the
 * protected overrides. The two CheckDeviceType methods reject hardware whose program version or
 * product ID does not match and throw DeviceException. Version records are built only for the
 * bootloader, application and script package infos that are present.
 */
using System;
using System.Collections.Generic;

using TorvoZo.Communications;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
	public class SD805 : TicketReaderFamily
	{
		/// <summary>
		/// Builds an instance without a communication channel.
		/// </summary>
		protected SD805()
        {
        }

		public SD805(Communication comm)
			: base(comm)
		{
		}

		#region infrastructure

		protected override DeviceTypeInformation CreateTypeInformation()
		{
            return new DeviceTypeInformation("SD805", "Main", "KDDuo");
		}

		protected override IList<SerialNumberInfo> CreateSerialNumberInfoCollection()
		{
			List<SerialNumberInfo> infos = new List<SerialNumberInfo>();

			// A null or empty serial number yields an empty list, not an entry with a blank value.
			if (!String.IsNullOrEmpty(this.SerialNumber))
			{
                infos.Add(new SerialNumberInfo("SD805", "RFID", this.SerialNumber));
			}

			return infos;
		}

		protected override IList<VersionInfo> CreateVersionInfoCollection()
		{
			List<VersionInfo> infos = new List<VersionInfo>();

			// Each of the three version sources is optional, so the list holds between zero and
			// three entries.
			if (this.BootloaderVersionInfo != null)
			{
				infos.Add(new VersionInfo("SD805",
                                          "RFID",
										  this.BootloaderVersionInfo.BoardId,
										  "Boot",
										  this.BootloaderVersionInfo.FwVersion,
										  "KD",
										  "b70"));
			}

			if (this.ApplicationVersionInfo != null)
			{
				infos.Add(new VersionInfo("SD805",
                                          "RFID",
										  this.ApplicationVersionInfo.BoardId,
										  "Appl",
										  this.ApplicationVersionInfo.FwVersion,
										  "KD",
                                          "o70"));

			}

			if (this.ScriptPackageVersionInfo != null)
			{
				infos.Add(new VersionInfo("SD805",
                                          "RFID",
										  this.ScriptPackageVersionInfo.BoardId,
										  "Script",
										  this.ScriptPackageVersionInfo.FwVersion,
										  this.ScriptPackageVersionInfo.PackagePrefix,
										  "p70"));
			}

			return infos;
		}

		protected override void CheckDeviceType(string fullProgramVersion)
		{
			// An empty string also raises ArgumentNullException, not only null.
			if (String.IsNullOrEmpty(fullProgramVersion))
			{
				throw new ArgumentNullException("fullProgramVersion");
			}

			// The prefix match ignores case, so a version starting with "vkd" also passes.
			if (!fullProgramVersion.StartsWith("VKD", StringComparison.OrdinalIgnoreCase))
			{
				throw new DeviceException(String.Format("physical device is not a 'SD805' device!"));
			}
		}

		protected override void CheckDeviceType(Bll4.SioVersionInfo sioVersionInfo)
		{
			if (sioVersionInfo == null)
			{
				throw new ArgumentNullException("sioVersionInfo");
			}

			if (!sioVersionInfo.ProductID.Equals("TRunlimd", StringComparison.OrdinalIgnoreCase))
			{
				throw new DeviceException(String.Format("physical device is not a 'SD805' device!"));
			}
		}

		protected override bool DetermineBootKernelMode(Bll4.SioVersionInfo sioVersionInfo)
		{
            if (sioVersionInfo == null)
            {
                throw new ArgumentNullException("sioVersionInfo");
            }

            // Boot-kernel mode is reported either when the firmware type is "B", in any case, or
            // when the version string equals one specific value.
            return sioVersionInfo.FwType.Equals("B", StringComparison.OrdinalIgnoreCase) ||
                   sioVersionInfo.Version.Equals("010200", StringComparison.OrdinalIgnoreCase);
		}

        #endregion infrastructure

        #region Layer "Connection"

        /// <summary>
        /// Always false: this device is treated as wired.
        /// </summary>
        public override bool IsWirelessConnection()
        {
            return false;
        }

        public override void Connect()
		{
			ConnectToSD80x("SD805", "SD805");
		}

		#endregion

		#region Dispose canonical
		/// <summary>
		/// Disconnects only on an explicit dispose that has not already run; base.Dispose still
		/// runs in finally even if Disconnect throws.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (!this.Disposed)
				{
					if (disposing)
					{
						this.Disconnect();
					}
				}
			}
			finally
			{
				base.Dispose(disposing);
			}
		}

		#endregion
	}
}
