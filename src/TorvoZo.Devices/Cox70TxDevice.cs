/*
 * Exposes a touch Cox70Tx ticket printer and RFID unit as one device object that implements the
 * printing, transport, data-carrier, firmware and BLL interfaces, and passes most calls to an
 * attached Cox70TxDeviceSO service object reached through the SO property. Before forwarding, most
 * members run a base-class state check. Queries such as capabilities, positions, serial numbers
 * and firmware file checks need only initialization, while printing, erasing, moving tickets,
 * writing and reconfiguring need the device claimed. Attach and detach refuse service objects of
 * any other type, which keeps the SO cast valid. Two events use lock-free subscription, and
 * download progress that arrives through NotifySent is passed on as FirmwareUpdateChanged.
 */
using System;
using System.Globalization;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.IO;
using System.Management;
using System.Text;
using System.Threading;

using TorvoZo.Common;
using TorvoZo.Common.Identifications;
using TorvoZo.Common.Ticketing;
using TorvoZo.Common.Time;
using TorvoZo.Communications;
using TorvoZo.DataCarriers;
using TorvoZo.Diagnostics;

namespace TorvoZo.Devices
{
   /// <summary>
   /// Touch Cox70Tx device class.
   /// </summary>
   // Overrides
   // - CreateDefaultConfig
   // - CreateServiceObject
   // - Dispose(bool)
   // - OnDeviceAttach
   // - OnDeviceDetach
   // - OnDeviceClaimed
   // - OnDeviceReleased
   // - OnNotifySent
   //
   // Implementation
   // - IThermoPrinter
   // - ITicketPrinter
   // - IThermoEraser
   // - ITicketEraser
   // - IThermoHead
   // - ITicketPositioner
   // - ITicketTransporter
   // - ITicketProducer
   // - ITicketPrinterDevice
   // - IDataCarrierReader
   // - IDataCarrierWriter
   // - ITicketPrinter2
   // - ITrayUnit
   // - ICleanable
   // - IUpdatable
   // - IBll4PermissionTableManipulator
   // - IRFIDReader
   // - IBll4Configurator
   [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1706:ShortAcronymsShouldBeUppercase")]
   public class Cox70TxDevice : ClientDevice,
                                IThermoPrinter, 
                                ITicketPrinter, 
                                IThermoEraser, 
                                ITicketEraser,
                                IThermoHead,
                                ITicketPositioner,
                                ITicketTransporter,
                                ITicketProducer,
                                ITicketPrinterDevice,
                                IDataCarrierReader,
                                IDataCarrierWriter,
                                ITicketPrinter2,
                                ITrayUnit,
                                ICleanable,
                                IUpdatable,
                                IBll4PermissionTableManipulator,
                                IRFIDReader,
                                IBll4Configurator
   {
      #region ctor
      /// <summary>
      /// Creates a device using the default configuration.
      /// </summary>
      public Cox70TxDevice()
      {
      }

      /// <summary>
      /// Creates a device using the given configuration.
      /// </summary>
      /// <param name="config"></param>
      public Cox70TxDevice(Cox70TxConfig config)
      {
         // A null config is rejected before anything is stored, so Configuration and Name are
         // either both taken from config or the object is not created.
         if (config == null)
         {
            throw new ArgumentNullException("config");
         }
         this.Configuration = config;
         // The base name is copied from config.Name at construction, so later changes to
         // config.Name are not seen here.
         base.Name = config.Name;
      }
      #endregion ctor

      #region Overrides DeviceController
      /// <summary>
      /// Creates a config instance to configure the device.
      /// </summary>
      /// <returns></returns>
      protected override DeviceConfig CreateDefaultConfig()
      {
         // Supplies a Cox70TxConfig, the same config type the second constructor accepts, carrying
         // that class's own defaults.
         return new Cox70TxConfig();
      }

      /// <summary>
      /// Shutdown runs only on an explicit dispose (disposing true) and only while Disposed is
      /// false. The finally block makes base.Dispose run even if Shutdown throws, and it runs last
      /// so the base state is torn down after this device has shut down.
      /// </summary>
      protected override void Dispose(bool disposing)
      {
         try
         {
            if (!this.Disposed)
            {
               if (disposing)
               {
                  // Free managed resources...
                  this.Shutdown();
               }
            }
         }
         finally
         { 
            // In any cases call the base class method (= last operation!)
            base.Dispose(disposing);
         }
      }

      /// <summary>
      /// The service object is built on primaryComm alone; secondaryComm is part of the override
      /// signature but is not passed on.
      /// </summary>
      public override DeviceSO CreateServiceObject(Communication primaryComm, 
                                                   Communication secondaryComm)
      {
         return new Cox70TxDeviceSO(primaryComm);
      }

      /// <summary>
      /// Typed view of DeviceSO; the hard cast holds because OnDeviceAttach refuses any service
      /// object that is not a Cox70TxDeviceSO.
      /// </summary>
      private Cox70TxDeviceSO SO
      {
         get
         {
            return (Cox70TxDeviceSO)this.DeviceSO;
         }
      }

      [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
      protected override void OnDeviceAttach(DeviceSO deviceSO)
      {
         if (deviceSO == null)
         {
            throw new ArgumentNullException("deviceSO");
         }
         // The type check runs before base.OnDeviceAttach, so a service object of the wrong type
         // is never attached and the SO cast cannot fail on it.
         if (!(deviceSO is Cox70TxDeviceSO))
         {
            throw new InvalidOperationException("Wrong device type, must be of type 'Cox70TxDeviceSO'");
         }
         base.OnDeviceAttach(deviceSO);
      }

      [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
      protected override void OnDeviceDetach(DeviceSO deviceSO)
      {
         if (deviceSO == null)
         {
            throw new ArgumentNullException("deviceSO");
         }
         // Mirrors the attach check, so only a Cox70TxDeviceSO reaches the base detach.
         if (!(deviceSO is Cox70TxDeviceSO))
         {
            throw new InvalidOperationException("Wrong device type, must be of type 'Cox70TxDeviceSO'");
         }
         base.OnDeviceDetach(deviceSO);
      }

      /// <summary>
      /// Adds nothing to the base claim handling; it only passes the options on.
      /// </summary>
      protected override void OnDeviceClaimed(DeviceClaimOptions options)
      {
         base.OnDeviceClaimed(options);
      }

      protected override void OnDeviceReleased()
      {
         // Drops the bitmap held by the service object before the base release, so an imprint kept
         // during this claim is not held after it.
         this.SO.LastBitmap = null;
         base.OnDeviceReleased();
      }
      #endregion Overrides DeviceController

      #region IThermoPrinter implementation

      /// <summary>
      /// Retrieves print capabilities of the printer.
      /// </summary>
      public TicketPrinterCapabilities TicketPrinterCapabilities
      {
         get
         {
            // Check ready
            this.CheckInitialized();
            // Capabilities are only read, so initialization is enough and no claim is needed.
            return this.SO.TicketPrinterCapabilities;
         }
      }

      /// <summary>
      /// Like the other printing calls here, it requires a claim and hands the bitmap and
      /// parameters to the service object.
      /// </summary>
      public void PrintTicket(Bitmap imprint, TicketPrintParams printParams)
      {
         // Checks a precondition
         this.CheckClaimed();

         // Calls service object
         this.SO.PrintTicket(imprint, printParams);
      }

      public void ClearPrintBuffer()
      {
         // Checks a precondition
         this.CheckClaimed();

         // Calls service object
         this.SO.ClearPrintBuffer();
      }

      public void UpdatePrintBuffer(Bitmap imprint)
      {
         // Checks a precondition
         this.CheckClaimed();

         // Calls service object
         this.SO.UpdatePrintBuffer(imprint);
      }

      /// <summary>
      /// Unlike the bitmap overload, this one takes no image and returns the service object's
      /// TicketPrintResult unchanged.
      /// </summary>
      public TicketPrintResult PrintTicket(TicketPrintParams printParams)
      {
         // Checks a precondition
         this.CheckClaimed();
         // Calls service object
         return this.SO.PrintTicket(printParams);
      }

      /// <summary>
      /// Prints a test card using default position of printer.
      /// </summary>
      /// <param name="printParams"></param>
      public void PrintTestCard(TicketTestCardParams printParams)
      {
         // Checks a precondition
         this.CheckClaimed();
         // Calls service object
         this.SO.PrintTestCard(printParams);
      }

      #endregion IThermoPrinter implementation

      /// <summary>
      /// Needs a claim and returns the service object's TicketEraseResult unchanged.
      /// </summary>
      public TicketEraseResult EraseTicket(TicketEraseParams eraseParams)
      {
         // Checks a precondition
         this.CheckClaimed();
         // Calls service object
         return this.SO.EraseTicket(eraseParams);
      }

      #region IDataCarrierReader

      /// <summary>
      /// Wraps the service object's read in trace output: an entry line, then after the read one
      /// line with the result State and the carrier's XML, or (null) when no carrier came back, and
      /// one line with the time elapsed since t1. If the claim check or the read throws, neither
      /// finish line is written.
      /// </summary>
      public DataCarrierReadResult ReadDataCarrier(TicketFeedParams feedParams, 
                                                   DataCarrierReadParams readParams, 
                                                   int timeout)
      {
         Trace.Write( "Cox70TxDevice.ReadDataCarrier enterd",
                       TraceLevel.ExtremDetail, "Cox70Tx", "CDL" );
         // Start time for the elapsed-time trace; it is taken before CheckClaimed, so the figure
         // includes the check.
         DateTime t1 = DateTime.Now;
         this.CheckClaimed();
         DataCarrierReadResult result = this.SO.ReadDataCarrier(feedParams, readParams, timeout);
         StringBuilder str = new StringBuilder();
         str.Append("State=");
         str.Append(result.State.ToString());
         str.Append(" DataCarrier=");
         if (result.DataCarrier != null)
         {
            str.Append(result.DataCarrier.Xml.ToString());
         }
         else
         {
            str.Append("(null)");
         }
         Trace.Write( "Cox70TxDevice.ReadDataCarrier finished - " + str.ToString(),TraceLevel.ExtremDetail, "Cox70Tx", "CDL" );
         Trace.Write("### Cox70TxDevice.ReadDataCarrier finished - elapsed " + TimeHelper.GetElapsedTime(t1).ToString(CultureInfo.InvariantCulture), TraceLevel.ExtremDetail, "Cox70Tx", "CDL");
         return result;
      }

      /// <summary>
      /// Same tracing and timing as the overload above, for a read that takes no feed parameters.
      /// </summary>
      public DataCarrierReadResult ReadDataCarrier(DataCarrierReadParams readParams, 
                                                   int timeout)
      {
         Trace.Write( "Cox70TxDevice.ReadDataCarrier enterd",
                       TraceLevel.ExtremDetail, "Cox70Tx", "CDL" );
         DateTime t1 = DateTime.Now;
         this.CheckClaimed();
         DataCarrierReadResult result = this.SO.ReadDataCarrier(readParams, timeout);
         StringBuilder str = new StringBuilder();
         str.Append("State=");
         str.Append(result.State.ToString());
         str.Append(" DataCarrier=");
         if (result.DataCarrier != null)
         {
            str.Append(result.DataCarrier.Xml.ToString());
         }
         else
         {
            str.Append("(null)");
         }
         Trace.Write( "Cox70TxDevice.ReadDataCarrier finished - " + str.ToString(),TraceLevel.ExtremDetail, "Cox70Tx", "CDL" );
         Trace.Write("### Cox70TxDevice.ReadDataCarrier finished - elapsed " + TimeHelper.GetElapsedTime(t1).ToString(CultureInfo.InvariantCulture), TraceLevel.ExtremDetail, "Cox70Tx", "CDL");
         return result;
      }

      /// <summary>
      /// Probing a given antenna needs a claim; the service object's answer is returned as is.
      /// </summary>
      public bool IsDataCarrierPresent(DataCarrierReadWritePosition antenna)
      {
         // Checks a precondition
         this.CheckClaimed();

         return this.SO.IsDataCarrierPresent(antenna);
      }

      /// <summary>
      /// Needs only initialization because it returns read positions for the media type and changes
      /// no state here.
      /// </summary>
      public DataCarrierReadWritePosition[] DetermineSingleReadPosition(TicketMediaType ticketMediaType)
      {
         this.CheckInitialized();
         return this.SO.DetermineSingleReadPosition(ticketMediaType);
      }

      /// <summary>
      /// Marked Obsolete in favour of DeviceConfig.ChipIds; it still returns the service object's
      /// list after an initialization check.
      /// </summary>
      [Obsolete("use property 'DeviceConfig.ChipIds' instead!")]
      public ChipIdCollection EnabledChipIds
      {
         get
         {
            this.CheckInitialized();
            return this.SO.EnabledChipIds;
         }
      }
      #endregion IDataCarrierReader

      /// <summary>
      /// Backing delegate for DataCarrierRead, null while there are no subscribers; it is touched
      /// only by the accessors below and OnDataCarrierRead.
      /// </summary>
      private EventHandler<DataCarrierReadEventArgs> de;		// event handler  --> maintain this name!

      public event EventHandler<DataCarrierReadEventArgs> DataCarrierRead			// event representative
      {
         add		// subscriber handler
         {
            EventHandler<DataCarrierReadEventArgs> de2;		// PREVIOUS DELEGATE CHAIN OF BROADCASTERS
            EventHandler<DataCarrierReadEventArgs> de3;		// LATEST DELEGATE CHAIN OF BROADCASTERS
            // Lock-free subscribe: take a snapshot of the chain, build a new chain with value
            // added, and publish it only if de still equals the snapshot. Otherwise
            // CompareExchange returns the newer chain, the comparison fails and the loop retries.
            // For example, threads A and B both read chain X; A swaps in X+a, B's swap fails, and
            // B rereads X+a and publishes X+a+b.
            do
            {
               de2 = de;
               de3 = (EventHandler<DataCarrierReadEventArgs>)Delegate.Combine( de2, value );
            }
            while ( (object)de2 != (object)Interlocked.CompareExchange<EventHandler<DataCarrierReadEventArgs>>( ref de, de3, de2 ) );
         }
         remove		// unsubscriber handler
         {
            EventHandler<DataCarrierReadEventArgs> de2;		// PREVIOUS DELEGATE CHAIN OF BROADCASTERS
            EventHandler<DataCarrierReadEventArgs> de3;		// LATEST DELEGATE CHAIN OF BROADCASTERS
            // Same retry loop for unsubscribe. Delegate.Remove takes out the last occurrence of
            // value and leaves the chain unchanged when value is absent, and that unchanged chain
            // still publishes at once.
            do
            {
               de2 = de;
               de3 = (EventHandler<DataCarrierReadEventArgs>)Delegate.Remove( de2, value );
            }
            while ( (object)de2 != (object)Interlocked.CompareExchange<EventHandler<DataCarrierReadEventArgs>>( ref de, de3, de2 ) );
         }
      }

      /// <summary>
      /// Raises DataCarrierRead with this device as sender; virtual so derived classes can extend
      /// it.
      /// </summary>
      protected virtual void OnDataCarrierRead(DataCarrierReadEventArgs args)// event notifier
      {
         EventHandler<DataCarrierReadEventArgs> handler = de;
         if ( handler != null )
         {
            // de is read once into a local copy, so a handler removed by another thread between the
            // read and the call can still fire once.
            handler( this, args ); // de ---> PREVIOUS DELEGATE CHAIN OF BROADCASTERS
         }
      }

      #region IDataCarrierWriter

      /// <summary>
      /// Both write overloads need a claim and pass the carrier straight to the service object;
      /// this one adds no write parameters.
      /// </summary>
      public void WriteDataCarrier(DataCarrier dataCarrier)
      {
         // Checks a precondition
         this.CheckClaimed();

         this.SO.WriteDataCarrier(dataCarrier);
      }

      public void WriteDataCarrier(DataCarrier dataCarrier, 
                                   DataCarrierWriteParams writeParams)
      {
         // Checks a precondition
         this.CheckClaimed();

         this.SO.WriteDataCarrier(dataCarrier, writeParams);
      }

      #endregion // IDataCarrierWriter

      #region ITrayUnit Members

      /// <summary>
      /// Reading the tray count needs only initialization, while PositionateTray below requires a
      /// claim.
      /// </summary>
      public int TrayCount
      {
         get
         {
            CheckInitialized();
            return SO.TrayCount;
         }
      }

      public void PositionateTray(TicketPosition tray)
      {
         CheckClaimed();
         SO.PositionateTray(tray);
      }
      #endregion

      #region ITicketPositioner Members

      /// <summary>
      /// The position lists are queries and need only initialization; Feed, Eject and Transport all
      /// require a claim.
      /// </summary>
      public TicketPosition[] AvailablePositions
      {
         get
         {
            CheckInitialized();
            return SO.AvailablePositions;
         }
      }

      public TicketPosition DefaultEjectPosition
      {
         get
         {
            CheckInitialized();
            return SO.DefaultEjectPosition;
         }
      }

      public void Feed(TicketFeedParams feedParams)
      {
         CheckClaimed();
         SO.Feed(feedParams);
      }

      public void Feed(TicketPosition source)
      {
         CheckClaimed();
         SO.Feed(source);
      }

      /// <summary>
      /// timeout is passed through unchanged; its unit is defined by the service object.
      /// </summary>
      public void Feed(TicketPosition source, int timeout)
      {
         CheckClaimed();
         SO.Feed(source, timeout);
      }

      /// <summary>
      /// With no argument the destination is left to the service object; the other overloads give
      /// an explicit position or eject parameters.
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
         this.CheckClaimed();
         this.SO.Eject(ejectParams);
      }

      /// <summary>
      /// Needs only a claim and lets every exception through, unlike the two overloads below.
      /// </summary>
      public bool IsTicketInPosition(TicketPosition position)
      {
         this.CheckClaimed();
         return this.SO.IsTicketInPosition(position);
      }

      /// <summary>
      /// Uses the stricter CheckInitializedAndReadyAndClaimed, and both that check and the query
      /// sit in the try block. With suppressException true, a DeviceException from either one
      /// returns false; calling while not claimed returns false instead of throwing. Exceptions of
      /// other types propagate.
      /// </summary>
      public bool IsTicketInPosition(TicketPosition position, bool suppressException)
      {
         bool ret = false; 
         try
         { 
            CheckInitializedAndReadyAndClaimed();
            return SO.IsTicketInPosition(position,suppressException);
         }
         catch (DeviceException)
         {
            if (!suppressException)
               throw;
         }
         return ret;
      }

      /// <summary>
      /// Same pattern for a list of positions: ret stays false unless the service object answers,
      /// and a DeviceException is rethrown only when suppressException is false.
      /// </summary>
      public bool IsTicketInPosition(IList<TicketPosition> positionList, bool suppressException)
      {
         bool ret = false;
         try
         { 
            CheckInitializedAndReadyAndClaimed();
            ret = SO.IsTicketInPosition(positionList, suppressException);
         }
         catch (DeviceException)
         {
            if (!suppressException)
               throw;
         }
         return ret;         
      }

      /// <summary>
      /// Reads straight from the service object, with no state check unlike the other position
      /// properties.
      /// </summary>
      public TicketPosition[] SupportedTicketPositions
      {
         get
         {
            return SO.SupportedTicketPositions;
         }
      }

      #endregion // ITicketPositioner members

      #region ITicketTransporter Members

      public void Transport(TicketPosition source, TicketPosition destination)
      {
         CheckClaimed();
         SO.Transport(source, destination);
      }

      /// <summary>
      /// options is passed through; the two-argument overload leaves transport options to the
      /// service object.
      /// </summary>
      public void Transport(TicketPosition source, TicketPosition destination, TransportOptions options)
      {
         CheckClaimed();
         SO.Transport(source, destination, options);
      }

      #endregion

      #region ITicketProducer Members

      /// <summary>
      /// Starts a production run with any number of parameter objects. Together with ProduceNow and
      /// FinalizeTicketProduction it forms the sequence passed to the service object; the first two
      /// steps require a full claim.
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

      public void FinalizeTicketProduction()
      {
         // Allow release for claimed ticket producer!
         // Otherwise it is not possible to release ticket producer,
         // if the last position is not reached successfully,
         // e.g. after TTAG or TD reports a ticket jam
         CheckClaimedOnly();
         SO.FinalizeTicketProduction();
      }

      /// <summary>
      /// The connection type is a query, so initialization is enough.
      /// </summary>
      public bool IsWirelessConnection()
      {
         CheckInitialized();
         return SO.IsWirelessConnection();
      }

      #endregion

      #region IDevice

      /// <summary>
      /// The identity strings come from the service object and need only initialization.
      /// </summary>
      public string DeviceSerialNumber
      {
         get
         {
            this.CheckInitialized();
            return this.SO.DeviceSerialNumber;
         }
      }

      public string DeviceId
      {
         get
         {
            this.CheckInitialized();
            return this.SO.DeviceId;
         }
      }

      public string CompleteDeviceSerialNumber
      {
         get
         {
            this.CheckInitialized();
            return this.SO.CompleteDeviceSerialNumber;
         }
      }

      #endregion

      #region IUpdateable Implementation

      /// <summary>
      /// The file-name filter and the file checks need only initialization, whereas the collect and
      /// check methods below also require the device online.
      /// </summary>
      public FileFilterCollection CreateFirmwareFileNameFilter()
      {
         this.CheckInitialized();
         return this.SO.CreateFirmwareFileNameFilter();
      }

      public bool IsFirmwareFileNameCorrect(string fileName)
      {
         this.CheckInitialized();
         return this.SO.IsFirmwareFileNameCorrect(fileName);
      }

      public bool CanHandleFirmwareFile(string fileName)
      {
         this.CheckInitialized();
         return this.SO.CanHandleFirmwareFile(fileName);
      }

      /// <summary>
      /// Also requires the device online. searchOption is the System.IO choice between the top
      /// directory only and all subdirectories.
      /// </summary>
      public Collection<FirmwareUpdate> CollectFirmwareUpdate(string directoryName, SearchOption searchOption)
      {
         this.CheckInitialized();
         this.CheckOnline();
         return this.SO.CollectFirmwareUpdate(directoryName, searchOption);
      }

      public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory)
      {
         this.CheckInitialized();
         this.CheckOnline();
         return this.SO.CheckFirmwareUpdate(directory);
      }

      public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, SearchOption searchOption)
      {
         this.CheckInitialized();
         this.CheckOnline();
         return this.SO.CheckFirmwareUpdate(directory, searchOption);
      }

      /// <summary>
      /// useDirectoryVersion is passed through as is; the shorter overloads leave that choice to
      /// the service object.
      /// </summary>
      public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, SearchOption searchOption, bool useDirectoryVersion)
      {
         this.CheckInitialized();
         this.CheckOnline();
         return this.SO.CheckFirmwareUpdate(directory, searchOption, useDirectoryVersion);
      }

