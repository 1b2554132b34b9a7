using System;
using System.Text;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Represents information about component serial number.
	/// </summary>
	public class SerialNumberInfo
	{
		#region Constructors
		/// <summary>
		/// Constructor to create instance.
		/// </summary>
		public SerialNumberInfo() 
		{
		}
		/// <summary>
		/// Constructor to create instance.
		/// </summary>
		/// <param name="deviceType">The device type.</param>
		/// <param name="componentCategory">The component category.</param>
		/// <param name="serialNumber">The serial number.</param>
		public SerialNumberInfo(string deviceType, string componentCategory, string serialNumber) 
		{
			// All three values must be non-null. An empty serial number is accepted here.
			if (deviceType == null)
			{
				throw new ArgumentNullException("deviceType");
			}
			if (componentCategory == null)
			{
				throw new ArgumentNullException("componentCategory");
			}
			if (serialNumber == null)
			{
				throw new ArgumentNullException("serialNumber");
			}
			this.DeviceType = deviceType;
			this.ComponentCategory = componentCategory;
			this.SerialNumber = serialNumber;
		}
		#endregion

		#region Public properties
		/// <summary>
		/// Gets the device type.
		/// </summary>
		public string DeviceType { get; private set; }

		/// <summary>
		/// Gets the component category.
		/// </summary>
		public string ComponentCategory { get; private set; }

		/// <summary>
		/// Gets the serial number.
		/// </summary>
		public string SerialNumber { get; private set; }
		#endregion

		#region Public methods
		/// <summary>
		/// A string representation of the instance.
		/// </summary>
		/// <returns>A string.</returns>
		public override string ToString()
		{
			// The parameterless constructor leaves every property null, so each part is checked.
			// Example: "MobileReader.Gate - RFID - 0042".
			StringBuilder sb = new StringBuilder();
			if (this.DeviceType != null)
			{
				sb.Append(this.DeviceType);
				sb.Append(" - ");
			}
			if (this.ComponentCategory != null)
			{
				sb.Append(this.ComponentCategory);
				sb.Append(" - ");
			}
			if (this.SerialNumber != null)
			{
				sb.Append(this.SerialNumber);
			}
			return sb.ToString();
		}
		#endregion
	}
}
