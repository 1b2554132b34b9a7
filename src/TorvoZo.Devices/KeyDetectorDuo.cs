using System;
using System.Threading;

using TorvoZo.Diagnostics;
using TorvoZo.Communications;
using TorvoZo.DataCarriers;
using System.Collections.Generic;
using System.Globalization;
using System.Text;


namespace TorvoZo.Devices
{
  /// <summary>
  /// This class implements the main board control of the KeyDeteectorDuo device
  /// </summary>
  public class KeyDetectorDuo : BaseDevice
  {
    /// <summary>
    /// Offers status requests to get information about this device
    /// </summary>
    public enum StatusRequest
    {
      /// <summary> Runtime version of the default application </summary>
      ProgramVersion = 0,
      /// <summary> Changedate of the default application </summary>
      ChangeDate = 1,
      /// <summary> Runtime version of the default application (like in <see cref="E:StatusRequest.ProgramVersion"/>, but with preceeding Kx2 DeviceId)</summary>
      FullProgramVersion = 4,
    }

    /// <summary>
    /// Used to determine the currently connected loop layer, when <see cref="T:LoopController.ReadLoop()"/> is used.<br/>
    /// This information is used to interpret the data needed to determine the Id of the key detector which was read.
    /// </summary>
    protected enum ReadingMode
    {
      /// <summary>
      /// With the kx2 is the start layer for key detectors is the polling layer
      /// </summary>
      Polling = 0,
      /// <summary>
      /// In k34 and k25 the start layer is the auto layer, because it is nadatory to allow autoanswer for polling
      /// </summary>
      AutoAnswer = 1,
    }

    /// <summary>
    /// Define the strength of the sound signalling
    /// </summary>
    public enum SoundControl
    {
      /// <summary> Sound Off </summary>
      Off = 0,
      /// <summary> Sound on </summary>
      On,
    }

    /// <summary>
    /// Define the lightning signalling color
    /// </summary>
    public enum LightColor
    {
      /// <summary> Orange </summary>
      Orange = 0,
      /// <summary> Green </summary>
      Green,
      /// <summary> Red </summary>
      Red,
      /// <summary> Off </summary>
      Off = 15,
    }

    /// <summary>
    /// Define the lightning signalling control
    /// </summary>
    public enum LightControl
    {
      /// <summary> Orange steady </summary>
      OrangeOrange = 0,
      /// <summary> Green steady </summary>
      GreenGreen = 1,
      /// <summary> Red steady </summary>
      RedRed = 2,
      /// <summary> Off green on </summary>
      GreenRed = 3,
      /// <summary> Off orange on </summary>
      GreenOrange = 4,
      /// <summary> Off red on </summary>
      RedOrange = 5,
      /// <summary> Off off red </summary>
      OffRed = 6,
      /// <summary> Off off green </summary>
      OffGreen = 7,
      /// <summary> Off off orange </summary>
      OffOrange = 8,
      /// <summary> Off on off </summary>
      Off = 15,
    }

    /// <summary> Commands to control the device </summary>
    private enum DeviceCommand
    {
      /// <summary> switch output port </summary>
      SetOutputPort = (int)'B',
      /// <summary> get status </summary>
      GetStatus = (int)'S',
      /// <summary> control buzzer </summary>
      SetBuzzer = (int)'T',
      /// <summary> control light </summary>
      SetLight = (int)'U',
      /// <summary> get input port status </summary>
      GetInputPortStatus = (int)'W',
      /// <summary> enter boot data downloader </summary>
      EnterBoot = (int)'a',
    }

    /// <summary>
    /// Holds the <see cref="T:BLL4Device">bll4 object</see> that is used to read key detector ids, if this device is an <em>KeyDetector DUO</em>.
    /// </summary>
    private Bll4 _bll4Device;
    public Bll4 Bll4Device
    { get { return _bll4Device; } }

    private KeyDetectorDuoIO _msgComm;
    private KeyDetectorDuoIO _msgCommDownload;

