using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.IO;
using System.Threading;

using TorvoZo.Communications;
using TorvoZo.Common.Ticketing;
using TorvoZo.Common.Time;
using TorvoZo.DataCarriers;
using TorvoZo.Diagnostics;


namespace TorvoZo.Devices {
	public class CoderLightDeviceSO : OposDeviceSO {
		/// <summary>
		/// This blocks construction without a communication object.
		/// </summary>
		private CoderLightDeviceSO() {}

		public CoderLightDeviceSO(Communication comm) {
			// The data-carrier access wraps this CoderLight's Bll4Device, so scanning and
			// configuration address the same sub-device.
			_theDevice = new CoderLight(comm);
			_bll4DataCarrierAccess = new Bll4DataCarrierAccess(
				_theDevice.Bll4Device);
		}//CTor

		protected override void BaseDeviceConnect() {
			Trace.Write(
				"CoderLightDeviceSO.BaseDeviceConnect() entered",
				TraceLevel.CallTrace, "CoderLight", "CDL");

			// check for auto detect
			SerialProperties serProps =
				_theDevice.InnermostCommunication.GetProperties() as
				SerialProperties;
			// Only serial connections configured as "(auto)", in any letter case, are detected. If
			// detection returns nothing, the port name stays "(auto)" and Connect is tried with
			// it.
			if((serProps != null) &&
				(serProps.PortName.Equals("(auto)",
				StringComparison.OrdinalIgnoreCase))) {
				string portFound = DeviceDetector.DetectCoderLightDevicePort();
				if(string.IsNullOrEmpty(portFound) == false) {
					serProps.PortName = portFound;
					_theDevice.Communication.ApplyProperties(serProps);
				}
			}

			// OnDeviceConnected is raised only after Connect returns, so an exception from Connect
			// skips it.
			_theDevice.Connect();
			OnDeviceConnected();

			Trace.Write(
				"CoderLightDeviceSO.BaseDeviceConnect() finished",
				TraceLevel.CallTrace, "CoderLight", "CDL");
		}//BaseDeviceConnect

		protected override void ApplyConfig(DeviceConfig config) {
			if(config == null) {
				throw new ArgumentNullException(
					"config",
					"config must not be a null instance");
			}

			CoderLightConfig devConfig = config as CoderLightConfig;
			if(devConfig == null) {
				throw new ArgumentException(
					"Specified configuration must be of type CoderLightConfig",
					"config");
			}//if

			Trace.Write(
				"CoderLightDeviceSO.ApplyConfig() entered",
				TraceLevel.CallTrace, "CoderLight", "CDL");

			// handle special case knkl in boot kernel mode
			if(_theDevice.DeviceState == DeviceState.Download) {
				// In boot kernel mode nothing is applied and no error is raised. The update
				// methods call ApplyConfig again after reconnecting.
				Trace.Write(
					"CoderLightDeviceSO.ApplyConfig() is in boot kernel mode!",
					TraceLevel.Warning, "CoderLight", "CDL");
				return;
			}//if

			try {
				// Base settings are applied first, then the config records are checked and written
				// to the sub-device.
				base.ApplyConfig(config);
				DeviceHelper.
					CheckAndUpdateConfigRecordCollection(
						devConfig, _theDevice.Bll4Device);

			}
			catch(Exception ex) {
				Trace.WriteException("Co460DeviceSO.ApplyConfig()", ex, "Co460", "CDL");
				// The exception is rethrown unchanged after tracing.
				throw;
			}//try-catch

			Trace.Write(
				"CoderLightDeviceSO.ApplyConfig() finished",
				TraceLevel.CallTrace, "CoderLight", "CDL");
		}//ApplyConfig

		protected override DeviceCapabilities CreateDeviceCapabilities() {
			DeviceCapabilities caps = new DeviceCapabilities();

			// A dead device, or one in Download state, gets empty capabilities.
			if(_theDevice.IsAlive() &&
				(_theDevice.DeviceState != DeviceState.Download)) {
				// Advertise functionality

				// In order to advertise "downloadability" the device must be in operational state
				// Thus terminal application should enter boot kernel (and boot application) on its own
				bool isTicketRegImplemented =
					_theDevice.Bll4Device.ApplicationVersionInfo != null;

				caps.AddDeviceFunctionality(
					DeviceFunction.ProduceTicket,
					TicketMediaType.Receipt);
				// Beyond paper, ticket functions and reader equipment are advertised only when the
				// sub-device reported application version info.
				if(isTicketRegImplemented) {
					caps.AddDeviceFunctionality(
						DeviceFunction.ProduceTicket,
						TicketMediaType.KeyTicket);
					caps.AddDeviceFunctionality(
						DeviceFunction.ProduceTicket,
						TicketMediaType.MagneticCard);
					caps.AddDeviceFunctionality(
						DeviceFunction.ProduceTicket,
						TicketMediaType.BarCode);
					caps.AddDeviceFunctionality(
						DeviceFunction.EraseTicket,
						TicketMediaType.KeyTicket);
					caps.AddDeviceFunctionality(
						DeviceFunction.ReadTicket,
						TicketMediaType.KeyTicket);
					caps.AddDeviceFunctionality(
						DeviceFunction.ReadTicket,
						TicketMediaType.MagneticCard);
					caps.AddDeviceFunctionality(
						DeviceFunction.ReadTicket,
						TicketMediaType.BarCode);
				}//if

				// Equipment
				DeviceEquipment eq = DeviceEquipment.None;
				eq |= DeviceEquipment.PrintHead;
				if(isTicketRegImplemented) {
					eq |= DeviceEquipment.KeycardReader;
					eq |= DeviceEquipment.SwatchReader;
				}//if
				caps.Equipment = eq;

				// Feed/Eject/Capture positions
				List<TicketPosition> tps = new List<TicketPosition>();
				// Tickets are fed only manually and ejected only at the front.
				tps.Add(TicketPosition.Manual);
				caps.TicketFeedPositions = tps;

				List<TicketPosition> tps2 = new List<TicketPosition>();
				tps2.Add(TicketPosition.Front);
				caps.TicketEjectPositions = tps2;
				caps.PrintingCaps = CreateTicketPrinterCapabilities();
			}//if

			return caps;
		}//CreateDeviceCapabilities

