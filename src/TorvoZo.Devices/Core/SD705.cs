using System;
using System.Collections.Generic;
using TorvoZo.Communications;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Low-level SD705 ticket reader (KeyDetector Duo family, "VKX" firmware).
	/// </summary>
	public class SD705 : TicketReaderFamily
	{
		protected SD705()
		{
		}

		public SD705(Communication comm)
			: base(comm)
		{
		}

		protected override DeviceTypeInformation CreateTypeInformation()
		{
			return new DeviceTypeInformation("SD705", "Main", "KDDuo");
		}

		protected override IList<SerialNumberInfo> CreateSerialNumberInfoCollection()
		{
			List<SerialNumberInfo> infos = new List<SerialNumberInfo>();
			if (!String.IsNullOrEmpty(this.SerialNumber))
			{
				infos.Add(new SerialNumberInfo("SD705", "RFID", this.SerialNumber));
			}
			return infos;
		}

		protected override IList<VersionInfo> CreateVersionInfoCollection()
		{
			List<VersionInfo> infos = new List<VersionInfo>();
			if (this.Version != null)
			{
				infos.Add(new VersionInfo("SD705", "RFID", this.BoardId, "Appl", this.Version, "KX", "o70"));
			}
			return infos;
		}

		protected override void CheckDeviceType(string fullProgramVersion)
		{
			if (String.IsNullOrEmpty(fullProgramVersion))
			{
				throw new ArgumentNullException("fullProgramVersion");
			}
			if (!fullProgramVersion.StartsWith("VKX", StringComparison.OrdinalIgnoreCase))
			{
				throw new DeviceException("physical device is not a 'SD705' device!");
			}
		}

		/// <summary>The SD705 reports no SIO version block; it is identified by its program version.</summary>
		protected override void CheckDeviceType(Bll4.SioVersionInfo sioVersionInfo)
		{
			throw new DeviceException("physical device is not a 'SD705' device!");
		}

		public override bool IsWirelessConnection()
		{
			return false;
		}

		public override void Connect()
		{
			ConnectToSD705("SD705", "SD705");
		}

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
	}
}