    /// <summary>
    /// Default device constructor.
    /// <remarks>Default constructor not available!</remarks>
    /// </summary>
    private KeyDetectorDuo() { }

    /// <summary>
    /// Initializes a new instance of the class <see cref="KeyDetectorDuo"/>.
    /// </summary>
    /// <param name="comm">communication interface</param>
    public KeyDetectorDuo(Communication comm)
      : base(comm)
    {
      // This channel and the Bll4 channel below are two separate KeyDetectorDuoIO objects over the
      // same communication; Bll4 gets the same Synchronizer, so its traffic is serialized with the
      // locked commands of this class.
      _msgComm = new KeyDetectorDuoIO(comm);
      _bll4Device = new Bll4(new KeyDetectorDuoIO(comm), Synchronizer);
    }

    /// <summary>
    /// Release all resources held by this
    /// </summary>
    /// <param name="disposing"></param>
    protected override void Dispose(bool disposing)
    {
      try
      {
        // Teardown runs only once, and only for an explicit Dispose; the finally block makes sure
        // base.Dispose runs even if Disconnect throws.
        if (!this.Disposed)
        {
          if(disposing) // suppress managed op
          {
            this.Disconnect();
          }
        }
      }
      finally
      {
        base.Dispose(disposing);
      }
    }

    #region role identification and version handling
    /// <summary>
    /// Creates the <see cref="T:DeviceTypeInformation"/> object for this class.
    /// </summary>
    /// <returns></returns>
    protected override DeviceTypeInformation CreateTypeInformation()
    {
      return new DeviceTypeInformation("KeyDetector DUO", "Main", "KDDuo");
    }

    /// <summary>
    /// Determine and create a device specific <see cref="T:SerialNumberInfo">serial number information</see> object, which is then added to the serial number information collection in the base class.
    /// </summary>
    /// <returns></returns>
    protected override IList<SerialNumberInfo> CreateSerialNumberInfoCollection()
    {
      List<SerialNumberInfo> serialNoCol = new List<SerialNumberInfo>();
      // The serial number stays empty for a boot kernel (see Connect), so that case also gives an
      // empty list.
      if (!string.IsNullOrEmpty(this.SerialNumber))
      {
        serialNoCol.Add(new SerialNumberInfo("KeyDetector DUO", "RFID", this.SerialNumber));
      }
      return serialNoCol;
    }

    /// <summary>
    /// Determine and create a device specific <see cref="T:VersionInfo">version information</see> object, which is then added to the version information collection in the base class.
    /// </summary>
    /// <returns></returns>
    protected override IList<VersionInfo> CreateVersionInfoCollection()
    {
      List<VersionInfo> verCol = new List<VersionInfo>();
      // A version of 0.0.0 means no version has been applied yet, and the list stays empty.
      if (this.Version != new Version(0, 0, 0))
      {
        verCol.Add(new VersionInfo("KeyDetector DUO", "RFID", this.BoardId, "Appl", this.Version, "KM", "o70"));
      }
      return verCol;
    }
    #endregion

    #region messaging

    /// <summary>
    /// Check if the device has signaled an error and raise exception accordingly
    /// </summary>
    /// <param name="response">error message from device</param>
    private void CheckResponse(byte[] response)
    {
      if ((response == null) || (response.Length == 0))
        throw new DeviceException(DeviceErrorCode.MessageNoResponse);
      
      // An error reply has 'F' as its first byte and the error code as its second; a NoError code
      // is accepted like a normal reply.
      if (this.IsErrorMessage(response))
      {
        KeyDetectorDuoErrorCode errorCode = (KeyDetectorDuoErrorCode)(response[1]);

        switch (errorCode)
        {
          case KeyDetectorDuoErrorCode.NoError:
            break;
          default:
            throw new KeyDetectorDuoDeviceException(errorCode);
        }
      }
    }

