/*
 * The Co460 service object turns the physical card data reported by the device into generic
 * data-carrier values: a read position, a ticket identification and card flags. Each of these
 * helpers checks the kinds of card data in the same fixed priority order, and the first kind
 * present decides the result. A separate public method maps a requested ticket media type to the
 * read positions that the device's equipment flags allow. Read events go through the
 * _dataCarrierRead field, which is updated lock-free and fired asynchronously with the delegate
 * that is current at the time of firing.
 */
namespace TorvoZo.Devices {
	using TorvoZo.Common;
	using TorvoZo.Common.Identifications;
	using TorvoZo.Common.Ticketing;
	using TorvoZo.DataCarriers;
	using TorvoZo.Diagnostics;	
	using System;
	using System.Collections.Generic;
	using System.Threading;

	/// <summary>
	/// Service-Object of Co460 devices.
	/// </summary>
	public partial class Co460DeviceSO : DeviceSO, ICo460Extension, ITicketPrinter, ITicketEraser, ITicketPositioner, ITicketProducer, ITicketPrinterDevice, IDataCarrierReader, IDataCarrierWriter, ITicketPrinter2, ITicketProducer2, ITicketTransporter, ITicketDetector, ICleanable, IUpdatable, IDrawer, IBll4PermissionTableManipulator, IRFIDReader, IBll4Configurator {
		
		/// <summary>
		/// Identifications of all supported cards i.e. "BllOnlineId","NullOnlineId","BllDirectory" and "BllLayer". 
		/// </summary>
		[Obsolete("use property 'DeviceConfig.ChipIds' instead!")]
		public ChipIdCollection EnabledChipIds
		{
			get {
				// The value is read from the Bll4 device object on every access and is not cached
				// here.
				return _theDevice.Bll4Device.EnabledChipIds;
			}
		}
		
		#region "Dual?-purpose methods"

		/// <summary>
		/// Card data kinds are tried in this order: BllOnlineId, BllDirectory, BllLayer, magnet
		/// track, barcode block; only the first kind present is used. If none of them is present,
		/// an InvalidOperationException is thrown. For example, a collection holding both a magnet
		/// track and a barcode block yields MagnetReader.
		/// </summary>
		private static DataCarrierReadWritePosition CreateDataCarrierReadPosition(PhysicalCardDataCollection cardDatas) {
			// Starts at the enum's zero value, so a chip entry that has neither antenna bit set is
			// returned as that zero value rather than as an antenna position.
			DataCarrierReadWritePosition carrierPosition = 0;

			if (Co460PhysicalCardDataHelper.CardDataListContainsBllOnlineId(cardDatas)) {
				Co460BllOnlineId cardData = Co460PhysicalCardDataHelper.CardDataListExtractFirstBllOnlineId(cardDatas);

				// The internal antenna is tested first, so if both antenna bits are set, the
				// result is InternalAntenna.
				if ((cardData.ReadUnit & Bll4.ReadUnit.InternalAntenna) != 0) {
					carrierPosition = DataCarrierReadWritePosition.InternalAntenna;
				}
				else if ((cardData.ReadUnit & Bll4.ReadUnit.ExternalAntenna) != 0) {
					carrierPosition = DataCarrierReadWritePosition.ExternalAntenna;
				}

			}
			else if (Co460PhysicalCardDataHelper.CardDataListContainsBllDirectory(cardDatas)) {
				Bll4.Directory cardData = Co460PhysicalCardDataHelper.CardDataListExtractBllDirectory(cardDatas);

				if ((cardData.ReadUnit & Bll4.ReadUnit.InternalAntenna) != 0) {
					carrierPosition = DataCarrierReadWritePosition.InternalAntenna;
				}
				else if ((cardData.ReadUnit & Bll4.ReadUnit.ExternalAntenna) != 0) {
					carrierPosition = DataCarrierReadWritePosition.ExternalAntenna;
				}

			}
			else if (Co460PhysicalCardDataHelper.CardDataListContainsBllLayer(cardDatas)) {
				Bll4.Layer cardData = Co460PhysicalCardDataHelper.CardDataListExtractFirstBllLayer(cardDatas);

				// A layer reports its antenna in the Antenna member, but it is tested against the
				// same ReadUnit bits as the other chip kinds.
				if ((cardData.Antenna & Bll4.ReadUnit.InternalAntenna) != 0) {
					carrierPosition = DataCarrierReadWritePosition.InternalAntenna;
				}
				else if ((cardData.Antenna & Bll4.ReadUnit.ExternalAntenna) != 0) {
					carrierPosition = DataCarrierReadWritePosition.ExternalAntenna;
				}
				
			}
			else if (Co460PhysicalCardDataHelper.CardDataListContainsMagnetTrack(cardDatas)) {
				carrierPosition = DataCarrierReadWritePosition.MagnetReader;

			}
			else if (Co460PhysicalCardDataHelper.CardDataListContainsBarcodeBlock(cardDatas)) {
				carrierPosition = DataCarrierReadWritePosition.BarcodeScanner;
			}
			else {
				throw new InvalidOperationException("card data not supported");
			}

			return carrierPosition;
		}

