using System;
using System.Diagnostics.CodeAnalysis;

using TorvoZo.Common;
using TorvoZo.Common.Ticketing;
using TorvoZo.Communications;
using TorvoZo.Diagnostics;

namespace TorvoZo.Devices{
	/// <summary>
	/// Mobile gate reader device. It exposes the battery state from its service object.
	/// </summary>
	public class MobileReaderGateDevice : TicketReaderFamilyDevice, IMobileReaderGateDevice {
		#region construct and init ########################################

		public MobileReaderGateDevice()
		: base() {
		}

		/// <summary>
		/// Name is copied from the config once, here.
		/// </summary>
		public MobileReaderGateDevice(MobileReaderGateConfig config)
		: base() {
			if (config == null)
				throw new ArgumentNullException("config");
			this.Configuration = config;
			this.Name = config.Name;
		}

		/// <summary>
		/// Supplies the configuration used when none is given to the constructor.
		/// </summary>
		protected override DeviceConfig CreateDefaultConfig() {
			return new MobileReaderGateConfig();
		}

		#endregion

		#region IDisposable members ########################################

		protected override void Dispose(bool disposing) {
			try {
				if (!this.Disposed) {
					//dispose of the device-specific managed resources

				}
			} finally {
				// Runs even if device-specific disposal throws.
				base.Dispose(disposing);
			}
		}

		#endregion

		#region IDevice members ############################################

		/// <summary>
		/// Only the primary communication is used. secondaryComm is ignored.
		/// </summary>
		public override DeviceSO CreateServiceObject(Communication primaryComm, Communication secondaryComm) {
			return new MobileReaderGateDeviceSO(primaryComm);
		}

		#region Service Object Access

		/// <summary>get a reference to the service object casted to type and namespace appropriate for this device</summary>
		MobileReaderGateDeviceSO SO {
			// The cast throws InvalidCastException if another service object type is attached.
			// OnDeviceAttach rejects such types.
			get { return (MobileReaderGateDeviceSO)this.DeviceSO; }
		}

		/// <summary>Device implementation of IDevice, event dispatch; notifies the device
		/// that it has been registered to attach to a service object</summary>
		[SuppressMessage("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
		protected override void OnDeviceAttach(DeviceSO deviceSO) {
			if (deviceSO == null) {
				throw new ArgumentNullException("deviceSO");
			}
			// The type is checked before base attach, so a wrong service object is never attached.
			if (!(deviceSO is MobileReaderGateDeviceSO)) {
				throw new InvalidOperationException(
					"Wrong device type, must be of type 'MobileReaderGateDeviceSO'");
			}
			base.OnDeviceAttach (deviceSO);
			MobileReaderGateDeviceSO so = (MobileReaderGateDeviceSO)deviceSO;
		}

		/// <summary>Device implementation of IDevice, event dispatch; notifies the device
		/// that it has been registered to detach from a service object</summary>
		[SuppressMessage("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
		protected override void OnDeviceDetach(DeviceSO deviceSO) {
			if (deviceSO == null) {
				throw new ArgumentNullException("deviceSO");
			}
			// Validation runs before base detach, so a wrong type leaves the attachment untouched.
			if (!(deviceSO is MobileReaderGateDeviceSO)) {
				throw new InvalidOperationException(
					"Wrong device type, must be of type 'MobileReaderGateDeviceSO'");
			}
			MobileReaderGateDeviceSO so = (MobileReaderGateDeviceSO)deviceSO;
			base.OnDeviceDetach(deviceSO);
		}

		/// <summary>
		/// The device has been sucessfully claimed; notifies the device that
		/// it can safely assume having exclusive access to the device now.
		/// </summary>
		protected override void OnDeviceClaimed(DeviceClaimOptions options) {
			base.OnDeviceClaimed(options);
		}

		/// <summary>
		/// The device has been sucessfully released; notifies the device that
		/// it must not assume having exclusive access to the device anymore.
		/// </summary>
		protected override void OnDeviceReleased() {
			base.OnDeviceReleased();
		}

		#endregion
		#endregion

		#region IChargeable members ########################################

		///<summary>Show the charge state of the current battery pack: 255=external power connected, 254=no battery pack detected, 0-100=current battery's charge level, -1=unknown</summary>
		public int ChargeState {
			get {
				// Must run before SO is used. 254 and 255 are status codes, not charge levels
				// above 100.
				this.CheckInitialized();
				return this.SO.ChargeState;
			}
		}

		#endregion
	}
}
