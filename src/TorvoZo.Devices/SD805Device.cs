using System;
using System.Diagnostics.CodeAnalysis;
using TorvoZo.Communications;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Device wrapper driven by an SD805Config; it creates its service object and rejects any other
	/// service object type on attach and detach.
	/// </summary>
	public class SD805Device : TicketReaderFamilyDevice, ISD805Device
	{
		#region construction
		public SD805Device ()
		{}

		/// <summary>
		/// The config must not be null; its Name becomes the device name.
		/// </summary>
		public SD805Device(SD805Config config)
		{
			if (config == null)
				throw new ArgumentNullException("config");

			Configuration = config;

			Name = config.Name;
		}
		#endregion construction

		#region methods
		/// <summary>
		/// The device can create instances of the correct deviceSO type for itself.
		/// </summary>
		/// <param name="primaryComm">CommOne which the SO can use to communicate with the device (must match with the deviceSO type).</param>
		/// <param name="secondaryComm">CommTwo which the SO can use (depending of the deviceSO type) for the communication.</param>
		/// <returns>Instance of a deviceSO class.</returns>
		public override DeviceSO CreateServiceObject(Communication primaryComm, Communication secondaryComm)
		{
			return new SD805DeviceSO(primaryComm);
		}

		private SD805DeviceSO SO
		{
			// The cast throws InvalidCastException if DeviceSO holds another type; it returns null
			// while no service object is attached.
			get { return (SD805DeviceSO) DeviceSO; }
		}

		/// <summary>
		/// Used when no configuration is passed in.
		/// </summary>
		protected override DeviceConfig CreateDefaultConfig()
		{
			return new SD805Config();
		}

		#region IDisposable methods
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (! Disposed)
				{
				}
			}
			finally
			{
				// we must call base class dispose to release resources
				base.Dispose(disposing);
			}
		}
		#endregion IDisposable methods
		#endregion methods

		#region event handler methods

		[SuppressMessage("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
		protected override void OnDeviceAttach(TorvoZo.Devices.DeviceSO deviceSO)
		{
			if (deviceSO == null)
				throw new ArgumentNullException("deviceSO");

			// The type is checked before base.OnDeviceAttach runs, so a wrong service object is
			// never attached.
			if (! (deviceSO is SD805DeviceSO) )
				throw new ArgumentException ("Wrong device type, must be of type SD805DeviceSO", "deviceSO");

			base.OnDeviceAttach (deviceSO);

			SD805DeviceSO so = (SD805DeviceSO)deviceSO;
			}

		[SuppressMessage("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
		protected override void OnDeviceDetach(DeviceSO deviceSO)
		{
			if (deviceSO == null)
				throw new ArgumentNullException("deviceSO");

			// Checked before base.OnDeviceDetach runs, matching the attach path.
			if (! (deviceSO is SD805DeviceSO) )
				throw new ArgumentException ("Wrong device type, must be of type SD805DeviceSO", "deviceSO");

			SD805DeviceSO so = (SD805DeviceSO)deviceSO;
			base.OnDeviceDetach (deviceSO);
		}

		protected override void OnDeviceClaimed(DeviceClaimOptions options)
			{
			base.OnDeviceClaimed (options);
			}

		protected override void OnDeviceReleased ()
			{
			base.OnDeviceReleased ();
			}

		#endregion
		}
	}