		/// <summary>
		/// Uses the same order of checks as CreateDataCarrierReadPosition, so for a given
		/// collection the position and the identification come from the same kind of card data.
		/// ignoreChipId is passed through unchanged to the chip-based identifications. A collection
		/// with none of the supported kinds throws, as it does there.
		/// </summary>
		private static Identification CreateDataCarrierIdentification(PhysicalCardDataCollection cardDatas, bool ignoreChipId) {
			Identification identification = null;

			if (Co460PhysicalCardDataHelper.CardDataListContainsBllOnlineId(cardDatas)) {
				Co460BllOnlineId cardData = Co460PhysicalCardDataHelper.CardDataListExtractFirstBllOnlineId(cardDatas);
				identification = IdentificationHelper.CreateTicketIdentification(cardData.ChipId, cardData.SerialNumber, ignoreChipId);
			}
			else if (Co460PhysicalCardDataHelper.CardDataListContainsBllDirectory(cardDatas)) {
				Bll4.Directory cardData = Co460PhysicalCardDataHelper.CardDataListExtractBllDirectory(cardDatas);
				identification = IdentificationHelper.CreateTicketIdentification(cardData.ChipId, cardData.SerialNumber, ignoreChipId);
			}
			else if (Co460PhysicalCardDataHelper.CardDataListContainsBllLayer(cardDatas)) {
				Bll4.Layer cardData = Co460PhysicalCardDataHelper.CardDataListExtractFirstBllLayer(cardDatas);
				identification = IdentificationHelper.CreateTicketIdentification(cardData.ChipId, cardData.SerialNumber, ignoreChipId);
			}
			else if (Co460PhysicalCardDataHelper.CardDataListContainsMagnetTrack(cardDatas)) {
				Co460MagneticTrack cardData = Co460PhysicalCardDataHelper.CardDataListExtractFirstMagnetTrack(cardDatas);

				// An empty track gives an empty magnet identification, and its recording type is
				// not evaluated.
				if (cardData.TrackData.Length == 0) {

					identification = IdentificationHelper.CreateEmptyMagnetTicketIdentification();

				} else {

					MagnetRecordingType recordingType = DetermineMagneticRecordingFormat(cardData.RecordingType);
					// The raw track bytes are turned into the identification string by
					// DeviceHelper, and the recording format is attached separately.
					string magneticTrack = DeviceHelper.CreateMagneticIdentification(cardData.TrackData);
					
					identification = IdentificationHelper.CreateMagnetTicketIdentification(magneticTrack, recordingType);

				}

			}
			else if (Co460PhysicalCardDataHelper.CardDataListContainsBarcodeBlock(cardDatas)) {
				// The identification uses the main barcode, while the position method only checks
				// whether any barcode block exists.
				Co460BarcodeBlock cardData = Co460PhysicalCardDataHelper.CardDataListExtractMainBarcode(cardDatas);

				if (cardData.BlockData.Length == 0) {
					identification = IdentificationHelper.CreateEmptyBarcodeTicketIdentification();

				} else {

					BarcodeSymbology symbology = DetermineBarcodeSymbology(cardData.RecordingType);
					// The block bytes are decoded as ASCII; with .NET's ASCII encoding, any byte
					// above 0x7F becomes '?'.
					string barcodeValue = System.Text.Encoding.ASCII.GetString(cardData.BlockData);

					identification = IdentificationHelper.CreateBarcodeTicketIdentification(barcodeValue, symbology);
				}

			} else {
				throw new InvalidOperationException("card data not supported");
			}

			return identification;
		}

