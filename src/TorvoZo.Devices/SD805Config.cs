using System;

namespace TorvoZo.Devices

{
	/// <summary>
	/// This class describes the parameters for the instance of SD805.
	/// </summary>
	[Serializable]
	public class SD805Config : TicketReaderFamilyConfig
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="TorvoZo.Devices.SD805Config"/> class.
		/// </summary>
		public SD805Config()
			: base("SD805")
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="TorvoZo.Devices.SD805Config"/> class.
		/// </summary>
		/// <param name="name">Configuration name.</param>
		/// <param name="description">Some info about this configuration.</param>
		public SD805Config(string name, string description)
			: base (name, description)
		{
		}

	}
}
