/*
 * Locates USB devices by driver interface GUID plus vendor and product ID. On Windows, SetupAPI
 * lists the present interfaces of the GUID's class. GetDevicePath fetches each interface's path,
 * which must contain the vid/pid text and split on '#' into four parts, the third becoming the
 * device ID. Elsewhere the devices and their paths come from PortMap. FindUSBDevice narrows the
 * result to one device ID; the resulting objects only hold these values.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace SelraLia
{
	public class USBDevInfo
	{
		// device info api declarations
		protected const int DIGCF_PRESENT = 0x00000002;
		protected const int DIGCF_ALLCLASSES = 0x00000004;
		protected const int DIGCF_DEVICEINTERFACE = 0x00000010;
		[DllImport( "setupapi.dll", SetLastError=true )]
		protected static extern IntPtr SetupDiGetClassDevs( ref Guid gClass, [MarshalAs( UnmanagedType.LPStr )] string strEnumerator, IntPtr hParent, uint nFlags );
		[DllImport( "setupapi.dll", SetLastError=true )]
		protected static extern int SetupDiDestroyDeviceInfoList( IntPtr lpInfoSet );
		[DllImport( "setupapi.dll", SetLastError=true )]
		protected static extern bool SetupDiEnumDeviceInterfaces( IntPtr lpDeviceInfoSet, uint nDeviceInfoData, ref Guid gClass, uint nIndex, ref DeviceInterfaceData oInterfaceData );
		[DllImport( "setupapi.dll", SetLastError=true )]
		protected static extern bool SetupDiGetDeviceInterfaceDetail( IntPtr lpDeviceInfoSet, ref DeviceInterfaceData oInterfaceData, IntPtr lpDeviceInterfaceDetailData, uint nDeviceInterfaceDetailDataSize, ref uint nRequiredSize, IntPtr lpDeviceInfoData );
		[DllImport( "setupapi.dll", SetLastError=true )]
		protected static extern bool SetupDiGetDeviceInterfaceDetail( IntPtr lpDeviceInfoSet, ref DeviceInterfaceData oInterfaceData, ref DeviceInterfaceDetailData oDetailData, uint nDeviceInterfaceDetailDataSize, ref uint nRequiredSize, IntPtr lpDeviceInfoData );
		// declarations for device info api
		[StructLayout( LayoutKind.Sequential, Pack=1 )]
		protected struct DeviceInterfaceData
		{
			public int Size;
			public Guid InterfaceClassGuid;
			public int Flags;
			public IntPtr Reserved;
		}
		/// <summary>
		/// Marshalled for the ANSI form of the call, as neither the import nor this struct names a
		/// CharSet; DevicePath is an inline buffer of 256 characters.
		/// </summary>
		[StructLayout( LayoutKind.Sequential, Pack=1 )]
		public struct DeviceInterfaceDetailData
		{
			public int Size;
			[MarshalAs( UnmanagedType.ByValTStr, SizeConst=256 )]
			public string DevicePath;
		}
		
		// Returns the driver interface guid for the device:
		// the WinUSB driver on Windows 7 and higher, the MPUSB driver on older systems.
		public static Guid GetTorvoZoDriverGuid()
		{
			OperatingSystem os = Environment.OSVersion;
			// Version 6.1 and up takes the first guid and 10.0 counts through Major > 6, while 6.0
			// and below get the second.
			if ( os.Version.Major > 6 || 
				(os.Version.Major == 6 && os.Version.Minor > 0) )
			{
				// Windows 7 and higher guid from Winusb.inf
				return new Guid( 0x51b65163, 0x290c, 0x4bcd, 0xbf, 0xf9, 0x08, 0xe9, 0x3c, 0xa9, 0x9a, 0xdb );
			}
			else
			{
				// Older systems guid for MPUSB driver
				return new Guid( 0xcb77e7c6, 0x025a, 0x41f0, 0x97, 0x82, 0x32, 0xb2, 0x8f, 0xb2, 0x0e, 0x35 );
			}
		}
		
		public static Guid GetUSBPrintDriverGuid()
		{
			// {28D78FAD-5A12-11D1-AE5B-0000F803A8C2}
			return new Guid( 0x28d78fad, 0x5a12, 0x11d1, 0xae, 0x5b, 0x0, 0x0, 0xf8, 0x3, 0xa8, 0xc2 );
		}
		
		private ushort _vendorId;
		private ushort _productId;
		private Guid _driverGuid;
		private string _deviceId;
		
		private string _devicePath;
		
		/// <summary>
		/// An instance only carries the values FindUSBDevices found; nothing here opens the device.
		/// </summary>
		public USBDevInfo(Guid driverGuid, ushort vendorID, ushort productID,
		                  string deviceId, string devicePath)
		{
			_driverGuid=driverGuid;
			_vendorId = vendorID;
			_productId = productID;
			_deviceId = deviceId;
			_devicePath = devicePath;
		}
		
		public Guid DriverGuid{get{return _driverGuid;}}
		public ushort VendorId{get{return _vendorId;}}
		public ushort ProductId{get{return _productId;}}
		public string DeviceId{get{return _deviceId;}}
		public string DevicePath{get{return _devicePath;}}

		// Used to locate a specific device, using the Guid of a driver to narrow the scope.
		public static USBDevInfo FindUSBDevice(Guid driverGuid, ushort vendorId, ushort productId, string deviceId)
		{
			USBDevInfo[] devs = FindUSBDevices(driverGuid, vendorId, productId);
			foreach(USBDevInfo info in devs)
			{
				// Device IDs match ignoring case; the first match wins, and null means no device
				// with this vendor and product ID has that ID.
				if(string.Compare(info.DeviceId, deviceId, true)==0)
					return info;
			}
			
			return null;
		}

		public static USBDevInfo[] FindUSBDevices(Guid driverGuid, ushort vendorId, ushort productId)
		{
			// Lowercase hex, four digits each: vendor 0x1234 and product 0xA give
			// vid_1234&pid_000a. The IndexOf check below is case-sensitive, so only paths carrying
			// this lowercase form match.
			string sVIDPID = String.Format( "vid_{0:x4}&pid_{1:x4}", vendorId, productId );
			List<USBDevInfo> devs = new List<USBDevInfo>();
			// No setupapi off Windows: the devices present are those that the port settings place
			// on this machine (TorvoZo.Communications.PortMap), their path where they answer.
			if ( Environment.OSVersion.Platform != PlatformID.Win32NT )
			{
				// Each id from PortMap becomes a device whose path is what PortMap.Resolve returns
				// for that id.
				foreach ( string id in TorvoZo.Communications.PortMap.UsbDevices( vendorId, productId ) )
					devs.Add( new USBDevInfo( driverGuid, vendorId, productId, id, TorvoZo.Communications.PortMap.Resolve( id ) ) );
				return devs.ToArray();
			}
			// Present devices exposing an interface of the driver's class.
			IntPtr hInfoSet = SetupDiGetClassDevs( ref driverGuid, null, IntPtr.Zero, (uint)( DIGCF_PRESENT | DIGCF_DEVICEINTERFACE ) );
			try
			{
				DeviceInterfaceData oInterface = new DeviceInterfaceData();
				// SetupAPI needs the struct size filled in before the call.
				oInterface.Size = Marshal.SizeOf( oInterface );
				// Interfaces are read by index until the call returns false, which ends the loop
				// after the last one.
				for ( int nIndex = 0;
				         SetupDiEnumDeviceInterfaces( hInfoSet, 0, ref driverGuid, (uint)nIndex, ref oInterface );
				         nIndex++ )
				{
					string devPath = GetDevicePath( hInfoSet, ref oInterface );
					// check if the vendor id and product id are correct
					if ( devPath.IndexOf( sVIDPID ) >= 0)
					{
						// A path of the form prefix#vid_...&pid_...#id#{class} splits into exactly
						// four parts; any other shape is skipped.
						string[] arrParts = devPath.Split( '#' );
						// expected entries in the array:
						// [2] = device id
						if ( arrParts.Length == 4 )
						{
							devs.Add(new USBDevInfo(driverGuid, vendorId, productId,
							                        arrParts[ 2 ], devPath));
						}
					}
				}
			}
			catch ( Exception ex )
			{
				throw ex;
			}
			finally
 			{
				// The list is destroyed even if enumeration throws.
				SetupDiDestroyDeviceInfoList( hInfoSet );
			}
			return devs.ToArray();
		}

		// retrieves the details of a device
		private static string GetDevicePath( IntPtr hInfoSet, ref DeviceInterfaceData oInterface )
		{
			string sDevicePath = null;
			uint nSize = 0;
			// The first call passes no buffer, fails as expected and reports the required size in
			// nSize; the second fills oDetail. If the steps go any other way, the method returns
			// null.
			if ( !SetupDiGetDeviceInterfaceDetail( hInfoSet, ref oInterface, IntPtr.Zero, 0, ref nSize, IntPtr.Zero ) )
			{
				DeviceInterfaceDetailData oDetail = new DeviceInterfaceDetailData();
				// Size is the native header size the API checks, which differs by bitness: 8 in a
				// 64-bit process, 5 in a 32-bit one.
				oDetail.Size = (( IntPtr.Size == 8 ) ? 8 : 5);
				if ( SetupDiGetDeviceInterfaceDetail( hInfoSet, ref oInterface, ref oDetail, nSize, ref nSize, IntPtr.Zero ) )
					sDevicePath = oDetail.DevicePath;
			}
			return sDevicePath;
		}
	}
}