		protected override Bll4.ReadUnit AutoScan3(
			Bll4.ReadUnit readUnit, int scanTimeout) {
			// presentUnits collects the antennas with a carrier present, and activeUnit is the single antenna
			// reported to the caller.
			Bll4.ReadUnit activeUnit = Bll4.ReadUnit.None;
			Bll4.ReadUnit presentUnits = Bll4.ReadUnit.None;

			// check for data carrier presence.
			// Normally, it is not allowed that carriers are presented to two antennas
			// at the same time. But there may be rare cases, if a client applied
			// both data carriers (freeriders), that one starts integrating
			// while there is still another tag present on another antenna.
			// That should be no problem, because presence is checked on separate
			// cycles after first tag detection took place.

			DateTime dtScanStarted = DateTime.Now;
			// This polls every 33 ms until an enabled antenna sees a carrier or scanTimeout
			// expires. As a do-while it runs at least once, even for a zero timeout. If no carrier
			// is found, activeUnit stays None.
			do {
				if(((readUnit & Bll4.ReadUnit.ExternalAntenna) ==
					Bll4.ReadUnit.ExternalAntenna)) {
					if(_bll4DataCarrierAccess.
						IsDataCarrierPresent(Bll4.ReadUnit.ExternalAntenna)) {
						presentUnits |= Bll4.ReadUnit.ExternalAntenna;
					}//if
				}//if

				if(((readUnit & Bll4.ReadUnit.InternalAntenna) ==
					Bll4.ReadUnit.InternalAntenna)) {
					if(_bll4DataCarrierAccess.
						IsDataCarrierPresent(Bll4.ReadUnit.InternalAntenna)) {
						presentUnits |= Bll4.ReadUnit.InternalAntenna;
					}//if
				}//if
				if(presentUnits != Bll4.ReadUnit.None) {
					break;
				}//if
				else {
					Thread.Sleep(33);
				}//else
			} while(TimeHelper.IsTimeExpired(dtScanStarted, scanTimeout) == false);

			// check for ticket presence
			if(presentUnits != Bll4.ReadUnit.None) {
				// Since presentUnits only holds bits of enabled antennas, this branch means only the
				// external antenna is enabled. The next branch means only the internal one is
				// enabled, and the else branch means both are.
				if((((readUnit & Bll4.ReadUnit.InternalAntenna) == 0) &&
					((presentUnits & Bll4.ReadUnit.InternalAntenna) == 0)) &&
					(((readUnit & Bll4.ReadUnit.ExternalAntenna) != 0) &&
					((presentUnits & Bll4.ReadUnit.ExternalAntenna) != 0))) {
					// ext antenna enabled only; carrier detected externally only
					activeUnit = Bll4.ReadUnit.ExternalAntenna;
				}//if
				else if((((readUnit & Bll4.ReadUnit.InternalAntenna) != 0) &&
					((presentUnits & Bll4.ReadUnit.InternalAntenna) != 0)) &&
					(((readUnit & Bll4.ReadUnit.ExternalAntenna) == 0) &&
					((presentUnits & Bll4.ReadUnit.ExternalAntenna) == 0))) {
					// int antenna enabled only; carrier detected internally only
					bool tktDetected = false;
					// A carrier on the internal antenna alone is not enough. A ticket must be
					// inserted within 1500 ms, polled every 33 ms, or None is returned.
					DateTime dt = DateTime.Now;
					do {
						if(_theDevice.IsTicketInserted()) {
							tktDetected = true;
							break;
						}//if
						else {
							Thread.Sleep(33);
						}//else
					} while(TimeHelper.IsTimeExpired(dt, 1500) == false);

					activeUnit = (tktDetected ?
						Bll4.ReadUnit.InternalAntenna :
						Bll4.ReadUnit.None);
				}//if
				else {
					bool tktDetected = false;
					DateTime dt = DateTime.Now;
					do {
						if(_theDevice.IsTicketInserted()) {
							tktDetected = true;
							break;
						}//if
						else {
							Thread.Sleep(33);
						}//else
					} while(TimeHelper.IsTimeExpired(dt, 1500) == false);
					// With both antennas enabled an inserted ticket wins. A carrier seen
					// externally still yields InternalAntenna if a ticket is inserted within 1.5
					// s. Otherwise ExternalAntenna is returned, even if the carrier was seen
					// internally.
					activeUnit = (tktDetected ?
						Bll4.ReadUnit.InternalAntenna :
						Bll4.ReadUnit.ExternalAntenna);
				}//else
			}//if

			return activeUnit;
		}//AutoScan3

		public override List<Bll4ConfigRecord> GetConfigRecords() {
			return Bll4.GetConfigRecordsFromBll4Device(_theDevice.Bll4Device);
		}//GetConfigRecords

		public override void SetConfigRecords(
			List<Bll4ConfigRecord> configRecords) {
			Bll4.
			SetConfigRecordsToBll4Device(_theDevice.Bll4Device, configRecords);
		}//SetConfigRecords

		public override void ClearConfigRecords() {
			_theDevice.Bll4Device.ClearConfigRecords();
		}//ClearConfigRecords

		public override bool IsWirelessConnection() {
			return false;
		}//IsWirelessConnection

		public override FileFilterCollection CreateFirmwareFileNameFilter() {
			FileFilterCollection ffcol = new FileFilterCollection();
			ffcol.Add(new FileFilter("Coder Light firmware (CL*.o60)", "CL02????*.o60"));

			// add TORVOZO bll 4 subdevice firmware if applicable
			ExtendedVersionInfo vi = _theDevice.Bll4Device.ApplicationVersionInfo;
			if(vi != null) {
				// Release 3 of an SD605 gives the filter "KM03????.o70". The SD805 filters ignore
				// the release.
				string relIdent =
					string.Format(
						CultureInfo.InvariantCulture,
						"{0,02:d2}????", vi.Release);
				if(vi.DeviceType == "SD605") {
					ffcol.Add(new FileFilter("SD605 firmware (KM*.o70)", "KM" + relIdent + ".o70"));
				}
				else if(vi.DeviceType == "SD705") {
					ffcol.Add(new FileFilter("SD705 firmware (KX*.o70)", "KX" + relIdent + ".o70"));
				}
				else if(vi.DeviceType == "SD805") {
					ffcol.Add(new FileFilter("SD805 firmware (KD*.o70)", "KD??????.o70"));
					ffcol.Add(new FileFilter("SD805 bootloader (KD*.b70)", "KD??????.b70"));
					ffcol.Add(new FileFilter("SD805 script (*.p70)", "????????????.p70"));
				}//if
			}//if

			return ffcol;
		}//CreateFirmwareFileNameFilter

		public override bool IsFirmwareFileNameCorrect(string fileName) {
			bool correct = IsFirmwareFileNameCorrectMain(fileName);
			bool correctBll4 = IsFirmwareFileNameCorrectBll4(fileName);
			return correct | correctBll4;
		}//IsFirmwareFileNameCorrect