    /// <summary>
    /// Check if the device has signaled an error and raise exception accordingly
    /// </summary>
    /// <param name="response">error message from device</param>
    private static void CheckRawResponse(byte[] response)
    {
      if ((response == null) || (response.Length == 0))
        throw new DeviceException(DeviceErrorCode.MessageNoResponse);

      // The download channel accepts only the exact 4-byte reply "OK" CR LF; any other length or
      // content throws.
      if (response.Length == 4 && response[0] == 0x4F && response[1] == 0x4B && response[2] == 0x0D && response[3] == 0x0A)
      {
        return;
      }

      string errorString = "KeyDetectorDuoDeviceException";
      throw new KeyDetectorDuoDeviceException(errorString);
    }

    /// <summary>
    /// Check if msg starts with an error indication
    /// </summary>
    /// <param name="msg">data to evaluate</param>
    private bool IsErrorMessage(byte[] msg)
    {
      // At least two bytes are required so that CheckResponse can read the error code at index 1.
      return (msg != null && msg.Length > 1 && msg[0] == (byte)'F');
    }

    /// <summary>
    /// Executes the given command and performs an error check
    /// </summary>
    /// <param name="command">command string</param>
    private void Command(byte[] command)
    {
      // Plain commands wait up to 1000 ms; commands that return data wait up to 2500 ms.
      Command(command, 1000);
    }

    private void Command(byte[] command, int timeout)
    {
      byte[] response = _msgComm.SendMessage(command, command.Length, timeout);
      CheckResponse(response);
    }

    /// <summary>
    /// Executes the given command and performs an error check
    /// </summary>
    /// <param name="command">command string</param>
    private byte[] CommandDirect(byte[] command)
    {
      return CommandDirect(command, 2500);
    }

    private byte[] CommandDirect(byte[] command, int timeout)
    {
      byte[] response = _msgComm.SendMessage(command, command.Length, timeout);
      CheckResponse(response);
      return response;
    }

    /// <summary>
    /// Executes the given command and performs an error check
    /// </summary>
    /// <param name="command">command string</param>
    private void DownloadCommand(byte[] command)
    {
      this.DownloadCommand(command, 2500);
    }

    /// <summary>
    /// Executes the given command and performs an error check
    /// </summary>
    /// <param name="command">command string</param>
    /// <param name="timeout">timeout in milliseconds</param>
    private void DownloadCommand(byte[] command, int timeout)
    {
      byte[] response = _msgCommDownload.SendMessageRaw(command, command.Length, timeout);
      CheckRawResponse(response);
    }

    internal void InitBll4()
    {
    }
    #endregion

    #region IDevice implementation
    /// <summary>
    /// Check if the device is open
    /// </summary>
    /// <returns>true, if the device is open</returns>
    public override bool IsAlive()
    {
      bool alive = false;

      // Any exception from the status request counts as not alive, so this never throws.
      try
      {
        GetStatusInfo(StatusRequest.ProgramVersion);
        alive = true;
      }
      catch
      {
      }

      return alive;
    }

