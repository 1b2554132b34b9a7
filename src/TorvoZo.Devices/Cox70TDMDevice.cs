/*
 * OPOS device wrapper that works with the Cox70TDM types: the config constructor adopts the given
 * config and its name, and CreateServiceObject builds a Cox70TDMDeviceSO from the primary
 * communication.
 */
using System;


namespace TorvoZo.Devices
{
	public class Cox70TDMDevice : OposDevice
	{
		public Cox70TDMDevice()
		{
		}


		public Cox70TDMDevice(Cox70TDMConfig config)
		{
			if (config == null)
			{
				throw new ArgumentNullException("config");
			}

			this.Configuration = config;
			this.Name = config.Name;
		}


		#region overrides
		protected override DeviceConfig  CreateDefaultConfig()
		{
			return new Cox70TDMConfig();
		}


		public override DeviceSO CreateServiceObject(TorvoZo.Communications.Communication primaryComm, TorvoZo.Communications.Communication secondaryComm)
		{
			return new Cox70TDMDeviceSO(primaryComm);
		}
		#endregion
	}
}