      /// <summary>
      /// Each firmware update needs a claim. The three overloads take a prepared FirmwareUpdate, a
      /// file name, or a file name with a sub-device id.
      /// </summary>
      public void UpdateFirmware(FirmwareUpdate firmwareUpdate)
      {
         // Checks a precondition
         this.CheckClaimed();

         this.SO.UpdateFirmware(firmwareUpdate);
      }

      public void UpdateFirmware(string fileName)
      {
         // Checks a precondition
         this.CheckClaimed();

         this.SO.UpdateFirmware(fileName);
      }

      /// <summary>
      /// For some devices it might be necessary that the SubDeviceId has to be known (e.g. Bed4 firmware update).
      /// </summary>
      /// <param name="fileName"></param>
      /// <param name="subDeviceId"></param>
      public void UpdateFirmware(string fileName, int subDeviceId)
      {
         // Checks a precondition
         this.CheckClaimed();

         this.SO.UpdateFirmware(fileName, subDeviceId);
      }


      /// <summary>
      /// Backing delegate for the Obsolete FirmwareUpdateChanged event, kept with the same
      /// compare-and-swap loops as de.
      /// </summary>
      private EventHandler<FirmwareUpdateChangedEventArgs> df;		// event handler  --> maintain this name!

      [Obsolete("use event 'IDevice.NotifySent' with 'DownloadNotifyEventArgs' instead!")]
      public event EventHandler<FirmwareUpdateChangedEventArgs> FirmwareUpdateChanged			// event representative
      {
         add		// subscriber handler
         {
            EventHandler<FirmwareUpdateChangedEventArgs> df2;		// PREVIOUS DELEGATE CHAIN OF BROADCASTERS
            EventHandler<FirmwareUpdateChangedEventArgs> df3;		// LATEST DELEGATE CHAIN OF BROADCASTERS
            do
            {
               df2 = df;
               df3 = (EventHandler<FirmwareUpdateChangedEventArgs>)Delegate.Combine( df2, value );
            }
            while ( (object)df2 != (object)Interlocked.CompareExchange<EventHandler<FirmwareUpdateChangedEventArgs>>( ref df, df3, df2 ) );
         }
         remove		// unsubscriber handler
         {
            EventHandler<FirmwareUpdateChangedEventArgs> df2;		// PREVIOUS DELEGATE CHAIN OF BROADCASTERS
            EventHandler<FirmwareUpdateChangedEventArgs> df3;		// LATEST DELEGATE CHAIN OF BROADCASTERS
            do
            {
               df2 = df;
               df3 = (EventHandler<FirmwareUpdateChangedEventArgs>)Delegate.Remove( df2, value );
            }
            while ( (object)df2 != (object)Interlocked.CompareExchange<EventHandler<FirmwareUpdateChangedEventArgs>>( ref df, df3, df2 ) );
         }
      }