    /// <summary>
    /// Initialize the device
    /// </summary>
    public override void Connect()
    {
      lock (this.Synchronizer)
      {
        if (this.ConnectionState == ConnectionState.Connected)
          return;

        // Every step below must succeed; any exception disconnects the link and is rethrown
        // wrapped as DeviceConnectError.
        Trace.Write("KeyDetectorDuo.Connect() entered", TraceLevel.Info, "KDDuo", "CDL");

        try
        {
          Communication.Connect();

          // connect to the device via the global device parameters
          string version = GetStatusInfo(StatusRequest.ProgramVersion);
          // Splitting on 'V' and '.' leaves an empty first item, so the numbers are at indices 1
          // to 3: "V1.2.3" gives { "", "1", "2", "3" } and Version 1.2.3.
          string[] verItems = version.Split(new char[] { 'V', '.' });
          Version versionObj = new Version(
              Int32.Parse(verItems[1], CultureInfo.InvariantCulture),
              Int32.Parse(verItems[2], CultureInfo.InvariantCulture),
              Int32.Parse(verItems[3], CultureInfo.InvariantCulture)
                                          );
          string changedate = GetStatusInfo(StatusRequest.ChangeDate);
          // Items are taken in the order year, month, day; an out-of-range value makes the
          // DateTime constructor throw, which ends in the connect error.
          string[] dateItems = changedate.Split(new char[] { '-' });
          DateTime changedateObj = new DateTime(
              Int32.Parse(dateItems[0], CultureInfo.InvariantCulture),
              Int32.Parse(dateItems[1], CultureInfo.InvariantCulture),
              Int32.Parse(dateItems[2], CultureInfo.InvariantCulture)
                                          );

          string fullVersion = GetStatusInfo(StatusRequest.FullProgramVersion);
          // The device counts as a KeyDetector DUO only if the full version starts with "VKM"; a
          // trailing "B70" marks the boot kernel.
          if (!(fullVersion.StartsWith("VKM", StringComparison.OrdinalIgnoreCase)))
          {
            throw new DeviceException("physical device is not a 'KeyDetector DUO' device!");
          }

          bool isBootKernel = fullVersion.EndsWith("B70", StringComparison.OrdinalIgnoreCase);

          string serialNo = string.Empty;
          // The chip ID is read only from the application, so a boot kernel gets an empty serial
          // number.
          if (!isBootKernel)
          {
            uint id = GetKeyDetectorId();
            serialNo = id.ToString(CultureInfo.InvariantCulture);
          }

          string fullVersDetail = version + " / " + changedate + " / KDDUO / " + fullVersion;
          if (isBootKernel)
            fullVersDetail += " / Bootkernel";

          // set up other properties of this device, which we read just now
          DeviceTypeInformation typeInfo = CreateTypeInformation();

          ApplyVersionInformation("KeyDetector DUO", "SD589", serialNo, // role / boardId / serial number
              versionObj, changedateObj, fullVersDetail, // runtime version/changedate/full version string
              typeInfo, isBootKernel // device type flags
              );
          // The state is set before the connection state, so the device is not reported as
          // Connected until its state is known.
          SetDeviceState(isBootKernel);
          SetConnectionState(ConnectionState.Connected);
        }
        catch (Exception ex)
        {
          Communication.Disconnect();
          throw new DeviceException(DeviceErrorCode.DeviceConnectError, ex);
        }

        Trace.Write("KeyDetectorDuo.Connect() finished", TraceLevel.Info, "KDDuo", "CDL");
      } // lock
    }

    /// <summary>
    /// Release the device
    /// </summary>
    public override void Disconnect()
    {
      lock (this.Synchronizer)
      {
        Trace.Write("KeyDetectorDuo.Disconnect() entered", TraceLevel.Info, "KDDuo", "CDL");

        // Errors while disconnecting are swallowed; if Communication.Disconnect throws, the state
        // and connection state are left unchanged.
        try
        {
          Communication.Disconnect();
          SetDeviceState(DeviceState.Unknown);
          SetConnectionState(ConnectionState.Disconnected);
        }
        catch
        {
        }

        Trace.Write("KeyDetectorDuo.Disconnect() finished", TraceLevel.Info, "KDDuo", "CDL");
      } // lock
    }
    #endregion

    #region KeyDetectorDUO commands
    /// <summary>
    /// Request the ACS version string
    /// </summary>
    /// <returns>the version string</returns>
    public string GetStatusInfo()
    {
      return this.GetStatusInfo(StatusRequest.ProgramVersion);
    }