		private bool IsFirmwareFileNameCorrectMain(string fileName) {
			bool correct = false;
			string fileNameOnly = Path.GetFileName(fileName);
			if(fileNameOnly.StartsWith("CL02",
				StringComparison.OrdinalIgnoreCase) &&
				fileNameOnly.EndsWith("o60",
				StringComparison.OrdinalIgnoreCase)) {
				correct = true;
			}//if
			return correct;
		}//IsFirmwareFileNameCorrectMain

		private bool IsFirmwareFileNameCorrectBll4(string fileName) {
			bool correct = false;
			ApplicationVersionInfo vi =
				_theDevice.Bll4Device.ApplicationVersionInfo;
			// Without application version info no sub-device file name is accepted.
			if(vi != null) {
				if(vi.DeviceType == "SD605") {
					correct = IsFirmwareFileNameCorrectSD605(fileName);
				}//if
				else if(vi.DeviceType == "SD705") {
					correct = IsFirmwareFileNameCorrectSD705(fileName);
				}//if
				else if(vi.DeviceType == "SD805") {
					correct = IsFirmwareFileNameCorrectSD805(fileName);
				}//if
			}//if

			return correct;
		}//IsFirmwareFileNameCorrectBll4

		private bool IsFirmwareFileNameCorrectSD605(string fileName) {
			bool correct = false;
			string fileNameOnly = Path.GetFileName(fileName);
			if(fileNameOnly.StartsWith("KM",
				StringComparison.OrdinalIgnoreCase) &&
				fileNameOnly.EndsWith("o70",
				StringComparison.OrdinalIgnoreCase)) {
				correct = true;
			}//if
			return correct;
		}//IsFirmwareFileNameCorrectSD605

		private bool IsFirmwareFileNameCorrectSD705(string fileName) {
			bool correct = false;
			string fileNameOnly = Path.GetFileName(fileName);
			if(fileNameOnly.StartsWith("KX",
				StringComparison.OrdinalIgnoreCase) &&
				fileNameOnly.EndsWith("o70",
				StringComparison.OrdinalIgnoreCase)) {
				correct = true;
			}//if
			return correct;
		}//IsFirmwareFileNameCorrectSD705

		private bool IsFirmwareFileNameCorrectSD805(string fileName) {
			bool correct = false;
			string fileNameOnly = Path.GetFileName(fileName);
			if(fileNameOnly.StartsWith("KD",
				StringComparison.OrdinalIgnoreCase) &&
				fileNameOnly.EndsWith("b70",
				StringComparison.OrdinalIgnoreCase)) {
				correct = true;
			}
			else if(fileNameOnly.StartsWith("KD",
				StringComparison.OrdinalIgnoreCase) &&
				fileNameOnly.EndsWith("o70",
				StringComparison.OrdinalIgnoreCase)) {
				correct = true;
			}
			else if(fileNameOnly.EndsWith("p70",
				StringComparison.OrdinalIgnoreCase)) {
				correct = true;
			}//if

			return correct;
		}//IsFirmwareFileNameCorrectSD805

		public override bool CanHandleFirmwareFile(string fileName) {
			bool canHandle = CanHandleFirmwareFileMain(fileName);
			bool canHandleBll4 = CanHandleFirmwareFileBll4(fileName);
			// CanHandleFirmwareFileMain always returns true, so this method always returns true.
			return canHandle | canHandleBll4;
		}//CanHandleFirmwareFile

		private bool CanHandleFirmwareFileMain(string fileName) {
			// nothing to check yet
			return true;
		}//CanHandleFirmwareFileMain

		private bool CanHandleFirmwareFileBll4(string fileName) {
			bool canHandle = false;
			ApplicationVersionInfo vi =
				_theDevice.Bll4Device.ApplicationVersionInfo;
			// Without application version info every file is refused. Device types other than
			// SD805 accept every file.
			if(vi != null) {
				if(_theDevice.Bll4Device.ApplicationVersionInfo.DeviceType == "SD805") {
					canHandle = CanHandleFirmwareFileSD805(fileName);
				}//if
				else {
					// everything else canHandle by default
					canHandle = true;
				}//else
			}//if
			return canHandle;
		}//CanHandleFirmwareFileBll4

		private bool CanHandleFirmwareFileSD805(string fileName) {
			bool canHandle = false;
			string fileNameOnly = Path.GetFileName(fileName);

			if(fileNameOnly.EndsWith("b70",
				StringComparison.OrdinalIgnoreCase)) {
				// SD805 bootloader can always be loaded
				canHandle = true;
			}
			else if(fileNameOnly.EndsWith("o70",
				StringComparison.OrdinalIgnoreCase)) {
				// SD805 firmware can always be loaded
				canHandle = true;
			}
			else if(fileNameOnly.EndsWith("p70",
				StringComparison.OrdinalIgnoreCase)) {
				// Script file can only be loaded if bootloader version is capable
				if((_theDevice.Bll4Device.BootloaderVersionInfo != null) &&
					(_theDevice.Bll4Device.BootloaderVersionInfo.
					FwVersion >= new Version(1, 0, 6))) {
					canHandle = true;
				}//if
			}//if

			return canHandle;
		}//CanHandleFirmwareFileSD805

		public override Collection<FirmwareUpdate> CollectFirmwareUpdate(
			string directoryName, SearchOption searchOption) {
			if(string.IsNullOrEmpty(directoryName)) {
				throw new ArgumentNullException("directoryName");
			}//if
			if(Directory.Exists(directoryName) == false) {
				throw new ArgumentException("directoryName");
			}//if

			Collection<FirmwareUpdate> comFus = new Collection<FirmwareUpdate>();
			Collection<FirmwareUpdate> comFusMain =
				CollectFirmwareUpdateMain(directoryName, searchOption);
			Collection<FirmwareUpdate> comFusBll4 =
				CollectFirmwareUpdateBll4(directoryName, searchOption);
			foreach(FirmwareUpdate fu in comFusMain) {
				comFus.Add(fu);
			}//foreach
			foreach(FirmwareUpdate fu in comFusBll4) {
				comFus.Add(fu);
			}//foreach
			return comFus;
		}//CollectFirmwareUpdate

		private Collection<FirmwareUpdate> CollectFirmwareUpdateMain(
			string directoryName, SearchOption searchOption) {
			if(string.IsNullOrEmpty(directoryName)) {
				throw new ArgumentNullException("directoryName");
			}//if

			Collection<FirmwareUpdate> fus =
				DeviceHelper.
				CollectFirmwareUpdate(
					"Coder Light",
					"CL",
					"02????*",
					".o60",
					directoryName,
					searchOption,
					Version);
			return fus;
		}//CollectFirmwareUpdateMain

