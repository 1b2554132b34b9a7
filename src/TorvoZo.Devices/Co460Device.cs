/*
 * Exposes a ticket-handling device (transport, printing, data carrier read and write, RFID and
 * Bll4 card layers, firmware update, cleaning, heating and fresh-air control) as a client-side
 * facade. Almost every public member first runs a state guard inherited from ClientDevice and then
 * delegates to the attached Co460DeviceSO object. OnDeviceAttach checks the device object's type
 * and subscribes to its ticket and data-carrier events, OnDeviceDetach removes those
 * subscriptions, and private relay handlers re-raise each event with this instance as sender.
 * Informational properties need only initialization, while operations that move, print, write or
 * reconfigure need a claim, so callers must attach, initialize and claim first. Firmware download
 * progress arriving through OnNotifySent is also republished as whole-number percentage events.
 */
using System;
using System.Collections.Generic;

using TorvoZo.Communications;
using TorvoZo.DataCarriers;
using TorvoZo.Diagnostics;

namespace TorvoZo.Devices
{
  /// <summary>
  /// Holds no fields apart from the event delegates; device state lives in the base class and in
  /// the attached Co460DeviceSO, so this type only adds guards, forwarding and event relaying.
  /// </summary>
  public abstract class Co460Device
  : ClientDevice, ICo460Device
  {
    #region Construct

    /// <summary>
    /// Protected and empty, so instances come only from derived classes and the wiring to the
    /// device object happens later, in OnDeviceAttach, not at construction.
    /// </summary>
    protected Co460Device()
    {
    }

    protected override void Dispose(bool disposing)
    {
      // Base disposal sits in finally so the base class still runs its cleanup when Shutdown
      // throws.
      try {
        // Shutdown runs only on explicit disposal with disposing true and only while not yet
        // disposed; with disposing false only the base cleanup runs.
        if (!Disposed) {
          if (disposing) {
            Shutdown();
          }
        }
      }
      finally {
        base.Dispose(disposing);
      }
    }

    #endregion
    #region ClientDevice overrides

    /// <summary>
    /// Fixed value regardless of the attached device object; nothing here asks the hardware for its
    /// port.
    /// </summary>
    public override string PortName {
      get {
        return "USB";
      }
    }

    #endregion
    /// <summary>
    /// Typed view of the base DeviceSO used by every forwarding call; it relies on OnDeviceAttach
    /// having refused any object that is not a Co460DeviceSO, and the cast throws
    /// InvalidCastException for any other type.
    /// </summary>
    private Co460DeviceSO SO {
      get {
        return (Co460DeviceSO)DeviceSO;
      }
    }

    #region ClientDevice

    /// <exception cref="ArgumentNullException"><paramref name="deviceSO"/> is null.</exception>
    /// <exception cref="ArgumentException"><paramref name="deviceSO"/> is wrong type.</exception>
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
    protected override void OnDeviceAttach(DeviceSO deviceSO)
    {
      // Validation comes before base.OnDeviceAttach so a null or foreign device object is rejected
      // before the base attach logic runs.
      if (deviceSO == null) {
        throw new ArgumentNullException("deviceSO");
      }
      if (!(deviceSO is Co460DeviceSO)) {
        throw new ArgumentException("Wrong device type, must be of type Co460DeviceSO", "deviceSO");
      }

      // Base attach runs before the subscriptions, so the relays are wired only after the base has
      // accepted the object.
      base.OnDeviceAttach(deviceSO);

      Co460DeviceSO so = (Co460DeviceSO)deviceSO;

      // Each subscription routes a device-object event to a private relay; these four must stay in
      // step with the four removals in OnDeviceDetach, or the device object keeps a reference to
      // this instance and keeps calling it.
      so.TicketRemoved += new EventHandler<TicketRemovedEventArgs>(DeviceSO_TicketRemoved);
      so.TicketInserted += new EventHandler<TicketInsertedEventArgs>(DeviceSO_TicketInserted);
      so.TicketDetected += new EventHandler<TicketDetectedEventArgs>(DeviceSO_TicketDetected);
      so.DataCarrierRead += new EventHandler<DataCarrierReadEventArgs>(DeviceSO_DataCarrierRead);

    }

    /// <exception cref="ArgumentNullException"><paramref name="deviceSO"/> is null.</exception>
    /// <exception cref="ArgumentException"><paramref name="deviceSO"/> is wrong type.</exception>
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
    protected override void OnDeviceDetach(DeviceSO deviceSO)
    {
      // Same type check as in OnDeviceAttach, so detaching a foreign object fails before any
      // handler removal or base detach.
      if (deviceSO == null) {
        throw new ArgumentNullException("deviceSO");
      }
      if (!(deviceSO is Co460DeviceSO)) {
        throw new ArgumentException(
          "Wrong device type, must be of type Co460DeviceSO", "deviceSO");
      }

      Co460DeviceSO so = (Co460DeviceSO)deviceSO;

      // Removing a newly created delegate works because delegates compare equal when target and
      // method match; unsubscribing happens before base detach, the reverse of the attach order.
      so.TicketRemoved -= new EventHandler<TicketRemovedEventArgs>(DeviceSO_TicketRemoved);
      so.TicketInserted -= new EventHandler<TicketInsertedEventArgs>(DeviceSO_TicketInserted);
      so.TicketDetected -= new EventHandler<TicketDetectedEventArgs>(DeviceSO_TicketDetected);
      so.DataCarrierRead -= new EventHandler<DataCarrierReadEventArgs>(DeviceSO_DataCarrierRead);

      base.OnDeviceDetach(deviceSO);
    }

    /// <summary>
    /// Adds nothing to the base claim handling; events were wired at attach, not at claim, so
    /// claiming does not change subscriptions.
    /// </summary>
    protected override void OnDeviceClaimed(DeviceClaimOptions options)
    {
      base.OnDeviceClaimed(options);
    }

    /// <summary>
    /// Releasing likewise leaves the event subscriptions in place; only OnDeviceDetach removes
    /// them.
    /// </summary>
    protected override void OnDeviceReleased()
    {
      base.OnDeviceReleased();
    }

    #endregion

    #region ICo460Device Members

    /// <summary>
    /// The params array lets callers pass any number of production parameter sets, including none,
    /// and it reaches the device object unchanged.
    /// </summary>
    public void InitializeTicketProduction(params ProductionParamsBase[] prodParamsList)
    {
      CheckClaimed();
      SO.InitializeTicketProduction(prodParamsList);
    }

    public void ProduceNow()
    {
      CheckClaimed();
      SO.ProduceNow();
    }

    /// <summary>
    /// Uses CheckClaimedOnly instead of the CheckClaimed guard of the two production calls above,
    /// so finalizing passes a different state check from starting and producing.
    /// </summary>
    public void FinalizeTicketProduction()
    {
      CheckClaimedOnly();
      SO.FinalizeTicketProduction();
    }

    #endregion

    #region IDataCarrierWriter Members

    /// <summary>
    /// The entry and exit traces bracket the call; if the guard or the device object throws, only
    /// the entry trace is written, which shows in a log where a write stopped.
    /// </summary>
    public void WriteDataCarrier(DataCarrier dataCarrier)
    {
      Trace.Write("Co460Device.WriteDataCarrier() entered", TraceLevel.CriticalDebug, "Co460", "CDL");
      CheckClaimed();
      SO.WriteDataCarrier(dataCarrier);
      Trace.Write("Co460Device.WriteDataCarrier() finished", TraceLevel.CriticalDebug, "Co460", "CDL");
    }

    public void WriteDataCarrier(DataCarrier dataCarrier, DataCarrierWriteParams writeParams)
    {
      Trace.Write("Co460Device.WriteDataCarrier() entered", TraceLevel.CriticalDebug, "Co460", "CDL");
      CheckClaimed();
      SO.WriteDataCarrier(dataCarrier, writeParams);
      Trace.Write("Co460Device.WriteDataCarrier() finished", TraceLevel.CriticalDebug, "Co460", "CDL");
    }

    #endregion
    #region ITicketEraser Members

    public TicketEraseResult EraseTicket(TicketEraseParams eraseParams)
    {
      CheckClaimed();
      return SO.EraseTicket(eraseParams);
    }

    #endregion
    #region ITicketPositioner Members

    /// <summary>
    /// Positioning queries need only initialization, so they can be asked without claiming the
    /// device.
    /// </summary>
    public DataCarrierReadWritePosition[] DetermineSingleReadPosition(
      TorvoZo.Common.Ticketing.TicketMediaType ticketMediaType)
    {
      CheckInitialized();
      return SO.DetermineSingleReadPosition(ticketMediaType);

    }

    /// <summary>
    /// Kept for older callers; the attribute flags new uses with a warning pointing to
    /// DeviceConfig.ChipIds.
    /// </summary>
    [Obsolete("use property 'DeviceConfig.ChipIds' instead!")]
    public TorvoZo.Common.Identifications.ChipIdCollection EnabledChipIds
    {
      get
      {
        CheckInitialized();
        return SO.EnabledChipIds;
      }
    }

    #endregion

    #region IDataCarrierReader Members

    /// <summary>
    /// Both read overloads pass the timeout through with no range check here, so its handling
    /// belongs to the device object.
    /// </summary>
    public DataCarrierReadResult ReadDataCarrier(TicketFeedParams feedParams,
      DataCarrierReadParams readParams, int timeout)
    {
      CheckClaimed();
      return SO.ReadDataCarrier(feedParams, readParams, timeout);
    }

    public DataCarrierReadResult ReadDataCarrier(DataCarrierReadParams readParams,
      int timeout)
    {
      CheckClaimed();
      return SO.ReadDataCarrier(readParams, timeout);
    }

    /// <summary>
    /// Needs a claim even though it only queries, unlike the informational properties that need
    /// initialization alone.
    /// </summary>
    public bool IsDataCarrierPresent(
      DataCarrierReadWritePosition antenna)
    {
      CheckClaimed();
      return SO.IsDataCarrierPresent(antenna);
    }

    /// <summary>
    /// Raised by the relay below with this instance as sender, so subscribers see this device
    /// rather than the device object that fired first.
    /// </summary>
    public event EventHandler<DataCarrierReadEventArgs> DataCarrierRead;

    private void DeviceSO_DataCarrierRead(object sender,
      DataCarrierReadEventArgs args)
    {
      OnDataCarrierRead(args);
    }

    /// <summary>
    /// Virtual so derived classes can intercept the notification; an override that skips the base
    /// call stops it from reaching subscribers. With no subscribers the delegate is null and
    /// nothing is raised.
    /// </summary>
    protected virtual void OnDataCarrierRead(DataCarrierReadEventArgs args)
    {
      if (DataCarrierRead != null) {
        DataCarrierRead(this, args);
      }
    }

    #endregion

    #region ITicketTransporter Members

    /// <summary>
    /// Informational, so initialization suffices; the array comes straight from the device object.
    /// </summary>
    public TicketPosition[] AvailablePositions
    {
      get
      {
        CheckInitialized();
        return SO.AvailablePositions;
      }
    }

    public TicketPosition DefaultEjectPosition {
      get
      {
        CheckInitialized();
        return SO.DefaultEjectPosition;
      }
    }

    /// <summary>
    /// Moving tickets needs a claim; source and destination are forwarded without checking them
    /// against AvailablePositions or SupportedTicketPositions.
    /// </summary>
    public void Transport(TicketPosition source,
      TicketPosition destination)
    {
      CheckClaimed();
      SO.Transport(source, destination);
    }

    public void Transport(TicketPosition source,
      TicketPosition destination, TransportOptions options)
    {
      CheckClaimed();
      SO.Transport(source, destination, options);
    }

    /// <summary>
    /// The three Feed overloads differ only in what they forward: a source, a source with timeout,
    /// or a full parameter object.
    /// </summary>
    public void Feed(TicketPosition source)
    {
      CheckClaimed();
      SO.Feed(source);
    }

    public void Feed(TicketPosition source, int timeout)
    {
      CheckClaimed();
      SO.Feed(source, timeout);
    }

    public void Feed(TicketFeedParams feedParams)
    {
      CheckClaimed();
      SO.Feed(feedParams);
    }

    /// <summary>
    /// No destination is chosen here; this overload leaves that to the device object.
    /// </summary>
    public void Eject()
    {
      CheckClaimed();
      SO.Eject();
    }

    public void Eject(TicketPosition destination)
    {
      CheckClaimed();
      SO.Eject(destination);
    }

    public void Eject(TicketEjectParams ejectParams)
    {
      CheckClaimed();
      SO.Eject(ejectParams);
    }

    /// <summary>
    /// This overload lets any DeviceException from the guard or the device object propagate.
    /// </summary>
    public bool IsTicketInPosition(TicketPosition position)
    {
      CheckClaimed();
      return SO.IsTicketInPosition(position);
    }

    /// <summary>
    /// The guard sits inside the try, so a failed state check is suppressed too. Example:
    /// suppressException true on an unclaimed device makes CheckInitializedAndReadyAndClaimed
    /// throw, the catch swallows it, and false is returned. The flag is also forwarded so the
    /// device object can suppress its own errors; exceptions other than DeviceException always
    /// propagate.
    /// </summary>
    public bool IsTicketInPosition(TicketPosition position, bool suppressException)
    {
      // Starts false so any suppressed failure reads as no ticket in position.
      bool inPos = false;

      try {
        CheckInitializedAndReadyAndClaimed();
        inPos = SO.IsTicketInPosition(position, suppressException);
      }
      catch (DeviceException) {
        // A bare throw rethrows with the original stack trace intact.
        if (!suppressException) {
          throw;
        }
      }

      return inPos;
    }

    /// <summary>
    /// List form of the previous overload with the same suppression rules; an empty list is handed
    /// to the device object as is.
    /// </summary>
    public bool IsTicketInPosition(IList<TicketPosition> positionList, bool suppressException)
    {
      bool inPos = false;

      try
      {
        CheckInitializedAndReadyAndClaimed();
        inPos = SO.IsTicketInPosition(positionList, suppressException);
      }
      catch (DeviceException)
      {
        if (!suppressException)
        {
          throw;
        }
      }

      return inPos;
    }

    public TicketPosition[] SupportedTicketPositions
    {
      get
      {
        CheckInitialized();
        return SO.SupportedTicketPositions;
      }
    }

    #endregion

    #region IDrawer Members

    /// <summary>
    /// Opening the drawer needs a claim, while reading DrawerState below needs only initialization.
    /// </summary>
    public void OpenDrawer()
    {
      CheckClaimed();
      SO.OpenDrawer();
    }

    public DrawerState DrawerState
    {
      get
      {
        CheckInitialized();
        return SO.DrawerState;
      }
    }

    #endregion

    #region ITicketPrinter Members

    public TicketPrinterCapabilities TicketPrinterCapabilities
    {
      get
      {
        CheckInitialized();
        return SO.TicketPrinterCapabilities;
      }
    }

    /// <summary>
    /// Traced like WriteDataCarrier; this method does not dispose the bitmap, so the caller keeps
    /// ownership of it.
    /// </summary>
    public void PrintTicket(System.Drawing.Bitmap imprint, TicketPrintParams printParams)
    {
      Trace.Write("Co460Device.PrintTicket() entered", TraceLevel.CriticalDebug, "Co460", "CDL");
      CheckClaimed();
      SO.PrintTicket(imprint, printParams);
      Trace.Write("Co460Device.PrintTicket() finished", TraceLevel.CriticalDebug, "Co460", "CDL");
    }

    public void PrintTestCard(TicketTestCardParams printParams)
    {
      CheckClaimed();
      SO.PrintTestCard(printParams);
    }
    #endregion
    #region ITicketPrinter2 Members

    /// <summary>
    /// These three members form the second printer interface; unlike the earlier PrintTicket, the
    /// one-argument overload below takes no bitmap and returns a TicketPrintResult.
    /// </summary>
    public void ClearPrintBuffer()
    {
      CheckClaimed();
      SO.ClearPrintBuffer();
    }

    public void UpdatePrintBuffer(System.Drawing.Bitmap imprint)
    {
      CheckClaimed();
      SO.UpdatePrintBuffer(imprint);
    }

    public TicketPrintResult PrintTicket(TicketPrintParams printParams)
    {
      CheckClaimed();
      return SO.PrintTicket(printParams);
    }

    #endregion
    #region IVersionInfoProvider Members

    /// <summary>
    /// Version and identity data need only initialization; each member reads the device object on
    /// every call and nothing is cached here.
    /// </summary>
    public bool IsWirelessConnection()
    {
      CheckInitialized();
      return SO.IsWirelessConnection();
    }

    public string DeviceSerialNumber
    {
      get
      {
        CheckInitialized();
        return SO.DeviceSerialNumber;
      }
    }

    public string DeviceId
    {
      get
      {
        CheckInitialized();
        return SO.DeviceId;
      }
    }

    public string CompleteDeviceSerialNumber
    {
      get
      {
        CheckInitialized();
        return SO.CompleteDeviceSerialNumber;
      }
    }

    #endregion
    #region IUpdatable

    #region Firmware update

    /// <summary>
    /// Filter and file-name checks need initialization only, while the collect and check calls
    /// below also require the device to be online.
    /// </summary>
    public FileFilterCollection CreateFirmwareFileNameFilter()
    {
      CheckInitialized();
      return SO.CreateFirmwareFileNameFilter();
    }

    public bool IsFirmwareFileNameCorrect(string fileName)
    {
      CheckInitialized();
      return SO.IsFirmwareFileNameCorrect(fileName);
    }

    public bool CanHandleFirmwareFile(string fileName)
    {
      CheckInitialized();
      return SO.CanHandleFirmwareFile(fileName);
    }

    /// <summary>
    /// Guard order decides the reported error: an uninitialized device fails CheckInitialized
    /// before the online check is reached.
    /// </summary>
    public System.Collections.ObjectModel.Collection<FirmwareUpdate> CollectFirmwareUpdate(string directoryName,
      System.IO.SearchOption searchOption)
    {
      CheckInitialized();
      CheckOnline();
      return SO.CollectFirmwareUpdate(directoryName, searchOption);
    }

    public System.Collections.ObjectModel.Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory)
    {
      CheckInitialized();
      CheckOnline();
      return SO.CheckFirmwareUpdate(directory);
    }