    /// <summary>
    /// Do a status request
    /// </summary>
    /// <param name="request">Type of status request to be sent</param>
    /// <returns>string containing status information</returns>
    public string GetStatusInfo(StatusRequest request)
    {
      string returnString = string.Empty;
      byte[] cmd = new byte[2];

      cmd[0] = (byte)DeviceCommand.GetStatus;
      cmd[1] = (byte)request;
      byte[] response;

      lock (this.Synchronizer)
      {
        response = this.CommandDirect(cmd);

        // The reply echoes the command letter as its first byte; CommandDirect has already
        // rejected empty replies, so index 0 exists.
        if (response[0] != (byte)DeviceCommand.GetStatus)
        {
          throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
        }

        if (response.Length <= 1)
        {
          throw new DeviceException(DeviceErrorCode.MessageNotComplete);
        }

        // Everything after the echo byte is the ASCII status text.
        returnString = Encoding.ASCII.GetString(response, 1, response.Length - 1);
      } // lock
      return returnString;
    }

    /// <summary>
    /// Request the ACS version string
    /// </summary>
    /// <returns>the version string</returns>
    public string GetVersion()
    {
      return this.GetStatusInfo(StatusRequest.ProgramVersion);
    }

    /// <summary>
    /// Request the ACS version change date
    /// </summary>
    /// <returns>the change date string</returns>
    public string GetChangeDate()
    {
      return this.GetStatusInfo(StatusRequest.ChangeDate);
    }


    /// <summary>
    /// Read the id value of the mounted RFID chip directly from the keyDetector device.
    /// </summary>
    /// <returns>Key detector id</returns>
    public uint GetKeyDetectorId()
    {
      return _bll4Device.GetId();
    }

    /// <summary>
    /// Druck Beeper
    /// </summary>
    /// <param name="soundCtrl">true = Beeper ein</param>
    public void SetSound(SoundControl soundCtrl)
    {
      Trace.Write("KeyDetectorDuo.SetSound() entered", TraceLevel.Info, "KDDuo", "CDL");

      byte[] cmd = new byte[2];

      cmd[0] = (byte)DeviceCommand.SetBuzzer;
      cmd[1] = (byte)soundCtrl;

      lock (this.Synchronizer)
      {
        Command(cmd);
      }
    }

    /// <summary>
    /// Druck Beeper
    /// </summary>
    /// <param name="duration">Dauer des Beep</param>
    public void SetSound(int duration)
    {
      this.SetSound(duration, duration, 0);
    }

    /// <summary>
    /// druck beeper
    /// </summary>
    /// <param name="duration">gesamte schaltzeit</param>
    /// <param name="onTime">Tonzeit innerhalb des pulses</param>
    /// <param name="offTime">Pausenzeit innerhalb des pulses</param>
    public void SetSound(int duration, int onTime, int offTime)
    {
      // Durations are sent in units of 100 ms in one byte, so 25500 ms (255) is the largest value
      // that fits.
      if (duration <= 0)
      {
        throw new ArgumentException("duration must not be zero!", "duration");
      }

      if (duration > 255 * 100)
      {
        throw new ArgumentException("duration exceeds maximum value of about 25 seconds!", "duration");
      }

      Trace.Write("KeyDetectorDuo.SetSound() entered", TraceLevel.Info, "KDDuo", "CDL");

      // Values under 100 ms are raised to 100 so the tone length byte is never 0; other values are
      // cut down, e.g. 2550 ms gives 25 and 150 ms gives 1.
      if (duration < 100)
        duration = 100;

      byte[] cmd = new byte[5];

      cmd[0] = (byte)DeviceCommand.SetBuzzer;
      cmd[1] = 1; // type 1 == soundControlled sound

      cmd[2] = (byte)(duration / 100); // length of tone

      // On and off times use the same 100 ms units and are not range-checked here; the
      // single-argument overload passes the duration as on-time and 0 as off-time.
      cmd[3] = (byte)(onTime / 100); // ontime inside pulse
      cmd[4] = (byte)(offTime / 100); // offtime inside pulse

      lock (this.Synchronizer)
      {
        Command(cmd);
        // The lock is held for the whole tone, so other commands on this device wait until the
        // tone has ended.
        Thread.Sleep(duration);
      }
    }