		private Collection<FirmwareUpdate> CollectFirmwareUpdateBll4(
			string directoryName, SearchOption searchOption) {
			if(_theDevice.Bll4Device == null) {
				throw new InvalidOperationException(
					"bll4 subdevice must not be null.");
			}//if

			Collection<FirmwareUpdate> comFus = new Collection<FirmwareUpdate>();

			Collection<FirmwareUpdate> comFusBoot =
				CollectFirmwareUpdateBll4Boot(directoryName, searchOption);
			Collection<FirmwareUpdate> comFusAppl =
				CollectFirmwareUpdateBll4Appl(directoryName, searchOption);
			Collection<FirmwareUpdate> comFusScript =
				CollectFirmwareUpdateBll4Script(directoryName, searchOption);

			foreach(FirmwareUpdate fu in comFusBoot) {
				comFus.Add(fu);
			}//foreach
			foreach(FirmwareUpdate fu in comFusAppl) {
				comFus.Add(fu);
			}//foreach
			foreach(FirmwareUpdate fu in comFusScript) {
				comFus.Add(fu);
			}//foreach

			return comFus;
		}//CollectFirmwareUpdateBll4

		private Collection<FirmwareUpdate> CollectFirmwareUpdateBll4Boot(
			string directoryName, SearchOption searchOption) {
			
			if(_theDevice.Bll4Device == null) {
				throw new InvalidOperationException(
					"bll4 subdevice must not be null.");
			}//if

			Collection<FirmwareUpdate> fus = new Collection<FirmwareUpdate>();

			BootloaderVersionInfo bvi =
				_theDevice.Bll4Device.BootloaderVersionInfo;
			if(bvi != null) {
				string filePrefix =
					_theDevice.Bll4Device.CreateFirmwareFilePrefix(bvi);
				if(string.IsNullOrEmpty(filePrefix) == false) {
					// Release 5 gives "05????". Width and padding are two digits, so release 123
					// gives "123????".
					string releaseIdent =
						string.Format(
								CultureInfo.InvariantCulture,
								"{0,02:d2}????", bvi.Release);
					// Bootloader candidates must be at least nine minor versions above the
					// installed bootloader, so 1.0.6 installed requires at least 1.9.6.
					Version minVersion = bvi.FwVersion;
					minVersion =
						new Version(
							minVersion.Major, minVersion.Minor + 9, minVersion.Build);
					fus = DeviceHelper.CollectFirmwareUpdate(
						bvi.DeviceType + " Boot",
						31,
						filePrefix, releaseIdent,
						".b70",
						directoryName, searchOption,
						minVersion);
				}//if
			}//if
			return fus;
		}//CollectFirmwareUpdateBll4Boot

		private Collection<FirmwareUpdate> CollectFirmwareUpdateBll4Appl(
			string directoryName, SearchOption searchOption) {			
			if(_theDevice.Bll4Device == null) {
				throw new InvalidOperationException(
					"bll4 subdevice must not be null.");
			}//if

			Collection<FirmwareUpdate> fus = new Collection<FirmwareUpdate>();

			ApplicationVersionInfo avi =
				_theDevice.Bll4Device.ApplicationVersionInfo;
			if(avi != null) {
				string filePrefix = _theDevice.Bll4Device.CreateFirmwareFilePrefix(avi);
				if(string.IsNullOrEmpty(filePrefix) == false) {
					string releaseIdent =
						string.Format(
								CultureInfo.InvariantCulture,
								"{0,02:d2}????", avi.Release);
					Version minVersion = avi.FwVersion;					
					fus = DeviceHelper.CollectFirmwareUpdate(
						avi.DeviceType + " Appl",
						31,
						filePrefix, releaseIdent,
						".o70",
						directoryName, searchOption,
						minVersion);
				}//if
			}//if
			return fus;
		}//CollectFirmwareUpdateBll4Appl

		private Collection<FirmwareUpdate> CollectFirmwareUpdateBll4Script(
			string directoryName, SearchOption searchOption) {
			if(_theDevice.Bll4Device == null) {
				throw new
					InvalidOperationException(
						"bll4 subdevice must not be null.");
			}//if

			Collection<FirmwareUpdate> fus = new Collection<FirmwareUpdate>();
			if(_theDevice.Bll4Device.ApplicationVersionInfo != null){
				string deviceType =
					_theDevice.Bll4Device.ApplicationVersionInfo.DeviceType;

				// The 1.0.6 bootloader threshold must stay in step with the one in
				// CanHandleFirmwareFileSD805.
				if((_theDevice.Bll4Device.BootloaderVersionInfo != null) &&
					(_theDevice.Bll4Device.BootloaderVersionInfo.
					FwVersion >= new Version(1, 0, 6)) &&
					(deviceType.Equals("SD805", StringComparison.OrdinalIgnoreCase))) {
					// Without script version info every script file qualifies, since any version
					// is at least 0.0.0.
					Version k02Version = new Version(0, 0, 0);
					if(_theDevice.Bll4Device.ScriptPackageVersionInfo != null) {
						// we try to recognize "any old" script as version 0.0.0
						// to be able to formward the newest one to the device
						k02Version =
							_theDevice.Bll4Device.ScriptPackageVersionInfo.FwVersion;
					}//if
					fus = DeviceHelper.CollectFirmwareUpdate(
						deviceType + " Script",
						31,
						"??????", "??????",
						".p70",
						directoryName, searchOption,
						k02Version);
				}//if
			}//if
			return fus;
		}//CollectFirmwareUpdateBll4Script

		public override Collection<FirmwareUpdate> CheckFirmwareUpdate(
			string directory, SearchOption searchOption,
			bool useDirectoryVersion) {
			Collection<FirmwareUpdate> fus = new Collection<FirmwareUpdate>();

			// This throws for an empty or missing directory and, through the sub-device
			// collectors, when Bll4Device is null.
			Collection<FirmwareUpdate> allFirmwareUpdates =
				CollectFirmwareUpdate(directory, searchOption);

			// filter main device firmware update
			FirmwareUpdate mainFU =
				FilterFirmwareUpdateMain(
					allFirmwareUpdates, useDirectoryVersion);
			if(mainFU != null) {
				// The main-unit update, if any, always comes first in the result.
				fus.Add(mainFU);
			}//if

			// sd80x devices need a special treatment
			FirmwareUpdate fuBootloader =
				FilterFirmwareUpdateBll4(allFirmwareUpdates, "b70",
				useDirectoryVersion);
			FirmwareUpdate fuFirmware =
				FilterFirmwareUpdateBll4(allFirmwareUpdates, "o70",
				useDirectoryVersion);
			FirmwareUpdate fuScript =
				FilterFirmwareUpdateBll4(
					allFirmwareUpdates,
					_theDevice.Bll4Device.ScriptPackageVersionInfo,
					useDirectoryVersion);

			ApplicationVersionInfo avi =
				_theDevice.Bll4Device.ApplicationVersionInfo;
			ScriptPackageVersionInfo spvi =
				_theDevice.Bll4Device.ScriptPackageVersionInfo;

			// The final choice of bootloader, application and script updates is left to
			// FilterFirmwareUpdatesSd80x. This class only passes in the best candidate of each
			// kind.
			Collection<FirmwareUpdate> bll4Fus =
				_theDevice.Bll4Device.FilterFirmwareUpdatesSd80x(
					avi, spvi, fuBootloader, fuFirmware, fuScript,
					allFirmwareUpdates);
			foreach(FirmwareUpdate fu in bll4Fus) {
				fus.Add(fu);
			}//foreach

			return fus;
		}//CheckFirmwareUpdate