		/// <summary>
		/// Both the I2of5 and the I2of5L recording types map to Interleaved2Of5. Any recording type
		/// not listed gives Undefined instead of an exception, so a barcode of an unknown type
		/// still yields an identification.
		/// </summary>
		private static BarcodeSymbology DetermineBarcodeSymbology(Co460.RecordingType recordingType) {
			BarcodeSymbology barcodeSymbology;

			switch (recordingType) {
				case Co460.RecordingType.BarcodeI2of5L:
				case Co460.RecordingType.BarcodeI2of5:
					barcodeSymbology = BarcodeSymbology.Interleaved2Of5;
					break;
				case Co460.RecordingType.BarcodeEAN:
					barcodeSymbology = BarcodeSymbology.Ean;
					break;
				case Co460.RecordingType.BarcodeCODE39:
					barcodeSymbology = BarcodeSymbology.Code39;
					break;
				case Co460.RecordingType.BarcodeCODE128:
					barcodeSymbology = BarcodeSymbology.Code128;
					break;
				default:
					barcodeSymbology = BarcodeSymbology.Undefined;
					break;
			}

			return barcodeSymbology;
		}

		/// <summary>
		/// Recording types not listed here, including barcode types, give Unknown instead of
		/// throwing.
		/// </summary>
		private static MagnetRecordingType DetermineMagneticRecordingFormat(Co460.RecordingType recordingType) {
			MagnetRecordingType magnetRecordingFormat;

			switch (recordingType) {
				case Co460.RecordingType.MagneticIso:
					magnetRecordingFormat = MagnetRecordingType.ISO;
					break;
				case Co460.RecordingType.MagneticSchlumberger:
					magnetRecordingFormat = MagnetRecordingType.Schlumberger;
					break;
				
				case Co460.RecordingType.MagneticSD440:
					magnetRecordingFormat = MagnetRecordingType.SD440;
					break;
				case Co460.RecordingType.MagneticSD450:
					magnetRecordingFormat = MagnetRecordingType.SD450;
					break;
				default:
					magnetRecordingFormat = MagnetRecordingType.Unknown;
					break;
			}

			return magnetRecordingFormat;
		}

		/// <summary>
		/// Only the three chip kinds carry flags. For a collection with only a magnet track, only a
		/// barcode or nothing at all, null is returned and no exception is thrown, unlike the
		/// position and identification helpers.
		/// </summary>
		private static CardFlags CreateCardFlags(PhysicalCardDataCollection cardDatas) {
			CardFlags identification = null;

			if (Co460PhysicalCardDataHelper.CardDataListContainsBllOnlineId(cardDatas)) {
				Co460BllOnlineId cardData = Co460PhysicalCardDataHelper.CardDataListExtractFirstBllOnlineId(cardDatas);
				identification = DataCarrierHelper.CreateCardFlags(cardData.ChipFlagsVersion, cardData.ChipFlagsBytes);
			}
			else if (Co460PhysicalCardDataHelper.CardDataListContainsBllDirectory(cardDatas)) {
				Bll4.Directory cardData = Co460PhysicalCardDataHelper.CardDataListExtractBllDirectory(cardDatas);
				identification = DataCarrierHelper.CreateCardFlags(cardData.ChipFlagsVersion, cardData.ChipFlagsBytes);
			}
			else if (Co460PhysicalCardDataHelper.CardDataListContainsBllLayer(cardDatas)) {
				Bll4.Layer cardData = Co460PhysicalCardDataHelper.CardDataListExtractFirstBllLayer(cardDatas);
				identification = DataCarrierHelper.CreateCardFlags(cardData.ChipFlagsVersion, cardData.ChipFlagsBytes);
			}

			return identification;
		}
		
		#endregion