    /// <summary>
    /// Druck LED steady
    /// </summary>
    /// <param name="color"></param>
    public void SetLight(LightColor color)
    {
      Trace.Write("KeyDetectorDuo.SetLight() entered", TraceLevel.Info, "KDDuo", "CDL");

      byte[] cmd = new byte[2];

      cmd[0] = (byte)DeviceCommand.SetLight;
      cmd[1] = (byte)color;

      lock (this.Synchronizer)
      {
        Command(cmd);
      }
    }


    /// <summary>
    /// Druck LED flashing
    /// </summary>
    /// <param name="color">green/orange/red</param>
    /// <param name="pulse">ton-/pausenzeit für die pulsende signalisierung</param>
    /// <param name="pause">gesamtsignalisierungszeit</param>
    public void SetLightFlashing(LightControl color, int pulse, int pause)
    {
      this.SetLightFlashing(color, 0, pulse, pause);
    }


    /// <summary>
    /// Druck LED flashing
    /// </summary>
    /// <param name="color">green/orange/red</param>
    /// <param name="duration">gesamt-schaltzeit</param>
    /// <param name="pulse">ton-/pausenzeit für die pulsende signalisierung</param>
    /// <param name="pause">gesamtsignalisierungszeit</param>
    public void SetLightFlashing(LightControl color, int duration, int pulse, int pause)
    {
      if (duration > 255 * 100)
      {
        throw new ArgumentException("duration exceeds maximum value of about 25 seconds!", "duration");
      }

      Trace.Write("KeyDetectorDuo.SetLightFlashing() entered", TraceLevel.Info, "KDDuo", "CDL");

      byte[] cmd = new byte[5];

      cmd[0] = (byte)DeviceCommand.SetLight;
      cmd[1] = (byte)color;

      // The three-argument overload passes a duration of 0, so no wait follows the command in that
      // case.
      cmd[2] = (byte)(duration / 100);

      cmd[3] = (byte)(pulse / 100);
      cmd[4] = (byte)(pause / 100);

      lock (this.Synchronizer)
      {
        Command(cmd);
        // As with the buzzer, the lock is held while the light signal runs.
        Thread.Sleep(duration);
      }
    }


    /// <summary>
    /// Druck output port
    /// </summary>
    /// <param name="port">port number</param>
    /// <param name="onOff">true one / false off</param>
    /// <param name="duration">pulse minimum ontime</param>
    public void SetOutputPort(int port, bool onOff, int duration)
    {
      if (duration > 255 * 100)
      {
        throw new ArgumentException("duration exceeds maximum value of about 25 seconds!", "duration");
      }

      Trace.Write("KeyDetectorDuo.SetOutputPort() entered", TraceLevel.Info, "KDDuo", "CDL");

      byte[] cmd = new byte[4];

      cmd[0] = (byte)DeviceCommand.SetOutputPort;
      cmd[1] = (byte)port; // port number
      // The level is inverted on the wire: true sends 0 and false sends 1.
      cmd[2] = (byte)(onOff ? 0 : 1);  // inverter offon
      // Minimum on-time in 100 ms units, e.g. 500 ms gives 5.
      cmd[3] = (byte)(duration / 100); // minimum pulse ontime 

      lock (this.Synchronizer)
      {
        Command(cmd);
      }
    }

    /// <summary>
    /// drag input port status information
    /// </summary>
    public InputPortStatus GetInputPortStatus()
    {
      Trace.Write("KeyDetectorDuo.GetInputPortStatus() entered", TraceLevel.Info, "KDDuo", "CDL");

      InputPortStatus retValue = new InputPortStatus();
      byte[] cmd = new byte[2];

      cmd[0] = (byte)DeviceCommand.GetInputPortStatus;
      cmd[1] = 0x00; // port number

      lock (this.Synchronizer)
      {
        byte[] response = CommandDirect(cmd);
        this.CheckResponse(response);

        if (response[0] != (byte)DeviceCommand.GetInputPortStatus)
        {
          throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
        }

        // A valid reply is exactly the echo byte plus one status byte.
        if (response.Length != 2)
        {
          throw new DeviceException(DeviceErrorCode.MessageNotComplete);
        }

        retValue = new InputPortStatus(response[1]);
      } // lock

      return retValue;
    }

