/*
 * Service object for an SD705 ticket reader that wraps an SD705 device and a Bll4 data carrier
 * access built on that device. It recognises firmware files named KX…o70, and it collects and
 * filters firmware updates from a directory. Before connecting, it replaces an "(auto)" serial
 * port with a detected one. It accepts only SD705Config configurations and reports capabilities
 * only while the device is alive and not downloading.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Collections.ObjectModel;

using TorvoZo.Communications;
using TorvoZo.Diagnostics;
using TorvoZo.Common.Ticketing;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Specialized DeviceSO for dealing with a SD705 ticket reader.
	/// There is no public constructor. Instead the device creates instances of this class by itself.
	/// </summary>
	public class SD705DeviceSO : TicketReaderFamilyDeviceSO
		{
		public override FileFilterCollection CreateFirmwareFileNameFilter()
			{
			FileFilterCollection filter = new FileFilterCollection();
			// The ?????? mask admits exactly six characters between KX and .o70, which is stricter
			// than IsFirmwareFileNameCorrect.
			filter.Add(new FileFilter("SD705 firmware (KX*.o70)", "KX??????.o70"));
			return filter;
			}

		public override bool IsFirmwareFileNameCorrect(string fileName)
			{
			bool nameIsCorrect = false;
			string justFileName = Path.GetFileName(fileName);
			// Only the prefix and suffix are checked, ignoring case. For example, "kxabc.o70"
			// passes, and so does "KXfoo70", which ends in o70 without a dot.
			if (justFileName.StartsWith("KX", StringComparison.OrdinalIgnoreCase) && justFileName.EndsWith("o70", StringComparison.OrdinalIgnoreCase))
				{
				nameIsCorrect = true;
				}
			return nameIsCorrect;
			}

		public override bool CanHandleFirmwareFile(string fileName)
			{
			// Returns true for any name and does not apply the KX/o70 check.
			return true;
			}

		public override Collection<FirmwareUpdate> CollectFirmwareUpdate(string directoryName, SearchOption searchOption)
			{
			// Null or empty names and missing directories are rejected before the search. The KX
			// prefix, six-character mask, .o70 extension and the device Version are then handed to
			// DeviceHelper.
			if (string.IsNullOrEmpty(directoryName))
				{
				throw new ArgumentNullException("directoryName");
				}
			if (! Directory.Exists(directoryName))
				{
				throw new ArgumentException("directoryName");
				}
			Collection<FirmwareUpdate> updates = DeviceHelper.CollectFirmwareUpdate("SD705", "KX", "??????", ".o70", directoryName, searchOption, Version);
			return updates;
			}

		public override Collection<FirmwareUpdate> CheckFirmwareUpdate (string directory, SearchOption searchOption, bool useDirectoryVersion)
			{
			Collection<FirmwareUpdate> updates = new Collection<FirmwareUpdate>();
			// Directory validation happens inside CollectFirmwareUpdate, so its exceptions surface
			// here too.
			Collection<FirmwareUpdate> filesFound = CollectFirmwareUpdate(directory, searchOption);
			updates = DeviceHelper.FilterFirmwareUpdates(filesFound, useDirectoryVersion);
			return updates;
			}

		#region construction
		protected SD705DeviceSO () : base () {}

		public SD705DeviceSO (Communication comm)
			{
			// The data carrier access is bound to the new device's Bll4Device, so the device must
			// be created first.
			_theDevice = new SD705 (comm);
			_bll4DataCarrierAccess = new Bll4DataCarrierAccess(_theDevice.Bll4Device);
			}
		#endregion construction

        #region properties

        private SD705Config MyActiveConfig
        {
            // A direct cast, so a non-SD705Config active configuration throws
            // InvalidCastException.
            get { return (SD705Config)ActiveConfig; }
        }

        #endregion properties

        #region methods
        /// <summary>
		/// Method is called after successful physical connection to the device (is
		/// called from DeviceBase.Init()-method to set-up device-specific
		/// valus of this SO, e.g. I/O buffers, etc...
		/// </summary>
		protected override void OnDeviceInitialized ()
			{
			base.OnDeviceInitialized();
			}
		#endregion methods

        #region protected methods
        
		public override bool IsValidDeviceComm(Communication comm)
			{
			// Any non-null communication is accepted, and its type is not checked.
			return (comm != null);
			}

		protected override void BaseDeviceConnect()
			{
			Trace.Write ("SD705DeviceSO.BaseDeviceConnect() entered", TraceLevel.Debug, "SD705", "CDL");

			SerialProperties serialPort = _theDevice.InnermostCommunication.GetProperties () as SerialProperties;
			// "(auto)" is matched ignoring case, and only for serial properties. Other
			// communications connect as configured.
			if (serialPort != null && serialPort.PortName.Equals("(auto)", StringComparison.OrdinalIgnoreCase))
				{
				string portName = DeviceDetector.DetectSD705DevicePort();
				// If detection finds no port, the "(auto)" name stays and Connect proceeds with
				// it.
				if (! string.IsNullOrEmpty(portName))
					{
					serialPort.PortName = portName;
					// The properties are written back before Connect so that the detected port is
					// used.
					_theDevice.Communication.InnerCommunication.ApplyProperties (serialPort);
					}
				}

			_theDevice.Connect ();
            // Runs only after Connect returns. An exception from Connect skips it and the closing
            // trace.
            OnDeviceConnected ();
			Trace.Write ("SD705DeviceSO.BaseDeviceConnect() finished", TraceLevel.Debug, "SD705", "CDL");
			}

		protected override void ApplyConfig(DeviceConfig config)
            {
			if (config == null)
				throw new ArgumentNullException ("config", "config must not be a null instance");
			// The type check runs before base.ApplyConfig, so a wrong config type throws before
			// the base method is reached.
			SD705Config sd705Config = config as SD705Config;
			if (sd705Config == null)
				throw new ArgumentException ("Specified configuration must be of type SD705Config", "config");

			base.ApplyConfig (config);
            }

        protected override DeviceCapabilities CreateDeviceCapabilities()
        {
            DeviceCapabilities cap = new DeviceCapabilities();

			// Only allow the detection of the device, if the firmware is the correct one.
            if (_theDevice.IsAlive() && (_theDevice.DeviceState != TorvoZo.Devices.DeviceState.Download))
            {
                cap.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.MagneticCard);
                cap.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.KeyTicket);

                cap.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.MagneticCard);
                cap.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.KeyTicket);

                List<TicketPosition> trays = new List<TicketPosition>();
                // Manual is the only feed position offered.
                trays.Add(TicketPosition.Manual);
                cap.TicketFeedPositions = trays;

                DeviceEquipment equip = DeviceEquipment.None;            

                // Equipment starts at None, and KeycardReader is the only flag added.
                equip |= DeviceEquipment.KeycardReader;

                cap.Equipment = equip; 
            }
            return cap;
        }

        #endregion methods
		}
	}