      /// <summary>
      /// Runs the base notification first. Only DownloadNotifyEventArgs is then passed on as
      /// progress to FirmwareUpdateChanged subscribers, and other notification types go to the base
      /// alone.
      /// </summary>
      protected override void OnNotifySent(NotifySentEventArgs args)
      {
         base.OnNotifySent(args);
         DownloadNotifyEventArgs dneArgs = args as DownloadNotifyEventArgs;
         if (dneArgs != null)
         {
            FirmwareUpdateChangedEventArgs dfceArgs = new FirmwareUpdateChangedEventArgs();
            // Rounds the percentage up to a whole number: 42.1 becomes 43, 99.01 becomes 100, and
            // 0 stays 0.
            dfceArgs.UpdateProgress = (int)Math.Ceiling(dneArgs.PercentageDone);
            EventsHelper.Fire(df, this, dfceArgs);
         }
      }
      #endregion

      #region ICleanable

      /// <summary>
      /// The warm-up state, the flag query and even the flag setter need only initialization, while
      /// StartCleaningCycle below requires a claim.
      /// </summary>
      public int WarmUpState
      {
         get
         {
            CheckInitialized();
            return this.SO.WarmUpState;
         }
      }

      public bool IsWarmUpEnabled()
      {
         CheckInitialized();
         return SO.IsWarmUpEnabled();
      }

