#region using statements

using System.Diagnostics.CodeAnalysis;
using TorvoZo.Communications;

#endregion

namespace TorvoZo.Devices
{
  #region BaseDeviceFactory

  /// <summary>
  /// A base device factory to create the corresponding communication configuration
  /// including communication instance for a given device.
  /// It's for testing convenience only, real implementations might be much simpler,
  /// e.g. a device may have a hardwired communication thus not using the factory at all.
  /// </summary>
  public sealed class BaseDeviceFactory
  {
    /// <summary>
    /// Create instance of an SD705 device with standard SIO 450
    /// protocol on RS232 with baudrate = 19200.
    /// </summary>
    /// <param name="port">
    /// Name of serial port.
    /// </param>
    /// <returns>
    /// Ready to use device.
    /// </returns>
    public static SD705 CreateSD705Device(string port)
    {
      // The default is 19200 baud, and this is the only rate the detector probes for SD705.
      return CreateSD705Device(port, EBaudrate.Baud19200);
    }

    /// <summary>
    /// Create instance of an SD705 device with standard SIO 450
    /// protocol on RS232.
    /// </summary>
    /// <param name="port">
    /// Name of serial port.
    /// </param>
    /// <param name="baudrate">
    /// Baudrate for serial connection.
    /// </param>
    /// <returns>
    /// Ready to use device.
    /// </returns>
    [SuppressMessage("Microsoft.Reliability",
      "CA2000:Dispose objects before losing scope")]
    public static SD705 CreateSD705Device(
      string port, EBaudrate baudrate)
    {
      // Setup serial communication
      var serialConfig = new SerialCommunicationConfig();
      serialConfig.PortName = port;
      serialConfig.Baudrate = baudrate;
      // Every serial device in this factory uses 8 data bits, no parity, one stop bit and no flow
      // control; only the port and baud rate vary.
      serialConfig.Parity = EParity.None;
      serialConfig.DataBits = EDataBits.Bits8;
      serialConfig.StopBits = EStopBits.StopBits1;
      serialConfig.FlowControl = EFlowControl.NoFlowControl;

      // We assume standard SIO 450 protocol
      var sio450Config = new TorvoZoSIO450SimpleProtocolConfig(0x1F, 0x01);

      // Create serial port
      Communication comm = CommunicationFactory.CreateCommunicationStack(serialConfig, sio450Config);
      // CA2000 is suppressed because comm is not disposed here. The returned device holds the only
      // reference to it, so disposing the device is the caller's job.
      var device = new SD705(comm);

      return device;
    }

    /// <summary>
    /// Create instance of an SD805 device with standard SIO 450
    /// protocol on RS232.
    /// </summary>
    /// <param name="port">
    /// Name of serial port.
    /// </param>
    /// <returns>
    /// Ready to use device.
    /// </returns>
    [SuppressMessage("Microsoft.Reliability",
      "CA2000:Dispose objects before losing scope")]
    public static SD805 CreateSD805Device(string port)
    {
      // Setup serial communication
      var serialConfig = new SerialCommunicationConfig();
      serialConfig.PortName = port;
      // SD805 has no baud rate overload, so 115200 is fixed both here and in its probe.
      serialConfig.Baudrate = EBaudrate.Baud115200;
      serialConfig.Parity = EParity.None;
      serialConfig.DataBits = EDataBits.Bits8;
      serialConfig.StopBits = EStopBits.StopBits1;
      serialConfig.FlowControl = EFlowControl.NoFlowControl;

      // We assume standard SIO 450 protocol
      var sio450Config = new TorvoZoSIO450SimpleProtocolConfig(0x1F, 0x01);

      // Create serial port
      Communication comm = CommunicationFactory.CreateCommunicationStack(serialConfig, sio450Config);
      // The device is the only holder of comm, so the caller must dispose the device.
      var device = new SD805(comm);

      return device;
    }

    /// <summary>
    /// Create instance of a Mobile Reader Gate device with standard SIO 450
    /// protocol on RS232.
    /// </summary>
    /// <param name="port">
    /// Name of serial port.
    /// </param>
    /// <returns>
    /// Ready to use device.
    /// </returns>
    [SuppressMessage("Microsoft.Reliability",
      "CA2000:Dispose objects before losing scope")]
    public static MobileReaderGate CreateMobileReaderGateDevice(string port)
    {
      // Setup serial communication
      var serialConfig = new SerialCommunicationConfig();
      serialConfig.PortName = port;
      // There is no baud rate overload, so the Mobile Reader Gate always runs at 115200.
      serialConfig.Baudrate = EBaudrate.Baud115200;
      serialConfig.Parity = EParity.None;
      serialConfig.DataBits = EDataBits.Bits8;
      serialConfig.StopBits = EStopBits.StopBits1;
      serialConfig.FlowControl = EFlowControl.NoFlowControl;

      // We assume standard SIO 450 protocol
      var sio450Config = new TorvoZoSIO450SimpleProtocolConfig(0x1F, 0x01);

      // Create serial port
      Communication comm = CommunicationFactory.CreateCommunicationStack(serialConfig, sio450Config);
      // The device is the only holder of comm, so the caller must dispose the device.
      var device = new MobileReaderGate(comm);

      return device;
    }

