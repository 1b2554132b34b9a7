/*
 * Keeps a process-wide, lock-guarded list of IDeviceFactory instances and builds a Device from a
 * DeviceConfig. It asks each registered factory in registration order until one returns a non-null
 * device. If none does, it throws a DeviceException with DeviceNoFactory.
 */
using System;
using System.Collections.ObjectModel;
using System.Collections.Generic;

namespace TorvoZo.Devices
{
	public sealed class DeviceFactory
	{
		#region Declarations
		/// <summary>
		/// Registration order is query order, so an earlier factory that accepts a config wins over
		/// later ones.
		/// </summary>
		static Collection<IDeviceFactory> _factories = new Collection<IDeviceFactory>();
		static Dictionary<Type, IDeviceFactory> _factories2 = new Dictionary<Type, IDeviceFactory>();
		/// <summary>
		/// Every read and write of _factories happens inside a lock on this object, so registration
		/// and creation can run on different threads.
		/// </summary>
		static Synchronizer _factoriesSynchronizer = new Synchronizer();
		#endregion

		#region Constructor
		/// <summary>
		/// Private, so the class is used only through its static members.
		/// </summary>
		private DeviceFactory() { }
		#endregion

		#region Publik methods
		public static Device CreateDevice( DeviceConfig deviceConfig )
		{
			Device device = null;

			lock (_factoriesSynchronizer)
			{
				foreach (IDeviceFactory factory in _factories)
				{
					Device device2 = factory.CreateDevice( deviceConfig );
					if (device2 != null)
					{
						device = device2;
						break;
					}
				}
			}

			if (device == null)
			{
				throw new DeviceException( DeviceErrorCode.DeviceNoFactory, "No device-factory found for device type" + deviceConfig.GetType().ToString() );
			}

			return device;
		}

		/// <summary>
		/// Same search as the one-argument overload, but forwards autoInitialize to each factory.
		/// </summary>
		public static Device CreateDevice( DeviceConfig deviceConfig, bool autoInitialize )
		{
			Device device = null;

			lock (_factoriesSynchronizer)
			{
				foreach (IDeviceFactory factory in _factories)
				{
					Device device2 = factory.CreateDevice( deviceConfig, autoInitialize );
					if (device2 != null)
					{
						device = device2;
						break;
					}
				}
			}

			if (device == null)
			{
				throw new DeviceException( DeviceErrorCode.DeviceNoFactory, "No device-factory found for device type" + deviceConfig.GetType().ToString() );
			}

			return device;
		}

		/// <summary>
		/// Adding a factory that is already in the list is ignored, so each instance is queried at
		/// most once per CreateDevice call.
		/// </summary>
		public static void RegisterFactory( IDeviceFactory factory )
		{
			if (factory == null)
			{
				throw new ArgumentNullException( "factory" );
			}

			lock (_factoriesSynchronizer)
			{
				if (!_factories.Contains( factory ))
				{
					_factories.Add( factory );
				}
			}
		}

		/// <summary>
		/// Removing a factory that is not registered does nothing.
		/// </summary>
		public static void UnregisterFactory( IDeviceFactory factory )
		{
			if (factory == null)
			{
				throw new ArgumentNullException( "factory" );
			}

			lock (_factoriesSynchronizer)
			{
				if (_factories.Contains( factory ))
				{
					_factories.Remove( factory );
				}
			}
		}
		#endregion
	}
}