      public void SetWarmUpEnabled(bool enable)
      {
         CheckInitialized();
         SO.SetWarmUpEnabled(enable);
      }

      #endregion

      #region IThermoHead Members

      public void StartCleaningCycle()
      {
         CheckClaimed();
         SO.StartCleaningCycle();
      }

      #endregion

      #region IBll4PermissionTableManipulator Members

      /// <summary>
      /// Clears distance table in RFID module.
      /// </summary>
      public void ClearPermissionTable()
      {
         // Checks a precondition
         this.CheckClaimed();

         this.SO.ClearPermissionTable();
      }

      /// <summary>
      /// Set and Apply are both passed through after a claim check; the service object decides how
      /// they differ.
      /// </summary>
      public void SetPermissionTable(Bll4PermissionTable table)
      {
         // Checks a precondition
         this.CheckClaimed();

         this.SO.SetPermissionTable(table);
      }

      public void ApplyPermissionTable(Bll4PermissionTable table)
      {
         // Checks a precondition
         this.CheckClaimed();

         this.SO.ApplyPermissionTable(table);
      }

      public void ClearChipIds()
      {
         // Checks a precondition
         this.CheckClaimed();

         this.SO.ClearChipIds();
      }

      /// <summary>
      /// With params, callers can pass chip ids one by one or as an array; a call with no ids
      /// passes an empty array.
      /// </summary>
      public void SetChipIds(params int[] chipIds)
      {
         // Checks a precondition
         this.CheckClaimed();

         this.SO.SetChipIds(chipIds);
      }