		private FirmwareUpdate FilterFirmwareUpdateMain(
			Collection<FirmwareUpdate> allFirmwareUpdates,
			bool useDirectoryVersion) {
			FirmwareUpdate fu = null;
			FirmwareUpdate fuMaxNew = null;
			foreach(FirmwareUpdate cfu in allFirmwareUpdates) {
				// Only main-unit files (no SubDeviceId) whose full path contains "24MHZ", in any
				// letter case, are considered.
				if((cfu.SubDeviceId == null) &&
					(cfu.FullFileName.ToUpperInvariant().
					Contains("24MHZ") == true)) {
					// When updating forward, files with a minor version of 90 or more are never
					// chosen.
					if((useDirectoryVersion == false) &&
						(cfu.FileVersion > cfu.InstalledFirmwareVersion) &&
						(cfu.FileVersion.Minor < 90)) {
						if((fuMaxNew == null) ||
							(cfu.FileVersion > fuMaxNew.FileVersion)) {
							fuMaxNew = cfu;
						}//if
					}//if
					else if(useDirectoryVersion == true) {
						// In directory mode the first match is taken whatever its minor version.
						// Later files replace it only if they are higher and have a minor version
						// below 90.
						if((fuMaxNew == null) ||
							((cfu.FileVersion > fuMaxNew.FileVersion) &&
							(cfu.FileVersion.Minor < 90))) {
							fuMaxNew = cfu;
						}//if
					}//else if
				}//if
			}//foreach

			if((fuMaxNew != null) &&
				(fuMaxNew.FileVersion != fuMaxNew.InstalledFirmwareVersion)) {
				fu = fuMaxNew;
			}//if

			return fu;
		}//FilterFirmwareUpdateMain

		private FirmwareUpdate FilterFirmwareUpdateBll4(
			Collection<FirmwareUpdate> fus, string fileExtension,
			bool useDirectoryVersion) {
			FirmwareUpdate fu = null;
			FirmwareUpdate fuMaxNew = null;
			foreach(FirmwareUpdate cfu in fus) {
				if(cfu.SubDeviceId != null) {
					if((cfu.SubDeviceId.Value == 31) &&
						(cfu.FileNameOnly.EndsWith(fileExtension,
						StringComparison.OrdinalIgnoreCase) == true)) {
						if((useDirectoryVersion == false) &&
							(cfu.FileVersion > cfu.InstalledFirmwareVersion)) {
							if((fuMaxNew == null) ||
								(cfu.FileVersion > fuMaxNew.FileVersion)) {
								fuMaxNew = cfu;
							}//if
						}//if
						else if(useDirectoryVersion == true) {
							// In directory mode the highest file version is chosen even when it is
							// older than the installed one, which allows a downgrade.
							if((fuMaxNew == null) ||
								(cfu.FileVersion > fuMaxNew.FileVersion)) {
								fuMaxNew = cfu;
							}//if
						}//else if
					}//if
				}//if
			}//foreach

			// The best candidate is returned only if its version differs from the installed one.
			// With 2.3 installed and files 2.1 and 2.3 in directory mode, 2.3 wins and is then
			// dropped, so null is returned rather than 2.1.
			if((fuMaxNew != null) &&
				(fuMaxNew.FileVersion != fuMaxNew.InstalledFirmwareVersion)) {
				fu = fuMaxNew;
			}//if
			return fu;
		}//FilterFirmwareUpdateBll4

		private FirmwareUpdate FilterFirmwareUpdateBll4(
			Collection<FirmwareUpdate> fus,
			ScriptPackageVersionInfo srcriptVersionInfo,
			bool useDirectoryVersion) {
			FirmwareUpdate scriptFirmwareUpdate = null;
			if(srcriptVersionInfo != null) {
				// Script candidates must also start with the prefix of the installed script
				// package. Without an installed package no script is proposed here.
				scriptFirmwareUpdate = FilterFirmwareUpdateBll4(
					fus, srcriptVersionInfo.PackagePrefix, "p70",
					useDirectoryVersion);
			}//if
			return scriptFirmwareUpdate;
		}//FilterFirmwareUpdateBll4

		private FirmwareUpdate FilterFirmwareUpdateBll4(
			Collection<FirmwareUpdate> fus,
			string filePrefix, string fileExtension,
			bool useDirectoryVersion) {
			FirmwareUpdate fu = null;
			FirmwareUpdate fuMaxNew = null;
			foreach(FirmwareUpdate cfu in fus) {
				if(cfu.SubDeviceId != null) {
					if((cfu.SubDeviceId.Value == 31) &&
						(cfu.FileNameOnly.StartsWith(filePrefix,
						StringComparison.OrdinalIgnoreCase) == true) &&
						(cfu.FileNameOnly.EndsWith(fileExtension,
						StringComparison.OrdinalIgnoreCase) == true)) {
						if((useDirectoryVersion == false) &&
							(cfu.FileVersion > cfu.InstalledFirmwareVersion)) {
							if((fuMaxNew == null) ||
								(cfu.FileVersion > fuMaxNew.FileVersion)) {
								fuMaxNew = cfu;
							}//if
						}//if
						else if(useDirectoryVersion == true) {
							if((fuMaxNew == null) ||
								(cfu.FileVersion > fuMaxNew.FileVersion)) {
								fuMaxNew = cfu;
							}//if
						}//else if
					}//if
				}//if
			}//foreach

			if((fuMaxNew != null) &&
				(fuMaxNew.FileVersion != fuMaxNew.InstalledFirmwareVersion)) {
				fu = fuMaxNew;
			}//if
			return fu;
		}//FilterFirmwareUpdateBll4

