using System;
using System.Collections.ObjectModel;
using TorvoZo.Communications;
using TorvoZo.DataCarriers;
using TorvoZo.Diagnostics;
using System.Drawing;

namespace TorvoZo.Devices
{
	#region Co460DeviceSO class

	//*****************************************************************************
	/// <summary>
	///		Device object of a CO460 device.
	/// </summary>
	public partial class Co460DeviceSO: DeviceSO, ICo460Extension, ITicketPrinter, ITicketEraser, ITicketPositioner, ITicketProducer, ITicketPrinterDevice, IDataCarrierReader, IDataCarrierWriter, ITicketPrinter2, ITicketProducer2, ITicketTransporter, ITicketDetector, ICleanable, IUpdatable, IDrawer, IBll4PermissionTableManipulator, IRFIDReader, IBll4Configurator
	{
		#region methods

		/// <summary>
		///		Finds a <see cref="TorvoZo.Devices.FirmwareUpdate" /> instance file specified by fileExtension in the given firmware update collection and returns it or <see langword="null" />.
		/// </summary>
		/// <param name="fus">
		///		A firmware update collection instance.
		/// </param>
		/// <param name="useDirectoryVersion">
		///		The search is based on comparing the version found in the file system with the version found in the device's version info.
		///		With this argument set to <see langword="true" /> the firmware update instance with the newest version will be returned if found in the device's version info.<br />
		///		Setting this parameter to <see langword="true" /> is not recommended, as it may prevent a firmware update.
		/// </param>
		/// <param name="fileExtension">
		///		A file name extension specifying a file belonging to the firmware's BLL4 part.
		/// </param>
		/// <returns>
		///		Returns a <see cref="TorvoZo.Devices.FirmwareUpdate" /> instance file specified by fileExtension in the given firmware update collection or <see langword="null" />.
		/// </returns>
		private FirmwareUpdate FilterFirmwareUpdateBll4(Collection<FirmwareUpdate> fus, string fileExtension, bool useDirectoryVersion)
		{
			FirmwareUpdate         fuResult      = null;
			FirmwareUpdate         fuFallback    = null;
			
			// search newest version of firmware with extension fileExtension
 			foreach (FirmwareUpdate item in fus)
			{
				// Only BLL4 files (sub-device 11) qualify, and the extension match ignores case.
				if (item.SubDeviceId != null && item.SubDeviceId == 11 && item.FileNameOnly.EndsWith(fileExtension, StringComparison.OrdinalIgnoreCase))
				{
					// Without useDirectoryVersion, only files newer than the installed version are
					// candidates. With it, every file is a candidate and the newest one wins, even
					// when it is older than the installed version.
					if (useDirectoryVersion == false && item.FileVersion > item.InstalledFirmwareVersion) // newer version only
					{
						if (fuFallback == null || item.FileVersion > fuFallback.FileVersion)
						{
							fuFallback = item;
						}
					}
					else if (useDirectoryVersion == true) // also identical versions
					{
						if (fuFallback == null || item.FileVersion > fuFallback.FileVersion)
						{
							fuFallback = item;
						}
					}
				}
			} // foreach

			// A candidate equal to the installed version is dropped, so null means there is
			// nothing to install. Example with 2.0 installed: files 1.5, 2.0 and 2.1 give 2.1
			// either way. Files 1.5 and 2.0 give null either way, because with useDirectoryVersion
			// 2.0 is picked and then dropped. A single file 1.5 gives null without
			// useDirectoryVersion and 1.5 with it.
			if (fuFallback != null && fuFallback.FileVersion != fuFallback.InstalledFirmwareVersion)
			{
				fuResult = fuFallback;
			}

			return fuResult;
		} // FilterFirmwareUpdateBll4


		/// <summary>
		///		Finds a <see cref="TorvoZo.Devices.FirmwareUpdate" /> instance file specified by <see cref="TorvoZo.Devices.ScriptPackageVersionInfo.PackagePrefix" /> property of the given srcriptVersionInfo argument
		///		in the given firmware update collection and returns it or <see langword="null" />.
		/// </summary>
		/// <param name="fus">
		///		A firmware update collection instance.
		/// </param>
		/// <param name="useDirectoryVersion">
		///		The search is based on comparing the version found in the file system with the version found in the device's version info.
		///		With this argument set to <see langword="true" /> the firmware update instance with the newest version will be returned if found in the device's version info.<br />
		///		Setting this parameter to <see langword="true" /> is not recommended, as it may prevent a firmware update.
		/// </param>
		/// <param name="srcriptVersionInfo">
		///		A script package version info instance specifying a firmware file belonging to the firmware's BLL4 part.
		/// </param>
		/// <returns>
		///		Returns a <see cref="TorvoZo.Devices.FirmwareUpdate" /> instance file specified by SkriptVersionInfo.PackagePrefix in the given firmware update collection or <see langword="null" />.
		/// </returns>
		private FirmwareUpdate FilterFirmwareUpdateBll4(Collection<FirmwareUpdate> fus, ScriptPackageVersionInfo srcriptVersionInfo, bool useDirectoryVersion)
		{
			FirmwareUpdate fuResult = null;

			// A missing script version info yields null, not an exception. The package file is
			// always searched with the "p70" extension.
			if (srcriptVersionInfo != null)
			{
				fuResult = FilterFirmwareUpdateBll4(fus, srcriptVersionInfo.PackagePrefix, "p70", useDirectoryVersion);
			}

			return fuResult;
		} // FilterFirmwareUpdateBll4


