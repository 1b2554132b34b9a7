namespace TorvoZo.Devices
{
	/// <summary>
	/// State of the three input ports of a key detector.
	/// </summary>
	public class InputPortStatus
	{
		#region construction
		public InputPortStatus()
		{
		}

		/// <summary>
		/// Creates the status from the input status byte of the key detector. A cleared bit means the port is set.
		/// </summary>
		/// <param name="kdInputStatus">The input status byte.</param>
		public InputPortStatus(byte kdInputStatus)
		{
			// Bits are active-low and map in reverse: bit 0 is Port3, bit 1 is Port2, bit 2 is
			// Port1. For example, 0x06 sets only Port3; higher bits are ignored.
			if ((kdInputStatus & 0x01) == 0)
			{
				Port3 = true;
			}
			if ((kdInputStatus & 0x02) == 0)
			{
				Port2 = true;
			}
			if ((kdInputStatus & 0x04) == 0)
			{
				Port1 = true;
			}
		}

		public InputPortStatus(bool port1, bool port2, bool port3)
		{
			Port1 = port1;
			Port2 = port2;
			Port3 = port3;
		}
		#endregion

		#region properties
		public bool Port1 { get; set; }

		public bool Port2 { get; set; }

		public bool Port3 { get; set; }
		#endregion

		public override string ToString()
		{
			// The ports are listed in order 1 / 2 / 3, for example "True / False / True".
			return Port1.ToString() + " / " + Port2.ToString() + " / " + Port3.ToString();
		}
	}
}
