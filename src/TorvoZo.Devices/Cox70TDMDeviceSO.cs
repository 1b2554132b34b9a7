/*
 * Adapts a Cox70TDM device to the OposDeviceSO service layer. It builds the device from a
 * communication, connects it after resolving an "(auto)" serial port, applies configurations,
 * reports capabilities, polls read units for a present data carrier, and loads firmware files line
 * by line. The firmware update holds the device's Synchronizer lock and raises Enter, Download,
 * Reconnect and Exit notifications in that order. After reconnecting, it calls ApplyConfig again
 * with ActiveConfig, so changes to ApplyConfig also affect recovery after an update. The config
 * record methods do nothing and report no records.
 */
namespace TorvoZo.Devices
{
	public class Cox70TDMDeviceSO : OposDeviceSO
	{
		#region Constructors

		private Cox70TDMDeviceSO()
		{
			//not intended to be used
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Cox70TDMDeviceSO"/> class.
		/// </summary>
		/// <param name="comm">The communication (hopefully a SupportCommunication).</param>
		public Cox70TDMDeviceSO(TorvoZo.Communications.Communication comm)
		{
			_theDevice = new Cox70TDM(comm);
			// The data carrier access wraps the device's Bll4Device, and AutoScan3 uses it to
			// check the external antenna.
			_bll4DataCarrierAccess = new Bll4DataCarrierAccess(this._theDevice.Bll4Device);
		}

		#endregion

		#region Public methods

		protected override void BaseDeviceConnect()
		{
			TorvoZo.Diagnostics.Trace.Write("Cox70TDMDeviceSO.BaseDeviceConnect() entered", TorvoZo.Diagnostics.TraceLevel.Function, "Cox70TDM", "CDL");

			// Auto-detect device port.
			TorvoZo.Communications.SerialProperties properties = _theDevice.InnermostCommunication.GetProperties() as TorvoZo.Communications.SerialProperties;
			// Auto-detection runs only on a serial communication whose port name is "(auto)" in
			// any letter case; other communications connect with their settings unchanged.
			if (properties != null && properties.PortName.Equals("(auto)", System.StringComparison.OrdinalIgnoreCase))
			{
				string detectedPortNum = TorvoZo.Devices.DeviceDetector.DetectCox70TDMDevicePort();
				// If detection finds nothing, the port name stays "(auto)" and Connect is still
				// attempted with it.
				if (!string.IsNullOrEmpty(detectedPortNum))
				{
					properties.PortName = detectedPortNum;
					// The detected port is read from the innermost communication's properties but
					// is applied through the outer Communication.
					_theDevice.Communication.ApplyProperties(properties);
				}
			}

			// Connect device.
			_theDevice.Connect();

			// Raised only after Connect returns; if Connect throws, no connected notification is
			// sent.
			OnDeviceConnected();

			TorvoZo.Diagnostics.Trace.Write("Cox70TDMDeviceSO.BaseDeviceConnect() finished", TorvoZo.Diagnostics.TraceLevel.Function, "Cox70TDM", "CDL");
		}

		protected override void ApplyConfig(DeviceConfig config)
		{
			if (config == null)
			{
				throw new System.ArgumentNullException("config", "config must not be a null instance");
			}

			// Because the cast keeps the same reference, any flag added below changes the caller's
			// config object in place.
			Cox70TDMConfig size60Config = config as Cox70TDMConfig;
			if (size60Config == null)
			{
				throw new System.ArgumentException("Specified configuration must be of type Cox70TDMConfig", "config");
			}

			TorvoZo.Diagnostics.Trace.Write("Cox70TDMDeviceSO.ApplyConfig() entered", TorvoZo.Diagnostics.TraceLevel.Function, "Cox70TDM", "CDL");

			// In download (boot kernel) state no configuration is applied, and the method returns
			// early, before its closing trace.
			if (this._theDevice.DeviceState == DeviceState.Download)
			{
				TorvoZo.Diagnostics.Trace.Write("Cox70TDMDeviceSO.ApplyConfig() is in boot kernel mode!", TorvoZo.Diagnostics.TraceLevel.Warning, "Cox70TDM", "CDL");
				return;
			}
			else
			{
				// (Re-)Apply config
				if (this.Version < new System.Version(2, 1, 70))
				{
					// Firmware bug until 2.1.70  (Clear command ineffective if more than one item in permission table)

					if (config.PermissionTableUpdateOption != PermissionTableUpdateOption.NoChange)
					{
						// Clear is forced only when the permission table will be touched and there
						// is something to write: either an access system is configured or the
						// table holds at least one entry. For example, firmware 2.1.69 with two
						// table entries gets Clear added, and 2.1.70 does not.
						if (config.AccessSystemConfig != AccessSystemConfig.None || config.PermissionTable.GetEntries().Count > 0)
						{
							// OR-ing keeps any update option already set and only adds Clear.
							size60Config.PermissionTableUpdateOption |= PermissionTableUpdateOption.Clear;
						}
					}
				}
				base.ApplyConfig(config);
			}

			TorvoZo.Diagnostics.Trace.Write("Cox70TDMDeviceSO.ApplyConfig() entered", TorvoZo.Diagnostics.TraceLevel.Function, "Cox70TDM", "CDL");
		}

		protected override DeviceCapabilities CreateDeviceCapabilities()
		{
			DeviceCapabilities capabilities = new DeviceCapabilities();
			// A dead device, or one in download state, gets an empty capabilities object with no
			// functions, equipment or ticket positions.
			if (this._theDevice.IsAlive() && this._theDevice.DeviceState != DeviceState.Download)
			{
				// Ticket functionality  --> CreateDeviceCapabilities
				capabilities.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TorvoZo.Common.Ticketing.TicketMediaType.Receipt);
				capabilities.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TorvoZo.Common.Ticketing.TicketMediaType.Receipt);
				capabilities.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TorvoZo.Common.Ticketing.TicketMediaType.Receipt);
				capabilities.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TorvoZo.Common.Ticketing.TicketMediaType.Receipt);