		/// <summary>
		///		Finds a <see cref="TorvoZo.Devices.FirmwareUpdate" /> instance file specified by filePrefix and fileExtension in the given firmware update collection and returns it or <see langword="null" />.
		/// </summary>
		/// <param name="fus">
		///		A firmware update collection instance.
		/// </param>
		/// <param name="filePrefix">
		///		A file prefix specifying a file belonging to the firmware's BLL4 part.
		/// </param>
		/// <param name="useDirectoryVersion">
		///		The search is based on comparing the version found in the file system with the version found in the device's version info.
		///		With this argument set to <see langword="true" /> the firmware update instance with the newest version will be returned if found in the device's version info.<br />
		///		Setting this parameter to <see langword="true" /> is not recommended, as it may prevent a firmware update.
		/// </param>
		/// <param name="fileExtension">
		///		A file name extension specifying a file belonging to the firmware's BLL4 part.
		/// </param>
		/// <returns>
		///		Returns a <see cref="TorvoZo.Devices.FirmwareUpdate" /> instance file specified by filePrefix and fileExtension in the given firmware update collection or <see langword="null" />.
		/// </returns>
		private FirmwareUpdate FilterFirmwareUpdateBll4(Collection<FirmwareUpdate> fus, string filePrefix, string fileExtension, bool useDirectoryVersion)
		{
			FirmwareUpdate fuResult   = null;
			FirmwareUpdate fuFallback = null;

			// search newest version of firmware with prefix filePrefix and extension fileExtension
 			foreach (FirmwareUpdate item in fus)
			{
				// The rules are the same as in the extension-only overload, and the prefix is also
				// compared without regard to case.
				if (item.SubDeviceId != null && item.SubDeviceId == 11 && item.FileNameOnly.StartsWith(filePrefix, StringComparison.OrdinalIgnoreCase) && item.FileNameOnly.EndsWith(fileExtension, StringComparison.OrdinalIgnoreCase))
				{
					if (useDirectoryVersion == false && item.FileVersion > item.InstalledFirmwareVersion) // newer version only
					{
						if (fuFallback == null || item.FileVersion > fuFallback.FileVersion)
						{
							fuFallback = item;
						}
					}
					else if (useDirectoryVersion == true) // also identical versions
					{
						if (fuFallback == null || item.FileVersion > fuFallback.FileVersion)
						{
							fuFallback = item;
						}
					}
				}
			} // foreach

			if (fuFallback != null && fuFallback.FileVersion != fuFallback.InstalledFirmwareVersion)
			{
				fuResult = fuFallback;
			}

			return fuResult;
		} // FilterFirmwareUpdateBll4


		//*****************************************************************************
		/// <summary>
		///		Updates the firmware of the device and the sub-device specified by fileName.
		/// </summary>
		/// <param name="firmwareUpdate">
		///		A <see cref="TorvoZo.Devices.FirmwareUpdate" /> instance containing the firmware update data.
		/// </param>
		/// <exception cref="System.ArgumentNullException">
		///		Is thrown when <paramref name="firmwareUpdate" /> is <b>null</b>.
		/// </exception>
		/// <exception cref="TorvoZo.Devices.DeviceException">
		///		Is thrown in all cases when the firmware update failed and/or the device therefore is in an undefined state.
		/// </exception>
		public void UpdateFirmware(FirmwareUpdate firmwareUpdate)
		{
			if (firmwareUpdate == null)
			{
				throw new ArgumentNullException("firmwareUpdate");
			}

			// Only sub-device 11 selects the BLL4 update. An id of 0, any other id and a null id
			// all update the main device.
			if (firmwareUpdate.SubDeviceId != null && firmwareUpdate.SubDeviceId == 11)
			{
				UpdateFirmwareBll4(firmwareUpdate.FullFileName);
			}
			else if (firmwareUpdate.SubDeviceId != null && firmwareUpdate.SubDeviceId == 0)
			{
				UpdateFirmwareMain(firmwareUpdate.FullFileName);
			}
			else
			{
				UpdateFirmwareMain(firmwareUpdate.FullFileName);
			}
		} // UpdateFirmware


		//*****************************************************************************
		/// <summary>
		///		Updates the firmware of the device and the sub-device specified by fileName.
		/// </summary>
		/// <param name="fileName">
		///		Is the file name of the new firmware.
		///		<br />
		///		Must contain an absolute path.
		///		<br />
		///		Example: "c:\files\p422XXXXX.p20".
		/// </param>
		/// <exception cref="System.ArgumentNullException">
		///		Is thrown when <paramref name="fileName" /> is <b>null</b> or empty string.
		/// </exception>
		/// <exception cref="System.IO.FileNotFoundException">
		///		Is thrown when the file <paramref name="fileName" /> is not found.
		/// </exception>
		/// <exception cref="TorvoZo.Devices.DeviceException">
		///		Is thrown in all cases when the firmware update failed and/or the device therefore is in an undefined state.
		/// </exception>
		public void UpdateFirmware(string fileName)
		{
			if (string.IsNullOrEmpty(fileName) == true)
			{
				throw new ArgumentNullException("fileName");
			}

			if (System.IO.File.Exists(fileName) == false)
			{
				throw new System.IO.FileNotFoundException("firmware file not found", fileName);
			}

			// The main file name check runs first, so a name that passes both checks is installed
			// as main firmware.
			if (IsFirmwareFileNameCorrectMain(fileName))
			{
				UpdateFirmwareMain(fileName);
			}
			else if (IsFirmwareFileNameCorrectBll4(fileName))
			{
				UpdateFirmwareBll4(fileName);
			}
			else
			{
				throw new DeviceException(DeviceErrorCode.FirmwareDownloadInvalidFileName);
			}
		} // UpdateFirmware
		
		
		//*****************************************************************************
		/// <summary>
		///		Updates the firmware of the device and the sub-device specified by fileName.
		/// </summary>
		/// <param name="fileName">
		///		Is the file name of the new firmware.
		///		<br />
		///		Must contain an absolute path.
		///		<br />
		///		Example: "c:\files\p422XXXXX.p20".
		/// </param>
		/// <param name="subDeviceId">
		///		 Is the id of the sub device.
		///		<br />
		///		If subDeviceId == 11, the Bll4 sub device is updated.
		///		<br />
		///		If subDeviceId == 0, the main device is updated.
		///		<br />
		///		All other values are invalid.
		/// </param>
		/// <exception cref="System.ArgumentNullException">
		///		Is thrown when <paramref name="fileName" /> is <b>null</b> or empty string.
		/// </exception>
		/// <exception cref="TorvoZo.Devices.DeviceException">
		///		<list type="number">
		///			<listheader>
		///				Is thrown in all cases when the firmware update failed and/or the device therefore is in an undefined state.
		///			</listheader>
		///			<item><term><see cref="TorvoZo.Devices.DeviceErrorCode.FirmwareDownloadInvalidSubDevice" /></term></item>
		///		</list>
		/// </exception>
		public void UpdateFirmware(string fileName, int subDeviceId)
		{
			if (string.IsNullOrEmpty(fileName) == true)
			{
				throw new ArgumentNullException("fileName");
			}

			// The file's existence and name are checked by the selected update method, not here.
			if (subDeviceId == 11)
			{
				UpdateFirmwareBll4(fileName);
			}
			else if (subDeviceId == 0)
			{
				UpdateFirmwareMain(fileName);
			}
			else
			{
				throw new DeviceException(DeviceErrorCode.FirmwareDownloadInvalidSubDevice);
			}
		} // UpdateFirmware