    public System.Collections.ObjectModel.Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory,
      System.IO.SearchOption searchOption)
    {
      CheckInitialized();
      CheckOnline();
      return SO.CheckFirmwareUpdate(directory, searchOption);
    }

    public System.Collections.ObjectModel.Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory,
      System.IO.SearchOption searchOption, bool useDirectoryVersion)
    {
      CheckInitialized();
      CheckOnline();
      return SO.CheckFirmwareUpdate(directory, searchOption, useDirectoryVersion);
    }

    /// <summary>
    /// Applying firmware needs a claim instead of the initialized-and-online pair used by the check
    /// methods; the overloads take a prepared update, a file name, or a file name plus a sub-device
    /// number.
    /// </summary>
    public void UpdateFirmware(FirmwareUpdate firmwareUpdate)
    {
      CheckClaimed();
      SO.UpdateFirmware(firmwareUpdate);
    }
    public void UpdateFirmware(string fileName)
    {
      CheckClaimed();
      SO.UpdateFirmware(fileName);
    }

    public void UpdateFirmware(string fileName, int subDeviceId)
    {
      CheckClaimed();
      SO.UpdateFirmware(fileName, subDeviceId);
    }

    /// <summary>
    /// Obsolete; raised only from OnNotifySent, for download notifications.
    /// </summary>
    [Obsolete("use event 'IDevice.NotifySent' with 'DownloadNotifyEventArgs' instead!")]
    public event EventHandler<FirmwareUpdateChangedEventArgs> FirmwareUpdateChanged;

    /// <summary>
    /// Base handling runs first, so NotifySent subscribers see the notification before
    /// FirmwareUpdateChanged fires; notifications of any other type stop after the base call.
    /// </summary>
    protected override void OnNotifySent(NotifySentEventArgs args)
    {
      base.OnNotifySent(args);
      var dLArgs = args as DownloadNotifyEventArgs;

      if (dLArgs != null)
      {
        var progArgs = new FirmwareUpdateChangedEventArgs();
        // Rounds up, so 42.1 becomes 43, 99.01 becomes 100 and 0 stays 0; any progress above zero
        // therefore reports at least 1.
        progArgs.UpdateProgress = (int)Math.Ceiling(dLArgs.PercentageDone);

        // Goes through EventsHelper.Fire rather than invoking the delegate directly as the ticket
        // events do.
        EventsHelper.Fire<FirmwareUpdateChangedEventArgs>(FirmwareUpdateChanged, this, progArgs);
      }
    }

    #endregion

    #endregion

    #region ICleanable Members

    /// <summary>
    /// Cleaning needs a claim, like the other mechanical operations.
    /// </summary>
    public void StartCleaningCycle()
    {
      CheckClaimed();
      SO.StartCleaningCycle();
    }

    #endregion

    #region ITicketDetector Members

    public event EventHandler<TicketRemovedEventArgs> TicketRemoved;

    private void DeviceSO_TicketRemoved(object sender, TicketRemovedEventArgs args)
    {
      OnTicketRemoved(args);
    }

    /// <summary>
    /// Same null-check-then-invoke pattern as OnDataCarrierRead, with this instance as sender.
    /// </summary>
    protected virtual void OnTicketRemoved(TicketRemovedEventArgs args)
    {
      if (TicketRemoved != null) {
        TicketRemoved(sender: this, e: args);
      }
    }

    public event EventHandler<TicketInsertedEventArgs> TicketInserted;

    private void DeviceSO_TicketInserted(object sender, TicketInsertedEventArgs args)
    {
      OnTicketInserted(args);
    }

    protected virtual void OnTicketInserted(TicketInsertedEventArgs args)
    {
      if (TicketInserted != null) {
        TicketInserted(sender: this, e: args);
      }
    }

    #endregion

    #region ICo460Extension members

    public void DiscardTicket()
    {
      CheckClaimed();
      SO.DiscardTicket();
    }

    /// <summary>
    /// Suppression covers both the claim check and the device object's call; only DeviceException
    /// is swallowed, and the flag is forwarded so the device object can suppress internally as
    /// well.
    /// </summary>
    public void DiscardTicket(bool suppressExc)
    {
      try
      {
        CheckClaimed();
        SO.DiscardTicket(suppressExc);
      }
      catch (DeviceException)
      {
        if (!suppressExc)
        {
          throw;
        }
      }
    }

    public void DiscardTicket(TicketPosition destination)
    {
      CheckClaimed();
      SO.DiscardTicket(destination);
    }

    /// <summary>
    /// This overload guards with CheckInitializedAndReadyAndClaimed, while the destination-less
    /// suppressing overload above uses CheckClaimed, so the two suppressing forms test different
    /// device states before discarding.
    /// </summary>
    public void DiscardTicket(TicketPosition destination, bool suppressExc)
    {
      try
      {
        CheckInitializedAndReadyAndClaimed();
        SO.DiscardTicket(destination, suppressExc);
      }
      catch (DeviceException)
      {
        if (!suppressExc)
        {
          throw;
        }
      }
    }

    /// <summary>
    /// DiscardAllTickets mirrors DiscardTicket: plain overloads propagate every error, and the
    /// suppressing ones keep the same guard split between the forms with and without a destination.
    /// </summary>
    public void DiscardAllTickets()
    {
      CheckClaimed();
      SO.DiscardAllTickets();
    }

    public void DiscardAllTickets(bool suppressExc)
    {
      try
      {
        CheckClaimed();
        SO.DiscardAllTickets(suppressExc);
      }
      catch (DeviceException)
      {
        if (!suppressExc)
        {
          throw;
        }
      }
    }

    public void DiscardAllTickets(TicketPosition destination)
    {
      CheckClaimed();
      SO.DiscardAllTickets(destination);
    }

    public void DiscardAllTickets(TicketPosition destination, bool suppressExc)
    {
      try
      {
        CheckInitializedAndReadyAndClaimed();
        SO.DiscardAllTickets(destination, suppressExc);
      }
      catch (DeviceException)
      {
        if (!suppressExc)
        {
          throw;
        }
      }
    }

    public void OpenShutter()
    {
      CheckClaimed();
      SO.OpenShutter();
    }

    public void CloseShutter()
    {
      CheckClaimed();
      SO.CloseShutter();
    }

    /// <summary>
    /// Argument order is off temperature then on temperature, the reverse of SetHeatingLevel's
    /// on-then-off order; both are forwarded unchanged with no range or ordering check.
    /// </summary>
    public void SetFreshAirLevel(int freshAirOffTemp, int freshAirOnTemp)
    {
      CheckClaimed();
      SO.SetFreshAirLevel(freshAirOffTemp, freshAirOnTemp);
    }

    public void SetHeatingLevel(int heatingOnTemp, int heatingOffTemp)
    {
      CheckClaimed();
      SO.SetHeatingLevel(heatingOnTemp, heatingOffTemp);
    }

    /// <summary>
    /// Reading the heating status needs a claim, not just initialization.
    /// </summary>
    public Co460.HeatingStatus GetHeatingStatus()
    {
      CheckClaimed();
      return SO.GetHeatingStatus();
    }

    public void EraseMagneticTicket(bool eject)
    {
      CheckClaimed();
      SO.EraseMagneticTicket(eject);
    }

    /// <summary>
    /// Asks about one UtilisationBits value through the device object; RetrieveDeviceEquipment
    /// below returns the whole Utilisation.
    /// </summary>
    public bool IsEquippedWith(Co460.UtilisationBits hardware)
    {
      CheckClaimed();
      return SO.IsEquippedWith(hardware);
    }

    public Co460.Utilisation RetrieveDeviceEquipment()
    {
      CheckClaimed();
      return SO.RetrieveDeviceEquipment();
    }

    /// <summary>
    /// returns the Utilisation that was detected on the initialisation of the device.
    /// </summary>
    public Co460.Utilisation GetDeviceEquipment()
    {
      CheckClaimed();
      return SO.GetDeviceEquipment();
    }

    /// <summary>
    /// Unlike the surrounding extension calls, this one needs only initialization.
    /// </summary>
    public Co460.CardPositions RetrieveCardPositions()
    {
      CheckInitialized();
      return SO.RetrieveCardPositions();
    }

    public void Reconfigure()
    {
      CheckClaimed();
      SO.Reconfigure();
    }

    /// <summary>
    /// Intensity values are forwarded unchecked, so any range limit is left to the device object.
    /// </summary>
    public void SetScannerLedLightIntensity(
      Co460.ScannerLedPosition ledPosition, int visibleIntensity, int infraredIntensity)
    {
      CheckClaimed();
      SO.SetScannerLedLightIntensity(ledPosition, visibleIntensity, infraredIntensity);
    }

    public void SwitchBarcodeScannerIRLed(bool onOff)
    {
      CheckClaimed();
      SO.SwitchBarcodeScannerIRLed(onOff);
    }

    /// <summary>
    /// MoveTicket and MoveTicketExt, like the Ext forms of the magnetic data calls further down,
    /// take the same arguments as their base forms but reach separate device-object methods.
    /// </summary>
    public void MoveTicket(float velocity, float distance)
    {
      CheckClaimed();
      SO.MoveTicket(velocity, distance);
    }

    public Co460.MagneticDataSettings GetMagneticDataSettings()
    {
      CheckClaimed();
      return SO.GetMagneticDataSettings();
    }

    /// <summary>
    /// offset and size are passed through without bounds checks here.
    /// </summary>
    public Co460.MagneticDataSample GetMagneticDataSample(int offset, int size)
    {
      CheckClaimed();
      return SO.GetMagneticDataSample(offset, size);
    }

    public MagneticTrackInfo RetrieveMagneticTrackInfo()
    {
      CheckClaimed();
      return SO.RetrieveMagneticTrackInfo();
    }

    /// <summary>
    /// Traced at PedanticDebug, a different level from the CriticalDebug traces of WriteDataCarrier
    /// and PrintTicket.
    /// </summary>
    public void WriteMagneticStripeData(DataCarrier dataCarrier,
      DataCarrierWriteParams writeParams)
    {
      Trace.Write("Co460Device.WriteMagneticStripeData() entered", TraceLevel.PedanticDebug, "Co460", "CDL");
      CheckClaimed();
      SO.WriteMagneticStripeData(dataCarrier, writeParams);
      Trace.Write("Co460Device.WriteMagneticStripeData() finished", TraceLevel.PedanticDebug, "Co460", "CDL");
    }

    /// <summary>
    /// The activation key is forwarded as is; this method neither inspects nor stores it.
    /// </summary>
    public void EnableExtendedCommands(string activationKey)
    {
      CheckClaimed();
      SO.EnableExtendedCommands(activationKey);
    }

    public void SwitchInfraredLed(bool newVal)
    {
      CheckClaimed();
      SO.SwitchInfraredLed(newVal);
    }

    public void SetLedIntensity(Co460.UtilisationBits barcodeReader,
      int visibleIntensity, int infraredIntensity)
    {
      CheckClaimed();
      SO.SetLedIntensity(barcodeReader, visibleIntensity, infraredIntensity);
    }

    public void MoveTicketForward(Co460.TicketMovementStep movementStep)
    {
      CheckClaimed();
      SO.MoveTicketForward(movementStep);
    }

    public void MoveTicketBackward(Co460.TicketMovementStep movementStep)
    {
      CheckClaimed();
      SO.MoveTicketBackward(movementStep);
    }

    public void MoveTicketExt(float velocity, float distance)
    {
      CheckClaimed();
      SO.MoveTicketExt(velocity, distance);
    }

    public Co460.MagneticDataSettings GetMagneticDataSettingsExt()
    {
      CheckClaimed();
      return SO.GetMagneticDataSettingsExt();
    }

    public Co460.MagneticDataSample GetMagneticDataSampleExt(int offset, int size)
    {
      CheckClaimed();
      return SO.GetMagneticDataSampleExt(offset, size);
    }

    public MagneticTrackInfo RetrieveMagneticTrackInfoExt()
    {
      CheckClaimed();
      return SO.RetrieveMagneticTrackInfoExt();
    }

    #endregion

    #region IBll4PermissionTableManipulator

    /// <summary>
    /// Permission table and chip id calls come in clear, set and apply forms, each needing a claim
    /// and each forwarding its argument unchanged.
    /// </summary>
    public void ClearPermissionTable()
    {
      CheckClaimed();
      SO.ClearPermissionTable();
    }

    public void SetPermissionTable(Bll4PermissionTable table)
    {
      CheckClaimed();
      SO.SetPermissionTable(table);
    }

    public void ApplyPermissionTable(Bll4PermissionTable table)
    {
      CheckClaimed();
      SO.ApplyPermissionTable(table);
    }

    public void ClearChipIds()
    {
      CheckClaimed();
      SO.ClearChipIds();
    }

    /// <summary>
    /// Calling with no ids forwards an empty array.
    /// </summary>
    public void SetChipIds(params int[] chipIds)
    {
      CheckClaimed();
      SO.SetChipIds(chipIds);
    }

    public void ApplyChipIds(params int[] chipIds)
    {
      CheckClaimed();
      SO.ApplyChipIds(chipIds);
    }

    #endregion

    #region IBll4Configurator

    /// <exception cref="DeviceException">device is not initialized.</exception>
    /// <exception cref="DeviceException">cannot access device.</exception>
    /// <exception cref="DeviceException">device does not check out</exception>
    /// <exception cref="DeviceException">bad bll4 content.</exception>
    public List<Bll4ConfigRecord> GetConfigRecords()
    {
      CheckClaimed();

      return SO.GetConfigRecords();
    }

    /// <exception cref="DeviceException">device is not initialized.</exception>
    /// <exception cref="DeviceException">cannot access device.</exception>
    /// <exception cref="DeviceException">device does not check out</exception>
    /// <exception cref="DeviceException">bad bll4 content.</exception>
    public void SetConfigRecords(List<Bll4ConfigRecord> configRecords)
    {
      CheckClaimed();
      SO.SetConfigRecords(configRecords);
    }

    public void ClearConfigRecords()
    {
      CheckClaimed();

      SO.ClearConfigRecords();
    }

    #endregion

    #region ITicketProducer Members

    /// <summary>
    /// Every ITicketProducer step needs a claim; unlike FinalizeTicketProduction, EndProduction
    /// below uses the ordinary CheckClaimed guard.
    /// </summary>
    public void InitProduction(params ProductionParamsBase[] prodParamsList)
    {
      CheckClaimed();
      SO.InitProduction(prodParamsList);
    }

    /// <summary>
    /// Returns the DataCarrier itself rather than the DataCarrierReadResult that ReadDataCarrier
    /// returns for the same arguments.
    /// </summary>
    public DataCarrier ReadTicket(TicketFeedParams feedParams,
      DataCarrierReadParams readParams, int timeout)
    {
      CheckClaimed();
      return SO.ReadTicket(feedParams, readParams, timeout);
    }

    public void SetImprint(System.Drawing.Bitmap imprint)
    {
      CheckClaimed();
      SO.SetImprint(imprint);
    }

    public void SetDataCarrier(DataCarrier dataCarrier)
    {
      CheckClaimed();
      SO.SetDataCarrier(dataCarrier);
    }

    public void Produce()
    {
      CheckClaimed();
      SO.Produce();
    }

    public void EndProduction()
    {
      CheckClaimed();
      SO.EndProduction();
    }

    #endregion

    #region ITicketDetector Members


    public event EventHandler<TicketDetectedEventArgs> TicketDetected;

    private void DeviceSO_TicketDetected(object sender, TicketDetectedEventArgs args)
    {
      OnTicketDetected(args);
    }

    /// <summary>
    /// Stamps this instance into the args before firing, so handlers find the device from the args
    /// as well as the sender; it is the same args object the device object raised, so the change is
    /// visible there too.
    /// </summary>
    protected virtual void OnTicketDetected(TicketDetectedEventArgs args)
    {
      args.Device = this;
      EventsHelper.Fire<TicketDetectedEventArgs>(TicketDetected, this, args);
    }

    #endregion

    #region ICo460Extension

    #region Rfid

    /// <summary>
    /// Activates the rfid interface.
    /// </summary>
    /// <exception cref="DeviceException">Device is not initialized.</exception>
    /// <exception cref="DeviceException">Cannot access device.</exception>
    /// <exception cref="DeviceException">device does not have an rfid unit.</exception>
    /// <exception cref="DeviceException">device is claimed by another client.</exception>
    /// <exception cref="DeviceException">rfid unit is already activated.</exception>
    public void Activate()
    {
      CheckClaimed();
      SO.Activate();
    }

    /// <summary>
    /// Deactivates the rfid interface.
    /// </summary>
    /// <exception cref="DeviceException">Device is claimed by another client.</exception>
    /// <exception cref="DeviceException">Device is not initialized.</exception>
    /// <exception cref="DeviceException">Cannot access device.</exception>
    /// <exception cref="DeviceException">device does not have an rfid unit.</exception>
    public void Deactivate()
    {
      CheckClaimed();
      SO.Deactivate();
    }

    /// <exception cref="DeviceException">Device is claimed by another client.</exception>
    /// <exception cref="DeviceException">Device is not initialized.</exception>
    /// <exception cref="DeviceException">Cannot access device.</exception>
    /// <exception cref="DeviceException">device does not have an rfid unit.</exception>
    /// <exception cref="DeviceException">device does not return device state information.</exception>
    /// <exception cref="DeviceException">device does not return a valid answer.</exception>
    public bool IsActivated()
    {
      CheckClaimed();
      return SO.IsActivated();
    }

    /// <summary>
    /// Determines which ticket positions have a ticket present.
    /// </summary>
    /// <returns>List of ticket positions of the tickets present. Null if there are no tickets present.</returns>
    /// <exception cref="DeviceException">Device is claimed by another client.</exception>
    /// <exception cref="DeviceException">Device is not initialized.</exception>
    /// <exception cref="DeviceException">Cannot access device.</exception>
    /// <exception cref="DeviceException">device does not have an rfid unit.</exception>
    /// <exception cref="DeviceException">device does not return a valid answer.</exception>
    public List<TicketPosition> GetInsertedTickets()
    {
      CheckClaimed();
      return SO.GetInsertedTickets();
    }


    /// <summary>
    /// Retrieves the Id of the rfid reader.
    /// </summary>
    /// <exception cref="DeviceException">Device is not initialized.</exception>
    /// <exception cref="DeviceException">device does not have an rfid unit.</exception>
    public uint GetId()
    {
      // Reading the reader id needs only initialization, unlike Activate, Deactivate and
      // IsActivated, which need a claim.
      CheckInitialized();
      return SO.GetId();
    }


    /// <summary>
    /// Sends a complete ISO-14443-4/ISO-14443-3 command to the antenna Selected @ Co460 extension board
    /// and returns the response that comes from that antenna.
    /// </summary>
    /// <returns>The response of the underlying card</returns>
    /// <exception cref="DeviceException">Device is claimed by different client.</exception>
    /// <exception cref="DeviceException">Device is not initialized.</exception>
    /// <exception cref="DeviceException">Cannot access device.</exception>
    /// <exception cref="DeviceException">device does not have an rfid unit.</exception>
    /// <exception cref="DeviceException">device does not return a valid answer.</exception>
    public byte[] SendIsoCommand(byte[] isoCommand)
    {
      // Command and response bytes pass through without framing or inspection here.
      CheckClaimed();
      return SO.SendIsoCommand(isoCommand);
    }

    #endregion

    #region Bll4

    /// <summary>
    /// Each Bll4 read and write call needs a claim and forwards its arguments unchanged to the
    /// device object.
    /// </summary>
    public Bll4.TransactionCounter ReadTransactionCounter(Bll4.ReadUnit antenna)
    {
      CheckClaimed();
      return SO.ReadTransactionCounter(antenna);
    }

    public Bll4.OnlineId ReadOnlineId(Bll4.ReadUnit antenna,
      Bll4.OnlineIdReadFlags options)
    {
      CheckClaimed();
      return SO.ReadOnlineId(antenna, options);
    }

    public PhysicalCardDataCollection ReadCardData(Bll4.ReadUnit antenna,
      Bll4.ReadFlags options)
    {
      CheckClaimed();
      return SO.ReadCardData(antenna, options);
    }

    public PhysicalCardDataCollection ReadCardData(PhysicalCardDataCollection cardDatas)
    {
      CheckClaimed();
      return SO.ReadCardData(cardDatas);
    }

    #region Free space directory

    /// <summary>
    /// chipId, serialNumber and readUnit are forwarded as given; no lookup of the card happens in
    /// this class.
    /// </summary>
    public Bll4.FreeSpaceDirectory ReadFreeSpaceDirectory(uint chipId, ulong serialNumber, Bll4.ReadUnit readUnit)
    {
      CheckClaimed();
      return SO.ReadFreeSpaceDirectory(chipId, serialNumber, readUnit);
    }

    #endregion

    #region Free space layers
    
    public Bll4.FreeSpaceLayer ReadFreeSpaceLayer(Bll4.FreeSpaceDirectory directory, Bll4.FreeSpaceDirectoryEntry directoryEntry)
    {
      CheckClaimed();
      return SO.ReadFreeSpaceLayer(directory, directoryEntry);
    }

    /// <summary>
    /// Free-space writes take a FreeSpaceDirectory and directory flags, while the Directory-region
    /// overloads below take a Bll4.Directory with application and company numbers; the directory
    /// type picks the overload.
    /// </summary>
    public void WriteLayer(Bll4.FreeSpaceDirectory directory, byte directoryFlags, int layerNumber,
      DateTime? expirationDate, byte[] layerData)
    {
      CheckClaimed();
      SO.WriteLayer(directory, directoryFlags, layerNumber, expirationDate, layerData);
    }

    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
    public int CreateLayer(Bll4.FreeSpaceDirectory directory, byte directoryFlags, DateTime? expirationDate,
      byte[] layerData)
    {
      // The int result is passed back unchanged from the device object.
      CheckClaimed();
      return SO.CreateLayer(directory, directoryFlags, expirationDate, layerData);
    }

    public void DeleteLayer(Bll4.FreeSpaceDirectory directory, int layerNumber)
    {
      CheckClaimed();
      SO.DeleteLayer(directory, layerNumber);
    }

    #endregion 

    #region Directory

    /// <summary>
    /// The returned Directory is the input for ReadLayer, WriteLayer, CreateLayer and DeleteLayer
    /// below.
    /// </summary>
    public Bll4.Directory ReadDirectory(Bll4.ReadUnit antenna)
    {
      CheckClaimed();
      return SO.ReadDirectory(antenna);
    }
    #endregion

    #region Layer

    public Bll4.Layer ReadLayer(Bll4.Directory directory, int layerNumber)
    {
      CheckClaimed();
      return SO.ReadLayer(directory, layerNumber);
    }

    /// <summary>
    /// Layer data and write flags are forwarded unchanged; layerNumber is not checked against the
    /// directory here.
    /// </summary>
    public void WriteLayer(Bll4.Directory directory, int layerNumber, int applicationNumber, int companyNumber,
      Bll4.LayerData layerData, Bll4.WriteFlags writeFlags)
    {
      CheckClaimed();
      SO.WriteLayer(directory, layerNumber, applicationNumber, companyNumber, layerData, writeFlags);
    }

    public int CreateLayer(Bll4.Directory directory, int applicationNumber, int companyNumber,
      Bll4.LayerData layerData, Bll4.WriteFlags writeFlags)
    {
      CheckClaimed();
      return SO.CreateLayer(directory, applicationNumber, companyNumber, layerData, writeFlags);
    }

    public void DeleteLayer(Bll4.Directory directory, int layerNumber)
    {
      CheckClaimed();
      SO.DeleteLayer(directory, layerNumber);
    }

    #endregion

    #endregion


    #endregion
  }
}