    /// <summary>
    /// Switches the device into the boot data downloader
    /// </summary>
    public void EnterBoot()
    {
      Trace.Write("KeyDetectorDuo.EnterBoot() entered", TraceLevel.Info, "KDDuo", "CDL");

      byte[] cmd = new byte[1];

      cmd[0] = (byte)DeviceCommand.EnterBoot;

      lock (this.Synchronizer)
      {
        this.CommandDirect(cmd, 2500);
        // The downloader is given 1 s to start before any further traffic.
        Thread.Sleep(1000);
      } // lock

      Trace.Write("KeyDetectorDuo.EnterBoot() finished", TraceLevel.Info, "KDDuo", "CDL");
    }

    public void LoadBootData(string data)
    {
      if (string.IsNullOrEmpty(data))
      {
        // An empty string is rejected the same way as null.
        throw new ArgumentNullException("data");
      }

      Trace.Write("KeyDetectorDuo.LoadBootData() entered", TraceLevel.Info, "KDDuo", "CDL");

      // Each character must be at most 255, otherwise Convert.ToByte throws OverflowException; the
      // line is ended with CR LF.
      byte[] cmd = new byte[data.Length + 2];

      for (int i = 0; i < data.Length; i++)
        cmd[i] = Convert.ToByte(data[i]);
      cmd[data.Length] = 0x0D;
      cmd[data.Length + 1] = 0x0A;

      lock (this.Synchronizer)
      {
        // Requires SwitchCommunication(true) first; the download channel does not exist before
        // that.
        DownloadCommand(cmd);
      } // lock

      Trace.Write("KeyDetectorDuo.LoadBootData() finished", TraceLevel.Info, "KDDuo", "CDL");
    }

    private void ChangeCommunicationBaudrate(EBaudrate newBaudRate)
    {
      Communication cl = CommunicationHelper.ExtractInnermostCommunication(Communication);
      SerialProperties sp = cl.GetProperties() as SerialProperties;
      // Only serial links get the new rate; for any other link this does nothing.
      if (sp != null)
      {
        sp.Baudrate = newBaudRate;
        cl.ApplyProperties(sp);
      }
    }

    internal void SwitchCommunication(bool toDownloadMode)
    {
      if (toDownloadMode)
      {
        // The normal connection is closed before the rate change, so no command can go out at the
        // wrong rate.
        Disconnect();
        ChangeCommunicationBaudrate(EBaudrate.Baud57600);

        Communication cl = CommunicationHelper.ExtractInnermostCommunication(Communication);
        _msgCommDownload = new KeyDetectorDuoIO(cl);
        // Up to 20 attempts, each preceded by a 500 ms wait, so about 10 s at most before giving
        // up.
        for (int connectTries = 20; connectTries > 0 && !_msgCommDownload.Communication.IsConnected(); connectTries--)
        {
          Thread.Sleep(500);
          _msgCommDownload.Communication.Connect();
        }

        if (!_msgCommDownload.Communication.IsConnected())
        {
          throw new KeyDetectorDuoDeviceException("Could not establish connection for download");
        }
      }
      else
      {
        // Only valid after a switch to download mode; otherwise the download channel is null.
        _msgCommDownload.Communication.Disconnect();
        _msgCommDownload = null;
        ChangeCommunicationBaudrate(EBaudrate.Baud19200);

        // After a 5 s wait, Connect repeats the full handshake at 19200 baud and reads the version
        // information again.
        Thread.Sleep(5000);
        Connect();
      }
    }
    #endregion

  }
}