    /// <summary>
    /// Create instance of a Key Detector Gate device with given active SIO 450
    /// protocol on RS232.
    /// </summary>
    /// <param name="port">
    /// Name of serial port.
    /// </param>
    /// <returns>
    /// Ready to use device.
    /// </returns>
    [SuppressMessage("Microsoft.Reliability",
      "CA2000:Dispose objects before losing scope")]
    public static KeyDetectorGate CreateKeyDetectorGateDevice(string port)
    {
      // Setup serial communication
      var serialConfig = new SerialCommunicationConfig();
      serialConfig.PortName = port;
      // There is no baud rate overload, so the Key Detector Gate always runs at 115200.
      serialConfig.Baudrate = EBaudrate.Baud115200;
      serialConfig.Parity = EParity.None;
      serialConfig.DataBits = EDataBits.Bits8;
      serialConfig.StopBits = EStopBits.StopBits1;
      serialConfig.FlowControl = EFlowControl.NoFlowControl;

      // We assume standard SIO 450 protocol
      var sio450Config = new TorvoZoSIO450SimpleProtocolConfig(0x1F, 0x01);

      // Create serial port
      Communication comm = CommunicationFactory.CreateCommunicationStack(serialConfig, sio450Config);
      // The device is the only holder of comm, so the caller must dispose the device.
      var device = new KeyDetectorGate(comm);

      return device;
    }


    /// <summary>
    /// Create instance of a KeyDetectorDuo device with KeyDetector protocol
    /// on RS232.
    /// </summary>
    /// <param name="port">Serial port to be used.</param>
    /// <returns>
    /// Ready to use device.
    /// </returns>
    public static KeyDetectorDuo CreateKeyDetectorDuoDevice(string port)
    {
      // The default is 19200 baud, the same as SD705; the detector probes the DUO at this rate
      // only.
      return CreateKeyDetectorDuoDevice(port, EBaudrate.Baud19200);
    }

    /// <summary>
    /// Create instance of a KeyDetectorDuo device with KeyDetector protocol
    /// on RS232.
    /// </summary>
    /// <param name="port">Serial port to be used.</param>
    /// <param name="baudrate">Baudrate to be used.</param>
    /// <returns>
    /// Ready to use device.
    /// </returns>
    [SuppressMessage("Microsoft.Reliability",
      "CA2000:Dispose objects before losing scope")]
    public static KeyDetectorDuo CreateKeyDetectorDuoDevice(
      string port, EBaudrate baudrate)
    {
      // Setup serial communication
      var serialConfig = new SerialCommunicationConfig();
      serialConfig.PortName = port;
      serialConfig.Baudrate = baudrate;
      serialConfig.Parity = EParity.None;
      serialConfig.DataBits = EDataBits.Bits8;
      serialConfig.StopBits = EStopBits.StopBits1;
      serialConfig.FlowControl = EFlowControl.NoFlowControl;

      // Unlike the gate and SD devices, the DUO uses the KeyDetector protocol layer instead of SIO
      // 450.
      var keyDetectorConfig = new TorvoZoKeyDetectorProtocolConfig();

      // Create serial port
      Communication comm = CommunicationFactory.CreateCommunicationStack(serialConfig, keyDetectorConfig);

      var device = new KeyDetectorDuo(comm);

      return device;
    }


    /// <summary>
    /// Create instance of a Cox70TDM device on RS232.
    /// </summary>
    /// <param name="port">
    /// Serial port to be used.
    /// </param>
    /// <returns>
    /// Ready to use device.
    /// </returns>
    public static Cox70TDM CreateCox70TDMDevice(string port)
    {
      // The default is 38400 baud, the same as CoderLight.
      return CreateCox70TDMDevice(port, EBaudrate.Baud38400);
    }

    /// <summary>
    /// Create instance of a Cox70TDM device on RS232.
    /// </summary>
    /// <param name="port">
    /// Serial port to be used.
    /// </param>
    /// <param name="baudrate">
    /// Baudrate to be used.
    /// </param>
    /// <returns>
    /// Ready to use device.
    /// </returns>
    [SuppressMessage("Microsoft.Reliability",
      "CA2000:Dispose objects before losing scope")]
    public static Cox70TDM CreateCox70TDMDevice(
      string port, EBaudrate baudrate)
    {
      // Setup serial communication
      var serialConfig = new SerialCommunicationConfig();
      serialConfig.PortName = port;
      serialConfig.Baudrate = baudrate;
      serialConfig.Parity = EParity.None;
      serialConfig.DataBits = EDataBits.Bits8;
      serialConfig.StopBits = EStopBits.StopBits1;
      serialConfig.FlowControl = EFlowControl.NoFlowControl;

      // Create serial port
      Communication comm = CommunicationFactory.CreateCommunicationStack(serialConfig);

      // No protocol config is passed, so this stack consists of the serial layer alone.
      var device = new Cox70TDM(comm);

      return device;
    }