				capabilities.AddDeviceFunctionality(DeviceFunction.EraseTicket, TorvoZo.Common.Ticketing.TicketMediaType.Receipt);

				capabilities.AddDeviceFunctionality(DeviceFunction.ReadTicket, TorvoZo.Common.Ticketing.TicketMediaType.Receipt);
				capabilities.AddDeviceFunctionality(DeviceFunction.ReadTicket, TorvoZo.Common.Ticketing.TicketMediaType.Receipt);
				capabilities.AddDeviceFunctionality(DeviceFunction.ReadTicket, TorvoZo.Common.Ticketing.TicketMediaType.Receipt);

				// The equipment flags combine the print head, keycard reader and swatch reader
				// into one value.
				DeviceEquipment equipment = DeviceEquipment.None;
				equipment |= DeviceEquipment.PrintHead;
				equipment |= DeviceEquipment.KeycardReader;
				equipment |= DeviceEquipment.SwatchReader;
				capabilities.Equipment = equipment;
				System.Collections.Generic.List<TicketPosition> ticketFeedPositions = new System.Collections.Generic.List<TicketPosition>();
				ticketFeedPositions.Add(TicketPosition.Manual);
				capabilities.TicketFeedPositions = ticketFeedPositions;
				System.Collections.Generic.List<TicketPosition> ticketEjectPositions = new System.Collections.Generic.List<TicketPosition>();
				ticketEjectPositions.Add(TicketPosition.Front);
				capabilities.TicketEjectPositions = ticketEjectPositions;

