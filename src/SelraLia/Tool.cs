/*
 * Static helpers: a Luhn check digit over a chip ID and serial number, an administrator-role test,
 * bitmap loading and cropping, and a drive-type guess for a path. Serial and parallel port names
 * come from the registry hardware device map when that key exists, otherwise from PortMap. Each
 * port list is sorted by ComparePortName on the number after its three-letter prefix. Serial
 * values are read a second time through direct advapi32 calls in ReadRegKey rather than through
 * RegistryKey.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using System.Drawing;
using System.IO;
using System.Security.Principal;
using Microsoft.Win32;
using System.Runtime.InteropServices;
using System.Text;

namespace SelraLia
{
	public static class Tool
	{
		private const int KEY_READ = 0x20019;
		/// <summary>
		/// Orders port names by the integer after the first three characters, so COM10 follows COM9
		/// rather than sorting before COM2 as text would; a suffix that is not a number makes
		/// int.Parse throw.
		/// </summary>
		private class ComparePortName:IComparer<string>
		{
			public int Compare(string x, string y)
			{
				return int.Parse(x.Substring(3)).CompareTo(int.Parse(y.Substring(3)));
			}
		}
 
		[DllImport("advapi32.dll", EntryPoint="RegQueryValueExW", CharSet=CharSet.Unicode, SetLastError=true)]
		static extern int RegQueryValueEx (UIntPtr hKey, String lpValueName, int lpReserved, out uint lpType, StringBuilder lpData, ref uint lpcbData);
		 
		[DllImport("advapi32.dll", CharSet=CharSet.Auto)]
		private static extern int RegOpenKeyEx(UIntPtr hKey, string subKey, int lpReserved, int samDesired, out UIntPtr hkResult);

		[DllImport("advapi32.dll",SetLastError=true)]
		static extern int RegCloseKey(UIntPtr hKey);
		
		static UIntPtr HKEY_LOCAL_MACHINE = new UIntPtr((uint)(0x80000002L));
 
		private static string ReadRegKey(UIntPtr rootKey, string keyPath, string valueName)
		{
			try
			{
				UIntPtr hKey;
			    if(RegOpenKeyEx(rootKey, keyPath, 0, KEY_READ, out hKey) != 0)
				{
					return null;
				}
				 
				// cch is a byte count: 1024 bytes is 512 UTF-16 characters, the capacity given to
				// lpData. A value that does not fit makes the query return non-zero, and the
				// method returns null, as it does when the key will not open.
				uint cch = 1024;
				uint lpType;
				string retValue=null;
				StringBuilder lpData = new StringBuilder((int)cch / 2);
				if (RegQueryValueEx (hKey, valueName, 0, out lpType, lpData, ref cch) == 0)
				{
					retValue = lpData.ToString();
				}
				RegCloseKey(hKey);
				return retValue;
			}
			catch
			{
				return null;
			}
		}
		
		public static int LuhnCheck(int chipID, ulong serialNumber)
		{
			return LuhnCheck(chipID.ToString(), serialNumber.ToString());
		}
        
		public static int LuhnCheck(string chipID, string serialNumber)
		{
			// A null or empty serial gives 0 without looking at chipID.
			if(string.IsNullOrEmpty(serialNumber))
				return 0;
			// Leading zeros of both parts are dropped before the digits are joined, so 0012 and 12
			// give the same check digit.
			string str = chipID.TrimStart(new char[]{'0'}) + serialNumber.TrimStart(new char[]{'0'});
			int val=0;
			
			// Digits are walked from the right, doubling odd positions since the check digit is
			// not yet appended; a doubled digit adds its digit sum, so 7*2 = 14 adds 1 + 4 = 5.
			// For chipID 12 and serial 34 the string 1234 gives 8 + 3 + 4 + 1 = 16, and 16 % 10 =
			// 6 makes the check digit 10 - 6 = 4.
			for(int i=1; i<=str.Length; i++)
			{
				int csum = int.Parse(str.Substring(str.Length-i,1));
				if(i%2==1)
				{
					csum *= 2;
					val += csum / 10 + csum%10;
				}
				else
					val += csum;
			}
			val %= 10;
			val = (val == 0) ? 0 : 10 - val;
			return val;
		}
		
		public static bool IsUserAdministrator()
		{
			bool isAdmin;
			try
			{
				WindowsIdentity identity = WindowsIdentity.GetCurrent();
				WindowsPrincipal principal = new WindowsPrincipal(identity);
				isAdmin = principal.IsInRole(WindowsBuiltInRole.Administrator);
			}
			catch (Exception)
			{
				// Any failure to read the current identity counts as not an administrator.
				isAdmin = false;
			}
			
			return isAdmin;
		}
		
		public static Bitmap TrimBitmap(Image image, int left, int right, int top, int bottom)
		{
			// The kept area is the image minus the margins: trimming 10 left, 10 right, 5 top and
			// 5 bottom from a 100x50 image gives 80x40. The caller owns the returned bitmap.
			Rectangle rect = new Rectangle(left, top, image.Width - left - right, image.Height - top - bottom);
			Bitmap bmp = new Bitmap(rect.Size.Width, rect.Size.Height);
			using(Graphics g = Graphics.FromImage(bmp))
			{
				g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
				g.DrawImage(image, 0, 0, rect, GraphicsUnit.Pixel);
			}
			return bmp;
		}

		public static Bitmap BitmapFromFile(string path)
		{
			// The decoded image is copied into a new Bitmap so the file and its stream can be
			// closed, since a Bitmap built on a stream needs that stream for its whole life.
			using(FileStream fs = new FileStream(path, FileMode.Open, FileAccess.Read))
			using(Bitmap temp = new Bitmap(fs))
			return new Bitmap(temp);
		}
		public static Bitmap BitmapFromByteArray(byte[] bmpdata)
		{
			// Null or empty data gives null instead of an exception.
			if(bmpdata == null || bmpdata.Length == 0)
				return null;
			using (MemoryStream file = new MemoryStream(bmpdata))
			using (Bitmap temp = new Bitmap(file))
			return new Bitmap(temp);
		}
		
		// No hardware map in the registry off Windows: the ports are those that the port settings
		// place on this machine (TorvoZo.Communications.PortMap).
		private static string[] MappedPortNames(string prefix)
		{
			string[] res = TorvoZo.Communications.PortMap.Names(prefix);
			System.Array.Sort(res, new ComparePortName());
			return res;
		}

		public static string[] GetSerialPortNames()
		{
			const string keyPath = "HARDWARE\\DEVICEMAP\\SERIALCOMM";
			RegistryKey rKey = Registry.LocalMachine.OpenSubKey(keyPath);
			if(rKey==null)
				return MappedPortNames("COM");
			List<string> names = new List<string>();
			foreach(string s in rKey.GetValueNames())
			{
				string com = ReadRegKey(HKEY_LOCAL_MACHINE, keyPath, s);
				int i;
				// Only values made of COM plus a number are kept, which also keeps the sort from
				// throwing.
				if(!string.IsNullOrEmpty(com) && com.StartsWith("COM", StringComparison.OrdinalIgnoreCase) && int.TryParse(com.Substring(3), out i))
					names.Add(com);
			}
			rKey.Close();
			string[] res = names.ToArray();
			System.Array.Sort(res, new ComparePortName());
			return res;
		}
		
		public static string[] GetParallelPortNames() 
		{
			using(RegistryKey rKey = Registry.LocalMachine.OpenSubKey("HARDWARE\\DEVICEMAP\\PARALLEL PORTS"))
			{
				if(rKey==null)
					return MappedPortNames("LPT");
				List<string> names = new List<string>();
				foreach(string s in rKey.GetValueNames()) 
				{
					String port = rKey.GetValue(s) as string;
					// The match is case-sensitive, and the name is cut from the first LPT onwards,
					// so a value ending in LPT1 yields LPT1.
					if(port != null && port.Contains("LPT")) 
					{
						String com = port.Substring(port.IndexOf("LPT"));
						int i;
						if(int.TryParse(com.Substring(3), out i))
							names.Add(com);
					}
				}
				string[] res = names.ToArray();
				System.Array.Sort(res, new ComparePortName());
				return res;
			}
		}
		
		public static System.IO.DriveType GetDriveType(string path)
		{
			try
			{
				// Relative paths give Unknown, a leading backslash (such as a UNC share path) is
				// taken as Network, and any exception gives Unknown as well.
				if(!System.IO.Path.IsPathRooted(path))
					return System.IO.DriveType.Unknown;
				else if(path.StartsWith("\\"))
					return System.IO.DriveType.Network;
				return new System.IO.DriveInfo(new System.IO.DirectoryInfo(path).Root.Name).DriveType;
			}
			catch
			{
				return System.IO.DriveType.Unknown;
			}
		}
	}
}
