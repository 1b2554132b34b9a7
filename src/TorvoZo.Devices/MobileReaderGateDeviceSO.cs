using System;
using System.Collections.ObjectModel;

using TorvoZo.Communications;

namespace TorvoZo.Devices
{
  /// <summary>
  /// Represents server side device object for MobileReader.Gate devices
  /// </summary>
  public class MobileReaderGateDeviceSO : TicketReaderFamilyDeviceSO
  {
    private MobileReaderGateDeviceSO()
    { }

    public MobileReaderGateDeviceSO(Communication comm)
    {
      // Needs _theDevice to exist first, because the data carrier access is built on its
      // Bll4Device.
      _theDevice = new MobileReaderGate(comm);
      _bll4DataCarrierAccess = new Bll4DataCarrierAccess(_theDevice.Bll4Device);
    }

    #region Properties

    private MobileReaderGateConfig MyActiveConfig
    {
      get
      {
        return (MobileReaderGateConfig)base.ActiveConfig;
      }
    }

    #endregion // Properties

    public override bool IsValidDeviceComm(Communication comm)
    {
      return comm is TorvoZoSIO450SimpleProtocol;
    }

    protected override void BaseDeviceConnect()
    {
      Diagnostics.Trace.Write("MobileReaderrGateDeviceSO.BaseDeviceConnect() entered", Diagnostics.TraceLevel.Verbose, "MRGate", "CDL");
      SerialProperties serialProps = _theDevice.InnermostCommunication.GetProperties() as SerialProperties;
      // Only the literal port name "(auto)", in any letter case, triggers detection. If detection
      // finds nothing, the name stays "(auto)" and Connect still runs with it.
      if (serialProps != null && serialProps.PortName.Equals("(auto)", StringComparison.OrdinalIgnoreCase))
      {
        string portName = DeviceDetector.DetectMobileReaderGateDevicePort();
        if (!string.IsNullOrEmpty(portName))
        {
          serialProps.PortName = portName;
          _theDevice.Communication.InnerCommunication.ApplyProperties(serialProps);
        } // End of if()
      } // End of if()
      _theDevice.Connect();
      // Runs only after Connect has returned without throwing.
      OnDeviceConnected();
      Diagnostics.Trace.Write("MobileReaderrGateDeviceSO.BaseDeviceConnect() finished", Diagnostics.TraceLevel.Verbose, "MRGate", "CDL");
    }

    protected override void ApplyConfig(DeviceConfig config)
    {
      if (config == null)
      {
        throw new ArgumentNullException("config", "config must not be a null instance");
      }
      MobileReaderGateConfig pConfig = config as MobileReaderGateConfig;
      if (pConfig == null)
      {
        throw new ArgumentException("Specified configuration must be of type MobileReaderGateConfig", "config");
      }
      // Only MobileReaderGateConfig instances reach base.ApplyConfig; MyActiveConfig casts
      // ActiveConfig to that type without a check.
      base.ApplyConfig(config);
    }

    protected override void OnDeviceConnected()
    {
      base.OnDeviceConnected();
    }

    /// <summary>
    /// Reads the charge state of a MobileReader.Gate.
    /// </summary>
    /// <remarks>
    /// <para>The charge state is reported as percentage of the maximum possible 
    /// charge. A minimum charge state is 50% which is also reported when no power supply is connected.</para>
    /// <para>For new devices (manufactured in January 2010 and afterwards) the charge 
    /// state is reported up to 104%. For this fact the battery typeis stored in the command 
    /// class EnhancedReaderConfiguration (attributes BatteryTypeId and IsChargeStateEnhanced) 
    /// which serves as a differtiator in the calculation process. If the charge state 
    /// for a newly manufactured device does not exceed 100% this indicates a faulty 
    /// battery.</para>
    /// </remarks>
    public int ChargeState
    {
      get
      {
        return ((MobileReaderGate)_theDevice).GetChargeState();
      }
    }

