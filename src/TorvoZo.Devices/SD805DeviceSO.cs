using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics.CodeAnalysis;

using TorvoZo.Common;
using TorvoZo.Common.Ticketing;
using TorvoZo.Communications;
using TorvoZo.Diagnostics;
using System.IO;

namespace TorvoZo.Devices {
	/// <summary>
	/// Service object for the SD805 serial ticket reader. It handles firmware and script file
	/// selection, auto-detection of the serial port, and capabilities.
	/// </summary>
	public class SD805DeviceSO : TicketReaderFamilyDeviceSO {
		#region Service Object Interface implementation #####################
		/// <summary>
		/// Creates a file filter representing possible data file names for loading in this device
		/// </summary>
		public override FileFilterCollection CreateFirmwareFileNameFilter() {
			FileFilterCollection filters = new FileFilterCollection();
			// In these patterns '?' stands for exactly one character: KD plus six characters for
			// firmware and bootloader, twelve characters for scripts.
			filters.Add(new FileFilter("SD805 firmware (KD*.o70)", "KD??????.o70"));
			filters.Add(new FileFilter("SD805 bootloader (KD*.b70)", "KD??????.b70"));
			filters.Add(new FileFilter("SD805 script (*.p70)", "????????????.p70"));
			return filters;
		}

		/// <summary>Determine if the given file is a valid SD805 firmware file that can be downloaded to this device</summary>
		public override bool IsFirmwareFileNameCorrect(string fileName) {
			bool isCorrect = false;

			string file = Path.GetFileName(fileName);
			// Only the prefix and ending are checked, not the name length. Scripts need no KD
			// prefix, and the dot before the extension is not required.
			if (file.StartsWith("KD", StringComparison.OrdinalIgnoreCase) && file.EndsWith("b70", StringComparison.OrdinalIgnoreCase)) {
				isCorrect = true;
			} else if (file.StartsWith("KD", StringComparison.OrdinalIgnoreCase) && file.EndsWith("o70", StringComparison.OrdinalIgnoreCase)) {
				isCorrect = true;
			} else if (file.EndsWith("p70", StringComparison.OrdinalIgnoreCase) ) {
				isCorrect = true;
			}
			return isCorrect;
		}

		/// <summary>Determine if the specified firmware file can be handled by this service object</summary>
		public override bool CanHandleFirmwareFile(string fileName) {
			return this.CanHandleFirmwareFileSD805(fileName);
		}

        /// <summary>
        /// Unlike IsFirmwareFileNameCorrect, no KD prefix is required. Scripts are accepted only
        /// when the bootloader version is known and at least 1.0.6.
        /// </summary>
        private bool CanHandleFirmwareFileSD805(string fileName) {
            bool isCorrect = false;
            string file = Path.GetFileName(fileName);
            if (file.EndsWith("b70", StringComparison.OrdinalIgnoreCase)) {
                isCorrect = true;
            } else if (file.EndsWith("o70", StringComparison.OrdinalIgnoreCase)) {
                isCorrect = true;
            } else if (file.EndsWith("p70", StringComparison.OrdinalIgnoreCase) 
                && ((_theDevice.BootloaderVersionInfo != null) && _theDevice.BootloaderVersionInfo.FwVersion >= new Version(1, 0, 6)
                    )) {
                isCorrect = true;
            } 
            return isCorrect;
        }

		/// <summary>
		/// Collect all firmware-files in the specified directory which are of the type appropriate to this type of device and
		/// create a matching <see cref="FirmwareUpdate"/> collection for them.
		/// </summary>
		public override Collection<FirmwareUpdate> CollectFirmwareUpdate(string directoryName, SearchOption searchOption) {
			#region check parameter and environment
			// An empty name also throws ArgumentNullException. A missing directory throws
			// ArgumentException.
			if (String.IsNullOrEmpty(directoryName)) {
				throw new ArgumentNullException("directoryName");
			}
			if (!Directory.Exists(directoryName)) {
				throw new ArgumentException("directoryName");
			}
			#endregion

			Collection<FirmwareUpdate> retVal = new Collection<FirmwareUpdate>();
            Collection<FirmwareUpdate> bootLoaderUpdates = new Collection<FirmwareUpdate>();
            if (_theDevice.BootloaderVersionInfo != null) {
                Version version = _theDevice.BootloaderVersionInfo.FwVersion;
                // The baseline passed on is raised by 9 in the minor part. For example, bootloader
                // 1.0.6 becomes 1.9.6.
                version = new Version(version.Major, version.Minor + 9, version.Build);
                bootLoaderUpdates = DeviceHelper.CollectFirmwareUpdate("SD805 Boot", "KD", "??????", ".b70", directoryName, searchOption, version);
            }
            Collection<FirmwareUpdate> applicationUpdates = new Collection<FirmwareUpdate>();
            if (_theDevice.ApplicationVersionInfo != null) {
                Version version = _theDevice.ApplicationVersionInfo.FwVersion;
                applicationUpdates = DeviceHelper.CollectFirmwareUpdate("SD805 Appl", "KD", "??????", ".o70", directoryName, searchOption, version);
            }
            Collection<FirmwareUpdate> scriptUpdates = new Collection<FirmwareUpdate>();
            // Same 1.0.6 threshold as CanHandleFirmwareFileSD805. Without a known bootloader
            // version no scripts are collected.
            if ((_theDevice.BootloaderVersionInfo != null) && _theDevice.BootloaderVersionInfo.FwVersion >= new Version(1, 0, 6)) {
                // Used when the device reports no script package version.
                Version version = new Version(0, 0, 0);
                if (_theDevice.ScriptPackageVersionInfo != null) {
                    version = _theDevice.ScriptPackageVersionInfo.FwVersion;
                }
                // Script names are matched without the KD prefix.
                scriptUpdates = DeviceHelper.CollectFirmwareUpdate("SD805 Script", "??????", "??????", ".p70", directoryName, searchOption, version);
            }

            // The result lists bootloader updates first, then application, then scripts.
            foreach (FirmwareUpdate item in bootLoaderUpdates) {
                retVal.Add(item);
            }
            foreach (FirmwareUpdate item in applicationUpdates) {
                retVal.Add(item);
            }
            foreach (FirmwareUpdate item in scriptUpdates) {
                retVal.Add(item);
            }
            return retVal;
		}