      public void ApplyChipIds(params int[] chipIds)
      {
         // Checks a precondition
         this.CheckClaimed();

         this.SO.ApplyChipIds(chipIds);
      }

      #endregion

      #region IBll4Configurator Members

      /// <summary>
      /// Reading, setting and clearing config records all require a claim.
      /// </summary>
      public List<Bll4ConfigRecord> GetConfigRecords()
      {
         // Checks a precondition
         this.CheckClaimed();

         return this.SO.GetConfigRecords();
      }

      public void SetConfigRecords(List<Bll4ConfigRecord> configRecords)
      {
         // Checks a precondition
         this.CheckClaimed();

         this.SO.SetConfigRecords(configRecords);
      }

      public void ClearConfigRecords()
      {
         // Checks a precondition
         this.CheckClaimed();

         this.SO.ClearConfigRecords();
      }

      #endregion IBll4Configurator Members

      #region IRFIDReader Members

      /// <summary>
      /// Reading the reader id needs only initialization; every other RFID call below requires a
      /// claim.
      /// </summary>
      public uint GetId()
      {
         // Checks a precondition
         this.CheckInitialized();

         return this.SO.GetId();
      }

      /// <summary>
      /// Sends raw command bytes and returns the raw reply from the service object; neither is
      /// checked here.
      /// </summary>
      public byte[] SendIsoCommand(byte[] isoCommand)
      {
         // Checks a precondition
         this.CheckClaimed();

         return this.SO.SendIsoCommand(isoCommand);
      }