		//*****************************************************************************
		/// <summary>
		///		Updates the firmware of the device specified by fileName.
		/// </summary>
		/// <param name="fileName">
		///		Is the file name of the new firmware.
		///		<br />
		///		Must contain an absolute path.
		///		<br />
		///		Example: "c:\files\p422XXXXX.p20".
		/// </param>
		/// <exception cref="System.ArgumentNullException">
		///		Is thrown when <paramref name="fileName" /> is <b>null</b> or empty string.
		/// </exception>
		/// <exception cref="System.IO.FileNotFoundException">
		///		Is thrown when the file <paramref name="fileName" /> is not found.
		/// </exception>
		/// <exception cref="TorvoZo.Devices.DeviceException">
		///		<list type="number">
		///			<listheader>
		///				Is thrown in all cases when the firmware update failed and/or the device therefore is in an undefined state.
		///			</listheader>
		///			<item><term><see cref="TorvoZo.Devices.DeviceErrorCode.FirmwareDownloadFailed" /></term></item>
		///			<item><term><see cref="TorvoZo.Devices.DeviceErrorCode.FirmwareDownloadInvalidFileName" /></term></item>
		///			<item><term><see cref="TorvoZo.Devices.DeviceErrorCode.DeviceBusy" /></term></item>
		///		</list>
		/// </exception>
		private void UpdateFirmwareMain(string fileName)
		{
			if (String.IsNullOrEmpty(fileName))
			{
				throw new ArgumentNullException("fileName");
			}

			if (System.IO.File.Exists(fileName) == false)
			{
				throw new System.IO.FileNotFoundException("firmware file not found", fileName);
			}

			if (!IsFirmwareFileNameCorrectMain(fileName))
			{
				throw new DeviceException(DeviceErrorCode.FirmwareDownloadInvalidFileName);
			}

			// A correctly named file that the device cannot take is reported with the same
			// FirmwareDownloadInvalidFileName code as a wrong name.
			if (!CanHandleFirmwareFileMain(fileName))
			{
				throw new DeviceException(DeviceErrorCode.FirmwareDownloadInvalidFileName);
			}

			Trace.Write("Co460DeviceSO.UpdateFirmwareMain() entered", TraceLevel.Information, "Co460", "CDL");
			// Version info is traced before and after the update so the log shows the old and the
			// new version.
			DeviceHelper.TraceDeviceVersionInfo(_theDevice, TraceLevel.Information, "Co460", "CDL"); 

			Trace.Write("Applying firmware file " + System.IO.Path.GetFileName(fileName), TraceLevel.Information, "Co460", "CDL");

			// The lock is held for the whole update, including reconnect and config reapply, so no
			// other device operation can run in between.
			using (ObjectLocker locker = new ObjectLocker(BaseDevice.Synchronizer, 10000))
			{
				locker.CheckLock(new DeviceException(DeviceErrorCode.DeviceBusy));

				try
				{
					// Phases are reported in the order Enter, Download, Reconnect, Exit. Each
					// phase goes from 0 to 100.
					OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Enter, 0));
					System.Threading.Thread.Sleep(100);
					OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Enter, 100));

					// first we activate the bootloader on the device