		public override void UpdateFirmware(FirmwareUpdate firmwareUpdate) {
			if(firmwareUpdate == null) {
				throw new ArgumentNullException("firmwareUpdate");
			}//if

			// A null SubDeviceId or any id other than 31 goes to the main unit.
			if((firmwareUpdate.SubDeviceId != null) &&
				(firmwareUpdate.SubDeviceId.Value == 31)) {
				UpdateFirmwareBll4(firmwareUpdate.FullFileName);
			}//if
			else if((firmwareUpdate.SubDeviceId != null) &&
				(firmwareUpdate.SubDeviceId.Value == 0)) {
				UpdateFirmwareMain(firmwareUpdate.FullFileName);
			}//if
			else {
				// default
				UpdateFirmwareMain(firmwareUpdate.FullFileName);
			}//else
		}//UpdateFirmware

		public override void UpdateFirmware(string fileName) {
			if(String.IsNullOrEmpty(fileName)) {
				throw new ArgumentNullException("fileName");
			}//if
			if(File.Exists(fileName) == false) {
				throw new FileNotFoundException(
					"firmware file not found", fileName);
			}//if

			// Main-unit names are tried first, so a file matching both checks goes to the main
			// unit.
			if(IsFirmwareFileNameCorrectMain(fileName)) {
				UpdateFirmwareMain(fileName);
			}//if
			else if(IsFirmwareFileNameCorrectBll4(fileName)) {
				UpdateFirmwareBll4(fileName);
			}//if
			else {
				throw new DeviceException(
					DeviceErrorCode.FirmwareDownloadInvalidFileName);
			}//else
		}//UpdateFirmware

		public override void UpdateFirmware(string fileName, int subDeviceId) {
			if(String.IsNullOrEmpty(fileName)) {
				throw new ArgumentNullException("fileName");
			}//if

			// Only 0 and 31 are accepted. The file itself is checked later by the update methods.
			if(subDeviceId == 31) {
				UpdateFirmwareBll4(fileName);
			}//if
			else if(subDeviceId == 0) {
				UpdateFirmwareMain(fileName);
			}//if
			else {
				throw new DeviceException(
					DeviceErrorCode.FirmwareDownloadInvalidSubDevice);
			}//else
		}//UpdateFirmware

		private void UpdateFirmwareMain(string fileName) {
			if(String.IsNullOrEmpty(fileName)) {
				throw new ArgumentNullException("fileName");
			}//if

			if(File.Exists(fileName) == false) {
				throw new FileNotFoundException(
					"firmware file not found", fileName);
			}//if

			if(IsFirmwareFileNameCorrectMain(fileName) == false) {
				throw new DeviceException(
					DeviceErrorCode.FirmwareDownloadInvalidFileName);
			}//if

			if(CanHandleFirmwareFileMain(fileName) == false) {
				throw new DeviceException(
					DeviceErrorCode.FirmwareDownloadInvalidFileName);
			}//if

			if(IsFirmwareFileNameCorrect(fileName) == false) {
				throw new DeviceException(
					DeviceErrorCode.FirmwareDownloadInvalidFileName);
			}//if

			Trace.Write(
				"CoderLightDeviceSO.UpdateFirmwareMain() entered",
				TraceLevel.CallTrace, "CoderLight", "CDL");
			// trace device version info
			DeviceHelper.TraceDeviceVersionInfo(_theDevice, TraceLevel.Info,
				"CoderLight", "CDL");

			Trace.Write(
				"Applying firmware file " +
				Path.GetFileName(fileName), TraceLevel.Info, "CoderLight", "CDL");

			// The whole download, reboot and reconnect runs under the synchronizer, so any other
			// user of it waits through all the sleeps and retries.
			lock(_theDevice.Synchronizer) {
				try {
					// Notify that we are going to enter update firmware (leave normal mode)
					// The user can show some kind of message and play video while
					// "Enter" notification is handled. In cases where terminal
					// application does not advertise device download functionality,
					// this is also necessary in order to bring the application into
					// boot kernel mode on its own. Once the application is in bootloader
					// mode, barcode reading and so on are not possible. Even
					// starting a new communication to the device is invalid.
					OnNotifySent(new DownloadNotifyEventArgs(
						this,
						DownloadNotifyEventArgs.State.Enter, 0.0));
					Thread.Sleep(100);
					OnNotifySent(new DownloadNotifyEventArgs(
						this,
						DownloadNotifyEventArgs.State.Enter, 100.0));

					// update firmware
					try {
						OnNotifySent(new DownloadNotifyEventArgs(
							this, DownloadNotifyEventArgs.State.Download, 0.0));
						UpdateFirmwareImpl(fileName);
					}//try
					catch(Exception ex) {
						Trace.
						WriteException("Error during firmware update!", ex,
							"CoderLight", "CDL");
						throw new DeviceException(
							DeviceErrorCode.FirmwareDownloadFailed, ex);
					}//catch
					finally {
						// Download 100 % is sent even when the download failed.
						OnNotifySent(new DownloadNotifyEventArgs(
							this, DownloadNotifyEventArgs.State.Download, 100.0));
					}//finally

					// wait some time for lid to reboot
					try {
						// Failures here are ignored, because the reconnect loop disconnects again
						// anyway.
						BaseDevice.Disconnect();
						// The unit gets 13 s to reboot before the first reconnect attempt.
						Thread.Sleep(13000);
					}
					catch {
					}//try-catch

					// reconnect
					try {
						OnNotifySent(new DownloadNotifyEventArgs(
							this, DownloadNotifyEventArgs.State.Reconnect, 0.0));
						// up to 100 seconds
						for(int trial2 = 1 * 20; trial2 > 0; trial2--) {
							try {
								double progress = (1 * 20 - trial2) * 5.0;
								OnNotifySent(
									new DownloadNotifyEventArgs(
										this,
										DownloadNotifyEventArgs.
										State.Reconnect,
										progress));
								BaseDevice.Disconnect();
								Thread.Sleep(2000);
								BaseDevice.Connect();
								Thread.Sleep(1000);

								OnDeviceConnected();

								// set old config
								DeviceConfig actConfig = ActiveConfig;
								if(actConfig != null) {
									// A failure while reapplying the configuration counts as a
									// failed attempt and triggers another full reconnect.
									ApplyConfig(actConfig);
								}//if

								Trace.Write(
									"CoderLightDeviceSO.FirmwareUpdate() - Reconnect success, trial count is " +
									(1 * 20 - trial2).ToString(),
									TraceLevel.CallTrace, "CoderLight", "CDL");
								break;
							}//try
							catch(Exception) {
								// Errors are swallowed until the last attempt, whose exception is
								// wrapped as FirmwareDownloadFailed below.
								if(trial2 <= 1) { // exception in last try indicates failure
									throw;
								}//if
							}//catch
						}//for
					}//try
					catch(Exception ex) {
						Trace.WriteException(
							"Error during reconnect after firmware update!", ex,
							"CoderLight", "CDL");
						throw new DeviceException(
							DeviceErrorCode.FirmwareDownloadFailed, ex);
					}//catch
					finally {
						OnNotifySent(new DownloadNotifyEventArgs(
							this,
							DownloadNotifyEventArgs.State.Reconnect, 100.0));
					}//finally
				}//try
				finally {
					// Notify that we have left update firmware mode
					// The user can hide some kind of message and stop video while
					// "Exit" notification is handled
					OnNotifySent(new DownloadNotifyEventArgs(
						this,
						DownloadNotifyEventArgs.State.Exit, 0.0));
					Thread.Sleep(100);
					OnNotifySent(new DownloadNotifyEventArgs(
						this,
						DownloadNotifyEventArgs.State.Exit, 100.0));
				}//finally

				// because no explicit power notifications are sent
				// we have to do this pseudonotifying
				SetDeviceState(_theDevice.DeviceState);
				// These state updates are reached only after a successful download and reconnect.
				// On failure the exception leaves the lock right after the Exit notifications.
				SetDeviceBusyState(DeviceBusyState.Idle);
				SetPowerState(PowerState.Online);
				// The optional Offline/Online pulse lets listeners see a power change after the
				// update.
				if((ActiveConfig != null) &&
					ActiveConfig.RaisePowerStateChangedEventAfterFirmwareUpdate) {
					SetPowerState(PowerState.Offline);
					Thread.Sleep(100);
					SetPowerState(PowerState.Online);
				}//if
			}//lock

			Trace.Write("Firmware update OK!", TraceLevel.Info, "CoderLight", "CDL");
			// trace device version info
			DeviceHelper.TraceDeviceVersionInfo(_theDevice, TraceLevel.Info,
				"CoderLight", "CDL");

			Trace.Write(
				"CoderLightDeviceSO.UpdateFirmwareMain() finished",
				TraceLevel.CallTrace, "CoderLight", "CDL");
		}//UpdateFirmwareMain