      public Bll4.TransactionCounter ReadTransactionCounter(Bll4.ReadUnit antenna)
      {
         // Checks a precondition
         this.CheckClaimed();

         return this.SO.ReadTransactionCounter(antenna);
      }

      public Bll4.OnlineId ReadOnlineId(Bll4.ReadUnit antenna, 
                                        Bll4.OnlineIdReadFlags options)
      {
         // Checks a precondition
         this.CheckClaimed();

         return this.SO.ReadOnlineId(antenna, options);
      }

      public PhysicalCardDataCollection ReadCardData(Bll4.ReadUnit antenna, 
                                                     Bll4.ReadFlags options)
      {
         // Checks a precondition
         this.CheckClaimed();

         return this.SO.ReadCardData(antenna, options);
      }

      public PhysicalCardDataCollection ReadCardData(PhysicalCardDataCollection cardDatas)
      {
         // Checks a precondition
         this.CheckClaimed();

         return this.SO.ReadCardData(cardDatas);
      }

      #endregion
      #region IRFIDReader level 2 Members
      /// <summary>
      /// Level 2 works from a FreeSpaceDirectory read here; that directory is then passed to
      /// ReadFreeSpaceLayer, WriteLayer, CreateLayer and DeleteLayer.
      /// </summary>
      public Bll4.FreeSpaceDirectory ReadFreeSpaceDirectory(uint chipId, ulong serialNumber, Bll4.ReadUnit readUnit)
      {
         // Checks a precondition
         this.CheckClaimed();

         return this.SO.ReadFreeSpaceDirectory(chipId, serialNumber, readUnit);
      }

