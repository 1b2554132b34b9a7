using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace TorvoZo.Communications
{
	/// <summary>
	/// The device ports of this machine, named in G7PATH/Ini/Ports.ini: under [Ports] a port name
	/// that the programs use (COMn, LPTn) and where that port is here, a device path or host:port
	/// (a device stand-in); under [USB] the serial number of a USB device present here and its
	/// "vendor id,product id,host:port" (ids in hex). A COMn that the file does not name is the
	/// serial device /dev/ttyS(n-1) off Windows, as the MSComm control opens it.
	/// </summary>
	public static class PortMap
	{
		/// <summary>Where the named port or USB device answers on this machine.</summary>
		public static string Resolve(string name)
		{
			if (string.IsNullOrEmpty(name))
				return name;
			string value;
			if (Read("Ports").TryGetValue(name, out value))
				return value;
			if (Read("USB").TryGetValue(name, out value))
				return value.Split(',')[2].Trim();
			int number;
			if (Environment.OSVersion.Platform != PlatformID.Win32NT && name.StartsWith("COM", StringComparison.OrdinalIgnoreCase)
				&& int.TryParse(name.Substring(3), NumberStyles.None, CultureInfo.InvariantCulture, out number) && number > 0)
				return "/dev/ttyS" + (number - 1).ToString(CultureInfo.InvariantCulture);
			return name;
		}

		/// <summary>The ports of [Ports] whose name starts with prefix (COM, LPT).</summary>
		public static string[] Names(string prefix)
		{
			List<string> names = new List<string>();
			foreach (string name in Read("Ports").Keys)
				if (name.StartsWith(prefix, StringComparison.OrdinalIgnoreCase))
					names.Add(name);
			return names.ToArray();
		}

		/// <summary>The serial numbers of the USB devices of [USB] with these vendor and product ids.</summary>
		public static string[] UsbDevices(ushort vendorId, ushort productId)
		{
			List<string> devices = new List<string>();
			foreach (KeyValuePair<string, string> device in Read("USB"))
			{
				string[] ids = device.Value.Split(',');
				if (ids.Length == 3 && Convert.ToUInt16(ids[0].Trim(), 16) == vendorId && Convert.ToUInt16(ids[1].Trim(), 16) == productId)
					devices.Add(device.Key);
			}
			return devices.ToArray();
		}

		private static Dictionary<string, string> Read(string section)
		{
			Dictionary<string, string> values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
			string path = Path.Combine(Path.Combine(Environment.GetEnvironmentVariable("G7PATH") ?? ".", "Ini"), "Ports.ini");
			if (!File.Exists(path))
				return values;
			string current = null;
			foreach (string raw in File.ReadAllLines(path))
			{
				string line = raw.Trim();
				if (line.StartsWith("[") && line.EndsWith("]"))
					current = line.Substring(1, line.Length - 2);
				else if (string.Equals(current, section, StringComparison.OrdinalIgnoreCase) && !line.StartsWith(";") && line.IndexOf('=') > 0)
					values[line.Substring(0, line.IndexOf('=')).Trim()] = line.Substring(line.IndexOf('=') + 1).Trim();
			}
			return values;
		}
	}
}