		/// <summary>
		/// Create possible 'DataCarrierReadWritePosition' based on requested single 'TicketMediaType' and 'DeviceCapabilities'.
		/// </summary>
		public DataCarrierReadWritePosition[] DetermineSingleReadPosition(TicketMediaType ticketMediaType) {
			// The result is never null: an empty array means the media type is not handled here or
			// the device lacks the needed reader.
			DataCarrierReadWritePosition[] positionsToReadFrom = new DataCarrierReadWritePosition[0];

			switch (ticketMediaType) {
				case TicketMediaType.BarCode:
					// Either barcode reader orientation is enough. A device with only a lengthwise
					// reader still gets BarcodeScanner.
					if ((Capabilities.Equipment & DeviceEquipment.CrosswiseBarcodeReader) != 0 || (Capabilities.Equipment & DeviceEquipment.LengthwiseBarcodeReader) != 0) {
						positionsToReadFrom = new DataCarrierReadWritePosition[] { DataCarrierReadWritePosition.BarcodeScanner };
					}
					break;
				case TicketMediaType.MagneticCard:
					if ((Capabilities.Equipment & DeviceEquipment.MagnetReader) != 0) {
						positionsToReadFrom = new DataCarrierReadWritePosition[] { DataCarrierReadWritePosition.MagnetReader };
					}
					break;
				// Key cards and key tickets are both read at the internal antenna, and both depend
				// on the KeycardReader equipment bit.
				case TicketMediaType.KeyCard:
				case TicketMediaType.KeyTicket:
					if ((Capabilities.Equipment & DeviceEquipment.KeycardReader) != 0) {
						positionsToReadFrom = new DataCarrierReadWritePosition[] { DataCarrierReadWritePosition.InternalAntenna };
					}
					break;
				// A Swatch is read at the external antenna, provided the SwatchReader equipment
				// bit is set.
				case TicketMediaType.Swatch:
					if ((Capabilities.Equipment & DeviceEquipment.SwatchReader) != 0) {
						positionsToReadFrom = new DataCarrierReadWritePosition[] { DataCarrierReadWritePosition.ExternalAntenna };
					}
					break;
			}

			return positionsToReadFrom;
		}
		
		/// <summary>
		/// Event that get fired when device read a dataCarrier.
		/// </summary>
		public event EventHandler<DataCarrierReadEventArgs> DataCarrierRead {
			// Lock-free subscribe: read the current delegate, build the combined one, and publish
			// it only if _dataCarrierRead still holds what was read. If another thread changed _dataCarrierRead in between,
			// CompareExchange returns that newer value and the loop retries on it, so no
			// concurrent subscription is lost.
			add {
				EventHandler<DataCarrierReadEventArgs> current = _dataCarrierRead;
				EventHandler<DataCarrierReadEventArgs> previous;
				do {
					previous = current;
					EventHandler<DataCarrierReadEventArgs> combined = (EventHandler<DataCarrierReadEventArgs>)Delegate.Combine(previous, value);
					current = Interlocked.CompareExchange(ref _dataCarrierRead, combined, previous);
				} while (current != previous);
			}
			// Uses the same compare-and-retry loop as add. Removing a handler that was never
			// subscribed leaves the list unchanged, and when a handler was added several times,
			// Delegate.Remove takes out only its last occurrence.
			remove {
				EventHandler<DataCarrierReadEventArgs> current = _dataCarrierRead;
				EventHandler<DataCarrierReadEventArgs> previous;
				do {
					previous = current;
					EventHandler<DataCarrierReadEventArgs> reduced = (EventHandler<DataCarrierReadEventArgs>)Delegate.Remove(previous, value);
					current = Interlocked.CompareExchange(ref _dataCarrierRead, reduced, previous);
				} while (current != previous);
			}
		}
		/// <summary>
		/// Fired when device read a dataCarrier
		/// </summary>
		/// <param name="args">a <see cref="DataCarrierReadEventArgs"></see></param>
		protected virtual void OnDataCarrierRead(DataCarrierReadEventArgs args) {

			// args itself must not be null, since DataCarrier is read from it. A null carrier only
			// skips the trace, and the event is still fired.
			if (args.DataCarrier != null) {
				Trace.Write("Co460DeviceSO.OnDataCarrierRead: " + args.DataCarrier.Xml, TraceLevel.Detailed, "Co460", "CDL");
			}

			// Hands over the value of _dataCarrierRead at this moment, so handlers added or removed after this
			// call do not affect this read.
			EventsHelper.FireAsync(_dataCarrierRead, this, args);
		}

		/// <summary>
		/// Pairs a set of sensor flags with a transport position. Both values are set by the
		/// constructor and can be changed later through their setters.
		/// </summary>
		private class ScanResult {
			public ScanResult(Co460.SensorFlags sensors, Co460.TransportPosition source) {
				Sensors = sensors;
				SourcePosition = source;
			}

			public Co460.SensorFlags Sensors { get; set; }
			public Co460.TransportPosition SourcePosition { get; set; }
		}
		
	}
}