      public Bll4.FreeSpaceLayer ReadFreeSpaceLayer(Bll4.FreeSpaceDirectory directory, Bll4.FreeSpaceDirectoryEntry directoryEntry)
      {
         // Checks a precondition
         this.CheckClaimed();

         return this.SO.ReadFreeSpaceLayer(directory, directoryEntry);
      }

      public void WriteLayer(Bll4.FreeSpaceDirectory directory, byte directoryFlags, int layerNumber, DateTime? expirationDate, byte[] layerData)
      {
         // Checks a precondition
         this.CheckClaimed();

         this.SO.WriteLayer(directory, directoryFlags, layerNumber, expirationDate, layerData);
      }

      [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
      public int CreateLayer(Bll4.FreeSpaceDirectory directory, byte directoryFlags, DateTime? expirationDate, byte[] layerData)
      {
         // Checks a precondition
         this.CheckClaimed();

         // Returns the int the service object reports for the created layer.
         return this.SO.CreateLayer(directory, directoryFlags, expirationDate, layerData);
      }

      public void DeleteLayer(Bll4.FreeSpaceDirectory directory, int layerNumber)
      {
         // Checks a precondition
         this.CheckClaimed();

         this.SO.DeleteLayer(directory, layerNumber);
      }
      #endregion

      #region IRFIDReader 'FullAccess' level 3 Members
      /// <summary>
      /// Full access follows the level 2 pattern: read a Directory for an antenna, then pass it to
      /// the layer calls that take a Bll4.Directory.
      /// </summary>
      public Bll4.Directory ReadDirectory(Bll4.ReadUnit antenna)
      {
         // Checks a precondition
         this.CheckClaimed();

         return this.SO.ReadDirectory(antenna);
      }

      public Bll4.Layer ReadLayer(Bll4.Directory directory, int layerNumber)
      {
         // Checks a precondition
         this.CheckClaimed();

         return this.SO.ReadLayer(directory, layerNumber);
      }

      public void WriteLayer(Bll4.Directory directory, int layerNumber, int applicationNumber, int companyNumber, Bll4.LayerData layerData, Bll4.WriteFlags writeFlags)
      {
         // Checks a precondition
         this.CheckClaimed();

         this.SO.WriteLayer(directory, layerNumber, applicationNumber, companyNumber, layerData, writeFlags);
      }

      public int CreateLayer(Bll4.Directory directory, int applicationNumber, int companyNumber, Bll4.LayerData layerData, Bll4.WriteFlags writeFlags)
      {
         // Checks a precondition
         this.CheckClaimed();

         return this.SO.CreateLayer(directory, applicationNumber, companyNumber, layerData, writeFlags);
      }

      public void DeleteLayer(Bll4.Directory directory, int layerNumber)
      {
         // Checks a precondition
         this.CheckClaimed();

         this.SO.DeleteLayer(directory, layerNumber);
      }

      #endregion

   }
}