		private void UpdateFirmwareImpl(string fileName) {
			bool bLoaded = false;
			int tryCount = 5;
			int lastProg = -1;

			while(!bLoaded && tryCount > 0) {
				try {
					// Boot is entered again on every attempt, since each attempt restarts the
					// file.
					_theDevice.EnterBoot();

					using(
						StreamReader sr = new StreamReader(fileName)) {
						string s;
						while((s = sr.ReadLine()) != null) {
							// The record type is the digit after the leading character. Only 0, 2
							// and 8 are accepted, and anything else throws InvalidDataException. A
							// line shorter than two characters throws as well.
							int type = s[1] - '0';
							byte[] buff = new byte[0];
							switch(type) {
							case 0:
							case 2:
							case 8:
								// Everything after the two-character prefix is converted and sent,
								// count and trailer included.
								byte[] valBuff = OposDeviceSO.ConvertHexStringToByteArray(s.Substring(2));
								buff = new byte[valBuff.Length + 2];
								buff[0] = (byte)'S';
								buff[1] = (byte)(type + '0');
								valBuff.CopyTo(buff, 2);
								// The last byte of the frame is set to 0, replacing the final
								// converted byte, so the frame length stays valBuff.Length + 2.
								buff[buff.Length - 1] = 0;
								break;
							default:
								throw new InvalidDataException(
									"CoderLightDeviceSO.UpdateFirmware: Unknown type in download file.");
							}//switch

							if(buff != null && buff.Length > 0) {
								_theDevice.LoadBootData(buff);
								bLoaded = true;
							}//if

							// Progress is coarse in the same way as in UpdateFirmwareBll4. An
							// empty file never enters the loop, so Length is never zero here.
							int currProg = Convert.ToInt32(Math.Round(
								Convert.ToDecimal(sr.BaseStream.Position) /
								Convert.ToDecimal(sr.BaseStream.Length) *
								new Decimal(100), 0));
							if(currProg != lastProg) {
								lastProg = currProg;
								OnNotifySent(new DownloadNotifyEventArgs(
									this,
									DownloadNotifyEventArgs.State.Download, lastProg));
							}//if
						}//while
					}//using
				}//try
				catch(Exception ex) {
					string trcInfo = "Error during download: " + ex.Message;
					Trace.Write(trcInfo, TraceLevel.Error, "CoderLight", "CDL");

					// A retry is allowed only while no record has reached the device. Once
					// LoadBootData succeeded for any line, the next error is final. There are at
					// most five attempts, 1 s apart, and each one enters boot again and restarts
					// the file.
					if(!bLoaded && tryCount > 1) {
						tryCount--;
						Thread.Sleep(1000);
					}//if
					else {
						throw new DeviceException(
							DeviceErrorCode.FirmwareDownloadFailed, ex);
					}//else
				}//catch
			}//while
		}//UpdateFirmwareImpl