				capabilities.PrintingCaps = this.CreateTicketPrinterCapabilities();
			}
			return capabilities;

		}

		/// <summary>
		/// Polls until a read unit requested in readUnit reports activity, or until scanTimeout
		/// expires, and returns None on timeout. The external antenna is checked before the
		/// internal one, so when both are requested and active, ExternalAntenna wins. Because the
		/// check runs before the timeout test, at least one poll happens even with a zero timeout.
		/// </summary>
		protected override Bll4.ReadUnit AutoScan3(Bll4.ReadUnit readUnit, int scanTimeout)
		{
			Bll4.ReadUnit activeUnit = Bll4.ReadUnit.None;
			System.DateTime startTime = System.DateTime.Now;
			do
			{
				// The external antenna counts as active when a data carrier is present. The
				// internal antenna counts as active when a ticket is inserted in the device.
				if ((readUnit & Bll4.ReadUnit.ExternalAntenna) != 0 && _bll4DataCarrierAccess.IsDataCarrierPresent(Bll4.ReadUnit.ExternalAntenna))
				{
					activeUnit = Bll4.ReadUnit.ExternalAntenna;
					break;
				}
				else if ((readUnit & Bll4.ReadUnit.InternalAntenna) != 0 && _theDevice.IsTicketInserted())
				{
					activeUnit = Bll4.ReadUnit.InternalAntenna;
					break;
				}

				// With a sleep of about 33 ms, each pass gives roughly 30 polls per second, not
				// counting the time the checks themselves take.
				System.Threading.Thread.Sleep(33);  // 33ms --> 30 Hz
			} while (!TorvoZo.Common.Time.TimeHelper.IsTimeExpired(startTime, scanTimeout));

			return activeUnit;
		}

		/// <summary>
		/// This device keeps no config records; each call returns a new empty list.
		/// </summary>
		public override System.Collections.Generic.List<TorvoZo.Devices.Bll4ConfigRecord> GetConfigRecords()
		{
			System.Collections.Generic.List<TorvoZo.Devices.Bll4ConfigRecord> configRecords = new System.Collections.Generic.List<TorvoZo.Devices.Bll4ConfigRecord>();
			return configRecords;
		}

		/// <summary>
		/// The given records are ignored.
		/// </summary>
		public override void SetConfigRecords(System.Collections.Generic.List<TorvoZo.Devices.Bll4ConfigRecord> configRecords)
		{
			return;
		}

		public override void ClearConfigRecords()
		{
			return;
		}

		public override bool IsWirelessConnection()
		{
			return false;
		}

		public override FileFilterCollection CreateFirmwareFileNameFilter()
		{
			// The filter pattern asks for exactly six characters after TM, while
			// IsFirmwareFileNameCorrect checks only the prefix and suffix.
			return new FileFilterCollection { new FileFilter("Cox70TDM firmware (TM*.x70)", "TM??????.x70") };
		}

		public override bool IsFirmwareFileNameCorrect(string fileName)
		{
			bool verkay = false;
			string fn = System.IO.Path.GetFileName(fileName);
			// The check ignores letter case and length, so "tm123456.X70" and "TMx70" both pass,
			// while "TM123456.bin" fails.
			if (fn.StartsWith("TM", System.StringComparison.OrdinalIgnoreCase) && fn.EndsWith("x70", System.StringComparison.OrdinalIgnoreCase))
			{
				verkay = true;
			}
			return verkay;
		}

		public override bool CanHandleFirmwareFile(string fileName)
		{
			return true;
		}

		public override System.Collections.ObjectModel.Collection<FirmwareUpdate> CollectFirmwareUpdate(string directoryName, System.IO.SearchOption searchOption)
		{
			// A null or empty name throws ArgumentNullException; a directory that does not exist
			// throws ArgumentException.
			if (string.IsNullOrEmpty(directoryName)) throw new System.ArgumentNullException("directoryName");
			if (!System.IO.Directory.Exists(directoryName)) throw new System.ArgumentException("directoryName");

			// The current Version is passed to the helper along with the name parts TM, ??????,
			// .x70, which match the file filter.
			System.Collections.ObjectModel.Collection<FirmwareUpdate> firmwareUpdates = TorvoZo.Devices.DeviceHelper.CollectFirmwareUpdate("Cox70TDM", "TM", "??????", ".x70", directoryName, searchOption, this.Version);
			return firmwareUpdates;
		}

		public override System.Collections.ObjectModel.Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, System.IO.SearchOption searchOption, bool useDirectoryVersion)
		{
			System.Collections.ObjectModel.Collection<FirmwareUpdate> firmwareUpdates = new System.Collections.ObjectModel.Collection<FirmwareUpdate>();

			System.Collections.ObjectModel.Collection<FirmwareUpdate> updates = this.CollectFirmwareUpdate(directory, searchOption);
			// useDirectoryVersion is passed to the helper's filter unchanged.
			firmwareUpdates = DeviceHelper.FilterFirmwareUpdates(updates, useDirectoryVersion);
			return firmwareUpdates;
		}

		public override void UpdateFirmware(FirmwareUpdate firmwareUpdate)
		{
			if (firmwareUpdate == null) throw new System.ArgumentNullException("firmwareUpdate");
			this.UpdateFirmware(firmwareUpdate.FullFileName);
		}

		public override void UpdateFirmware(string fileName, int subDeviceId)
		{
			// subDeviceId is ignored because the download goes to the single device.
			this.UpdateFirmware(fileName);
		}

		public override void UpdateFirmware(string fileName)
		{
			// These checks run in order before the lock is taken or any notification is raised, so
			// a bad name or a missing file leaves the device untouched.
			if (string.IsNullOrEmpty(fileName)) throw new System.ArgumentNullException("fileName");
			if (!System.IO.File.Exists(fileName)) throw new System.IO.FileNotFoundException("Firmware file not found", fileName);
			if (!IsFirmwareFileNameCorrect(fileName)) throw new DeviceException(DeviceErrorCode.FirmwareDownloadInvalidFileName);
			if (!this.CanHandleFirmwareFile(fileName)) throw new DeviceException(DeviceErrorCode.FirmwareDownloadInvalidFileName);

			TorvoZo.Diagnostics.Trace.Write("Cox70TDMDeviceSO.FirmwareUpdate() entered!", TorvoZo.Diagnostics.TraceLevel.Function, "Cox70TDM", "CDL");
			TorvoZo.Devices.DeviceHelper.TraceDeviceVersionInfo((BaseDevice)_theDevice, TorvoZo.Diagnostics.TraceLevel.Info, "Cox70TDM", "CDL");
			TorvoZo.Diagnostics.Trace.Write("Applying firmware file " + System.IO.Path.GetFileName(fileName), TorvoZo.Diagnostics.TraceLevel.Info, "Cox70TDM", "CDL");

			// Everything up to the final state changes runs under the device's Synchronizer lock,
			// so other users of that lock wait for the whole download, reboot and reconnect.
			lock (_theDevice.Synchronizer)
			{
				try
				{
					OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Enter, 0));
					System.Threading.Thread.Sleep(100);
					OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Enter, 100));

					// Send enter DL command: we ignore result.
					try
					{
						// Errors here are swallowed; the device may already be in boot mode or may
						// be restarting.
						_theDevice.EnterBoot();
					}
					catch
					{;}

					// Wait some time: maybe device is restarting and CANNOT respond to DOWNLOAD MODE.
					System.Threading.Thread.Sleep(2500);

					// Transfer download file:

					try
					{
						using (System.IO.StreamReader sr = new System.IO.StreamReader(fileName))
						{                            
                            // Starting at -1 makes sure the first computed percentage, even 0,
                            // raises a Download notification.
                            int oldPercent = -1;
							string data;
							while ((data = sr.ReadLine()) != null)
							{
								// Parse line: read command type
								int commandType = data[1] - '0';
								byte[] fileData = new byte[0];
								// Type 0 is the header, type 2 is data, and type 8 is the trailer.
								// Any other type aborts the download.
								if (commandType == 0)
								{                                    
									// The header of the DL file
									byte[] inData = OposDeviceSO.ConvertHexStringToByteArray(data.Substring(8));
									// The header payload is hex starting at offset 8. The frame
									// adds two prefix bytes, one length byte and a trailing zero,
									// so 10 decoded bytes give a 14-byte frame whose length byte
									// is 11.
									int fileDataLength = inData.Length + 4;
									fileData = new byte[fileDataLength];
									fileData[0] = 83;   // S
									fileData[1] = 48;
									fileData[2] = (byte)(inData.Length + 1);
									inData.CopyTo(fileData, 3);
									fileData[fileDataLength - 1] = 0; // Terminierung
								}
								else if (commandType == 2)
								{                                    
									// Data
									byte[] inData = OposDeviceSO.ConvertHexStringToByteArray(data.Substring(2));
									// The data payload is hex starting at offset 2, and the frame
									// is two bytes longer than the decoded bytes.
									fileData = new byte[inData.Length + 2];
									fileData[0] = 83;   // S
									fileData[1] = 50;
									inData.CopyTo(fileData, 2);
									fileData[fileData.Length - 1] = 0; // Terminierung
								}
								else if (commandType == 8)
								{
									// The trailer of the DL file                                    
									
									// dummy
								}

								else
								{
									// Thrown inside the try, so it reaches callers as a
									// DeviceException with FirmwareDownloadFailed, not as
									// InvalidDataException.
									throw new System.IO.InvalidDataException("Cox70TDMDeviceSO.FirmwareUpdate() - Unknown type in download file.");
								}

								// Response for file command (don't wait for file data)
								if (fileData != null && fileData.Length > 0)
								{                                    
									// A trailer record leaves fileData empty, so nothing is sent
									// for it.
									_theDevice.LoadBootData(fileData);
								}

								// The percentage is the stream position over the stream length,
								// rounded. For example, 512 of 2048 bytes gives 25. StreamReader
								// reads ahead into a buffer, so the position can run ahead of the
								// lines actually sent.
								int percentDone = System.Convert.ToInt32(System.Math.Round(System.Convert.ToDecimal(sr.BaseStream.Position) / System.Convert.ToDecimal(sr.BaseStream.Length) * 100, 0));
								// A notification is raised only when the rounded percentage
								// changes.
								if (percentDone != oldPercent)
								{
									oldPercent = percentDone;
									OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Download, oldPercent));
								}
							}

							
						}
					}   
					catch (System.Exception exc)
					{
						TorvoZo.Diagnostics.Trace.WriteException("Error during firmware update!", exc, "Cox70TDM", "CDL");
						// Any failure while reading or sending is logged and rethrown as
						// FirmwareDownloadFailed. The later steps are skipped, but the Exit
						// notifications in the outer finally still run.
						throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, exc);
					}
					finally
					{
						// Download 100 is reported even when the transfer failed.
						OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Download, 100));
					}

					// Send reboot command : we ignore result.
					try
					{
						byte[] loadData = new byte[4];
						loadData[0] = 83;
						loadData[1] = 57;
						loadData[2] = 1;
						loadData[3] = 0;

						// The four-byte frame asks the device to reboot. As with EnterBoot, errors
						// are swallowed because the device may drop the link.
						_theDevice.LoadBootData(loadData);
					}
					catch
					{;}

					// Restart device(s)
					try
					{
						OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Reconnect, 0));

						// Reconnect to bootloader , restart app.
						for (int i = 5; i > 0; --i)
						{
							try
							{
								// i counts down from 5 to 1, so progress goes 0, 20, 40, 60 and 80
								// over the five attempts.
								double percent = (5 - i) * 20.0;
								OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Reconnect, percent));
								// Each attempt disconnects, waits 3 s, reconnects and waits 3 s
								// more, so five failed attempts take at least 30 s.
								this.BaseDevice.Disconnect();
								System.Threading.Thread.Sleep(3000);
								this.BaseDevice.Connect();
								System.Threading.Thread.Sleep(3000);

								this.OnDeviceConnected();
								// Applying the active config again uses the Version read after
								// reconnecting, so the permission-table Clear rule in ApplyConfig
								// is checked against the new firmware.
								TorvoZo.Devices.DeviceConfig config = ActiveConfig;
								if (config != null)
								{
									this.ApplyConfig(config);
								}
								// 6 - i gives the attempt number: i = 5 is attempt 1, and i = 1 is
								// attempt 5.
								TorvoZo.Diagnostics.Trace.Write("Cox70TDMDeviceSO.FirmwareUpdate() - Reconnect success, trial count is " + (6 - i).ToString(), TorvoZo.Diagnostics.TraceLevel.Function, "Cox70TDM", "CDL");
								break;
							}
							catch (System.Exception)
							{
								// Failures in attempts 1 to 4 are swallowed so the loop retries;
								// only the fifth failure is rethrown, then logged and wrapped as
								// FirmwareDownloadFailed.
								if (i <= 1)
								{
									throw;
								}
							}
						}
					}
					catch (System.Exception exc)
					{
						TorvoZo.Diagnostics.Trace.WriteException("Error during reconnect after firmware update!", exc, "Cox70TDM", "CDL");
						throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, exc);
					}
					finally
					{
						OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Reconnect, 100));
					}
				}
				finally
				{
					// Update state values in Device Service classes
					OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Exit, 0));
					// Exit 0 and Exit 100 are raised whether the update succeeded or failed.
					System.Threading.Thread.Sleep(100);
					OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Exit, 100));
				}

				// These state updates run only when no exception escaped the steps above; they
				// mirror the device's state after the download.
				SetDeviceState(this._theDevice.DeviceState);
				SetDeviceBusyState(DeviceBusyState.Idle);
				SetPowerState(PowerState.Online);

				// When the active config asks for it, a short Offline then Online power transition
				// is raised so listeners see a power state change after the update.
				if (ActiveConfig != null && ActiveConfig.RaisePowerStateChangedEventAfterFirmwareUpdate)
				{
					SetPowerState(PowerState.Offline);
					System.Threading.Thread.Sleep(100);
					SetPowerState(PowerState.Online);
				}
			}// lock

			TorvoZo.Diagnostics.Trace.Write("Firmware update OK!", TorvoZo.Diagnostics.TraceLevel.Info, "Cox70TDM", "CDL");
			TorvoZo.Devices.DeviceHelper.TraceDeviceVersionInfo((BaseDevice)_theDevice, TorvoZo.Diagnostics.TraceLevel.Info, "Cox70TDM", "CDL");
			TorvoZo.Diagnostics.Trace.Write("Cox70TDMDeviceSO.FirmwareUpdate() finished", TorvoZo.Diagnostics.TraceLevel.Function, "Cox70TDM", "CDL");
		}
		#endregion

	}
}