					try
					{
						OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Download, 0));
						_theDevice.UpdateFirmwareMain(fileName);
					}
					catch (Exception ex)
					{
						Trace.WriteException("Error during firmware update!", ex, "Co460", "CDL");
						throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, ex);
					}
					finally
					{
						// This is sent in finally, so listeners see the Download phase reach 100
						// even when the download threw.
						OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Download, 100));
					}

					// now we close the com port and wait for the device to start

					try
					{
						OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Reconnect, 0));

						// Up to 20 reconnect attempts. Since i counts down, the progress is (20 -
						// i) * 5, which is 0 on the first attempt and 95 on the last, and the
						// trace reports attempt 21 - i, from 1 to 20. Each attempt waits at least
						// 3 seconds (500 + 2000 + 500 ms), so a device that never answers is given
						// up after about one minute.
						for (int i = 20; i > 0; --i)
						{
							try
							{
								double progress = (20 - i)*5.0;

								OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Reconnect, progress));

								System.Threading.Thread.Sleep(500);

								// Disconnect and Connect are paired in every attempt, so a
								// connection left half open by a failed attempt is dropped before
								// the next one.
								_theDevice.Disconnect();
								System.Threading.Thread.Sleep(2000);
								_theDevice.Connect();

								System.Threading.Thread.Sleep(500);

								OnDeviceConnected(); // base device opens the low level IO object again!

								// The configuration is reapplied inside the retry loop. An error
								// while applying it therefore counts as a failed attempt and leads
								// to another disconnect and connect.
								DeviceConfig config = ActiveConfig;
								if (null != config)
								{
									ApplyConfig(config);
								}

								Trace.Write("Co460DeviceSO.UpdateFirmwareMain() - Reconnect success, trial count is " + (21 - i).ToString(), TraceLevel.Verbose, "Co460", "CDL");
								break;
							}
							catch (Exception)
							{
								// A failed attempt is swallowed and the loop retries. Only the
								// failure of the last attempt is rethrown, and the outer handler
								// wraps it as FirmwareDownloadFailed.
								if (i <= 1)
								{
									throw;
								}
							}
						}
					}
					catch (Exception ex)
					{
						Trace.WriteException("Co460DeviceSO.UpdateFirmwareMain() - Error during reconnect after firmware update!", ex, "Co460", "CDL");
						throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, ex);
					}
					finally
					{
						OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Reconnect, 100));
					}
				}
				finally
				{
					// Exit is reported on success and on failure alike, so every Enter is followed
					// by an Exit.
					OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Exit, 0));
					System.Threading.Thread.Sleep(100);
					OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Exit, 100));
				}

				// This is reached only when download and reconnect both succeeded. The state is
				// read from the device after the reconnect, and the object is then marked idle and
				// online.
				SetDeviceState(_theDevice.DeviceState);
				SetDeviceBusyState(DeviceBusyState.Idle);
				SetPowerState(PowerState.Online);

				// Switching Offline and back to Online makes listeners see a power state change,
				// although the device is already Online at this point.
				if (this.ActiveConfig != null && this.ActiveConfig.RaisePowerStateChangedEventAfterFirmwareUpdate)
				{
					SetPowerState(PowerState.Offline);
					System.Threading.Thread.Sleep(100);
					SetPowerState(PowerState.Online);
				}
			}

			Trace.Write("Co460DeviceSO.UpdateFirmwareMain() finished", TraceLevel.Information, "Co460", "CDL");

			Trace.Write("Firmware update OK!", TraceLevel.Information, "Co460", "CDL");
			DeviceHelper.TraceDeviceVersionInfo(_theDevice, TraceLevel.Information, "Co460", "CDL"); 
		} // UpdateFirmwareMain


		//*****************************************************************************
		/// <summary>
		///		Updates the firmware of the BLL4 sub device specified by fileName.
		/// </summary>
		/// <param name="fileName">
		///		Is the file name of the new firmware.
		///		<br />
		///		Must contain an absolute path.
		///		<br />
		///		Example: "c:\files\p422XXXXX.p70".
		/// </param>
		/// <exception cref="System.ArgumentNullException">
		///		Is thrown when <paramref name="fileName" /> is <b>null</b> or empty string.
		/// </exception>
		/// <exception cref="System.IO.FileNotFoundException">
		///		Is thrown when the file <paramref name="fileName" /> is not found.
		/// </exception>
		/// <exception cref="TorvoZo.Devices.DeviceException">
		///		<list type="number">
		///			<listheader>
		///				Is thrown in all cases when the firmware update failed and/or the device therefore is in an undefined state.
		///			</listheader>
		///			<item><term><see cref="TorvoZo.Devices.DeviceErrorCode.FirmwareDownloadFailed" /></term></item>
		///			<item><term><see cref="TorvoZo.Devices.DeviceErrorCode.FirmwareDownloadInvalidFileName" /></term></item>
		///			<item><term><see cref="TorvoZo.Devices.DeviceErrorCode.DeviceBusy" /></term></item>
		///		</list>
		/// </exception>
		private void UpdateFirmwareBll4(string fileName)
		{
			if (String.IsNullOrEmpty(fileName))
			{
				throw new ArgumentNullException("fileName");
			}

			if (System.IO.File.Exists(fileName) == false)
			{
				throw new System.IO.FileNotFoundException("firmware file not found", fileName);
			}

			if (!IsFirmwareFileNameCorrectBll4(fileName))
			{
				throw new DeviceException(DeviceErrorCode.FirmwareDownloadInvalidFileName);
			}

			if (!CanHandleFirmwareFileBll4(fileName))
			{
				throw new DeviceException(DeviceErrorCode.FirmwareDownloadInvalidFileName);
			}

			Trace.Write("Co460DeviceSO.UpdateFirmwareBll4() entered", TraceLevel.Verbose, "Co460", "CDL");
			DeviceHelper.TraceDeviceVersionInfo(_theDevice.Bll4Device, TraceLevel.Information, "Co460", "CDL"); 

			Trace.Write("Applying firmware file " + System.IO.Path.GetFileName(fileName), TraceLevel.Information, "Co460", "CDL");

			using (ObjectLocker locker = new ObjectLocker(BaseDevice.Synchronizer, 10000))
			{
				locker.CheckLock(new DeviceException(DeviceErrorCode.DeviceBusy));

				try
				{
					OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Enter, 0));
					System.Threading.Thread.Sleep(100);
					OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Enter, 100));

					try
					{
						// Only firmware 3.x with a minor version of 2 or higher sends the BLL4
						// update through the main device. Every other version, including major
						// versions above 3, talks to the BLL4 device directly.
						if (_theDevice.Version.Major == 3 && _theDevice.Version.Minor >= 2)
						{
							_theDevice.UpdateFirmwareBll4(fileName);
						}
						else
						{
							_theDevice.Bll4Device.UpdateFirmware(fileName);
						}
					}
					catch (Exception ex)
					{
						Trace.WriteException("Error during BLL4 firmware update!", ex, "Co460", "CDL");
						throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, ex);
					}
					finally
					{
						OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Download, 100));
					}

					try
					{
						OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Reconnect, 0));

						System.Threading.Thread.Sleep(0);

						// Unlike the main update, the port is not reopened here. The configuration
						// is reapplied, and the version information is then reloaded so that the
						// closing trace shows the new BLL4 version.
						DeviceConfig config = ActiveConfig;
						if (null != config)
						{
							ApplyConfig(config);
						}

						_theDevice.RefreshVersionInformation();
					}
					catch (Exception ex)
					{
						Trace.WriteException("Error during reconnect after firmware update!", ex, "Co460", "CDL");
						throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, ex);
					}
					finally
					{
						OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Reconnect, 100));
					}
				}
				finally
				{
					OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Exit, 0));
					System.Threading.Thread.Sleep(100);
					OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Exit, 100));
				}

				// As in the main update, this toggle only lets listeners see a power state change.
				// Device state and busy state are not set here.
				if (this.ActiveConfig != null && this.ActiveConfig.RaisePowerStateChangedEventAfterFirmwareUpdate)
				{
					SetPowerState(PowerState.Offline);
					System.Threading.Thread.Sleep(100);
					SetPowerState(PowerState.Online);
				}
			}

			Trace.Write("Co460DeviceSO.UpdateFirmwareBll4() finished", TraceLevel.Information, "Co460", "CDL");

			Trace.Write("Firmware update OK!", TraceLevel.Information, "Co460", "CDL");
			DeviceHelper.TraceDeviceVersionInfo(_theDevice.Bll4Device, TraceLevel.Information, "Co460", "CDL"); 
		} // UpdateFirmwareBll4


		#endregion

		#region events

		/// <summary>
		///		Not used. Use event <see cref="TorvoZo.Devices.IDevice.NotifySent" /> with <see cref="TorvoZo.Devices.DownloadNotifyEventArgs" /> instead!
		/// </summary>
		[Obsolete("use event 'IDevice.NotifySent' with 'DownloadNotifyEventArgs' instead!")]
		public event System.EventHandler<FirmwareUpdateChangedEventArgs> FirmwareUpdateChanged;

		#endregion

		#region helper methods

		/// <summary>
		/// Only Front and Back are mapped. Every other value becomes Unknown instead of throwing.
		/// </summary>
		internal static TicketSide GetTicketReadSide(Co460.TicketSide co460ReadSide)
		{
			TicketSide result = TicketSide.Unknown;

			switch (co460ReadSide)
			{
				case Co460.TicketSide.Front:
				{
					result = TicketSide.Front;
					break;
				}
				case Co460.TicketSide.Back:
				{
					result = TicketSide.Back;
					break;
				}
			}

			return result;
		} // GetTicketReadSide


		/// <summary>
		/// Manual and Front both start from the slot, and the trays map to the card towers.
		/// FrontTray, Retract, Unknown and any value not listed throw a DeviceException.
		/// </summary>
		internal static Co460.TransportPosition GetCo460SourcePosition(TicketPosition sourcePosition)
		{
			Co460.TransportPosition co460SourcePosition = Co460.TransportPosition.Internal;

			switch (sourcePosition)
			{
				case TicketPosition.Manual:
				{
					co460SourcePosition = Co460.TransportPosition.Slot;
					break;
				}
				case TicketPosition.Front:
				{
					co460SourcePosition = Co460.TransportPosition.Slot;
					break;
				}
				case TicketPosition.Internal:
				{
					co460SourcePosition = Co460.TransportPosition.Internal;
					break;
				}
				case TicketPosition.Leporello1:
				{
					co460SourcePosition = Co460.TransportPosition.Leporello1;
					break;
				}
				case TicketPosition.Leporello2:
				{
					co460SourcePosition = Co460.TransportPosition.Leporello2;
					break;
				}
				case TicketPosition.Tray1:
				{
					co460SourcePosition = Co460.TransportPosition.CardTower1;
					break;
				}
				case TicketPosition.Tray2:
				{
					co460SourcePosition = Co460.TransportPosition.CardTower2;
					break;
				}
				case TicketPosition.Tray3:
				{
					co460SourcePosition = Co460.TransportPosition.CardTower3;
					break;
				}
				case TicketPosition.ParkPosition1:
				{
					co460SourcePosition = Co460.TransportPosition.ParkPosition1;
					break;
				}
				case TicketPosition.ParkPosition2:
				{
					co460SourcePosition = Co460.TransportPosition.ParkPosition2;
					break;
				}
				case TicketPosition.External:
				{
					co460SourcePosition = Co460.TransportPosition.External;
					break;
				}
				case TicketPosition.Unknown:
				default:
				{
					throw new DeviceException(DeviceErrorCode.DeviceError, String.Format(("Ticket source position \"{0}\" is not supported!"), sourcePosition));
				}
			}

			return co460SourcePosition;
		} // GetCo460SourcePosition


		/// <summary>
		/// As a target, FrontTray maps to SlotEject and Retract is allowed. The Leporello and tray
		/// positions are not valid targets and throw, as do Unknown and any value not listed.
		/// </summary>
		internal static Co460.TransportPosition GetCo460TargetPosition(TicketPosition targetPosition)
		{
			Co460.TransportPosition co460TargetPosition = Co460.TransportPosition.Internal;

			switch (targetPosition)
			{
				case TicketPosition.Manual:
				{
					co460TargetPosition = Co460.TransportPosition.Slot;
					break;
				}
				case TicketPosition.Front:
				{
					co460TargetPosition = Co460.TransportPosition.Slot;
					break;
				}
				case TicketPosition.FrontTray:
				{
					co460TargetPosition = Co460.TransportPosition.SlotEject;
					break;
				}
				case TicketPosition.Internal:
				{
					co460TargetPosition = Co460.TransportPosition.Internal;
					break;
				}
				case TicketPosition.ParkPosition1:
				{
					co460TargetPosition = Co460.TransportPosition.ParkPosition1;
					break;
				}
				case TicketPosition.ParkPosition2:
				{
					co460TargetPosition = Co460.TransportPosition.ParkPosition2;
					break;
				}
				case TicketPosition.External:
				{
					co460TargetPosition = Co460.TransportPosition.External;
					break;
				}
				case TicketPosition.Retract:
				{
					co460TargetPosition = Co460.TransportPosition.Retract;
					break;
				}
				case TicketPosition.Unknown:
				default:
				{
					throw new DeviceException(DeviceErrorCode.DeviceError, String.Format(("Ticket target position \"{0}\" is not supported!"), targetPosition));
				}
			}

			return co460TargetPosition;
		} // GetCo460TargetPosition


		private static Co460BarcodeBlock GetCo460BarcodeBlock1(Co460.RecordingType co460RecordingType, byte[] barcodeData, BarcodePosition barcodePos, TicketPrinterCapabilities caps)
		{
			if (barcodeData == null)
			{
				throw new ArgumentNullException("barcodeData");
			}

			if (barcodeData.Length == 0)
			{
				throw new ArgumentException("barcodeData");
			}

			if (caps == null)
			{
				throw new ArgumentNullException("caps");
			}

			Co460BarcodeBlock co460BarcodeBlock = null;

			// With these constants, bcWidth is in the same millimetre unit as BarcodePosition. It
			// can therefore be set against barcodePos.Width, and it is turned into dots with
			// resolution / 25.4.
			const float BC_HEIGHT     = 0.254f;
			const float BC_MULTI_WDTH = 2.3333333f;

			float bcWidth  = DataCarrierHelper.CalculateI2Of5BarcodeWidth(barcodeData.Length, BC_HEIGHT, BC_MULTI_WDTH);

			// Without a position, a fixed layout in dots is used. The barcode is always I2of5
			// whatever recording type is passed, runs right to left, is 10 mm high, and sits at X
			// = 320 plus half the barcode width and Y = 140. At a resolution of 200 the height is
			// 10 * 200 / 25.4 = 78.7, rounded to 79 dots.
			if ((object)barcodePos == null) // undefined
			{
				float width     = (bcWidth * caps.VerticalResolution) / 25.4f;

				Co460.BarcodeDirection dir       = Co460.BarcodeDirection.RightToLeft;

				float posX = 320.0f + (width/2);
				float posY = 140.0f;

				float barHeight = ((float)10 * caps.VerticalResolution) / 25.4f;

				// Left Barcode
				co460BarcodeBlock = new Co460BarcodeBlock();
				co460BarcodeBlock.RecordingType = Co460.RecordingType.BarcodeI2of5;
				co460BarcodeBlock.BlockData     = barcodeData;
				co460BarcodeBlock.Border        = true;
				co460BarcodeBlock.Thickness     = 3;
				co460BarcodeBlock.Height        = (int)Math.Round((double)barHeight, 0);
				co460BarcodeBlock.PositionX     = (int)Math.Round((double)posX, 0);
				co460BarcodeBlock.PositionY     = (int)Math.Round((double)posY, 0);
				co460BarcodeBlock.Direction     = dir;
			}
			else // defined
			{
				// A position with PrintDirection None produces no block, and the method returns
				// null.
				if (barcodePos.PrintDirection != BarcodeDirection.Unknown)
				{
					float corX                 = barcodePos.X;
					float corY                 = barcodePos.Y;
					
					// Center moves the start by half the unused field width along the print
					// direction, and Far moves it by all of it. Example: a 40 mm field with a 30
					// mm barcode, Center and LeftToRight gives corX = X + 5; with RightToLeft it
					// gives X - 5.
					if (barcodePos.Alignment != StringAlignment.Near)
					{
						if (barcodePos.Alignment == StringAlignment.Center)
						{
							if (barcodePos.PrintDirection == BarcodeDirection.LeftToRight)
							{
								corX += (barcodePos.Width - bcWidth)/2;
							}
							else if (barcodePos.PrintDirection == BarcodeDirection.RightToLeft)
							{
								corX -= (barcodePos.Width - bcWidth)/2;
							}
							else if (barcodePos.PrintDirection == BarcodeDirection.TopToBottom)
							{
								corY += (barcodePos.Width - bcWidth)/2;
							}
							else if (barcodePos.PrintDirection == BarcodeDirection.BottomToTop)
							{
								corY -= (barcodePos.Width - bcWidth)/2;
							}
						}
						else if (barcodePos.Alignment == StringAlignment.Far)
						{
							if (barcodePos.PrintDirection == BarcodeDirection.LeftToRight)
							{
								corX += barcodePos.Width - bcWidth;
							}
							else if (barcodePos.PrintDirection == BarcodeDirection.RightToLeft)
							{
								corX -= barcodePos.Width - bcWidth;
							}
							else if (barcodePos.PrintDirection == BarcodeDirection.TopToBottom)
							{
								corY += barcodePos.Width - bcWidth;
							}
							else if (barcodePos.PrintDirection == BarcodeDirection.BottomToTop)
							{
								corY -= barcodePos.Width - bcWidth;
							}
						}
					}
						
					float bcHeight             = barcodePos.Height;
					float width                = (bcWidth*caps.VerticalResolution)/25.4f;
					float height               = (bcHeight*caps.VerticalResolution)/25.4f;
					// Coordinates are taken as the fixed reference values minus the position,
					// which mirrors both axes. For that reason, each direction sent to the printer
					// below is the reverse of the requested one.
					float posX                 = (((float)55.245 - barcodePos.X) * caps.HorizontalResolution) / 25.4f;
					float posY                 = (((float)85.745 - barcodePos.Y) * caps.VerticalResolution) / 25.4f;
					Co460.BarcodeDirection dir = Co460.BarcodeDirection.RightToLeft;

					// The start is shifted by the bar height across the print direction: along Y
					// for horizontal barcodes and along X for vertical ones.
					if (barcodePos.PrintDirection == BarcodeDirection.LeftToRight)
					{
						dir  = Co460.BarcodeDirection.RightToLeft;
						posX = (((float)55.245 - corX) * caps.HorizontalResolution) / 25.4f;
						posY = (((float)85.745 - corY) * caps.VerticalResolution) / 25.4f;
						posY = posY - height;
					}
					else if (barcodePos.PrintDirection == BarcodeDirection.RightToLeft)
					{
						dir  = Co460.BarcodeDirection.LeftToRight;
						posX = (((float)55.245 - corX) * caps.HorizontalResolution) / 25.4f;
						posY = (((float)85.745 - corY) * caps.VerticalResolution) / 25.4f;
						posY = posY + height;
					}
					else if (barcodePos.PrintDirection == BarcodeDirection.TopToBottom)
					{
						dir  = Co460.BarcodeDirection.BottomToTop;
						posX = (((float)55.245 - corX) * caps.HorizontalResolution) / 25.4f;
						posX = posX + height;
						posY = (((float)85.745 - corY) * caps.VerticalResolution) / 25.4f;
					}
					else if (barcodePos.PrintDirection == BarcodeDirection.BottomToTop)
					{
						dir  = Co460.BarcodeDirection.TopToBottom;
						posX = (((float)55.245 - corX) * caps.HorizontalResolution) / 25.4f;
						posX = posX - height;
						posY = (((float)85.745 - corY) * caps.VerticalResolution) / 25.4f;
					}

					// The cast truncates the correction to whole dots before it is subtracted. At
					// a resolution of 200, 1.5 mm is 11.8 dots, so 11 dots are subtracted.
					posX -= (int)(1.5f * caps.HorizontalResolution / 25.4f); // Correct X-Position about 1.5 mm
					
					co460BarcodeBlock               = new Co460BarcodeBlock();
					co460BarcodeBlock.RecordingType = co460RecordingType;
					co460BarcodeBlock.BlockData     = barcodeData;
					co460BarcodeBlock.Height        = (int)Math.Round((double)height, 0);
					co460BarcodeBlock.PositionX     = (int)Math.Round((double)posX, 0);
					co460BarcodeBlock.PositionY     = (int)Math.Round((double)posY, 0);
					co460BarcodeBlock.Direction     = dir;
					co460BarcodeBlock.Border        = true;
					co460BarcodeBlock.Thickness     = 3;
				}
			}

			return co460BarcodeBlock;
		} // GetCo460BarcodeBlock1


		private static Co460BarcodeBlock GetCo460BarcodeBlock2(Co460.RecordingType co460RecordingType, byte[] barcodeData, BarcodePosition barcodePos, TicketPrinterCapabilities caps)
		{
			if (barcodeData == null)
			{
				throw new ArgumentNullException("barcodeData");
			}

			Co460BarcodeBlock co460BarcodeBlock = null;

			const float BC_HEIGHT     = 0.254f;
			const float BC_MULTI_WDTH = 2.3333333f;

			float bcWidth = DataCarrierHelper.CalculateI2Of5BarcodeWidth(barcodeData.Length, BC_HEIGHT, BC_MULTI_WDTH);

			// The default layout is the same as in GetCo460BarcodeBlock1, except that the barcode
			// runs left to right and sits at Y = 770.
			if ((object)barcodePos == null) // undefined
			{
				float width     = (bcWidth * caps.VerticalResolution) / 25.4f;

				Co460.BarcodeDirection dir       = Co460.BarcodeDirection.LeftToRight;

				float posX = 320.0f + (width/2);
				float posY = 770.0f;

				float barHeight = ((float)10 * caps.VerticalResolution) / 25.4f;

				co460BarcodeBlock               = new Co460BarcodeBlock();
				co460BarcodeBlock.RecordingType = Co460.RecordingType.BarcodeI2of5;
				co460BarcodeBlock.BlockData     = barcodeData;
				co460BarcodeBlock.Border        = true;
				co460BarcodeBlock.Thickness     = 3;
				co460BarcodeBlock.Height        = (int)Math.Round((double)barHeight, 0);
				co460BarcodeBlock.PositionX     = (int)Math.Round((double)posX, 0);
				co460BarcodeBlock.PositionY     = (int)Math.Round((double)posY, 0);
				co460BarcodeBlock.Direction     = dir;
			}
			else // defined
			{
				float corX                 = barcodePos.X;
				float corY                 = barcodePos.Y;
				
				if (barcodePos.Alignment != StringAlignment.Near)
				{
					if (barcodePos.Alignment == StringAlignment.Center)
					{
						if (barcodePos.PrintDirection == BarcodeDirection.LeftToRight)
						{
							corX += (barcodePos.Width - bcWidth)/2;
						}
						else if (barcodePos.PrintDirection == BarcodeDirection.RightToLeft)
						{
							corX -= (barcodePos.Width - bcWidth)/2;
						}
						else if (barcodePos.PrintDirection == BarcodeDirection.TopToBottom)
						{
							corY += (barcodePos.Width - bcWidth)/2;
						}
						else if (barcodePos.PrintDirection == BarcodeDirection.BottomToTop)
						{
							corY -= (barcodePos.Width - bcWidth)/2;
						}
					}
					else if (barcodePos.Alignment == StringAlignment.Far)
					{
						if (barcodePos.PrintDirection == BarcodeDirection.LeftToRight)
						{
							corX += barcodePos.Width - bcWidth;
						}
						else if (barcodePos.PrintDirection == BarcodeDirection.RightToLeft)
						{
							corX -= barcodePos.Width - bcWidth;
						}
						else if (barcodePos.PrintDirection == BarcodeDirection.TopToBottom)
						{
							corY += barcodePos.Width - bcWidth;
						}
						else if (barcodePos.PrintDirection == BarcodeDirection.BottomToTop)
						{
							corY -= barcodePos.Width - bcWidth;
						}
					}
				}
						
				float bcHeight             = barcodePos.Height;
				float width                = (bcWidth*caps.VerticalResolution)/25.4f;
				float height               = (bcHeight*caps.VerticalResolution)/25.4f;
				// Here the position is used as given, without mirroring, and the direction sent to
				// the printer equals the requested one.
				float posX                 = (barcodePos.X * caps.HorizontalResolution) / 25.4f;
				float posY                 = (barcodePos.Y * caps.VerticalResolution) / 25.4f;
				Co460.BarcodeDirection dir = Co460.BarcodeDirection.LeftToRight;

				if (barcodePos.PrintDirection == BarcodeDirection.LeftToRight)
				{
					posX = (corX * caps.HorizontalResolution) / 25.4f;
					posY = (corY * caps.VerticalResolution) / 25.4f;
					posY = posY + height;
					dir  = Co460.BarcodeDirection.LeftToRight;
				}
				else if (barcodePos.PrintDirection == BarcodeDirection.RightToLeft)
				{
					posX = (corX * caps.HorizontalResolution) / 25.4f;
					posY = (corY * caps.VerticalResolution) / 25.4f;
					posY = posY - height;
					dir  = Co460.BarcodeDirection.RightToLeft;
				}
				else if (barcodePos.PrintDirection == BarcodeDirection.TopToBottom)
				{
					posX = (corX * caps.HorizontalResolution) / 25.4f;
					posY = (corY * caps.VerticalResolution) / 25.4f;
					dir  = Co460.BarcodeDirection.TopToBottom;
				}
				else if (barcodePos.PrintDirection == BarcodeDirection.BottomToTop)
				{
					posX = (corX * caps.HorizontalResolution) / 25.4f;
					posY = (corY * caps.VerticalResolution) / 25.4f;
					dir  = Co460.BarcodeDirection.BottomToTop;
				}

				// The correction is truncated as in GetCo460BarcodeBlock1, but here it is added.
				// At a resolution of 200, 0.2 mm is 1.57 dots, so 1 dot is added.
				posX += (int)(0.2f  * caps.HorizontalResolution / 25.4f); // Correct X-Position about 0.2 mm
				
				co460BarcodeBlock               = new Co460BarcodeBlock();
				co460BarcodeBlock.RecordingType = co460RecordingType;
				co460BarcodeBlock.BlockData     = barcodeData;
				co460BarcodeBlock.Height        = (int)Math.Round((double)height, 0);
				co460BarcodeBlock.PositionX     = (int)Math.Round((double)posX, 0);
				co460BarcodeBlock.PositionY     = (int)Math.Round((double)posY, 0);
				co460BarcodeBlock.Direction     = dir;
				co460BarcodeBlock.Border        = true;
				co460BarcodeBlock.Thickness     = 3;
			}

			return co460BarcodeBlock;
		} // GetCo460BarcodeBlock2


		/// <summary>
		/// Only FastRetract and PrepareNextCard carry over. Every other feed option is dropped, and
		/// an input without these flags gives None.
		/// </summary>
		private static Co460.TransportOptions GetCo460TransportOptions(FeedOptions feedOptions)
		{
			Co460.TransportOptions co460TransportOption = Co460.TransportOptions.None;

			if ((feedOptions & FeedOptions.FastRetract) != 0)
			{
				co460TransportOption |= Co460.TransportOptions.FastRetract;
			}

			if ((feedOptions & FeedOptions.PrepareNextCard) != 0)
			{
				co460TransportOption |= Co460.TransportOptions.PrepareNextCard;
			}

			return co460TransportOption;
		} // GetCo460TransportOptions


		private static Bll4.ReadUnit GetBll4ReadUnit(Co460.SensorFlags co460Sensor)
		{
			Bll4.ReadUnit bll4ReadUnit = Bll4.ReadUnit.None;

			// AllBarcodeReaders is a mask, so any single barcode reader flag selects the Barcode
			// unit.
			if ((co460Sensor & Co460.SensorFlags.AllBarcodeReaders) != 0)
			{
				bll4ReadUnit |= Bll4.ReadUnit.Barcode;
			}

			if ((co460Sensor &  Co460.SensorFlags.InternalBllAntenna) != 0)
			{
				bll4ReadUnit |= Bll4.ReadUnit.InternalAntenna;
			}

			if ((co460Sensor &  Co460.SensorFlags.ExternalBllAntenna) != 0)
			{
				bll4ReadUnit |= Bll4.ReadUnit.ExternalAntenna;
			}

			if ((co460Sensor &  Co460.SensorFlags.MagneticReader) != 0)
			{
				bll4ReadUnit |= Bll4.ReadUnit.Magnet;
			}

			return bll4ReadUnit;
		} // GetBll4ReadUnit


		/// <summary>
		/// The read units of all positions are combined. An empty array gives None, and null
		/// throws.
		/// </summary>
		private static Bll4.ReadUnit GetBll4ReadUnit(DataCarrierReadWritePosition[] positions)
		{
			if (positions == null)
			{
				throw new ArgumentNullException("positions", "read/write position instance must not be a null instance!");
			}

			Bll4.ReadUnit bll4ReadUnit = Bll4.ReadUnit.None;

			foreach (DataCarrierReadWritePosition pos in positions)
			{
				if ((pos & DataCarrierReadWritePosition.BarcodeScanner) != 0)
				{
					bll4ReadUnit |= Bll4.ReadUnit.Barcode;
				}

				if ((pos &  DataCarrierReadWritePosition.InternalAntenna) != 0)
				{
					bll4ReadUnit |= Bll4.ReadUnit.InternalAntenna;
				}

				if ((pos &  DataCarrierReadWritePosition.ExternalAntenna) != 0)
				{
					bll4ReadUnit |= Bll4.ReadUnit.ExternalAntenna;
				}

				if ((pos &  DataCarrierReadWritePosition.MagnetReader) != 0)
				{
					bll4ReadUnit |= Bll4.ReadUnit.Magnet;
				}
			}

			return bll4ReadUnit;
		} // GetBll4ReadUnit


		private static Bll4.ReadFlags GetBll4ReadFlags(DataCarrierReadParams readParams)
		{
			Bll4.ReadFlags result = Bll4DataCarrierAccess.CreateBll4ReadFlags(readParams);

			return result;
		} // GetBll4ReadFlags


		private static Bll4.Technology GetBll4Technology(DataCarrierTechnology technology)
		{
			return Bll4DataCarrierAccess.CreateBll4TechnologyFlags(technology);
		} // GetBll4Technology

		#endregion
	}

	#endregion
}