		private void UpdateFirmwareBll4(string fileName) {
			if(String.IsNullOrEmpty(fileName)) {
				throw new ArgumentNullException("fileName");
			}//if

			if(File.Exists(fileName) == false) {
				throw new FileNotFoundException(
					"firmware file not found", fileName);
			}//if

			if(IsFirmwareFileNameCorrectBll4(fileName) == false) {
				throw new DeviceException(
					DeviceErrorCode.FirmwareDownloadInvalidFileName);
			}//if

			if(CanHandleFirmwareFileBll4(fileName) == false) {
				throw new DeviceException(
					DeviceErrorCode.FirmwareDownloadInvalidFileName);
			}//if

			// An invalid hex file is reported the same way as a missing one.
			if(HexFile.FileIsValid(fileName, 128) == false) {
				throw new FileNotFoundException(
					"firmware file not found", fileName);
			}//if

			Trace.Write(
				"CoderLightDeviceSO.UpdateFirmwareBll4() entered",
				TraceLevel.CallTrace, "CoderLight", "CDL");

			// trace device version info
			DeviceHelper.TraceDeviceVersionInfo(
				_theDevice.Bll4Device, TraceLevel.Info, "CoderLight", "CDL");

			Trace.Write(
				"Applying firmware file " +
				Path.GetFileName(fileName), TraceLevel.Info, "CoderLight", "CDL");

			lock(BaseDevice.Synchronizer) {
				try {
					// Notify that we are going to enter update firmware (leave normal mode)
					// The user can show some kind of message and play video while
					// "Enter" notification is handled. In cases where terminal
					// application does not advertise device download functionality,
					// this is also necessary in order to bring the application into
					// boot kernel mode on its own. Once the application is in bootloader
					// mode, barcode reading and so on are not possible. Even
					// starting a new communication to the device is invalid.
					OnNotifySent(new DownloadNotifyEventArgs(
						this,
						DownloadNotifyEventArgs.State.Enter, 0.0));
					Thread.Sleep(100);
					OnNotifySent(new DownloadNotifyEventArgs(
						this,
						DownloadNotifyEventArgs.State.Enter, 100.0));

					// update firmware of secondary controller
					try {
						// The sub-device is put into boot only once, before the retry loop.
						_theDevice.SubdeviceBoot(false);
						// Up to three passes are made. A failed pass reopens the file and resends
						// it from the first record without calling SubdeviceBoot(false) again. The
						// exception of the third failure is rethrown and wrapped as
						// FirmwareDownloadFailed.
						for(int trial = 3; trial > 0; trial--) {
							bool result = true;
							try {
								using(StreamReader sr =
									new StreamReader(fileName)) {
									int prog0 = -1;

									// give device a chance to process previous requests
									Thread.Sleep(5);

									string s;
									while((s = sr.ReadLine()) != null) {
										// Only S2 records longer than eight characters are sent.
										// Every other line, including header and end records, is
										// skipped without error.
										if(s.Length > 8 &&
											s.StartsWith("S2",
											StringComparison.OrdinalIgnoreCase)) {
											// An S2 line is "S2", a two-digit count, a six-digit
											// 24-bit address, the data and a two-digit trailer, so
											// twelve characters are not data. For a 44-character
											// line dataSize is 32 hex digits, giving 16 data bytes
											// and a 21-byte frame.
											int dataSize = s.Length - 12;
											byte[] buff =
												new byte[(dataSize / 2) + 5];
											int idx = 0;
											// 00 nn nn nn
											buff[idx++] = 0x00;
											int nBase = 4;
											int nCount = 6;
											byte[] addr18 = OposDeviceSO.ConvertHexStringToByteArray(
												s.Substring(nBase, nCount));
											nBase += nCount;
											Array.Copy(
												addr18, 0, buff, idx,
												addr18.Length);
											// The index moves by three whatever addr18.Length is,
											// so the length byte always lands at index 4 and the
											// data starts at index 5.
											idx += 3;

											buff[idx++] = (byte)(dataSize / 2);
											byte[] data2 = OposDeviceSO.ConvertHexStringToByteArray(
												s.Substring(nBase, dataSize));

											Array.Copy(
												data2, 0, buff, idx,
												data2.Length);

											_theDevice.SubdeviceDownload(buff);

											// Progress follows the underlying stream position,
											// which moves in read-buffer steps rather than per
											// line. The percentage is therefore coarse and can
											// reach 100 before the last records are sent.
											int prog = Convert.ToInt32(Math.Round(
												Convert.ToDecimal(sr.BaseStream.Position) /
												Convert.ToDecimal(sr.BaseStream.Length) *
												new Decimal(100), 0));
											if(prog != prog0) {
												prog0 = prog;
												OnNotifySent(new DownloadNotifyEventArgs(
													this,
													DownloadNotifyEventArgs.State.Download, prog0));
											}//if
										}//if
									}//while
								}//using
							}//try
							catch {
								result = false;
								if(trial <= 1) {
									throw;
								}//if
							}//catch
							if(result) {
								break;
							}//if
						}//for
					}//try
					catch(Exception ex) {
						Trace.
							WriteException("Error during firmware update!", ex,
							"CoderLight", "CDL");
						throw new DeviceException(
							DeviceErrorCode.FirmwareDownloadFailed, ex);
					}//catch
					finally {
						OnNotifySent(new DownloadNotifyEventArgs(
							this, DownloadNotifyEventArgs.State.Download, 100.0));
					}//finally

					// start to reboot device (boot mode especially)
					try {
						// Errors while rebooting the sub-device are ignored, and the reconnect
						// below decides success.
						_theDevice.SubdeviceBoot(true);
					}//try
					catch {
					}//catch

					// restart communication and normal scanner operation
					try {
						OnNotifySent(new DownloadNotifyEventArgs(
							this, DownloadNotifyEventArgs.State.Reconnect, 0.0));

						// wait some time for subdevice to finish its reboot (this is
						// necessary because disconnecting immediately crashes the
						// subdevice and thus disables kernel launch)
						// 15 seconds should be enough
						Thread.Sleep(15 * 1000);

						BaseDevice.Disconnect();
						Thread.Sleep(1000);
						BaseDevice.Connect();
						// The connection gets 3 s to settle before the active configuration is
						// reapplied. Any failure in this block is reported as
						// FirmwareDownloadFailed.
						Thread.Sleep(3000);

						// set old config
						DeviceConfig actConfig = ActiveConfig;
						if(actConfig != null) {
							ApplyConfig(actConfig);
						}//if
					}//try
					catch(Exception ex) {
						Trace.WriteException(
							"Error during reconnect after firmware update!", ex,
							"CoderLight", "CDL");
						throw new DeviceException(
							DeviceErrorCode.FirmwareDownloadFailed, ex);
					}//catch
					finally {
						OnNotifySent(new DownloadNotifyEventArgs(
							this,
							DownloadNotifyEventArgs.State.Reconnect, 100.0));
					}//finally
				}//try
				finally {
					// Notify that we have left update firmware mode
					// The user can hide some kind of message and stop video while
					// "Exit" notification is handled
					OnNotifySent(new DownloadNotifyEventArgs(
						this,
						DownloadNotifyEventArgs.State.Exit, 0.0));
					Thread.Sleep(100);
					OnNotifySent(new DownloadNotifyEventArgs(
						this,
						DownloadNotifyEventArgs.State.Exit, 100.0));
				}//finally

				// Unlike UpdateFirmwareMain, device, busy and power state are not reset here, and
				// only the optional Offline/Online pulse is raised.
				if((ActiveConfig != null) &&
					ActiveConfig.RaisePowerStateChangedEventAfterFirmwareUpdate) {
					SetPowerState(PowerState.Offline);
					Thread.Sleep(100);
					SetPowerState(PowerState.Online);
				}//if
			}//lock

			Trace.Write(
				"CoderLightDeviceSO.UpdateFirmwareBll4() finished",
				TraceLevel.CallTrace, "CoderLight", "CDL");
			Trace.
				Write("Firmware update OK!", TraceLevel.Info, "CoderLight", "CDL");
			// trace device version info
			DeviceHelper.TraceDeviceVersionInfo(
				_theDevice.Bll4Device, TraceLevel.Info, "CoderLight", "CDL");
		}//UpdateFirmwareBll4
	}//CoderLightDeviceSO
}//TorvoZo.Devices