		/// <summary>
		/// Check the firmware version of the given update files against the devices actual version.
		/// </summary>
		/// <param name="directoryName">Directory to search in for update file candidates.</param>
		/// <param name="searchOption">Recurse or only top directory</param>
		/// <param name="useDirectoryVersion">Use version from directory name if no version info can be found in file</param>
		/// <returns>Possible firmware updates for this device</returns>
		public override Collection<FirmwareUpdate> CheckFirmwareUpdate(string directoryName, SearchOption searchOption, bool useDirectoryVersion) {
			return this.CheckFirmwareUpdateSD80x(directoryName, searchOption, useDirectoryVersion);
		}
		#endregion

		#region internal parts ##############################################
		// construct and init ################################################
		/// <summary>device-specific constructor that is not possible due to lack
		/// of diting an instance of class DeviceConfig</summary>
		protected SD805DeviceSO () {
		}

		/// <summary>device-specific SO implementation</summary>
		public SD805DeviceSO (Communication comm) {
                // _theDevice must exist before the next line, which takes its Bll4Device.
                _theDevice = new SD805(comm);
		    _bll4DataCarrierAccess = new Bll4DataCarrierAccess(_theDevice.Bll4Device);
		}

		// easy ticket device access ##########################################
		private SD805Config MyActiveConfig {
			get {
				return (SD805Config)ActiveConfig;
			}
		}

		// device connected for the first time ################################
		protected override void OnDeviceInitialized() {
			base.OnDeviceInitialized();
		}

		// device connected ###################################################
		protected override void OnDeviceConnected() {
			Trace.Write("SD805DeviceSO.OnDeviceConnected() entered", TraceLevel.Verbose, "SD805", "CDL");

			// base implementation
			base.OnDeviceConnected();

			DeviceState state = _theDevice.DeviceState;

			Trace.Write("SD805DeviceSO.OnDeviceConnected() finished", TraceLevel.Verbose, "SD805", "CDL");
		}

		// establish device connection ########################################
		/// <summary>Checks device communication for validity</summary>
		/// <returns>
		/// True if a communication is given, otherwise false
		/// </returns>
		public override bool IsValidDeviceComm(Communication comm) {
			// Any non-null communication is accepted. No check is made on its type.
			return comm != null;
		}
		protected override void BaseDeviceConnect() {
			Trace.Write("SD805DeviceSO.BaseDeviceConnect() entered", TraceLevel.Verbose, "SD805", "CDL");

			SerialProperties prop = _theDevice.InnermostCommunication.GetProperties() as SerialProperties;
			if (prop != null) {
				// Detection runs only for serial communications whose port is "(auto)". If
				// detection finds nothing, the port stays "(auto)" and Connect is still attempted.
				if (prop.PortName.Equals("(auto)", StringComparison.OrdinalIgnoreCase)) {
					string port = DeviceDetector.DetectSD805DevicePort();
					if (!String.IsNullOrEmpty(port)) {
						prop.PortName = port;
						// The detected port must be applied before Connect below so that the
						// connection uses it.
						_theDevice.Communication.InnerCommunication.ApplyProperties(prop);
					}
				}
			}
			
			_theDevice.Connect();

			// Reached only if Connect returns without throwing.
			OnDeviceConnected();

			Trace.Write("SD805DeviceSO.BaseDeviceConnect() finished", TraceLevel.Verbose, "SD805", "CDL");
		}

		// device config: get, set, apply, clone ##############################
		protected override void ApplyConfig(DeviceConfig config) {
			if (config == null) {
				throw new ArgumentNullException("config", "config must not be a null instance");
			}
			SD805Config mobConfig = config as SD805Config;
			// Type check only. Applying the settings is left to the base class.
			if (mobConfig == null) {
				throw new ArgumentException("Specified configuration must be of type SD805Config", "config");
			}
			base.ApplyConfig(config);
		}

		// device capabilities ################################################
		protected override DeviceCapabilities CreateDeviceCapabilities() {
			DeviceCapabilities result = new DeviceCapabilities();
			// A device that is not alive or is in Download state gets an empty capabilities
			// object.
			if (_theDevice.IsAlive() && (_theDevice.DeviceState != DeviceState.Download)) {
				// ticket production: print 'n feed & print 'n cut
				result.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.Receipt);
				result.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.Receipt);
				// ticket reading: read ticket, optional fetch card
				result.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.Receipt);
				result.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.Receipt);
				
				List<TicketPosition> lTicketPos = new List<TicketPosition>();
				// Manual is the only feed position offered.
				lTicketPos.Add(TicketPosition.Manual);
				result.TicketFeedPositions = lTicketPos;
				DeviceEquipment equipment = DeviceEquipment.None;
				equipment |= DeviceEquipment.KeycardReader;
				result.Equipment = equipment;
			}
			return result;
		}
		#endregion
	}
}