    /// <summary>
    /// Create instance of a CoderLight device on RS232 with
    /// baudrate 38400.
    /// </summary>
    /// <param name="port">
    /// Serial port to be used.
    /// </param>
    /// <returns>
    /// Ready to use device.
    /// </returns>
    public static CoderLight CreateCoderLightDevice(string port)
    {
      // The default is 38400 baud, and this is the only rate the detector probes for CoderLight.
      return CreateCoderLightDevice(port, EBaudrate.Baud38400);
    }

    /// <summary>
    /// Create instance of a CoderLight device on RS232.
    /// </summary>
    /// <param name="port">
    /// Serial port to be used.
    /// </param>
    /// <param name="baudrate">
    /// Baudrate to be used.
    /// </param>
    /// <returns>
    /// Ready to use device.
    /// </returns>
    [SuppressMessage("Microsoft.Reliability",
      "CA2000:Dispose objects before losing scope")]
    public static CoderLight CreateCoderLightDevice(
      string port, EBaudrate baudrate)
    {
      // Setup serial communication
      var serialConfig = new SerialCommunicationConfig();
      serialConfig.PortName = port;
      serialConfig.Baudrate = baudrate;
      serialConfig.Parity = EParity.None;
      serialConfig.DataBits = EDataBits.Bits8;
      serialConfig.StopBits = EStopBits.StopBits1;
      serialConfig.FlowControl = EFlowControl.NoFlowControl;

      // Create serial port
      Communication comm = CommunicationFactory.CreateCommunicationStack(serialConfig);

      // No protocol config is passed, so this stack consists of the serial layer alone.
      var device = new CoderLight(comm);

      return device;
    }

    /// <summary>
    /// Create a CO460 device of TorvoZo with Usb support.
    /// </summary>
    /// <returns>
    /// Communication instance that may used to create your protocol on top of it.
    /// </returns>
    public static Co460 CreateCo460Device()
    {
      // The parameterless form always requests the secure layer and passes an empty serial number.
      return CreateCo460Device("", true);
    }

    /// <summary>
    /// Create a CO460 device of TorvoZo with Usb support.     
    /// </summary>
    /// <param name="serialNumber">
    /// Serial number of device (may be string.Empty to ignore serial
    /// number when searching for devices).
    /// </param>
    /// <param name="secureConnection">
    /// True if secure connection is requested.
    /// </param>
    /// <returns>
    /// Communication instance that may used to create your protocol on top of it.
    /// </returns>
    [SuppressMessage("Microsoft.Reliability",
      "CA2000:Dispose objects before losing scope")]
    public static Co460 CreateCo460Device(string serialNumber, bool secureConnection)
    {
      // Create communication stack
      var commConfigs = new CommunicationConfigCollection();

      // Configs are added from the transport up: USB first, then the device protocol, then the
      // optional security layer.
      var usbConfig = new UsbCommunicationConfig();
      usbConfig.DeviceSerialNumber = serialNumber;
      commConfigs.Add(usbConfig);

      var protocolConfig = new TorvoZoUsbDeviceProtocolConfig();
      commConfigs.Add(protocolConfig);

      // Without secureConnection, the stack ends at the device protocol layer.
      if (secureConnection)
      {
        var securityConfig = new TorvoZoSecurityProtocolConfig();
        commConfigs.Add(securityConfig);
      }

      Communication comm = CommunicationFactory.CreateCommunicationStack(commConfigs);

      var device = new Co460(comm);

      return device;
    }


    /// <summary>
    /// Create instance of a COX70-TX device of TorvoZo with parallel port.
    /// </summary>
    /// <param name="port">
    /// Port name to be used.
    /// </param>
    /// <returns>
    /// Ready to use device.
    /// </returns>
    [SuppressMessage("Microsoft.Reliability",
      "CA2000:Dispose objects before losing scope")]
    public static Cox70Tx CreateCox70TxDevice(string port)
    {
      // Setup parallel port
      var parallelConfig = new ParallelCommunicationConfig();
      // Only the port name is set; the parallel stack gets no baud rate, frame format or protocol
      // settings.
      parallelConfig.PortName = port;

      // Create parallel port
      Communication comm = CommunicationFactory.CreateCommunicationStack(parallelConfig);
      // CA2000 is suppressed because comm is not disposed here; the returned device is its only
      // holder.
      var device = new Cox70Tx(comm);

      return device;
    }
  }
  #endregion
}