    public override FileFilterCollection CreateFirmwareFileNameFilter()
    {
      return new FileFilterCollection
      {
        new FileFilter("MobileReader.Gate firmware (KB*.o70)", "KB??????.o70"),
        new FileFilter("MobileReader.Gate bootloader (KB*.b70)", "KB??????.b70"),
        new FileFilter("MobileReader.Gate script (*.p70)", "????????????.p70")
      };
    }

    public override bool IsFirmwareFileNameCorrect(string fileName)
    {
      // Only the prefix and suffix are tested, not the fixed name lengths used by the file
      // filters. The suffix is matched without the dot, and script files need no KB prefix.
      bool result = false;
      string fi = System.IO.Path.GetFileName(fileName);
      if (fi.StartsWith("KB", StringComparison.OrdinalIgnoreCase) && fi.EndsWith("b70", StringComparison.OrdinalIgnoreCase))
      { // Bootloader file
        result = true;
      }
      else if (fi.StartsWith("KB", StringComparison.OrdinalIgnoreCase) && fi.EndsWith("o70", StringComparison.OrdinalIgnoreCase))
      { // Application file
        result = true;
      }
      else if (fi.EndsWith("p70", StringComparison.OrdinalIgnoreCase))
      { // Script file
        result = true;
      }
      return result;
    }

    /// <summary>
    /// Checks whether the bootloader of the device can handle the specified firmware file.
    /// </summary>
    /// <param name="fileName">The firmware file to check.</param>
    /// <returns>True if the device can handle the passed file, false otherwise.</returns>
    public override bool CanHandleFirmwareFile(string fileName)
    {
      return CanHandleFirmwareFileSD803(fileName);
    }


    private bool CanHandleFirmwareFileSD803(string fileName)
    {
      bool result = false;
      string fi = System.IO.Path.GetFileName(fileName);
      // Bootloader and application files are always accepted. A script file is accepted only when
      // a bootloader version is known and is at least 1.0.14.
      if (fi.EndsWith("b70", StringComparison.OrdinalIgnoreCase))
      { // Bootloader file
        result = true;
      }
      else if (fi.EndsWith("o70", StringComparison.OrdinalIgnoreCase))
      { // Application file
        result = true;
      }
      else if (fi.EndsWith("p70", StringComparison.OrdinalIgnoreCase))
      { // Script file
        if (_theDevice.BootloaderVersionInfo != null)
        { // A bootloader version is known
          if (_theDevice.BootloaderVersionInfo.FwVersion >= new Version(1, 0, 14))
          { // New TorvoZo Bootloader 1.0.14 or higher is supported by this DSM
            result = true;
          }
        }
      }
      return result;
    }

