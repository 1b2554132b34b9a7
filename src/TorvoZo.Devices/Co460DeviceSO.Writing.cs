/*
 * Turns driver requests into command sequences for the card device behind `_theDevice`, and routes
 * the device's unsolicited messages back to callers. A write or erase takes its settings from a
 * production context: a shared one while in production mode, otherwise a temporary one built for
 * that call. The context is used in a fixed order. `SendStartCommand` opens the ticket data
 * download once per context and sets `StartCommandDone`. The layer data is then queued.
 * `SendWriteCard` runs the combined write last. Incoming messages are either pushed onto queues,
 * which are only filled while their queue objects exist, or raised as driver events.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Management;
using System.Security;

using TorvoZo.Communications;
using TorvoZo.Common.Identifications;
using TorvoZo.Diagnostics;
using System.Windows.Forms;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Device Co460.
	/// </summary>
	public partial class Co460DeviceSO : DeviceSO,
			ICo460Extension,
			ITicketPrinter,
      ITicketEraser,
      ITicketPositioner,
      ITicketProducer,
      ITicketPrinterDevice,
      IDataCarrierReader,
      IDataCarrierWriter,
      ITicketPrinter2,
      ITicketProducer2,
      ITicketTransporter,
      ITicketDetector,
			ICleanable,
      IUpdatable,
      IDrawer,
	    IBll4PermissionTableManipulator,
	    IRFIDReader,
      IBll4Configurator
	{
    #region Event handling
    /// <summary>
    /// Dispatches each message by its runtime type. Only card-read, insert, remove and error
    /// messages have an effect; coded and input-changed messages are only traced.
    /// </summary>
    private void BaseDevice_AsyncMessage(object sender, Co460.AsyncMessageEventArgs args)
    {
      if (args is Co460.CardReadEventArgs)
      {
        Trace.Write("Co460.AsyncMessageHandler(): 'CardReadEvent' received", TraceLevel.Debug, "Co460", "CDL");
	      // The queue is only non-null while something is collecting read responses, so the null
	      // check and the enqueue share one lock; this stops the queue being removed between the
	      // check and the use.
	      lock (_readResponseQueueSynchronizer)
	      {
		      if (_readResponseQueue != null)
		      {
			      _readResponseQueue.Enqueue(args);
		      }
	      }
      }
      else if (args is Co460.CardInsertedEventArgs)
      {
        Trace.Write("Co460.AsyncMessageHandler(): 'CardInsertedEvent' received", TraceLevel.Debug, "Co460", "CDL");
        TicketPosition position = GetTicketPosition(((Co460.CardInsertedEventArgs)args).Position);
        // On insertion a Front position is reported as Manual. The removal branch below maps
        // Manual back to Front, so each direction uses its own naming for the same slot.
        if (position == TicketPosition.Front)
        {
          position = TicketPosition.Manual;
        }
        // The same position value is enqueued for waiters and then raised as both a TicketInserted
        // and a TicketDetected event, in that order.
        TicketInsertedEventArgs ticketInsertedEventArgs = new TicketInsertedEventArgs(position);
        lock (_cardInsertedQueueSynchronizer)
        {
          if (_cardInsertedQueue != null)
          {
            _cardInsertedQueue.Enqueue(ticketInsertedEventArgs);
          }
        }
        this.OnTicketInserted(ticketInsertedEventArgs);
        TicketDetectedEventArgs ticketDetectedEventArgs = new TicketDetectedEventArgs(position);
        this.OnTicketDetected(ticketDetectedEventArgs);
      }
      else if (args is Co460.CardRemovedEventArgs)
      {
        Trace.Write("Co460.AsyncMessageHandler(): 'CardRemovedEvent' received", TraceLevel.Debug, "Co460", "CDL");
        TicketPosition position = GetTicketPosition(((Co460.CardRemovedEventArgs)args).Position);
        if (position == TicketPosition.Manual)
        {
          position = TicketPosition.Front;
        }
        TicketRemovedEventArgs ticketRemovedEventArgs = new TicketRemovedEventArgs(position);
        lock (_cardRemovedQueueSynchronizer)
        {
          if (_cardRemovedQueue != null)
          {
            _cardRemovedQueue.Enqueue(ticketRemovedEventArgs);
          }
        }
        this.OnTicketRemoved(ticketRemovedEventArgs);
      }
      else if (args is Co460.CardCodedEventArgs)
      {
        Trace.Write("Co460.AsyncMessageHandler(): 'CardCodedEvent' received", TraceLevel.Debug, "Co460", "CDL");
      }
      else if (args is Co460.InputChangedEventArgs)
      {
        Trace.Write("Co460.AsyncMessageHandler(): 'InputChangedEvent' received", TraceLevel.Debug, "Co460", "CDL");
      }
      else if (args is Co460.ErrorMessageEventArgs)
      {
        Trace.Write("Co460.AsyncMessageHandler(): 'ErrorMessageEvent' received", TraceLevel.Debug, "Co460", "CDL");
        Exception ex = ((Co460.ErrorMessageEventArgs)args).Exception;
        this.OnErrorDetected(new ErrorDetectedEventArgs(this, ex));
      }
    }

    /// <summary>
    /// While a read-response queue exists, the exception is enqueued among the read results and OK
    /// is returned without calling the base handler. That lets the waiting reader receive the error
    /// in sequence with its data. Otherwise the base handler decides the result.
    /// </summary>
    protected override DialogResult OnErrorDetected(ErrorDetectedEventArgs args)
    {
      DialogResult retValue;
      lock (_readResponseQueueSynchronizer)
      {
        if (_readResponseQueue != null)
        {
          _readResponseQueue.Enqueue(args.Exception);
          retValue = DialogResult.OK;
        }
        else
        {
          retValue = base.OnErrorDetected(args);
        }
      }
      return retValue;
    }
    #endregion

    #region IDataCarrierWriter Members

    /// <summary>
    /// Outside production mode, this builds a one-off context with default write and print
    /// parameters. That context is not kept after the call.
    /// </summary>
    public void WriteDataCarrier(DataCarrier dataCarrier)
    {
      Co460ProductionContext prodContext;
      if (InProductionMode())
      {
        prodContext = ProductionContext;
      }
      else
      {
        DataCarrierWriteParams standardWriteParams = new DataCarrierWriteParams();
        TicketPrintParams standardPrintParams = new TicketPrintParams();
        prodContext = new Co460ProductionContext(false, null, standardWriteParams, standardPrintParams);
      }
      WriteDataCarrierImpl(dataCarrier, prodContext);
    }

    /// <summary>
    /// In production mode, the supplied write parameters replace those on the shared
    /// `_productionContext`, so they also apply to any later step using that context.
    /// </summary>
    public void WriteDataCarrier(DataCarrier dataCarrier, DataCarrierWriteParams writeParams)
    {
      Co460ProductionContext prodContext;
      if (InProductionMode())
      {
        _productionContext.WriteParams = writeParams;
	      prodContext = _productionContext;
      }
      else
      {
        TicketPrintParams standardPrintParams = new TicketPrintParams();
        prodContext = new Co460ProductionContext(false, null, writeParams, standardPrintParams);
        // A standalone write keeps the card inside the device unless `Eject` is set, in which case
        // the configured `EjectPosition` is used as the destination.
        prodContext.Destination = Co460.TransportPosition.Internal;
        if (writeParams.Eject)
        {
          prodContext.Destination = GetCo460TargetPosition(MyActiveConfig.EjectPosition);
        }
      }
      WriteDataCarrierImpl(dataCarrier, prodContext);
    }

    /// <summary>
    /// Order matters. The start command must precede every layer upload, and the final write
    /// command must come after all layers have been queued. When `CoveredProduction` is true, no
    /// write or eject is issued here, and the card stays in the pending state set up by the start
    /// command.
    /// </summary>
    private void WriteDataCarrierImpl(DataCarrier dataCarrier, Co460ProductionContext prodContext)
    {
      if (dataCarrier == null)
      {
        throw new ArgumentNullException("dataCarrier");
      }
      if (prodContext == null)
      {
        throw new ArgumentNullException("prodContext", "internal error - WriteDataCarrier called without ProductionContext");
      }
      // Sensor flags are only derived from the carrier's `ReadPosition` when the context has none
      // yet, so flags chosen earlier in a production run are kept.
      if (prodContext.Sensorflags == Co460.SensorFlags.None)
      {
        prodContext.Sensorflags = GetCo460SensorFlags(dataCarrier.ReadPosition);
      }
      SendStartCommand(prodContext);
      // The configured `VerifyBll` is the default. A non-null `WriteParams.Verify` overrides it
      // for every technology written below.
      bool doVerify = MyActiveConfig.VerifyBll;
      if ((prodContext.WriteParams != null) && (prodContext.WriteParams.Verify != null))
      {
        doVerify = prodContext.WriteParams.Verify.Value;
      }
      if (dataCarrier.ContainsFreeSpaceLayer())
      {
        _bll4DataCarrierAccess.Write(dataCarrier, Bll4.Technology.FreeSpace, doVerify);
      }
      // Mifare layers are written through the same technology as the other RF layers, so a carrier
      // holding either kind triggers a single `Write` call.
      if (dataCarrier.ContainsTorvoZoLayer() || dataCarrier.ContainsMifareLayer())
      {
        _bll4DataCarrierAccess.Write(dataCarrier, Bll4.Technology.TorvoZo, doVerify);
      }
      if (dataCarrier.ContainsMagnetLayer())
      {
        this.SendMagneticLayer(dataCarrier);
      }
      if (dataCarrier.ContainsBarcodeLayer())
      {
        this.SendBarcodeLayer(dataCarrier, true);
      }
      if (prodContext.CoveredProduction == false)
      {
        if (prodContext.StartCommandDone)
        {
          SendWriteCard(prodContext);
        }
        else
        {
          // Reached only when no start command was recorded. In that case a card that is still
          // internal but has a non-internal destination is moved there with an explicit `Eject`.
          if ((prodContext.Destination != Co460.TransportPosition.Internal) && (prodContext.CurrentPosition == Co460.TransportPosition.Internal))
          {
            this.Eject(GetTicketPosition(prodContext.Destination));
          }
        }
      }
    }

    private void SendStartCommand(TicketPosition endPosition, DataCarrierReadWritePosition antenna)
    {
      SendStartCommand(endPosition, antenna, MagneticOption.Standard);
    }

    /// <summary>
    /// Standalone start: the card always starts from Internal and the print buffer is kept. HICO is
    /// added only if the antenna mapping already includes the magnetic reader, so requesting HICO
    /// without a magnetic position has no effect.
    /// </summary>
    private void SendStartCommand(TicketPosition endPosition, DataCarrierReadWritePosition antenna, MagneticOption magneticOption)
    {
      Co460.TransportPosition sourcePos = Co460.TransportPosition.Internal;
      Co460.TransportPosition targetPos = GetCo460TargetPosition(endPosition);
      Co460.SensorFlags sensorFlags = GetCo460SensorFlags(antenna);
      if (((sensorFlags & Co460.SensorFlags.MagneticReader) != 0) &&
          (magneticOption == MagneticOption.HICO))
      {
        sensorFlags |= Co460.SensorFlags.MagneticHICO;
      }
      Co460.PrintOptions printOptions = Co460.PrintOptions.KeepBuffer;
      _theDevice.StartTicketDataDownload(sourcePos, targetPos, sensorFlags, printOptions);
    }

    /// <summary>
    /// Returns early when `StartCommandDone` is set, so the download is opened at most once per
    /// context even though several callers reach this method.
    /// </summary>
    private void SendStartCommand(Co460ProductionContext prodContext)
    {
      if (prodContext == null)
      {
        throw new ArgumentNullException("prodContext", "internal error - SendStartCommand called without ProductionContext");
      }
      if (prodContext.StartCommandDone)
      {
        return;
      }
      Co460.SensorFlags sensorFlags = prodContext.Sensorflags;
      // Both magnetic-mode bits are cleared from the copy sent with the start command. The
      // context's own `Sensorflags` keeps them.
      sensorFlags &= ~(Co460.SensorFlags.MagneticStandard | Co460.SensorFlags.MagneticHICO);
      Co460.PrintOptions printOptions = Co460.PrintOptions.ClearBuffer;
      // The buffer is cleared by default, and `KeepBuffer` is added when print parameters exist
      // and do not ask for `ClearPrintBuffer`. `PrintOverwrite` then replaces the whole option set
      // with `OverwriteBuffer | KeepBuffer`.
      if ((prodContext.PrintParams != null) && ((prodContext.PrintParams.PrintAction & TicketPrintAction.ClearPrintBuffer) == 0))
      {
	      printOptions |= Co460.PrintOptions.KeepBuffer;
      }
      if (prodContext.PrintOverwrite)
      {
        printOptions = Co460.PrintOptions.OverwriteBuffer | Co460.PrintOptions.KeepBuffer;
      }
      _theDevice.StartTicketDataDownload(prodContext.CurrentPosition, prodContext.Destination, sensorFlags, printOptions);
      // Set only after `StartTicketDataDownload` returns. If that call throws, a later attempt
      // will send the start command again.
      prodContext.StartCommandDone = true;
    }

    private void SendWriteCard(DataCarrierReadWritePosition writePosition)
    {
      // Delegates to the overload that takes explicit print and erase values, with all three at 0.
      SendWriteCard(writePosition, 0, 0, 0);
    }

    private void SendWriteCard(DataCarrierReadWritePosition writePosition, VerifyFlags verifyFlags)
    {
      SendWriteCard(writePosition, verifyFlags, MagneticOption.Standard);
    }

    /// <summary>
    /// Verification only makes the device stay in position on error when three things hold: it was
    /// requested, the equipment has the matching reader, and the sensor flags include that reader.
    /// One satisfied technology is enough to switch to `StayInPosition`.
    /// </summary>
    private void SendWriteCard(DataCarrierReadWritePosition writePosition, VerifyFlags verifyFlags, MagneticOption magneticOption)
    {
      Co460.SensorFlags sensorFlags = GetCo460SensorFlags(writePosition);
      if (((sensorFlags & Co460.SensorFlags.MagneticReader) != 0) &&
          (magneticOption == MagneticOption.HICO))
      {
        sensorFlags |= Co460.SensorFlags.MagneticHICO;
      }
      Co460.CodingOptions codingOptions = Co460.CodingOptions.KeepBuffer;
      Co460.CodingErrorOption codingError = Co460.CodingErrorOption.NoCheck;
      bool verifyBll = ((verifyFlags & VerifyFlags.RFID) != 0);
      bool verifyBarcode = ((verifyFlags & VerifyFlags.Barcode) != 0);
      bool verifyMagnet = ((verifyFlags & VerifyFlags.Magnetic) != 0);
      if ((Capabilities.Equipment & DeviceEquipment.KeycardReader) == 0)
      {
        verifyBll = false;
      }
      if (((Capabilities.Equipment & DeviceEquipment.LengthwiseBarcodeReader) == 0) &&
          ((Capabilities.Equipment & DeviceEquipment.CrosswiseBarcodeReader) == 0))
      {
        verifyBarcode = false;
      }
      if ((Capabilities.Equipment & DeviceEquipment.MagnetReader) == 0)
      {
        verifyMagnet = false;
      }
      if (verifyBll && ((sensorFlags & Co460.SensorFlags.AllBllAntenna) != 0))
      {
        codingError = Co460.CodingErrorOption.StayInPosition;
      }
      if (verifyBarcode && ((sensorFlags & Co460.SensorFlags.AllBarcodeReaders) != 0))
      {
        codingError = Co460.CodingErrorOption.StayInPosition;
      }
      if (verifyMagnet && ((sensorFlags & Co460.SensorFlags.MagneticReader) != 0))
      {
        codingError = Co460.CodingErrorOption.StayInPosition;
      }
      _theDevice.WriteCard(sensorFlags, codingOptions, codingError, 0, 0, 0);
    }

    private void SendWriteCard(DataCarrierReadWritePosition writePosition, int printIntensity, int printPressure, int eraseIntensity)
    {
      Co460.SensorFlags sensorFlags = GetCo460SensorFlags(writePosition);
      Co460.CodingOptions codingOptions = Co460.CodingOptions.KeepBuffer;
      Co460.CodingErrorOption codingError = Co460.CodingErrorOption.NoCheck;
      // The int arguments are cast unchecked to byte, so only their low 8 bits reach the device.
      // For example, 300 becomes 44.
      _theDevice.WriteCard(sensorFlags, codingOptions, codingError, (byte)printIntensity, (byte)printPressure, (byte)eraseIntensity);
    }

    /// <summary>
    /// Final command of a production write. Intensities and head pressure come from the active
    /// config unless the context's print or erase parameters give a non-null override.
    /// </summary>
    private void SendWriteCard(Co460ProductionContext prodContext)
    {
      Trace.Write("Co460DeviceSO.SendWriteCard() entered", TraceLevel.Debug, "Co460", "CDL");
      Co460Config config = MyActiveConfig;
      Co460.SensorFlags sensorFlags = prodContext.Sensorflags;
      sensorFlags &= ~(Co460.SensorFlags.MagneticStandard | Co460.SensorFlags.MagneticHICO);
      byte printIntensity = (byte)config.PrintIntensityPercent;
      if ((prodContext.PrintParams != null) && (prodContext.PrintParams.PrintIntensity != null))
      {
        printIntensity = (byte)prodContext.PrintParams.PrintIntensity.Value;
      }
      byte eraseIntensity = (byte)config.EraseIntensityPercent;
      if ((prodContext.EraseParams != null) && (prodContext.EraseParams.EraseIntensity != null))
      {
        eraseIntensity = (byte)prodContext.EraseParams.EraseIntensity.Value;
      }
      byte thermalHeadPressure = (byte)config.PrintAndErasePressure;
      if ((prodContext.PrintParams != null) && (prodContext.PrintParams.PrintHeadPressure != null))
      {
        thermalHeadPressure = (byte)prodContext.PrintParams.PrintHeadPressure.Value;
      }
      
      Co460.CodingOptions codingOptions = Co460.CodingOptions.KeepBuffer;
      // Coding options depend on the feed source. On leporello, a stripe longer than 1 that is not
      // at its last ticket gets `PrepareNextCard`, and at the next-to-last ticket also
      // `CutTwoCards`. At the last ticket no cut flag is added. With no stripe, or a length of 1
      // or less, `CutOneCard` is used. For a stripe of 3 this gives `PrepareNextCard`, then
      // `PrepareNextCard` and `CutTwoCards`, then `KeepBuffer` alone.
      if ((prodContext.CurrentPosition == Co460.TransportPosition.Leporello1)
        || (prodContext.CurrentPosition == Co460.TransportPosition.Leporello2))
      {
        if ((prodContext.TicketStripe != null) && (prodContext.TicketStripe.Length > 1))
        {
          if (!prodContext.TicketStripe.IsLastTicket)
          {
            if (prodContext.TicketStripe.IsNextToLastTicket)
            {
              codingOptions |= Co460.CodingOptions.PrepareNextCard;
              codingOptions |= Co460.CodingOptions.CutTwoCards;
            }
            else
            {
              codingOptions |= Co460.CodingOptions.PrepareNextCard;
            }
          }
        }
        else
        {
          codingOptions |= Co460.CodingOptions.CutOneCard;
        }
      }
      else if ((prodContext.CurrentPosition == Co460.TransportPosition.CardTower1)
        || (prodContext.CurrentPosition == Co460.TransportPosition.CardTower2)
        || (prodContext.CurrentPosition == Co460.TransportPosition.CardTower1))
      {
        // From a card tower the next card is only prepared when `MultiTicketFeeding` is set.
        if (prodContext.MultiTicketFeeding)
        {
          codingOptions |= Co460.CodingOptions.PrepareNextCard;
        }
      }
      // A fast erase is not run as a separate command: `EraseTicket` stores the erase parameters
      // on the context and skips its own erase, so the erase happens here through
      // `TrwMetamorphose` together with the write.
      if (prodContext.EraseParams != null)
      {
        TicketEraseMode eraseMode = config.EraseMode;
        if (prodContext.EraseParams.EraseMode != null)
        {
          eraseMode = prodContext.EraseParams.EraseMode.Value;
        }
        if (eraseMode == TicketEraseMode.Fast)
        {
          codingOptions |= Co460.CodingOptions.TrwMetamorphose;
          // Two short lines are drawn at rows 0 and 1023, the ends of the 0 to 1023 row range that
          // `EraseTicketImpl` also uses.
          _theDevice.DrawLine(new Point(0, 0), new Point(1, 0));
          _theDevice.DrawLine(new Point(0, 1023), new Point(1, 1023));
        }
      }

      bool verifyBll = config.VerifyBll;
      bool verifyBarcode = config.VerifyBarcode;
      bool verifyMagnet = config.VerifyMagnet;
      // A non-null `Verify` value overrides all three verify settings together; they cannot be set
      // separately here.
      if ((prodContext.WriteParams != null) && 
          (prodContext.WriteParams.Verify != null))
      {
	      verifyBll = prodContext.WriteParams.Verify.Value;
        verifyBarcode = prodContext.WriteParams.Verify.Value;
        verifyMagnet = prodContext.WriteParams.Verify.Value;
      }

      if ((Capabilities.Equipment & DeviceEquipment.KeycardReader) == 0)
      {
        verifyBll = false;
      }
      if (((Capabilities.Equipment & DeviceEquipment.LengthwiseBarcodeReader) == 0) &&
          ((Capabilities.Equipment & DeviceEquipment.CrosswiseBarcodeReader) == 0))
      {
        verifyBarcode = false;
      }
      if ((Capabilities.Equipment & DeviceEquipment.MagnetReader) == 0)
      {
        verifyMagnet = false;
      }
      Co460.CodingErrorOption codingError = Co460.CodingErrorOption.NoCheck;
      if (verifyBll && ((sensorFlags & Co460.SensorFlags.AllBllAntenna) != 0))
      {
        codingError = Co460.CodingErrorOption.StayInPosition;
      }
      if (verifyBarcode && ((sensorFlags & Co460.SensorFlags.AllBarcodeReaders) != 0))
      {
        codingError = Co460.CodingErrorOption.StayInPosition;
      }
      if (verifyMagnet && ((sensorFlags & Co460.SensorFlags.MagneticReader) != 0))
      {
        codingError = Co460.CodingErrorOption.StayInPosition;
      }

      _theDevice.WriteCard(sensorFlags, codingOptions, codingError, printIntensity, thermalHeadPressure, eraseIntensity);
      Trace.Write("Co460DeviceSO.SendWriteCard() finished", TraceLevel.Debug, "Co460", "CDL");
    }

    /// <summary>
    /// Builds one keycard record per layer whose action is `Create` and sends each one to the
    /// device on its own. Layers with any other action are ignored.
    /// </summary>
    private void SendMifareLayer(DataCarrier dataCarrier, Bll4.WriteFlags writeFlags)
    {
      IList<MifareLayer> mifareLayers = dataCarrier.RetrieveLayers<MifareLayer>();
      foreach (MifareLayer mifareLayer in mifareLayers)
      {
        if (mifareLayer.LayerAction == LayerAction.Create)
        {
          Bll4.ReadUnit readUnit = Bll4DataCarrierAccess.ExtractBll4ReadUnit(dataCarrier);
          DataCarrierDescriptor descriptor = (DataCarrierDescriptor)dataCarrier.Identification;
          List<byte> mifareData = new List<byte>(512);
          mifareData.Add((byte)Co460.CardServiceCommands.Mifare);
          // On a little-endian host, `BitConverter` puts the low byte first, so taking index 1 and
          // then 0 sends the read unit high byte first. The same pattern is used for the company
          // and application numbers.
          byte[] singleReadUnit = BitConverter.GetBytes((short)readUnit);
          mifareData.Add(singleReadUnit[1]);
          mifareData.Add(singleReadUnit[0]);
          mifareData.Add((byte)descriptor.ChipId);
          byte[] serialNo = BitConverter.GetBytes(descriptor.SerialNumber);
          // The 8-byte serial number is written in reverse, so on a little-endian host its most
          // significant byte goes first.
          for (int serialNoIndex = 0; serialNoIndex < 8; serialNoIndex++)
          {
            mifareData.Add(serialNo[7-serialNoIndex]);
          }
          mifareData.Add((byte)mifareLayer.LayerNumber);
          byte[] companyNumber = BitConverter.GetBytes((short)mifareLayer.CompanyNumber);
          mifareData.Add(companyNumber[1]);
          mifareData.Add(companyNumber[0]);
          byte[] applicationNumber = BitConverter.GetBytes((short)mifareLayer.ApplicationNumber);
          mifareData.Add(applicationNumber[1]);
          mifareData.Add(applicationNumber[0]);
          // The local time is packed into five bytes: day, month, year minus 1900 so that it fits
          // in a byte, hour and minute.
          DateTime timeStamp = DateTime.Now;
          mifareData.Add((byte)timeStamp.Day);
          mifareData.Add((byte)timeStamp.Month);
          mifareData.Add((byte)(timeStamp.Year-1900));
          mifareData.Add((byte)timeStamp.Hour);
          mifareData.Add((byte)timeStamp.Minute);
          mifareData.Add((byte)writeFlags);
          // The fixed-data length is written high byte then low byte using shifts. Payload bytes
          // follow only when the length is non-zero.
          int fixedDataLength = mifareLayer.DataBits.Length;
          mifareData.Add((byte)(fixedDataLength >> 8));
          mifareData.Add((byte)(fixedDataLength));
          if (fixedDataLength > 0)
          {
            mifareData.AddRange(mifareLayer.GetData());
          }
          // This trailer has the same shape as the variable-data header in SendTorvoZoLayer: a 1,
          // a 0, then a two-byte length, here 0.
          mifareData.Add((byte)1);
          mifareData.Add((byte)0);
          mifareData.Add((byte)0);
          mifareData.Add((byte)0);

          _theDevice.SetKeycardData(mifareData.ToArray());
        }
      }
    }

    /// <summary>
    /// Makes two passes over the RF layers. Layers with an Unspecified or Create action get a short
    /// record with no payload. Delete or Create layers then get a full record. A Create layer is
    /// therefore sent twice, short record first.
    /// </summary>
    private void SendTorvoZoLayer(DataCarrier dataCarrier, Bll4.WriteFlags writeFlags)
    {
      IList<RFLayer> rfLayers = dataCarrier.RetrieveLayers<RFLayer>();
      // First pass: a short TorvoZo record with no payload for every Nop or Write layer.
      foreach (RFLayer rfLayer in rfLayers)
      {
        if ((rfLayer.LayerAction == LayerAction.Unspecified)
          || (rfLayer.LayerAction == LayerAction.Create))
        {
          Bll4.ReadUnit readUnit = Bll4DataCarrierAccess.ExtractBll4ReadUnit(dataCarrier);
          DataCarrierDescriptor descriptor = (DataCarrierDescriptor)dataCarrier.Identification;
          List<byte> recordData = new List<byte>(100);
          recordData.Add((byte)Co460.CardServiceCommands.TorvoZo);
          byte[] singleReadUnit = BitConverter.GetBytes((short)readUnit);
          recordData.Add(singleReadUnit[1]);
          recordData.Add(singleReadUnit[0]);
          recordData.Add((byte)descriptor.ChipId);
          byte[] serialNo = BitConverter.GetBytes(descriptor.SerialNumber);
          for (int serialNoIndex = 0; serialNoIndex < 8; serialNoIndex++)
          {
            recordData.Add(serialNo[7-serialNoIndex]);
          }
          recordData.Add((byte)rfLayer.LayerNumber);
          DateTime timeStamp = DateTime.Now;
          recordData.Add((byte)timeStamp.Day);
          recordData.Add((byte)timeStamp.Month);
          recordData.Add((byte)(timeStamp.Year-1900));
          recordData.Add((byte)timeStamp.Hour);
          recordData.Add((byte)timeStamp.Minute);

          _theDevice.SetKeycardData(recordData.ToArray());
        }
      }
      foreach (RFLayer rfLayer in rfLayers)
      {
        if ((rfLayer.LayerAction == LayerAction.Delete)
          || (rfLayer.LayerAction == LayerAction.Create))
        {
          Bll4.WriteFlags recWriteFlags = writeFlags;
          // Layers with application number 32 get `OnCardCompatibility` added to a per-record copy
          // of the flags, so other layers keep the caller's flags unchanged.
          if (rfLayer.ApplicationNumber == 32)
          {
            recWriteFlags |= Bll4.WriteFlags.OnCardCompatibility;
          }
          Bll4.ReadUnit readUnit = Bll4DataCarrierAccess.ExtractBll4ReadUnit(dataCarrier);
          DataCarrierDescriptor descriptor = (DataCarrierDescriptor)dataCarrier.Identification;
          List<byte> mifareData = new List<byte>(512);
          mifareData.Add((byte)Co460.CardServiceCommands.Mifare);
          byte[] singleReadUnit = BitConverter.GetBytes((short)readUnit);
          mifareData.Add(singleReadUnit[1]);
          mifareData.Add(singleReadUnit[0]);
          mifareData.Add((byte)descriptor.ChipId);
          byte[] serialNo = BitConverter.GetBytes(descriptor.SerialNumber);
          for (int serialNoIndex = 0; serialNoIndex < 8; serialNoIndex++)
          {
            mifareData.Add(serialNo[7-serialNoIndex]);
          }
          // The full record carries 0 in the layer-number byte, whereas the short record in the
          // first pass carries the layer's own number.
          mifareData.Add(0);
          byte[] companyNumber = BitConverter.GetBytes((short)rfLayer.CompanyNumber);
          mifareData.Add(companyNumber[1]);
          mifareData.Add(companyNumber[0]);
          byte[] applicationNumber = BitConverter.GetBytes((short)rfLayer.ApplicationNumber);
          mifareData.Add(applicationNumber[1]);
          mifareData.Add(applicationNumber[0]);
          DateTime timeStamp = DateTime.Now;
          mifareData.Add((byte)timeStamp.Day);
          mifareData.Add((byte)timeStamp.Month);
          mifareData.Add((byte)(timeStamp.Year-1900));
          mifareData.Add((byte)timeStamp.Hour);
          mifareData.Add((byte)timeStamp.Minute);
          mifareData.Add((byte)recWriteFlags);
          int fixedDataLength = rfLayer.DataBits.Length;
          mifareData.Add((byte)(fixedDataLength >> 8));
          mifareData.Add((byte)(fixedDataLength));
          if (fixedDataLength > 0)
          {
            mifareData.AddRange(rfLayer.GetData());
          }
          // Unlike the Mifare record, this trailer carries the real variable-data length and is
          // followed by the variable bytes when that length is non-zero.
          int varDataLength = rfLayer.VariableDataBits.Length;
          mifareData.Add((byte)1);
          mifareData.Add((byte)0);
          mifareData.Add((byte)(varDataLength >> 8));
          mifareData.Add((byte)(varDataLength));
          if (varDataLength > 0)
          {
            mifareData.AddRange(rfLayer.GetVariableData());
          }

          _theDevice.SetKeycardData(mifareData.ToArray());
        }
      }
    }

    /// <summary>
    /// Two passes again. Every Unspecified layer is sent first as a track with empty data, and only
    /// then every Delete or Create layer with its data, so empty tracks always reach the device
    /// before written ones.
    /// </summary>
    private void SendMagneticLayer(DataCarrier dataCarrier)
    {
      IList<MagnetLayer> magnetLayers = dataCarrier.RetrieveLayers<MagnetLayer>();
      foreach (MagnetLayer magnetLayer in magnetLayers)
      {
        if (magnetLayer.LayerAction == LayerAction.Unspecified)
        {
          Co460MagneticTrack magTrack = new Co460MagneticTrack();
          magTrack.BitDensity = (byte)magnetLayer.BitDensity;
          magTrack.RecordingType = GetCo460RecordingType(magnetLayer.CodingType);
          magTrack.TrackNumber = (byte)magnetLayer.TrackNumber;
          magTrack.TrackData = new byte[0];
          _theDevice.SetMagneticData(magTrack);
        }
      }
      foreach (MagnetLayer magnetLayer in magnetLayers)
      {
        if ((magnetLayer.LayerAction == LayerAction.Delete) || 
	        (magnetLayer.LayerAction == LayerAction.Create))
        {
          Co460MagneticTrack magTrack = new Co460MagneticTrack();
          magTrack.BitDensity = (byte)magnetLayer.BitDensity;
          magTrack.RecordingType = GetCo460RecordingType(magnetLayer.CodingType);
          magTrack.TrackNumber = (byte)magnetLayer.TrackNumber;
          magTrack.TrackData = magnetLayer.GetData();
          _theDevice.SetMagneticData(magTrack);
        }
      }
    }

    /// <summary>
    /// Only Create layers with non-empty data are sent; layers with empty data are skipped before
    /// any conversion.
    /// </summary>
    private void SendBarcodeLayer(DataCarrier dataCarrier, bool dummy)
    {
      IList<BarcodeLayer> barcodeLayers = dataCarrier.RetrieveLayers<BarcodeLayer>(LayerAction.Create);
      foreach (BarcodeLayer barcodeLayer in barcodeLayers)
      {
	      if (barcodeLayer.GetData().Length > 0)
	      {
		      SendBarcodeLayer(barcodeLayer, dummy);
	      }
      }
    }

    private void SendBarcodeLayer(BarcodeLayer barcodeLayer, bool dummy)
    {
      TicketPrinterCapabilities capabilities = this.Capabilities.PrintingCaps;
      Co460.RecordingType recordingType = GetCo460RecordingType(barcodeLayer.BarcodeSymbology);
      Co460BarcodeBlock barcode = null;
      // The block is built from the printer capabilities and the layer's write position. When
      // `GetCo460BarcodeBlock1` returns null, nothing is sent for that layer.
      barcode = GetCo460BarcodeBlock1(recordingType, barcodeLayer.GetData(), barcodeLayer.WritePosition, capabilities);
      if (barcode != null)
      {
        _theDevice.SetBarcodeData(barcode);
      }
    }

		#endregion

    #region ITicketEraser Members
    /// <summary>
    /// Refused while a production start command is outstanding, because a separate download would
    /// interfere with the pending ticket.
    /// </summary>
    public TicketEraseResult EraseTicket(TicketEraseParams eraseParams)
    {
      if (eraseParams == null)
      {
        throw new ArgumentNullException("eraseParams");
      }
      if ((_productionContext != null) && (_productionContext.StartCommandDone))
      {
        throw new DeviceException(DeviceErrorCode.TicketProductionInterference);
      }
      Co460.TransportPosition eject = Co460.TransportPosition.SlotEject;
      eject = GetCo460TargetPosition(MyActiveConfig.EjectPosition);
      Co460.TransportPosition sourcePos = Co460.TransportPosition.Internal;
      Co460.TransportPosition targetPos = eraseParams.Eject ? eject : Co460.TransportPosition.Internal;
      // In production mode the card stays internal, and the erase parameters are saved on the
      // context for `SendWriteCard`. A non-fast erase runs now, after which `StartCommandDone` is
      // reset so that the next write opens a new download.
      if (InProductionMode())
      {
        sourcePos = _productionContext.CurrentPosition;
        targetPos = Co460.TransportPosition.Internal;
        _productionContext.EraseParams = eraseParams;
	      TicketEraseMode eraseMode = MyActiveConfig.EraseMode;
	      if (eraseParams.EraseMode != null)
	      {
		      eraseMode = eraseParams.EraseMode.Value;
	      }
	      if (eraseMode != TicketEraseMode.Fast)
	      {
		      this.EraseTicketImpl(eraseParams, sourcePos, targetPos);
          _productionContext.CurrentPosition = targetPos;
          _productionContext.StartCommandDone = false;
	      }
      }
      else
      {
        this.EraseTicketImpl(eraseParams, sourcePos, targetPos);
      }
      TicketEraseResult eraseResult = new TicketEraseResult();
      // `Ejected` reflects only the chosen target. In production mode the target is always
      // Internal, so this is false there.
      eraseResult.Ejected = ((targetPos == Co460.TransportPosition.Slot) ||
        (targetPos == Co460.TransportPosition.SlotEject) || 
        (targetPos == Co460.TransportPosition.Retract));
      return eraseResult;
    }

    private void EraseTicketImpl(TicketEraseParams eraseParams, Co460.TransportPosition sourcePos, Co460.TransportPosition targetPos)
    {
      if (eraseParams == null)
      {
        throw new ArgumentNullException("eraseParams");
      }
      Co460Config config = MyActiveConfig;
      // Without an erase range, the whole row range 0 to 1023 is erased.
      int intervalFromRow = 0;
      int intervalToRow = 1023;
      if (eraseParams.EraseRange != null)
      {
	      float mmFromRowInverted = eraseParams.EraseRange.LowerBound;
	      float mmToRowInverted = eraseParams.EraseRange.UpperBound;
	      // The millimetre range is mirrored against 86.0 and converted to rows using the vertical
	      // resolution per 25.4 mm. For example, a range of 10 to 20 at resolution 300 gives 66 to
	      // 76 mm, then rows 779 to 897. Both rows are then clamped to 0..1023.
	      float mmFromRow = 86.0f - mmToRowInverted;
        float mmToRow = 86.0f - mmFromRowInverted;
        intervalFromRow = (int)(mmFromRow * (float)Capabilities.PrintingCaps.VerticalResolution / 25.4f);
        intervalToRow = (int)(mmToRow * (float)Capabilities.PrintingCaps.VerticalResolution / 25.4f);
        intervalFromRow = Math.Max(0, intervalFromRow);
        intervalFromRow = Math.Min(1023, intervalFromRow);
        intervalToRow = Math.Max(0, intervalToRow);
        intervalToRow = Math.Min(1023, intervalToRow);
      }
      byte printIntensity = (byte)config.PrintIntensityPercent;
      byte eraseIntensity = (byte)config.EraseIntensityPercent;
      if (eraseParams.EraseIntensity != null)
      {
        eraseIntensity = (byte)eraseParams.EraseIntensity.Value;
      }
      byte thermalHeadPressure = (byte)config.PrintAndErasePressure;
      if (eraseParams.PrintHeadPressure != null)
      {
        thermalHeadPressure = (byte)eraseParams.PrintHeadPressure.Value;
      }
      // When both rows are equal, for example because both were clamped to the same bound, no area
      // is restricted and `TrwClear` is not set. The card is only transported through a plain
      // write with the buffer kept.
      if (intervalFromRow != intervalToRow)
      {
        _theDevice.StartTicketDataDownload(sourcePos, targetPos, Co460.SensorFlags.None, Co460.PrintOptions.KeepBuffer);
        _theDevice.RestrictGraphicsArea(intervalFromRow, intervalToRow);
        _theDevice.WriteCard(Co460.SensorFlags.None, Co460.CodingOptions.TrwClear | Co460.CodingOptions.KeepBuffer, Co460.CodingErrorOption.NoCheck, printIntensity, thermalHeadPressure, eraseIntensity);
      }
      else
      {
        _theDevice.StartTicketDataDownload(sourcePos, targetPos, Co460.SensorFlags.None, Co460.PrintOptions.KeepBuffer);
        _theDevice.WriteCard(Co460.SensorFlags.None, Co460.CodingOptions.KeepBuffer, Co460.CodingErrorOption.NoCheck, printIntensity, thermalHeadPressure, eraseIntensity);
      }
    }

    #endregion

    #region IDrawer Members

    public void OpenDrawer()
    {
      // Drives `Output1` to closed with the arguments 1 and false; the drawer is opened by this
      // output alone.
      _theDevice.SetOutput(Co460.OutputPort.Output1, Co460.OutputMode.Closed, 1, false);
    }

    public DrawerState DrawerState
    {
      get
      {
        // The state is read from the device each time it is requested. A set `Input1` bit means
        // Open, and any other input state means Closed.
        Co460.InputStatus inputStatus = _theDevice.GetInputStatus();
        if ((inputStatus & Co460.InputStatus.Input1) != 0)
        {
          return DrawerState.Open;
        }
        return DrawerState.Closed;
      }
    }
    #endregion

		#region ICleanable Members
    /// <summary>
    /// A cleaning card must be inserted by hand within `ManualFeedTimeout`. Otherwise `NoTicket` is
    /// thrown and no cleaning command is sent.
    /// </summary>
    public void StartCleaningCycle()
		{
      int manualFeedTimout = MyActiveConfig.ManualFeedTimeout;
      TicketPosition vParm = TicketPosition.Manual;
      bool isTicketPresent = false;
      isTicketPresent = this.WaitForTicketInserted(vParm, manualFeedTimout);
      if (isTicketPresent == false)
      {
        throw new DeviceException(DeviceErrorCode.NoTicket);
      }
      _theDevice.StartCleaningCycle();
		}
    #endregion

  }
}
