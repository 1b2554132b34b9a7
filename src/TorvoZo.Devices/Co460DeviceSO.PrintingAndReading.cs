/*
 * Prints a ticket image and reads data carriers through a Co460 device and a BLL4 access object.
 * For printing, the image is dithered and rotated, turned into packed rows, and sent after a start
 * command as bands of non-blank rows. For reading, the parameters are checked and the sensors are
 * polled until a ticket is found or the timeout expires. A ticket in a card tower or leporello may
 * be transported inside first. The read then runs under BaseDevice.Synchronizer with retries, adds
 * TorvoZo, free-space and online-id data, and converts the records into a DataCarrier. Both
 * reading paths update ProductionContext when one exists and can eject the ticket afterwards.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using TorvoZo.Common;
using TorvoZo.Common.Identifications;
using TorvoZo.Common.Time;
using TorvoZo.DataCarriers;
using TorvoZo.Diagnostics;

namespace TorvoZo.Devices
{
	public partial class Co460DeviceSO : DeviceSO, ICo460Extension, ITicketPrinter, ITicketEraser, ITicketPositioner, ITicketProducer, ITicketPrinterDevice, IDataCarrierReader, IDataCarrierWriter, ITicketPrinter2, ITicketProducer2, ITicketTransporter, ITicketDetector, ICleanable, IUpdatable, IDrawer, IBll4PermissionTableManipulator, IRFIDReader, IBll4Configurator
	{
		#region Private Methods

		/// <summary>
		/// Updates the print buffer implementation.
		/// </summary>
		/// <param name="imprint">The imprint.</param>
		/// <param name="prodContext">The prod context.</param>
		/// <param name="dummy"></param>
		[SuppressMessage("Microsoft.Globalization", "CA1305:SpecifyIFormatProvider", MessageId = "System.Int32.ToString")]
		private void UpdatePrintBufferImpl(Bitmap imprint, Co460ProductionContext prodContext, bool dummy)
		{
			// Both arguments are checked before any tracing or device work, so a null argument
			// leaves the device untouched.
			if (imprint == null)
			{
				throw new ArgumentNullException("imprint");
			}

			if (prodContext == null)
			{
				throw new ArgumentNullException("myContext");
			}

			// Begin is paired with the End call at the bottom, but there is no finally, so an
			// exception in between skips End.
			StopClockTrace.Begin("Co460DeviceSO.UpdatePrintBufferImpl()", "Co460", "CDL");

			// The return values of DitherBitmap and RotateImage are not used, so they act on
			// imprint itself. They run before GetLayoutBits, so the extracted bits and the
			// imprint.Size read later come from the processed image.
			DeviceHelper.DitherBitmap(imprint);

			DeviceHelper.RotateImage(imprint);

			int bytesPerLine;
			int line = 0;
			// The image comes back as rows of bytesPerLine bytes each; row y starts at offset y *
			// bytesPerLine, and both slice helpers depend on that layout.
			byte[] imprintBuffer = Co460.GetLayoutBits(imprint, out bytesPerLine);
			int indexY;
			int height;

			Bitmap imprintBitmap = imprint;
			Bitmap lastImprintBitmap = null;

			// While no comparison runs, lineDiff stays empty and differentialUpdate stays false,
			// so the blank-skipping slicer below is used.
			int[] lineDiff = new int[0];
			bool differentialUpdate = false;
			// calculate the rectangle of the differences
			if ((imprintBitmap != null) && (lastImprintBitmap != null) && (imprintBitmap.Width == lastImprintBitmap.Width) && (imprintBitmap.Height == lastImprintBitmap.Height) && (prodContext.PrintOverwrite))
			{
				// The comparison covers the whole image. It only runs when both bitmaps exist,
				// have equal size and PrintOverwrite is already set.
				Rectangle rect = new Rectangle(0, 0, imprintBitmap.Width, imprintBitmap.Height);
				lineDiff = DeviceHelper.CheckLineDifferencesOfBitmaps(lastImprintBitmap, imprintBitmap, rect);
				// One nonzero entry is enough to switch to differential slicing, so the scan stops
				// at the first one.
				for (int i = 0; i < lineDiff.Length; i++)
				{
					if (lineDiff[i] != 0)
					{
						differentialUpdate = true;
						break;
					}
				}

				if (differentialUpdate)
				{
					prodContext.PrintOverwrite = true;
				}
			}

			// The start command for this context goes out before any bitmap data is sent.
			this.SendStartCommand(prodContext);

			byte[] bitmapSlice;

			do
			{
				// Each pass asks for the next band at or below line; indexY receives the first row
				// of that band and height its row count.
				bitmapSlice = this.GetBitmapSlice(imprintBuffer, line, bytesPerLine, imprint.Size.Height, differentialUpdate, lineDiff, out indexY, out height);

				// Height 0 means no non-blank or changed row remains, so nothing is sent and the
				// loop condition below ends the upload.
				if (height > 0)
				{
					// Only the band is transferred, placed at row indexY, so blank rows between
					// bands are never sent to the device.
					_theDevice.SetBitmapData(0, indexY, imprint.Size.Width, height, 0, Co460.BitmapAttributes.None, bitmapSlice);
				}

				// The next search starts just under the band; for a band of rows 3 and 4, line
				// becomes 5.
				line = indexY + height;
			} while ((line < imprint.Size.Height) && (height > 0));

			StopClockTrace.End("Co460DeviceSO.UpdatePrintBufferImpl()", "Co460", "CDL");
		}

		/// <summary>
		/// Chooses the slicer: changed rows when differentialUpdate is set, otherwise non-blank
		/// rows. Both have the same out contract.
		/// </summary>
		private byte[] GetBitmapSlice(byte[] bitmap, int line, int bytesPerLine, int bitmapHight, bool differentialUpdate, int[] lineDiff, out int indexY, out int height)
		{
			if (differentialUpdate)
			{
				return GetBitmapSliceForDifferences(bitmap, line, bytesPerLine, bitmapHight, lineDiff, out indexY, out height);
			}
			else
			{
				return GetBitmapSlice(bitmap, line, bytesPerLine, bitmapHight, out indexY, out height);
			}
		}

		/// <summary>
		/// Finds the next band of ink starting at line. Blank rows before the first non-blank row
		/// are skipped by moving indexY. The search stops once five blank rows have been counted
		/// after the first non-blank row, or at the bottom of the image. Those five need not be in
		/// a row, because the counter is never reset. The band runs from the first to the last
		/// non-blank row seen, with any blank rows between them. Example: rows 0-2 blank, 3-4 ink,
		/// 5-9 blank gives indexY 3 and height 2.
		/// </summary>
		private byte[] GetBitmapSlice(byte[] bitmap, int line, int bytesPerLine, int bitmapHight, out int indexY, out int height)
		{
			int nonBlankLines = 0;
			int stopLine = -1;

			int y = line;
			indexY = line;

			// search bottom of blank area
			for (; (y < bitmapHight) && (nonBlankLines < 5); ++y)
			{
				// pos is the offset of row y in the packed buffer.
				int pos = y * bytesPerLine;
				bool allWhite = true;
				for (int s = 0; s < bytesPerLine; s++)
				{
					// A row counts as blank only when all of its bytes equal 255; every byte is
					// checked, with no early exit.
					if (bitmap[pos + s] != 255)
					{
						allWhite = false;
					}
				}
				if (allWhite)
				{
					// Blank rows before any ink move the band start down; blank rows after ink
					// count toward the limit of five.
					if (stopLine >= 0)
					{
						++nonBlankLines;
					}
					else
					{
						++indexY;
					}
				}
				else
				{
					// stopLine follows the last non-blank row, so trailing blank rows fall outside
					// the band.
					stopLine = y;
				}
			}

			if (stopLine >= 0)
			{
				// The band is inclusive at both ends: stopLine 4 and indexY 3 give height 2.
				height = (stopLine - indexY) + 1;
			}
			else
			{
				height = 0;
			}
			// With height 0 the slice is empty and Array.Copy copies nothing, even though indexY
			// may then point past the last row.
			byte [] slice = new byte[height * bytesPerLine];
			Array.Copy(bitmap, indexY * bytesPerLine, slice, 0, height * bytesPerLine);
			return slice;
		}

		private byte[] GetBitmapSliceForDifferences(byte[] bitmap, int line, int bytesPerLine, int bitmapHeight, int[] lineDiff, out int indexY, out int height)
		{
			int stopLine = -1;

			int y = line;
			bool blankAreaFinished = false;

			indexY = line;

			// search bottom of blank area
			for (; (y < bitmapHeight) && (blankAreaFinished == false); ++y)
			{
				// The first changed row fixes indexY; later changed rows move stopLine.
				if (lineDiff[y] != 0)
				{
					if (stopLine < 0)
					{
						indexY = y;
					}
					stopLine = y;
				}
				else if (stopLine >= 0)
				{
					// The first unchanged row after a run ends the search, so each call returns
					// exactly one contiguous run.
					blankAreaFinished = true;
				}
			}

			if (stopLine >= 0)
			{
				height = (stopLine - indexY) + 1;
			}
			else
			{
				height = 0;
			}
			byte[] slice = new byte[height * bytesPerLine];
			Array.Copy(bitmap, indexY * bytesPerLine, slice, 0, height * bytesPerLine);
			return slice;
		}

		/// <summary>
		/// Prints the ticket.
		/// </summary>
		/// <param name="printParams"></param>
		/// <returns></returns>
		public TicketPrintResult PrintTicket(TicketPrintParams printParams)
		{
			// Ejected starts false and stays false for covered production, where nothing is
			// written.
			TicketPrintResult updateResult = new TicketPrintResult();
			updateResult.Ejected = false;

			// The stored production context is reused when there is one, so any print settings
			// applied here change that shared object.
			Co460ProductionContext myContext = CreatePrintContext(printParams);

			// Outside covered production the print action is forced to PrintTicket; in covered
			// production the context keeps its own action.
			if (myContext.CoveredProduction == false)
			{
				myContext.PrintParams.PrintAction = TicketPrintAction.PrintTicket;
			}

			// The start command is sent in both cases; only the write-card step depends on
			// CoveredProduction.
			this.SendStartCommand(myContext);

			if (myContext.CoveredProduction == false)
			{
				this.SendWriteCard(myContext);
				// The ticket counts as ejected whenever the context's destination is anything
				// other than the internal position.
				updateResult.Ejected = (myContext.Destination != Co460.TransportPosition.Internal);
			}

			return updateResult;
		}

		[Obsolete("remove this function!!!")]
		private Co460ProductionContext CreatePrintContext(TicketPrintParams printParams)
		{
			Co460ProductionContext myContext;

			// An existing _productionContext is returned as is, and its PrintParams are replaced
			// only when printParams is not null.
			if (this._productionContext != null)
			{
				myContext = _productionContext;

				if (printParams != null)
				{
					myContext.PrintParams = printParams;
				}
			}
			else
			{
				TicketFeedParams ticketFeedParams = new TicketFeedParams();
				DataCarrierWriteParams dataCarrierWriteParams = new DataCarrierWriteParams();

				dataCarrierWriteParams.Eject = false;
				dataCarrierWriteParams.Verify = false;

				TicketPrintParams ticketPrintParams;

				if (printParams != null)
				{
					ticketPrintParams = printParams;
				}
				else
				{
					// With no print parameters, a default set is built with Eject false, so the
					// ticket stays inside.
					ticketPrintParams = new TicketPrintParams();
					ticketPrintParams.Eject = false;
				}

				myContext = new Co460ProductionContext(false, null, null, ticketPrintParams);

				// A fresh context assumes the ticket sits at the internal position and, by
				// default, stays there.
				myContext.CurrentPosition = Co460.TransportPosition.Internal;
				myContext.Destination = Co460.TransportPosition.Internal;

				if (ticketPrintParams.Eject)
				{
					// Only when ejecting is the destination taken from the configured eject
					// position.
					myContext.Destination = GetCo460TargetPosition(MyActiveConfig.EjectPosition);
				}
			}

			return myContext;
		}

		/// <summary>
		/// Polls every 25 ms until a ticket is found or scanTimeout runs out; the do-while always
		/// makes at least one pass, even with a timeout of 0. readUnit is split into the
		/// external-antenna bit and all other bits. The result is None on timeout,
		/// ExternalBllAntenna alone, or the requested subset of the four internal reader bits; any
		/// other input bits are dropped.
		/// </summary>
		private Co460.SensorFlags ScanSensors(Co460.SensorFlags readUnit, int scanTimeout)
		{
			Co460.SensorFlags targetSensor = Co460.SensorFlags.None;
			Co460.SensorFlags co460ReaderSensor = (readUnit & (~Co460.SensorFlags.ExternalBllAntenna));
			Co460.SensorFlags externalBllSensor = (readUnit & Co460.SensorFlags.ExternalBllAntenna);

			DateTime beginScan = DateTime.Now;
			do
			{
				if (externalBllSensor != Co460.SensorFlags.None)
				{
					// The external antenna wins only when BLL4 sees a carrier there and the device
					// reports zero for both ReadPos and Slot.
					if (_bll4DataCarrierAccess.IsDataCarrierPresent(Bll4.ReadUnit.ExternalAntenna))
					{
						var cardPositions = _theDevice.GetCardPositions();
						if (cardPositions.ReadPos == 0 && cardPositions.Slot == 0)
						{
							targetSensor = Co460.SensorFlags.ExternalBllAntenna;
							break;
						}
					}
				}

				if (co460ReaderSensor != Co460.SensorFlags.None)
				{
					Co460.CardPositions cardPos = _theDevice.GetCardPositions();
					// A ticket in read position ends the scan at once, returning every requested
					// internal reader bit.
					if (Co460.CardPositions.IsTicketInReadPosition(cardPos))
					{
						if ((readUnit & Co460.SensorFlags.InternalBllAntenna) > 0)
						{
							targetSensor |= Co460.SensorFlags.InternalBllAntenna;
						}
						if ((readUnit & Co460.SensorFlags.MagneticReader) > 0)
						{
							targetSensor |= Co460.SensorFlags.MagneticReader;
						}
						if ((readUnit & Co460.SensorFlags.CrossWiseBarcodeReader) > 0)
						{
							targetSensor |= Co460.SensorFlags.CrossWiseBarcodeReader;
						}
						if ((readUnit & Co460.SensorFlags.LengthWiseBarcodeReader) > 0)
						{
							targetSensor |= Co460.SensorFlags.LengthWiseBarcodeReader;
						}

						break;
					}
				}

				Thread.Sleep(25);
			} while (!TimeHelper.IsTimeExpired(beginScan, scanTimeout));

			return targetSensor;
		}

		/// <summary>
		/// Works like the overload above but also reports where the ticket was found, and stops
		/// scanning as soon as a position can be decided.
		/// </summary>
		private ScanResult ScanSensors(Co460.TransportPosition sourcePos, Co460.SensorFlags readUnit, int scanTimeout)
		{
			var targetScanResult = new ScanResult(Co460.SensorFlags.None, Co460.TransportPosition.Unknown);
			Co460.SensorFlags co460ReaderSensor = (readUnit & (~Co460.SensorFlags.ExternalBllAntenna));
			Co460.SensorFlags externalBllSensor = (readUnit & Co460.SensorFlags.ExternalBllAntenna);

			// Tickets coming from a card tower or leporello never use the external antenna, even
			// if it was requested.
			if (sourcePos == Co460.TransportPosition.CardTower1 ||
				sourcePos == Co460.TransportPosition.CardTower2 ||
				sourcePos == Co460.TransportPosition.CardTower3 ||
				sourcePos == Co460.TransportPosition.Leporello1 ||
				sourcePos == Co460.TransportPosition.Leporello2)
			{
				// Leporello & CardTower with Direction to Slot is not allwed to use BLL Antenna 
				externalBllSensor = Co460.SensorFlags.None;
			}

			DateTime beginScan = DateTime.Now;
			do
			{
				if (externalBllSensor != Co460.SensorFlags.None)
				{
					if (_bll4DataCarrierAccess.IsDataCarrierPresent(Bll4.ReadUnit.ExternalAntenna))
					{
						var cardPositions = _theDevice.GetCardPositions();
						// As in the other overload, the external antenna counts only when the
						// device reports no card in read position or slot.
						if (cardPositions.ReadPos == 0 && cardPositions.Slot == 0)
						{
							targetScanResult = new ScanResult(Co460.SensorFlags.ExternalBllAntenna, Co460.TransportPosition.External);
							break;
						}
					}
				}

				if (co460ReaderSensor != Co460.SensorFlags.None)
				{
					Co460.CardPositions cardPos = _theDevice.GetCardPositions();

					if (Co460.CardPositions.IsTicketInReadPosition(cardPos))
					{
						Co460.SensorFlags targetSensor = Co460.SensorFlags.None;

						if ((readUnit & Co460.SensorFlags.InternalBllAntenna) > 0)
						{
							targetSensor |= Co460.SensorFlags.InternalBllAntenna;
						}
						if ((readUnit & Co460.SensorFlags.MagneticReader) > 0)
						{
							targetSensor |= Co460.SensorFlags.MagneticReader;
						}
						if ((readUnit & Co460.SensorFlags.CrossWiseBarcodeReader) > 0)
						{
							targetSensor |= Co460.SensorFlags.CrossWiseBarcodeReader;
						}
						if ((readUnit & Co460.SensorFlags.LengthWiseBarcodeReader) > 0)
						{
							targetSensor |= Co460.SensorFlags.LengthWiseBarcodeReader;
						}

						// A ticket in read position is reported at Internal, whatever the
						// requested source.
						targetScanResult = new ScanResult(targetSensor, Co460.TransportPosition.Internal);
						break;
					}
					else if (sourcePos == Co460.TransportPosition.Slot)
					{
						// For a Slot source with the ticket not yet in read position, the scan
						// keeps polling until the ticket is seen in the slot or time runs out.
						if (Co460.CardPositions.IsTicketInSlotPosition(cardPos))
						{
							var targetSensor = Co460.SensorFlags.None;
							if ((readUnit & Co460.SensorFlags.InternalBllAntenna) > 0)
							{
								targetSensor |= Co460.SensorFlags.InternalBllAntenna;
							}
							if ((readUnit & Co460.SensorFlags.MagneticReader) > 0)
							{
								targetSensor |= Co460.SensorFlags.MagneticReader;
							}
							if ((readUnit & Co460.SensorFlags.CrossWiseBarcodeReader) > 0)
							{
								targetSensor |= Co460.SensorFlags.CrossWiseBarcodeReader;
							}
							if ((readUnit & Co460.SensorFlags.LengthWiseBarcodeReader) > 0)
							{
								targetSensor |= Co460.SensorFlags.LengthWiseBarcodeReader;
							}

							targetScanResult = new ScanResult(targetSensor, Co460.TransportPosition.Slot);
							break;
						}
					}
					else
					{
						// For any source other than Slot, including towers, leporellos and the
						// default Internal, the first pass without a ticket in read position
						// returns at once. The requested sensors come back with sourcePos and no
						// position check is made.
						Co460.SensorFlags targetSensor = Co460.SensorFlags.None;
						if ((readUnit & Co460.SensorFlags.InternalBllAntenna) > 0)
						{
							targetSensor |= Co460.SensorFlags.InternalBllAntenna;
						}
						if ((readUnit & Co460.SensorFlags.MagneticReader) > 0)
						{
							targetSensor |= Co460.SensorFlags.MagneticReader;
						}
						if ((readUnit & Co460.SensorFlags.CrossWiseBarcodeReader) > 0)
						{
							targetSensor |= Co460.SensorFlags.CrossWiseBarcodeReader;
						}
						if ((readUnit & Co460.SensorFlags.LengthWiseBarcodeReader) > 0)
						{
							targetSensor |= Co460.SensorFlags.LengthWiseBarcodeReader;
						}

						targetScanResult = new ScanResult(targetSensor, sourcePos);

						break;
					}
				}

				// Polling only sleeps while nothing conclusive was found; if neither sensor group
				// was requested, the loop just waits out the timeout and returns None.
				Thread.Sleep(25);
			} while (!TimeHelper.IsTimeExpired(beginScan, scanTimeout));

			return targetScanResult;
		}

		#endregion

		#region IDataCarrierReader Members

		/// <summary>
		/// Determines whether a data carrier is present in the specified reader.
		/// </summary>
		/// <param name="antenna"></param>
		/// <returns><c>true</c> if present; otherwise, <c>false</c>.</returns>
		public bool IsDataCarrierPresent(DataCarrierReadWritePosition antenna)
		{
			bool isPresent = false;

			// The single antenna is mapped to a BLL4 read unit, and presence is asked of the BLL4
			// access object rather than the Co460 device.
			var readUnit = GetBll4ReadUnit(new[] {antenna});

			isPresent = _bll4DataCarrierAccess.IsDataCarrierPresent(readUnit);

			return isPresent;
		}

		/// <summary>
		/// Reads the specified data carrier.
		/// </summary>
		/// <param name="readParams">The read params which define how to read the ticket.</param>
		/// <param name="timeout">The timeout in ms, innerhalb the ticket must be grabbed from the device.</param>
		/// <exception cref="ArgumentNullException">If readParams is null.</exception>
		/// <returns>Gets a TicketReadResult.</returns>
		public DataCarrierReadResult ReadDataCarrier(DataCarrierReadParams readParams, int timeout)
		{
			// do parameter checks; don't do this within the locked region!
			if (readParams == null)
			{
				throw new ArgumentNullException("readParams");
			}
			if (readParams.ReadPositions == null)
			{
				throw new ArgumentNullException("readParams", "the array of read positions must not be null!");
			}
			if (readParams.ReadPositions.Length == 0)
			{
				throw new ArgumentException("The length of the read position array in the readParams must not be 0!", "readParams");
			}

			Trace.Write("Co460DeviceSO.ReadDataCarrier() entered", TraceLevel.Debug, "Co460", "CDL");
			DataCarrierReadResult result = null;
			DateTime timeStart = DateTime.Now;

			try
			{
				// RetriesOnError is the total number of attempts in ReadDataCarrierStandard; the
				// serial-number-only path does not use it.
				int retryCount = readParams.RetriesOnError;

				// This overload has no feed parameters, so reads use no transport options.
				Co460.TransportOptions co460FeedOptions = Co460.TransportOptions.None;

				Co460.SensorFlags co460SensorFlags = GetCo460SensorFlags(readParams, this.MyActiveConfig);

				// look for a ticket
				var co460SensorFlagsResult = this.ScanSensors(co460SensorFlags, timeout);
				// The NoTicket DeviceException is not caught by the handlers below, which only
				// wrap Bll4DeviceException and Co460DeviceException, so it reaches the caller
				// unwrapped.
				if (co460SensorFlagsResult == Co460.SensorFlags.None)
				{
					// no ticket found
					throw new DeviceException(DeviceErrorCode.NoTicket);
				}

				Co460.TransportPosition sourcePos = Co460.TransportPosition.Internal;
				// Only a result made up of exactly the external antenna flag selects the external
				// position; every other result reads at Internal.
				if (co460SensorFlagsResult == Co460.SensorFlags.ExternalBllAntenna)
				{
					sourcePos = Co460.TransportPosition.External;
				}

				// The rest of the parameter check is done in inner methods
				Bll4.SecureFlags bll4SecureFlags = Bll4DataCarrierAccess.CreateBll4SecureFlags(readParams.SecureReadOptions);
				// SerialNumberOnly reads under the device lock without retries; every other option
				// goes through the retrying standard read.
				if (readParams.ReadOption == DataCarrierReadOption.SerialNumberOnly)
				{					
					result = this.ReadDataCarrierSerialNumberOnly(sourcePos, co460FeedOptions, co460SensorFlagsResult, bll4SecureFlags);
				}
				else
				{
					Bll4.Technology bll4Technology = GetBll4Technology(readParams.Technology);
					Bll4.ReadFlags bll4ReadOptions = GetBll4ReadFlags(readParams);
					result = this.ReadDataCarrierStandard(sourcePos, co460FeedOptions, co460SensorFlagsResult, bll4Technology, bll4ReadOptions, bll4SecureFlags, retryCount);
				}

				// update position props of the production context
				Co460ProductionContext myContext = this.ProductionContext;
				if (myContext != null)
				{
					// The context records whether the carrier was read at the external antenna or
					// inside, plus matching sensor flags, for later production steps.
					myContext.CurrentPosition = result.DataCarrier.ReadPosition == DataCarrierReadWritePosition.ExternalAntenna ? Co460.TransportPosition.External : Co460.TransportPosition.Internal;
					myContext.Sensorflags = GetCo460SensorFlags(result.DataCarrier.ReadPosition);
				}

				// finally, eject the ticket if wished
				this.SilentEject(readParams.Eject);
			}
			catch (Bll4DeviceException ex)
			{
				// BLL4 and Co460 failures reach the caller as DataCarrierReadError with the
				// original exception as inner, so callers only need to handle DeviceException.
				throw new DeviceException(DeviceErrorCode.DataCarrierReadError, ex);
			}
			catch (Co460DeviceException ex)
			{
				throw new DeviceException(DeviceErrorCode.DataCarrierReadError, ex);
			}
			finally
			{
				// The elapsed time is traced on success and failure alike, measured from entry,
				// including the sensor scan.
				var elapsed = DateTime.Now - timeStart;
				Trace.Write("Co460DeviceSO.ReadDataCarrier() finished - elapsed " + elapsed.TotalMilliseconds, TraceLevel.Debug, "Co460", "CDL");
			}

			return result;
		}
		
		/// <summary>
		/// Reads the specified data carrier.
		/// </summary>
		/// <param name="feedParams">The parameters, which define how to put the datacarrier to the readposition.</param>
		/// <param name="readParams">The read params which define how to read the ticket.</param>
		/// <param name="timeout">The timeout in ms, innerhalb the ticket must be grabbed from the device.</param>
		/// <exception cref="ArgumentNullException">If feedParams or readParams is null.</exception>
		/// <returns>Gets a TicketReadResult.</returns>
		public DataCarrierReadResult ReadDataCarrier(TicketFeedParams feedParams, DataCarrierReadParams readParams, int timeout)
		{
			// do parameter checks; don't do this within the locked region!
			if (feedParams == null)
			{
				throw new ArgumentNullException("feedParams");
			}

			if (readParams == null)
			{
				throw new ArgumentNullException("readParams");
			}
			if (readParams.ReadPositions.Length == 0)
			{
				throw new ArgumentException("The length of the read position array in the readParams must not be 0!", "readParams");
			}

			Trace.Write("Co460DeviceSO.ReadDataCarrier() entered", TraceLevel.Debug, "Co460", "CDL");
			DataCarrierReadResult result = null;
			DateTime timeStart = DateTime.Now;

			try
			{
				Co460ProductionContext myContext = this.ProductionContext;

				int retryCount = readParams.RetriesOnError;

				// Feed options and the feed position come from feedParams. An Unknown position
				// keeps the default source, Internal.
				Co460.TransportOptions co460FeedOptions = GetCo460TransportOptions(feedParams.FeedOptions);

				Co460.TransportPosition sourcePos = Co460.TransportPosition.Internal;
				if (feedParams.FeedPosition != TicketPosition.Unknown)
				{
					sourcePos = GetCo460SourcePosition(feedParams.FeedPosition);
				}

				Co460.SensorFlags co460SensorFlags = GetCo460SensorFlags(readParams, this.MyActiveConfig);

				// look for a ticket
				var targetSensorResult = this.ScanSensors(sourcePos, co460SensorFlags, timeout);
				// As in the first overload, a scan without a result raises NoTicket, which passes
				// through the catch blocks below.
				if (targetSensorResult.Sensors == Co460.SensorFlags.None)
				{
					// no ticket found
					throw new DeviceException(DeviceErrorCode.NoTicket);
				}

				var co460SensorFlagsResult = targetSensorResult.Sensors;
				// The read uses the position reported by the scan, not the requested one. A Slot
				// source whose ticket reached read position is therefore read at Internal.
				var sourcePosResult = targetSensorResult.SourcePosition;
				// The rest of the parameter check is done in inner methods
			
				Bll4.SecureFlags bll4SecureFlags = Bll4DataCarrierAccess.CreateBll4SecureFlags(readParams.SecureReadOptions);
				if (readParams.ReadOption == DataCarrierReadOption.SerialNumberOnly)
				{
					result = this.ReadDataCarrierSerialNumberOnly(sourcePosResult, co460FeedOptions, co460SensorFlagsResult, bll4SecureFlags);
				}
				else
				{
					Bll4.Technology bll4Technology = GetBll4Technology(readParams.Technology);
					Bll4.ReadFlags bll4ReadOptions = GetBll4ReadFlags(readParams);
					result = this.ReadDataCarrierStandard(sourcePosResult, co460FeedOptions, co460SensorFlagsResult, bll4Technology, bll4ReadOptions, bll4SecureFlags, retryCount);
				}

				// update position props of the production context
				if (myContext != null)
				{
					myContext.CurrentPosition = result.DataCarrier.ReadPosition == DataCarrierReadWritePosition.ExternalAntenna ? Co460.TransportPosition.External : Co460.TransportPosition.Internal;
					myContext.Sensorflags = GetCo460SensorFlags(result.DataCarrier.ReadPosition);
				}

				// finally, eject the ticket if wished
				this.SilentEject(readParams.Eject);
			}
			catch (Bll4DeviceException ex)
			{
				throw new DeviceException(DeviceErrorCode.DataCarrierReadError, ex);
			}
			catch (Co460DeviceException ex)
			{
				throw new DeviceException(DeviceErrorCode.DataCarrierReadError, ex);
			}
			finally
			{
				var elapsed = DateTime.Now - timeStart;
				Trace.Write("Co460DeviceSO.ReadDataCarrier() finished - elapsed " + elapsed.TotalMilliseconds, TraceLevel.Debug, "Co460", "CDL");
			}

			return result;
		}
		#endregion

		/// <summary>
		/// For card tower and leporello sources, the ticket is first transported to the internal
		/// position and read there. Every other source is read where it is.
		/// </summary>
		private PhysicalCardDataCollection ReadCardData(Co460.TransportPosition sourcePos, Co460.TransportOptions feedOptions, Co460.SensorFlags sensorFlags, Bll4.ReadFlags bll4ReadOptions)
		{
			PhysicalCardDataCollection physicalCardDatas = null;

			// transport the ticket from card tower or leporello to the internal position 
			if (sourcePos == Co460.TransportPosition.CardTower1 ||
					sourcePos == Co460.TransportPosition.CardTower2 ||
					sourcePos == Co460.TransportPosition.CardTower3 ||
					sourcePos == Co460.TransportPosition.Leporello1 ||
					sourcePos == Co460.TransportPosition.Leporello2)
			{
				_theDevice.Transport(sourcePos, Co460.TransportPosition.Internal, feedOptions);
				// After such a transport, a request for exactly the internal BLL4 antenna goes to
				// the BLL4 access object; any other flag mix goes to the Co460 device at Internal.
				if (sensorFlags == Co460.SensorFlags.InternalBllAntenna)
				{
					physicalCardDatas = _bll4DataCarrierAccess.ReadCardData(Bll4.ReadUnit.Internal, bll4ReadOptions);
				}
				else
				{
					physicalCardDatas = _theDevice.ReadCardData(Co460.TransportPosition.Internal, sensorFlags, bll4ReadOptions);
				}
			}
			else
			{
				physicalCardDatas = _theDevice.ReadCardData(sourcePos, sensorFlags, bll4ReadOptions);
			}

			return physicalCardDatas;
		}

		/// <summary>
		/// The output order is TorvoZo data, then free-space layers, then every input entry not
		/// already contained. When nothing new is read, the result still holds all input entries.
		/// </summary>
		private PhysicalCardDataCollection ReadCardData(Bll4.Technology bll4Technology, Co460.SensorFlags sensorFlags, PhysicalCardDataCollection cardDatas)
		{
			if (cardDatas == null)
			{
				throw new ArgumentNullException("cardDatas");
			}

			PhysicalCardDataCollection physicalCardDatas = new PhysicalCardDataCollection();

			if ((bll4Technology & Bll4.Technology.TorvoZo) != 0)
			{
				// TorvoZo data is derived from the entries already read and placed first in the
				// result.
				PhysicalCardDataCollection resultDatas = _theDevice.ReadCardData(cardDatas);
				physicalCardDatas.AddRange(resultDatas);
			}

			// read free Space
			if ((bll4Technology & Bll4.Technology.FreeSpace) != 0)
			{
				// Free space is read only when the input holds a BLL4 directory, because its chip
				// id, serial number and read unit address the read.
				Bll4.Directory directory = Co460PhysicalCardDataHelper.CardDataListExtractBllDirectory(cardDatas);

				if (directory != null)
				{
					try
					{
						PhysicalCardDataCollection freeSpaceCardDatas = null;
						freeSpaceCardDatas = _theDevice.Bll4Device.ReadFreeSpace(directory.ChipId, directory.SerialNumber, directory.ReadUnit);
						
						// interpret free space data with help of layout definition
						freeSpaceCardDatas = _theDevice.Bll4Device.ReadFreeSpace(freeSpaceCardDatas);
						// The first call fetches raw free-space records; the second interprets
						// them with the layout definition, and only the interpreted records are
						// kept.
						physicalCardDatas.AddRange(freeSpaceCardDatas);
					}
					catch (Bll4DeviceException ex)
					{
						// A missing free-space directory, an undecodable layout or a missing
						// application number only skips the free-space part; every other BLL4
						// error propagates.
						if (ex.Bll4ErrorCode != Bll4ErrorCode.FreeSpaceMemoryErrorOrNoFreeSpaceDirectory && 
							ex.Bll4ErrorCode != Bll4ErrorCode.LayoutNotDecodable &&
							ex.Bll4ErrorCode != Bll4ErrorCode.NoApplicationNumber)
						{
							throw;
						}
					}
				}
			}

			// add the remaining card data
			foreach (var cardData in cardDatas)
			{
				// Entries already present, by the collection's Contains test, are not added twice,
				// so the input entries follow the new ones without duplicates.
				if (!physicalCardDatas.Contains(cardData))
				{
					physicalCardDatas.Add(cardData);
				}
			}

			return physicalCardDatas;
		}

		/// <summary>
		/// Runs at most retryCountMax attempts inside BaseDevice.Synchronizer. With zero or a
		/// negative count no attempt is made and null is returned. Only the error codes listed
		/// below lead to another attempt; any other exception leaves at once. Example with 3 and a
		/// CardTower1 source: attempt 1 transports and fails with ReadError, then after 200 ms
		/// attempt 2 reads at Internal and succeeds.
		/// </summary>
		private DataCarrierReadResult ReadDataCarrierStandard(Co460.TransportPosition sourcePos, Co460.TransportOptions co460FeedOptions, Co460.SensorFlags co460SensorFlags, Bll4.Technology bll4Technology, Bll4.ReadFlags bll4ReadFlags, Bll4.SecureFlags bll4SecureFlags, int retryCountMax)
		{
			DataCarrierReadResult result = null;

			lock (this.BaseDevice.Synchronizer)
			{
				Exception retryException = null;
				var retrySourcePos = sourcePos;
				for (int retryCount = 0; retryCount < retryCountMax; retryCount++)
				{
					try
					{
						// Cleared before each attempt, so a success after earlier failures does
						// not lead to a throw after the loop.
						retryException = null;
						result = ReadDataCarrierStandardImpl(retrySourcePos, co460FeedOptions, co460SensorFlags, bll4Technology, bll4ReadFlags, bll4SecureFlags);

						break;
					}
					catch (Bll4DeviceException ex)
					{
						// just retry on read error
						if (ex.Bll4ErrorCode == Bll4ErrorCode.ReadError)
						{
							// After a failed attempt the ticket is read where it now lies:
							// External stays External, and every other source, including towers
							// and leporellos, becomes Internal so no second transport is started.
							if (sourcePos == Co460.TransportPosition.External)
							{
								retrySourcePos = Co460.TransportPosition.External;
							}
							else
							{
								retrySourcePos = Co460.TransportPosition.Internal;
							}
							Thread.Sleep(200);
							retryException = ex;
						}
						else
						{
							// throw all other exceptions
							throw;
						}
					}
					catch (DeviceException ex)
					{
						// just retry on 
						// - DataCarrierReadError
						// - TicketWithoutCoding (might occur while the read action exceeds rescanTime from driver)
						if (ex.Error == DeviceErrorCode.DataCarrierReadError || ex.Error == DeviceErrorCode.TicketWithoutCoding)
						{
							// Same retry position rule as for BLL4 read errors, applied to
							// device-level read failures and uncoded tickets.
							retrySourcePos = Co460.TransportPosition.Internal;
							if (sourcePos == Co460.TransportPosition.External)
							{
								retrySourcePos = Co460.TransportPosition.External;
							}
							Thread.Sleep(200);
							retryException = ex;
						}
						else
						{
							// throw all other exceptions
							throw;
						}
					}
				} // for loop

				// Once all attempts have failed, the last retryable exception is thrown inside the
				// lock.
				if (retryException != null)
				{
					// throw the last retryException 
					throw retryException;
				}
			} // lock

			return result;
		}

		private DataCarrierReadResult ReadDataCarrierStandardImpl(Co460.TransportPosition sourcePos, Co460.TransportOptions co460FeedOptions, Co460.SensorFlags co460SensorFlags, Bll4.Technology bll4Technology, Bll4.ReadFlags bll4ReadOptions, Bll4.SecureFlags bll4SecureFlags)
		{
			PhysicalCardDataCollection cardDatas = null;

			// Physical data is read first, then extended with TorvoZo and free-space data from the
			// same collection.
			cardDatas = ReadCardData(sourcePos, co460FeedOptions, co460SensorFlags, bll4ReadOptions);
			cardDatas = ReadCardData(bll4Technology, co460SensorFlags, cardDatas);

			// read online id only when the other data were valid
			if (Co460PhysicalCardDataHelper.CardDataListContainsBllDirectory(cardDatas) || Co460PhysicalCardDataHelper.CardDataListContainsBllLayer(cardDatas))
			{
				// An online id is read only when a BLL4 directory or layer came back, using the
				// read unit that matches the sensor flags.
				Bll4.ReadUnit bll4ReadUnit = GetBll4ReadUnit(co460SensorFlags);
				Bll4.OnlineId onlineId = null;
				// Convenient alone reads Convenient, Secure alone reads Secure, and both read All;
				// with neither flag no online id is read.
				if ((bll4SecureFlags & Bll4.SecureFlags.Convenient) != 0 && (bll4SecureFlags & Bll4.SecureFlags.Secure) == 0)
				{
					onlineId = _bll4DataCarrierAccess.ReadOnlineId(bll4ReadUnit, Bll4.OnlineIdReadFlags.Convenient);
				}
				else if ((bll4SecureFlags & Bll4.SecureFlags.Convenient) == 0 && (bll4SecureFlags & Bll4.SecureFlags.Secure) != 0)
				{
					onlineId = _bll4DataCarrierAccess.ReadOnlineId(bll4ReadUnit, Bll4.OnlineIdReadFlags.Secure);
				}
				else if ((bll4SecureFlags & Bll4.SecureFlags.Convenient) != 0 && (bll4SecureFlags & Bll4.SecureFlags.Secure) != 0)
				{
					onlineId = _bll4DataCarrierAccess.ReadOnlineId(bll4ReadUnit, Bll4.OnlineIdReadFlags.All);
				}

				if (onlineId != null)
				{
					// A found online id is appended after all other entries.
					cardDatas.Add(Co460BllOnlineId.Create(sourcePos, co460SensorFlags, onlineId));
				}
			}

			// The chip id is ignored only when the read flags ask for the serial number only.
			bool ignoreChipId = (bll4ReadOptions & Bll4.ReadFlags.SerialNumberOnly) != 0;
			DataCarrierReadResult result = CreateDataCarrierReadResult(cardDatas, ignoreChipId);

			return result;
		}

		private DataCarrierReadResult ReadDataCarrierSerialNumberOnly(Co460.TransportPosition sourcePos, Co460.TransportOptions co460FeedOptions, Co460.SensorFlags co460SensorFlags, Bll4.SecureFlags bll4SecureFlags)
		{
			lock (this.BaseDevice.Synchronizer)
			{
				DataCarrierReadResult result = new DataCarrierReadResult();

				PhysicalCardDataCollection cardDatas = null;

				// The card is read with the SerialNumberOnly flag, which also performs any tower
				// or leporello transport.
				cardDatas = ReadCardData(sourcePos, co460FeedOptions, co460SensorFlags, Bll4.ReadFlags.SerialNumberOnly);

				// read online id only when the other data were valid
				if (Co460PhysicalCardDataHelper.CardDataListContainsBllDirectory(cardDatas) || Co460PhysicalCardDataHelper.CardDataListContainsBllLayer(cardDatas))
				{
					Bll4.ReadUnit bll4ReadUnit = GetBll4ReadUnit(co460SensorFlags);
					Bll4.OnlineId onlineId = null;

					if ((bll4SecureFlags & Bll4.SecureFlags.Convenient) != 0 && (bll4SecureFlags & Bll4.SecureFlags.Secure) == 0)
					{
						onlineId = _bll4DataCarrierAccess.ReadOnlineId(bll4ReadUnit, Bll4.OnlineIdReadFlags.Convenient);
					}
					else if ((bll4SecureFlags & Bll4.SecureFlags.Convenient) == 0 && (bll4SecureFlags & Bll4.SecureFlags.Secure) != 0)
					{
						onlineId = _bll4DataCarrierAccess.ReadOnlineId(bll4ReadUnit, Bll4.OnlineIdReadFlags.Secure);
					}
					else if ((bll4SecureFlags & Bll4.SecureFlags.Convenient) != 0 && (bll4SecureFlags & Bll4.SecureFlags.Secure) != 0)
					{
						onlineId = _bll4DataCarrierAccess.ReadOnlineId(bll4ReadUnit, Bll4.OnlineIdReadFlags.All);
					}

					if (onlineId != null)
					{
						// When an online id is found, the collection is replaced by one holding
						// only that id, so the earlier entries are dropped.
						cardDatas = new PhysicalCardDataCollection();
						cardDatas.Add(Co460BllOnlineId.Create(sourcePos, co460SensorFlags, onlineId));
					}
				}

				// The chip id is always ignored here, to match the serial-number-only read.
				result = CreateDataCarrierReadResult(cardDatas, true);

				return result;
			}
		}

		/// <summary>
		/// Ejects only when doIt is set and the device reports a nonzero read position. Any
		/// exception, including one from the position query, is swallowed, so a read that already
		/// succeeded is never turned into a failure.
		/// </summary>
		private void SilentEject(bool doIt)
		{
			try
			{
				if (doIt)
				{
					Co460.CardPositions cardPos = _theDevice.GetCardPositions();
					if (cardPos.ReadPos != 0)
					{
						this.Eject();
					}
				}
			}
			catch
			{
				// silently ignore errors
			}
		}

		#region Private helpers

		/// <summary>
		/// Creates a DataCarrierReadResult from the Co64/BLL4 physical data.
		/// </summary>
		/// <param name="cardDatas">The Co64/BLL4 datas to be interpreted.</param>
		/// <param name="ignoreChipId">if set to <c>true</c> [ignore chip id].</param>
		/// <returns>The data carrier read result.</returns>
		private static DataCarrierReadResult CreateDataCarrierReadResult(PhysicalCardDataCollection cardDatas, bool ignoreChipId)
		{
			if (cardDatas == null)
			{
				throw new ArgumentNullException("cardDatas");
			}
			// An empty collection is rejected here, so a read that returned no entries ends in an
			// ArgumentException.
			if (cardDatas.Count == 0)
			{
				throw new ArgumentException("Card data collection must contain at least one entry.", "cardDatas");
			}

			DataCarrierReadResult result = new DataCarrierReadResult();

			DataCarrier dataCarrier = CreateDataCarrier(cardDatas, ignoreChipId);
			result.AssignDataCarrier(dataCarrier);

			return result;
		}

		/// <summary>
		/// Creates a data carrier.
		/// </summary>
		/// <param name="cardDatas">The card datas.</param>
		/// <param name="ignoreChipId">if set to <c>true</c> [ignore chip id].</param>
		/// <returns></returns>
		private static DataCarrier CreateDataCarrier(PhysicalCardDataCollection cardDatas, bool ignoreChipId)
		{
			// Identification, read position and card flags are all derived from the whole
			// collection before the individual layers are added.
			var dataCarrier = new DataCarrier(
				CreateDataCarrierIdentification(cardDatas, ignoreChipId),
				CreateDataCarrierReadPosition(cardDatas),
				CreateCardFlags(cardDatas)
				);

			foreach (var cardData in cardDatas)
			{
				// Each entry is tested against four record types; an entry matching none of them
				// adds no layer.
				var bll4Layer = cardData as Bll4.Layer;
				if (bll4Layer != null)
				{
					// Mifare layers are stored without variable bits; every other BLL4 layer
					// carries both fixed and variable bits.
					if (ChipInfo.IsIso14443AMifare(bll4Layer.ChipId))
					{
#pragma warning disable 612, 618

						dataCarrier.AddNewMifareLayer(LayerAction.Read, bll4Layer.LayerNumber, bll4Layer.ApplicationNumber, bll4Layer.CompanyNumber, bll4Layer.LevelData.FixedBits);

#pragma warning restore 612, 618
					}
					else
					{
						dataCarrier.AddNewRFLayer(LayerAction.Read, bll4Layer.LayerNumber, bll4Layer.ApplicationNumber, bll4Layer.CompanyNumber, bll4Layer.LevelData.FixedBits, bll4Layer.LevelData.VariableBits);
					}
				}

				var bll4FreeSpaceLayer = cardData as Bll4.FreeSpaceLayer;
				if (bll4FreeSpaceLayer != null)
				{
					dataCarrier.AddNewFreeSpaceLayer(LayerAction.Read, bll4FreeSpaceLayer.LayerNumber, bll4FreeSpaceLayer.ErrorCode, bll4FreeSpaceLayer.LayerFlags, bll4FreeSpaceLayer.DirectoryFlags, bll4FreeSpaceLayer.ExpirationDate, bll4FreeSpaceLayer.LevelHeaderData, bll4FreeSpaceLayer.LevelData);
				}

				var co460MagneticRecord = cardData as Co460MagneticTrack;
				if (co460MagneticRecord != null)
				{
					dataCarrier.AddNewMagnetLayer(LayerAction.Read, GetMagnetRecordingType(co460MagneticRecord.RecordingType), co460MagneticRecord.TrackNumber, co460MagneticRecord.BitDensity, co460MagneticRecord.TrackData);
				}

				var co460BarcodeBlock = cardData as Co460BarcodeBlock;
				// Barcode blocks without data are skipped. Data is decoded as ASCII, and the
				// symbology is always recorded as Code128.
				if (co460BarcodeBlock != null && co460BarcodeBlock.BlockData.Length > 0)
				{
					var contentAsString = Encoding.ASCII.GetString(co460BarcodeBlock.BlockData);
					dataCarrier.AddNewBarcodeLayer(LayerAction.Read, BarcodeSymbology.Code128, co460BarcodeBlock.PositionX, co460BarcodeBlock.PositionY, co460BarcodeBlock.Height, GetBarcodeDirection(co460BarcodeBlock.Direction), GetTicketReadSide(co460BarcodeBlock.ReadSide), contentAsString);
				}
			}

			return dataCarrier;
		}

		#endregion
	}
}