    public override Collection<FirmwareUpdate> CollectFirmwareUpdate(string directoryName, System.IO.SearchOption searchOption)
    {
      // An empty string is also reported as ArgumentNullException.
      if (String.IsNullOrEmpty(directoryName))
      {
        throw new ArgumentNullException("directoryName");
      }
      if (!System.IO.Directory.Exists(directoryName))
      {
        throw new ArgumentException("directoryName");
      }
      Collection<FirmwareUpdate> resultBootUpdate = new Collection<FirmwareUpdate>();
      Collection<FirmwareUpdate> bootUpdate = new Collection<FirmwareUpdate>();
      if (_theDevice.BootloaderVersionInfo != null)
      { // A bootloader version is known
        Version curVersion = _theDevice.BootloaderVersionInfo.FwVersion;
        // Adds 9 to the minor part of the bootloader version before DeviceHelper compares files
        // against it, so 1.0.14 becomes 1.9.14.
        curVersion = new Version(curVersion.Major, curVersion.Minor + 9, curVersion.Build);
        bootUpdate = DeviceHelper.CollectFirmwareUpdate("MobileReader.Gate Boot", "KB", "??????", ".b70", directoryName, searchOption, curVersion);
      }
      Collection<FirmwareUpdate> appUpdate = new Collection<FirmwareUpdate>();
      if (_theDevice.ApplicationVersionInfo != null)
      { // An application version is known
        Version curVersion = _theDevice.ApplicationVersionInfo.FwVersion;
        appUpdate = DeviceHelper.CollectFirmwareUpdate("MobileReader.Gate Appl", "KB", "??????", ".o70", directoryName, searchOption, curVersion);
      }
      Collection<FirmwareUpdate> scriptUpdate = new Collection<FirmwareUpdate>();
      if (_theDevice.BootloaderVersionInfo != null)
      { // A bootloader version is known
        if (_theDevice.BootloaderVersionInfo.FwVersion >= new Version(1, 0, 14))
        { // New TorvoZo Bootloader 1.0.14 or higher is supported by this DSM
          // With no script version known, the baseline is 0.0.0, so every script file found is a
          // candidate.
          Version curVersion = new Version(0, 0, 0);
          if (_theDevice.ScriptPackageVersionInfo != null)
          { // A script version is known
            curVersion = _theDevice.ScriptPackageVersionInfo.FwVersion;
          }
          scriptUpdate = DeviceHelper.CollectFirmwareUpdate("MobileReader.Gate Script", "??????", "??????", ".p70", directoryName, searchOption, curVersion);
        }
      }
      // The result holds bootloader, then application, then script updates. A part whose version
      // is unknown contributes nothing.
      foreach (FirmwareUpdate fu in bootUpdate)
      {
        resultBootUpdate.Add(fu);
      }
      foreach (FirmwareUpdate fu in appUpdate)
      {
        resultBootUpdate.Add(fu);
      }
      foreach (FirmwareUpdate fu in scriptUpdate)
      {
        resultBootUpdate.Add(fu);
      }
      return resultBootUpdate;
    }

    public override Collection<FirmwareUpdate> CheckFirmwareUpdate(string directoryName, System.IO.SearchOption searchOption, bool useDirectoryVersion)
    {
      return CheckFirmwareUpdateSD80x(directoryName, searchOption, useDirectoryVersion);
    }

    /// <summary>
    /// This method reconnects the device once bootloader is active
    /// in order to continue with the download process.
    /// The device is addressed now in its 'normal' application mode.
    /// The MobileReader.Gate has no special bootloader active that needs the msg 0x0003,
    /// it works with the normal protcol handling in bootloader mode, too.
    /// </summary>
    protected override void ReconnectForDownload()
    {
      try
      {
        // Makes up to five attempts one second apart. A DeviceException is swallowed here so the
        // manual switch-on path below can take over.
        for (int i = 5; i > 0; i--)
        {
          try
          {
            _theDevice.Connect();
            break;
          }
          catch (DeviceException)
          {
            System.Threading.Thread.Sleep(1000);
          }
        }
        if (!_theDevice.IsConnected())
        {
          // Due to TorvoZo hardware problem, MobileReader.Gate device lost power sometimes in bootloader mode. (OP-035175)
          // Operator must switch on the device by hand now (SD802: power supply bug was fixed, this is old stuff)
          OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.ManualSwitchOn, 0));
          // Makes up to 240 more attempts one second apart, giving the operator about four minutes
          // to power the device on. The last failure is rethrown.
          for (int j = 240; j > 0; j--)
          {
            try
            {
              _theDevice.Connect();
              break;
            }
            catch (DeviceException)
            {
              System.Threading.Thread.Sleep(1000);
              if (j <= 1)
              {
                throw;
              }
            }
          }
        }
      }
      finally
      {
        // Progress 100 is sent from finally, so the ManualSwitchOn notification is closed on
        // success, on the path that never reported 0, and when an exception propagates.
        OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.ManualSwitchOn, 100));
      }
    }

  }    
}
