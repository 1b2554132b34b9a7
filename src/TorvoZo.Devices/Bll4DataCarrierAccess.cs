/*
 * Translates between the Bll4 reader device and the DataCarrier model. Reads send the device calls
 * chosen by technology, antenna and secure flags, collect the results in a
 * PhysicalCardDataCollection, and build a DataCarrier from it, retrying the whole attempt up to a
 * caller-given count. Writes take the layers stored on a DataCarrier and apply their Delete,
 * Update and Create actions to the card, ordered per layer type. Each public read and write of a
 * whole carrier is wrapped in virtual enter/leave hooks that subclasses can override. The static
 * helpers convert model options and positions into Bll4 flags, read units and directories.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Threading;

using System.Windows.Forms;

using TorvoZo.Common.Identifications;
using TorvoZo.DataCarriers;

using Trace = TorvoZo.Diagnostics.Trace;


namespace TorvoZo.Devices
{
	public class Bll4DataCarrierAccess
	{
		#region Utility methods

		#region Create flags for BLL

		/// <summary>
		/// Picks the base flag from ReadOption: SerialNumberOnly maps to SerialNumberOnly, and
		/// Standard or any unknown option falls through to ChipFlags. The on-card compatibility
		/// technology bit then adds its own read flag, so Technology = TorvoZo|OnCardCompatibility
		/// with Standard gives ChipFlags|OnCardCompatibility.
		/// </summary>
		internal static Bll4.ReadFlags CreateBll4ReadFlags(DataCarrierReadParams readParams)
		{
			Bll4.ReadFlags bllReadOptions = Bll4.ReadFlags.ChipFlags;
			switch (readParams.ReadOption)
			{
				case DataCarrierReadOption.SerialNumberOnly:
					bllReadOptions = Bll4.ReadFlags.SerialNumberOnly;
					break;
				default:
				case DataCarrierReadOption.Standard:
					bllReadOptions = Bll4.ReadFlags.ChipFlags;
					break;
			}

			if ((readParams.Technology & DataCarrierTechnology.OnCardCompatibility) != 0)
			{
				bllReadOptions |= Bll4.ReadFlags.OnCardCompatibility;
			}

			return bllReadOptions;
		}

		/// <summary>
		/// Builds the device technology mask bit by bit; for example FreeSpace|OnCardCompatibility
		/// becomes TorvoZo|FreeSpace.
		/// </summary>
		internal static Bll4.Technology CreateBll4TechnologyFlags(DataCarrierTechnology technology)
		{
			Bll4.Technology bllTechnology = (Bll4.Technology)0;

			if ((technology & DataCarrierTechnology.TorvoZo) != 0)
			{
				bllTechnology |= Bll4.Technology.TorvoZo;
			}
			if ((technology & DataCarrierTechnology.FreeSpace) != 0)
			{
				bllTechnology |= Bll4.Technology.FreeSpace;
			}
			// On-card compatibility is read through the TorvoZo technology, so it sets the TorvoZo
			// bit. When no bit matches, the result is 0, which ReadDataCarrierStandard rejects.
			if ((technology & DataCarrierTechnology.OnCardCompatibility) != 0)
			{
				bllTechnology |= Bll4.Technology.TorvoZo;
			}

			return bllTechnology;
		}

		/// <summary>
		/// Copies the Convenient and Secure bits one by one; with neither set the result is None,
		/// and the read paths then skip the online id read or read a directory instead.
		/// </summary>
		internal static Bll4.SecureFlags CreateBll4SecureFlags(SecureReadOptions secureOptions)
		{
			Bll4.SecureFlags bllSecureOptions = Bll4.SecureFlags.None;

			if ((secureOptions & SecureReadOptions.Convenient) != 0)
			{
				bllSecureOptions |= Bll4.SecureFlags.Convenient;
			}
			if ((secureOptions & SecureReadOptions.Secure) != 0)
			{
				bllSecureOptions |= Bll4.SecureFlags.Secure;
			}

			return bllSecureOptions;
		}

		#endregion

		#region Extract BLL information from card

		/// <summary>
		/// Maps the carrier's read position to a device read unit. A DataCarrierDescriptor supplies
		/// the chip id that decides between the plain and the 125kHz antenna units; any other
		/// identification, including null, only gets the plain units. Positions other than the two
		/// antennas give None.
		/// </summary>
		internal static Bll4.ReadUnit ExtractBll4ReadUnit(DataCarrier dc)
		{
			Bll4.ReadUnit readUnit = Bll4.ReadUnit.None;

			DataCarrierDescriptor dcd = dc.Identification as DataCarrierDescriptor;
			if (dcd != null)
			{
				ChipId chipId = (ChipId)dcd.ChipId;
				DataCarrierReadWritePosition readPosition = dc.ReadPosition;
				switch (readPosition)
				{
					case DataCarrierReadWritePosition.InternalAntenna:
						readUnit = ChipInfo.Is125kHz(chipId) ? Bll4.ReadUnit.InternalAntenna125kHz : Bll4.ReadUnit.InternalAntenna;
						break;
					case DataCarrierReadWritePosition.ExternalAntenna:
						readUnit = ChipInfo.Is125kHz(chipId) ? Bll4.ReadUnit.ExternalAntenna125kHz : Bll4.ReadUnit.ExternalAntenna;
						break;
					default:
						break;
				}
			}
			else
			{
				switch (dc.ReadPosition)
				{
					case DataCarrierReadWritePosition.ExternalAntenna:
						readUnit = Bll4.ReadUnit.ExternalAntenna;
						break;
					case DataCarrierReadWritePosition.InternalAntenna:
						readUnit = Bll4.ReadUnit.InternalAntenna;
						break;
					default:
						break;
				}
			}

			return readUnit;
		}
		
		/// <summary>
		/// Checks run in order, so a null carrier gives ArgumentNullException and a null or
		/// non-descriptor identification gives ArgumentException before any directory is built. The
		/// directory carries the descriptor's chip id and serial number plus the read unit from
		/// ExtractBll4ReadUnit, and addresses the card for TorvoZo and Mifare layer writes.
		/// </summary>
		private static Bll4.Directory ExtractBll4Directory(DataCarrier dc)
		{
			if (dc == null)
			{
				throw new ArgumentNullException("dc");
			}

			if (dc.Identification == null)
			{
				throw new ArgumentException("identification must not be null");
			}

			if (!(dc.Identification is DataCarrierDescriptor))
			{
				throw new ArgumentException("wrong identification type");
			}
			Bll4.ReadUnit readUnit = ExtractBll4ReadUnit(dc);
			DataCarrierDescriptor dcd = (DataCarrierDescriptor)dc.Identification;
			return new Bll4.Directory(dcd.ChipId, dcd.SerialNumber, readUnit);
		}

		#endregion

		#region Create complex objects from BLL flags

		/// <summary>
		/// The arguments are evaluated left to right, so CreateDataCarrierIdentification runs first
		/// and throws InvalidOperationException for a collection with no online id, directory or
		/// layer before read position or card flags are looked at. Inside the retry loops that
		/// exception counts as a failed attempt.
		/// </summary>
		private DataCarrier CreateDataCarrier(PhysicalCardDataCollection cardDatas, bool ignoreChipId)
		{
			DataCarrier dc = new DataCarrier(CreateDataCarrierIdentification(cardDatas, ignoreChipId), CreateDataCarrierReadPosition(cardDatas), CreateDataCarrierCardFlags(cardDatas));
			// Only Layer and FreeSpaceLayer entries become layers, each marked with
			// LayerAction.Read; online ids and directories feed only the identification, position
			// and flags.
			foreach (PhysicalCardData cardData in cardDatas)
			{
				Bll4.Layer layer = cardData as Bll4.Layer;
				if (layer != null)
				{
					// Mifare chips get a layer built from the fixed bits alone, while every other
					// chip's layer also receives the variable bits.
					if (ChipInfo.IsIso14443AMifare(layer.ChipId))
					{
						dc.AddNewMifareLayer(LayerAction.Read, layer.LayerNumber, layer.ApplicationNumber, layer.CompanyNumber, layer.LevelData.FixedBits);
					}
					else
					{
						dc.AddNewRFLayer(LayerAction.Read, layer.LayerNumber, layer.ApplicationNumber, layer.CompanyNumber, layer.LevelData.FixedBits, layer.LevelData.VariableBits);
					}
				}
				Bll4.FreeSpaceLayer fsLayer = cardData as Bll4.FreeSpaceLayer;
				if (fsLayer != null)
				{
					dc.AddNewFreeSpaceLayer(LayerAction.Read, fsLayer.LayerNumber, fsLayer.ErrorCode, fsLayer.LayerFlags, fsLayer.DirectoryFlags, fsLayer.ExpirationDate, fsLayer.LevelHeaderData, fsLayer.LevelData);
				}
			}
			return dc;
		}

		/// <summary>
		/// Sources are tried in a fixed order: online id, then directory, then the first layer. The
		/// internal antenna bit is tested before the external one, so a read unit with both bits
		/// set yields InternalAntenna. With no source or no matching bit the result stays 0.
		/// </summary>
		private DataCarrierReadWritePosition CreateDataCarrierReadPosition(PhysicalCardDataCollection cardDatas) 
		{
			DataCarrierReadWritePosition readPosition = (DataCarrierReadWritePosition)0;
			if (PhysicalCardDataUtils.CardDataListContainsBllOnlineId(cardDatas))
			{
				Bll4.OnlineId onlineId = PhysicalCardDataUtils.CardDataListExtractBll4OnlineId(cardDatas);
				if ((onlineId.ReadUnit & Bll4.ReadUnit.InternalAntenna) != 0)
				{
					readPosition = DataCarrierReadWritePosition.InternalAntenna;
				}
				else if ((onlineId.ReadUnit & Bll4.ReadUnit.ExternalAntenna) != 0)
				{
					readPosition = DataCarrierReadWritePosition.ExternalAntenna;
				}
			}
			else if (PhysicalCardDataUtils.CardDataListContainsBllDirectory(cardDatas))
			{
				Bll4.Directory directory = PhysicalCardDataUtils.CardDataListExtractBll4Directory(cardDatas);
				if ((directory.ReadUnit & Bll4.ReadUnit.InternalAntenna) != 0)
				{
					readPosition = DataCarrierReadWritePosition.InternalAntenna;
				}
				else if ((directory.ReadUnit & Bll4.ReadUnit.ExternalAntenna) != 0)
				{
					readPosition = DataCarrierReadWritePosition.ExternalAntenna;
				}
			}
			else if (PhysicalCardDataUtils.CardDataListContainsBllLayer(cardDatas))
			{
				Bll4.Layer layer = PhysicalCardDataUtils.CardDataListExtractFirstBllLayer(cardDatas);
				if ((layer.Antenna & Bll4.ReadUnit.InternalAntenna) != 0)
				{
					readPosition = DataCarrierReadWritePosition.InternalAntenna;
				}
				else if ((layer.Antenna & Bll4.ReadUnit.ExternalAntenna) != 0)
				{
					readPosition = DataCarrierReadWritePosition.ExternalAntenna;
				}
			}
			return readPosition;
		}

		/// <summary>
		/// Uses the same online id, directory, first layer priority as the read position and card
		/// flags, so all three describe the same source record. The online id's chip id is cast to
		/// uint to match the other two calls.
		/// </summary>
		private Identification CreateDataCarrierIdentification(PhysicalCardDataCollection cardDatas, bool ignoreChipId)
		{
			Identification result = null;
			if (PhysicalCardDataUtils.CardDataListContainsBllOnlineId(cardDatas))
			{
				Bll4.OnlineId onlineId = PhysicalCardDataUtils.CardDataListExtractBll4OnlineId(cardDatas);
				result = IdentificationHelper.CreateTicketIdentification((uint)onlineId.ChipId, onlineId.SerialNumber, ignoreChipId);
			}
			else if (PhysicalCardDataUtils.CardDataListContainsBllDirectory(cardDatas))
			{
				Bll4.Directory directory = PhysicalCardDataUtils.CardDataListExtractBll4Directory(cardDatas);
				result = IdentificationHelper.CreateTicketIdentification(directory.ChipId, directory.SerialNumber, ignoreChipId);
			}
			else if (PhysicalCardDataUtils.CardDataListContainsBllLayer(cardDatas))
			{
				Bll4.Layer layer = PhysicalCardDataUtils.CardDataListExtractFirstBllLayer(cardDatas);
				result = IdentificationHelper.CreateTicketIdentification(layer.ChipId, layer.SerialNumber, ignoreChipId);
			}
			else
			{
				// A collection holding only free space layers or other card data reaches this
				// branch.
				throw new InvalidOperationException("card data type not supported!");
			}
			return result;
		}

		/// <summary>
		/// Same priority order as the identification; returns null when none of the three sources
		/// is present, though the constructor call in CreateDataCarrier throws before that matters.
		/// </summary>
		[SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
		private CardFlags CreateDataCarrierCardFlags(PhysicalCardDataCollection cardDatas)
		{
			CardFlags result = null;
			if (PhysicalCardDataUtils.CardDataListContainsBllOnlineId(cardDatas))
			{
				Bll4.OnlineId onlineId = PhysicalCardDataUtils.CardDataListExtractBll4OnlineId(cardDatas);
				result = DataCarrierHelper.CreateCardFlags(onlineId.ChipFlagsVersion, onlineId.ChipFlagsBytes);
			}
			else if (PhysicalCardDataUtils.CardDataListContainsBllDirectory(cardDatas))
			{
				Bll4.Directory directory = PhysicalCardDataUtils.CardDataListExtractBll4Directory(cardDatas);
				result = DataCarrierHelper.CreateCardFlags(directory.ChipFlagsVersion, directory.ChipFlagsBytes);
			}
			else if (PhysicalCardDataUtils.CardDataListContainsBllLayer(cardDatas))
			{
				Bll4.Layer layer = PhysicalCardDataUtils.CardDataListExtractFirstBllLayer(cardDatas);
				result = DataCarrierHelper.CreateCardFlags(layer.ChipFlagsVersion, layer.ChipFlagsBytes);
			}
			return result;
		}

		#endregion

		#endregion

		/// <summary>
		/// Every device call in this class goes through this instance; it is set once in the
		/// constructor and is never null.
		/// </summary>
		private Bll4 _bll4Device;

		public Bll4DataCarrierAccess(Bll4 bll4Device)
		{
			if (bll4Device == null)
			{
				throw new ArgumentNullException("bll4Device");
			}

			_bll4Device = bll4Device;
		}

		#region Hooks for activities on card reading and writing

		/// <summary>
		/// Called inside the try block of each whole-carrier read, so if an override throws,
		/// OnLeaveReading still runs and receives that exception.
		/// </summary>
		protected virtual void OnEnterReading(Bll4.ReadUnit readUnit)
		{
		}

		/// <summary>
		/// Receives the built carrier and a null exception on success, or a null carrier and the
		/// failure's exception when the read fails.
		/// </summary>
		protected virtual void OnLeaveReading(DataCarrier dataCarrier, Exception exc)
		{
		}

		/// <summary>
		/// Called inside the try block of both Write overloads, before any layer is touched.
		/// </summary>
		protected virtual void OnEnterWriting(DataCarrier dataCarrier)
		{
		}

		/// <summary>
		/// Runs from the finally block of both Write overloads; exc is null when all writes
		/// succeeded, otherwise it is the exception that stopped the sequence.
		/// </summary>
		protected virtual void OnLeaveWriting(DataCarrier dataCarrier, Exception exc)
		{
		}

		#endregion

		#region Bll methods

		/// <summary>
		/// This and the methods below that only forward to the device add no retries, hooks or
		/// tracing.
		/// </summary>
		public uint GetId()
		{
			return _bll4Device.GetId();
		}

		public bool IsDataCarrierPresent(Bll4.ReadUnit readUnit)
		{
			return _bll4Device.IsDataCarrierPresent(readUnit);
		}

		/// <summary>
		/// Polls only the given read unit and returns it as soon as a carrier is present, or None
		/// when the timeout passes without one. The do-while loop makes at least one presence check
		/// even with a zero timeout, and between checks the thread sleeps 33 ms.
		/// </summary>
		public Bll4.ReadUnit ScanAntennas(Bll4.ReadUnit readUnit, int scanTimeout)
		{
			Bll4.ReadUnit presentAntenna = Bll4.ReadUnit.None;

			DateTime startTime = DateTime.Now;
			do
			{
				bool isPresent = IsDataCarrierPresent(readUnit);
				if (isPresent)
				{
					presentAntenna = readUnit;
					break;
				}

				Thread.Sleep(33);
			}
			while (!TorvoZo.Common.Time.TimeHelper.IsTimeExpired(startTime, scanTimeout));

			return presentAntenna;
		}

		public byte[] SendIsoCommand(byte[] isoCommand)
		{
			return _bll4Device.SendIsoCommand(isoCommand);
		}

		public Bll4.TransactionCounter ReadTransactionCounter(Bll4.ReadUnit antenna)
		{
			return _bll4Device.ReadTransactionCounter(antenna);
		}

		public Bll4.OnlineId ReadOnlineId(Bll4.ReadUnit antenna, Bll4.OnlineIdReadFlags options)
		{
			return _bll4Device.ReadOnlineId(antenna, options);
		}

		/// <summary>
		/// Runs ReadDataCarrierStandardImpl and CreateDataCarrier as one attempt, up to
		/// retryCountMax times. Each failed attempt is followed by a 200 ms pause, the last one
		/// included, and the last attempt's exception is rethrown. With retryCountMax of zero or
		/// less no attempt is made, and null is returned without an exception.
		/// </summary>
		public DataCarrier ReadDataCarrierStandard(Bll4.Technology technology, Bll4.ReadUnit readUnit, Bll4.ReadFlags readOptions, Bll4.SecureFlags secureOptions, int retryCountMax)
		{
			if (technology == 0)
			{
				throw new ArgumentException("no read technology for reading specified!", "technology");
			}
			if (readUnit == 0)
			{
				throw new ArgumentException("no antenna for reading specified!", "readUnit");
			}
			// A SerialNumberOnly read yields only identification data, so such reads go through
			// ReadDataCarrierSerialNumberOnly instead.
			if ((readOptions & Bll4.ReadFlags.SerialNumberOnly) != 0)
			{
				throw new ArgumentException("'serial number only' not allowed for full ticket read!", "readOption");
			}
			
			Trace.Write("Bll4DataCarrierAccess.ReadDataCarrierStandard() entered", Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);
			DataCarrier dataCarrier = null;

			bool ignoreChipId = (readOptions & Bll4.ReadFlags.SerialNumberOnly) != 0;
			DateTime startTime = DateTime.Now;
			
			Exception origExc = null;
			try
			{
				OnEnterReading(readUnit);
				
				Exception thrownException = null;
				for (int cnt = 0; cnt < retryCountMax; cnt++)
				{
					try
					{
						// Cleared at the start of each attempt, so a success after earlier
						// failures leaves it null and nothing is rethrown.
						thrownException = null;
						
						PhysicalCardDataCollection cardDatas = ReadDataCarrierStandardImpl(technology, readUnit, readOptions, secureOptions);
						dataCarrier = CreateDataCarrier(cardDatas, ignoreChipId);
						break;
					}
					catch (Exception exc)
					{
						// wait before next retry
						Thread.Sleep(200);
						thrownException = exc;
					}
				}

				// Reached after a break on success or when all attempts are used up; a non-null
				// value means every attempt failed.
				if (thrownException != null)
				{
					throw thrownException;
				}
			}
			catch (Exception exc)
			{
				// Kept so the finally block can hand the failure to OnLeaveReading; the bare throw
				// keeps the exception as it was.
				origExc = exc;
				throw;
			}
			finally
			{
				OnLeaveReading(dataCarrier, origExc);
			}

			// Measured from before OnEnterReading, so the time includes hook work and retry
			// pauses; on failure the throw skips this trace.
			TimeSpan dt = DateTime.Now - startTime;
			Trace.Write("### Bll4DataCarrierAccess.ReadDataCarrierStandard() finished - elapsed time is " + dt.TotalMilliseconds.ToString(CultureInfo.InvariantCulture), Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);
			return dataCarrier;
		}

		/// <summary>
		/// Builds the collection in a fixed order: online id first when secure flags are given,
		/// then TorvoZo data, then free space data. A device exception outside the three free space
		/// codes handled below propagates to the caller's retry loop.
		/// </summary>
		private PhysicalCardDataCollection ReadDataCarrierStandardImpl(Bll4.Technology technology, Bll4.ReadUnit readUnit, Bll4.ReadFlags readOptions, Bll4.SecureFlags secureOptions)
		{
			PhysicalCardDataCollection cardDatas = new PhysicalCardDataCollection();
			if (secureOptions != Bll4.SecureFlags.None)
			{
				Bll4.OnlineId onlineId = null;
				// The three branches cover Convenient only, Secure only and both; both bits
				// together request OnlineIdReadFlags.All.
				if (((secureOptions & Bll4.SecureFlags.Convenient) != 0) && ((secureOptions & Bll4.SecureFlags.Secure) == 0))
				{
					onlineId = _bll4Device.ReadOnlineId(readUnit, Bll4.OnlineIdReadFlags.Convenient);
				}
				else if (((secureOptions & Bll4.SecureFlags.Convenient) == 0) && ((secureOptions & Bll4.SecureFlags.Secure) != 0))
				{
					onlineId = _bll4Device.ReadOnlineId(readUnit, Bll4.OnlineIdReadFlags.Secure);
				}
				else if (((secureOptions & Bll4.SecureFlags.Convenient) != 0) && ((secureOptions & Bll4.SecureFlags.Secure) != 0))
				{
					onlineId = _bll4Device.ReadOnlineId(readUnit, Bll4.OnlineIdReadFlags.All);
				}
				if (onlineId != null)
				{
					cardDatas.Add(onlineId);
				}
			}
			if ((technology & Bll4.Technology.TorvoZo) != 0)
			{
				// The first call reads by antenna and flags; its result is handed to the second
				// call, whose output replaces it before being added.
				PhysicalCardDataCollection cd = _bll4Device.ReadTorvoZo(readUnit, readOptions);
				cd = _bll4Device.ReadTorvoZo(cd); // 2nd read to support on card compatibility
				cardDatas.AddRange(cd);
			}
			if ((technology & Bll4.Technology.FreeSpace) != 0)
			{
				// The free space read needs a chip id, serial number and read unit, taken from a
				// directory already read by the TorvoZo step when there is one.
				Bll4.Directory directory = PhysicalCardDataUtils.CardDataListExtractBll4Directory(cardDatas);
				if (directory == null)
				{
					// A directory built from the first layer is used only for addressing and is
					// not added to the collection; a directory read from the device below is
					// added.
					Bll4.Layer layer = PhysicalCardDataUtils.CardDataListExtractFirstBllLayer(cardDatas);
					if (layer != null)
					{
						// SkiTicket detected, but ATR indicates that FreeSpace is also present, but only one antenna has been detected
						directory = new Bll4.Directory(layer.ChipId, layer.SerialNumber, layer.Antenna);
					}
					else 
					{
						directory = _bll4Device.ReadDirectory(readUnit, readOptions);
						cardDatas.Add(directory);
					}
				}

				// Only these three device error codes are swallowed, and the ticket is returned
				// without its free space part. Any other error escapes, and the caller's retry
				// loop repeats the whole read, including the online id and TorvoZo part.
				try
				{
					// Two-step read as with TorvoZo: the first call addresses the card through the
					// directory, and the second call takes that result and returns the collection
					// that is kept.
					PhysicalCardDataCollection cd = _bll4Device.ReadFreeSpace(directory.ChipId, directory.SerialNumber, directory.ReadUnit);
					cd = _bll4Device.ReadFreeSpace(cd);
					cardDatas.AddRange(cd);
				}
				catch (Bll4DeviceException bllExc)
				{
					switch (bllExc.Bll4ErrorCode)
					{
						case Bll4ErrorCode.ProtocolNotSupported:
							// 9F (Protocol not supported): card does not support free space protocol - will be ignored
						case Bll4ErrorCode.LayerNotFound:
							// 8D (Layer not found): card contains directory but no free space data is present - will be ignored
						case Bll4ErrorCode.Timeout:
							// FF (Timeout) - just to make sure ...
							break;
						default:
							throw;
					}
					// re-throwing skipped; ignore exception and return ticket without free space part
				}
			}

			return cardDatas;
		}

		/// <summary>
		/// Follows the same retry, pause, hook and trace sequence as ReadDataCarrierStandard, but
		/// with no technology argument and without the read flag checks.
		/// </summary>
		public DataCarrier ReadDataCarrierSerialNumberOnly(Bll4.ReadUnit readUnit, Bll4.SecureFlags secureOptions, int retryCountMax)
		{
			if (readUnit == 0)
			{
				throw new ArgumentException("no antenna for reading specified!", "readUnit");
			}

			Trace.Write("Bll4DataCarrierAccess.ReadDataCarrierSerialNumberOnly() entered", Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);
			DataCarrier dataCarrier = null;

			DateTime startTime = DateTime.Now;
			
			Exception origExc = null;
			try
			{
				OnEnterReading(readUnit);
				
				Exception thrownException = null;
				for (int cnt = 0; cnt < retryCountMax; cnt++)
				{
					try
					{
						thrownException = null;

						PhysicalCardDataCollection cardDatas = ReadDataCarrierSerialNumberOnlyImpl(readUnit, secureOptions);
						// Passes true so the identification is built with the chip id ignored.
						dataCarrier = CreateDataCarrier(cardDatas, true);
						break;
					}
					catch (Exception exc)
					{
						// wait before next retry
						Thread.Sleep(200);
						thrownException = exc;
					}
				}

				if (thrownException != null)
				{
					throw thrownException;
				}
			}
			catch (Exception exc)
			{
				origExc = exc;
				throw;
			}
			finally
			{
				OnLeaveReading(dataCarrier, origExc);
			}
			
			TimeSpan dt = DateTime.Now - startTime;
			Trace.Write("### Bll4DataCarrierAccess.ReadDataCarrierSerialNumberOnly() finished - elapsed time is " + dt.TotalMilliseconds.ToString(CultureInfo.InvariantCulture), Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);
			return dataCarrier;
		}

		/// <summary>
		/// Without secure flags only a directory is read, with the SerialNumberOnly flag; with any
		/// secure flag only an online id is read. Either way the collection holds exactly one
		/// entry, which CreateDataCarrier uses for identification, position and flags.
		/// </summary>
		private PhysicalCardDataCollection ReadDataCarrierSerialNumberOnlyImpl(Bll4.ReadUnit readUnit, Bll4.SecureFlags secureOptions)
		{
			PhysicalCardDataCollection cardDatas = new PhysicalCardDataCollection();
			if (secureOptions == Bll4.SecureFlags.None)
			{
				Bll4.Directory directory = _bll4Device.ReadDirectory(readUnit, Bll4.ReadFlags.SerialNumberOnly);
				cardDatas.Add(directory);
			}
			else
			{
				// Ors the requested online id flags together instead of picking one of three cases
				// as the standard read does.
				Bll4.OnlineIdReadFlags olid2Options = Bll4.OnlineIdReadFlags.None;
				if ((secureOptions & Bll4.SecureFlags.Convenient) != 0)
				{
					olid2Options |= Bll4.OnlineIdReadFlags.Convenient;
				}
				if ((secureOptions & Bll4.SecureFlags.Secure) != 0)
				{
					olid2Options |= Bll4.OnlineIdReadFlags.Secure;
				}
				Bll4.OnlineId onlineId = _bll4Device.ReadOnlineId(readUnit, olid2Options);
				cardDatas.Add(onlineId);
			}
			return cardDatas;
		}

		/// <summary>
		/// Writes TorvoZo, then Mifare, then free space. The first exception stops the sequence;
		/// parts already written stay on the card.
		/// </summary>
		public void Write(DataCarrier dc, bool verify)
		{
			// The three writes run in fixed order against the same carrier; OnEnterWriting is
			// inside the try, so its exceptions also reach OnLeaveWriting.
			Exception origExc = null;
			try
			{
				OnEnterWriting(dc);

				WriteTorvoZo(dc, verify);
				WriteMifare(dc, verify);
				WriteFreeSpace(dc, verify);
			}
			catch (Exception exc)
			{
				origExc = exc;
				throw;
			}
			finally
			{
				OnLeaveWriting(dc, origExc);
			}
		}

		/// <summary>
		/// Writes only the parts whose technology bit is set; with a technology of 0 only the hooks
		/// run.
		/// </summary>
		public void Write(DataCarrier dc, Bll4.Technology technology, bool verify)
		{
			Exception origExc = null;
			try
			{
				OnEnterWriting(dc);

				// Mifare layers are written under the TorvoZo technology bit; there is no separate
				// Mifare bit.
				if ((technology & Bll4.Technology.TorvoZo) != 0)
				{
					WriteTorvoZo(dc, verify);
					WriteMifare(dc, verify);
				}
				if ((technology & Bll4.Technology.FreeSpace) != 0)
				{
					WriteFreeSpace(dc, verify);
				}
			}
			catch (Exception exc)
			{
				origExc = exc;
				throw;
			}
			finally
			{
				OnLeaveWriting(dc, origExc);
			}
		}
				
		/// <summary>
		/// Same checks and addressing as ExtractBll4Directory, but builds the directory type used
		/// by the free space layer calls.
		/// </summary>
		private static Bll4.FreeSpaceDirectory ExtractFreeSpaceDirectory(DataCarrier dc)
		{
			if (dc == null)
			{
				throw new ArgumentNullException("dc");
			}

			if (dc.Identification == null)
			{
				throw new ArgumentException("identification must not be null");
			}

			if (!(dc.Identification is DataCarrierDescriptor))
			{
				throw new ArgumentException("wrong identification type");
			}
			Bll4.ReadUnit readUnit = ExtractBll4ReadUnit(dc);
			DataCarrierDescriptor dcd = (DataCarrierDescriptor)dc.Identification;
			return new Bll4.FreeSpaceDirectory(dcd.ChipId, dcd.SerialNumber, readUnit);
		}

		/// <summary>
		/// Applies the carrier's free space layer actions in two passes: every Delete and Update
		/// removes its layer by number first, then every Create and Update adds a new layer. Layers
		/// marked Read are skipped. The first device exception ends the method and leaves earlier
		/// passes applied.
		/// </summary>
		private void WriteFreeSpace(DataCarrier dc, bool verify)
		{
			if (dc == null)
			{
				throw new ArgumentNullException("dc");
			}

			Trace.Write("Bll4DataCarrierAccess.WriteFreeSpace() entered", Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);
			DateTime startTime = DateTime.Now;

			Bll4.FreeSpaceDirectory directory = ExtractFreeSpaceDirectory(dc);
			IList<FreeSpaceLayer> fsLayers = dc.RetrieveLayers<FreeSpaceLayer>();
			// first delete (including update) FreeSpace layers
			foreach (FreeSpaceLayer layer in fsLayers)
			{
				// Deleting before creating keeps an Update from finding its old layer still
				// present while the new one is added.
				if ((layer.LayerAction == LayerAction.Delete) || (layer.LayerAction == LayerAction.Update /* update = delete & create */))
				{
					DeleteFreeSpaceLayer(directory, layer.LayerNumber);
				}
			}

			// after deletion, create (including update) FreeSpace layers
			foreach (FreeSpaceLayer layer in fsLayers)
			{
				// New layers get their number from the device; the carrier's LayerNumber is not
				// passed, and the number CreateFreeSpaceLayer returns is not stored.
				if ((layer.LayerAction == LayerAction.Create) || (layer.LayerAction == LayerAction.Update /* update = delete & create */))
				{
					CreateFreeSpaceLayer(directory, layer.DirectoryFlags, layer.ExpiryDate, layer.GetData());
				}
			}

			TimeSpan dt = DateTime.Now - startTime;
			Trace.Write("### Bll4DataCarrierAccess.WriteFreeSpace() finished - elapsed time is " + dt.TotalMilliseconds.ToString(CultureInfo.InvariantCulture), Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);
		}

		public Bll4.FreeSpaceDirectory ReadFreeSpaceDirectory(uint chipId, ulong serialNumber, Bll4.ReadUnit readUnit)
		{
			return _bll4Device.ReadFreeSpaceDirectory(chipId, serialNumber, readUnit);
		}

		public Bll4.FreeSpaceLayer ReadFreeSpaceLayer(Bll4.FreeSpaceDirectory directory, Bll4.FreeSpaceDirectoryEntry directoryEntry)
		{
			return _bll4Device.ReadFreeSpaceLayer(directory, directoryEntry);
		}

		/// <summary>
		/// Writes layer data at a given layer number, unlike CreateFreeSpaceLayer, which lets the
		/// device choose the number.
		/// </summary>
		public void WriteFreeSpaceLayer(Bll4.FreeSpaceDirectory directory, byte directoryFlags, int layerNumber, DateTime? expirationDate, byte[] layerData)
		{
			Trace.Write("Bll4DataCarrierAccess.WriteFreeSpaceLayer() entered", Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);

			_bll4Device.WriteLayer(directory, directoryFlags, layerNumber, expirationDate, layerData);

			Trace.Write("Bll4DataCarrierAccess.WriteFreeSpaceLayer() finished", Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);
		}

		public void DeleteFreeSpaceLayer(Bll4.FreeSpaceDirectory directory, int layerNumber)
		{
			Trace.Write("Bll4DataCarrierAccess.DeleteFreeSpaceLayer() entered", Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);

			_bll4Device.DeleteLayer(directory, layerNumber);

			Trace.Write("Bll4DataCarrierAccess.DeleteFreeSpaceLayer() finished", Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);
		}

		/// <summary>
		/// Returns the layer number the device assigned to the new free space layer.
		/// </summary>
		[SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
		public int CreateFreeSpaceLayer(Bll4.FreeSpaceDirectory directory, byte directoryFlags, DateTime? expirationDate, byte[] layerData)
		{
			Trace.Write("Bll4DataCarrierAccess.CreateFreeSpaceLayer() entered", Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);

			int layerNumber = _bll4Device.CreateLayer(directory, directoryFlags, expirationDate, layerData);

			Trace.Write("Bll4DataCarrierAccess.CreateFreeSpaceLayer() finished", Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);

			return layerNumber;
		}

		/// <summary>
		/// Mifare layers are only ever overwritten in place: each Update writes its data bits to
		/// the same layer number. Create and Delete actions on Mifare layers are ignored here.
		/// </summary>
		private void WriteMifare(DataCarrier dc, bool verify)
		{
			if (dc == null)
			{
				throw new ArgumentNullException("dc");
			}

			Trace.Write("Bll4DataCarrierAccess.WriteMifare() entered", Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);
			DateTime startTime = DateTime.Now;

			Bll4.Directory directory = ExtractBll4Directory(dc);
			IList<MifareLayer> mifareLayers = dc.RetrieveLayers<MifareLayer>();

			foreach (MifareLayer layer in mifareLayers)
			{
				if (layer.LayerAction == LayerAction.Update)
				{
					// The verify argument adds the Verify write flag to each layer write.
					Bll4.WriteFlags writeFlags = Bll4.WriteFlags.None;
					if (verify)
					{
						writeFlags |= Bll4.WriteFlags.Verify;
					}

					WriteTorvoZoLayer(directory, layer.LayerNumber, layer.ApplicationNumber, layer.CompanyNumber, new Bll4.LayerData(layer.DataBits), writeFlags);
				}
			}

			TimeSpan dt = DateTime.Now - startTime;
			Trace.Write("### Bll4DataCarrierAccess.WriteMifare() finished - elapsed time is " + dt.TotalMilliseconds.ToString(CultureInfo.InvariantCulture), Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);
		}

		/// <summary>
		/// Uses the same delete-then-create passes as WriteFreeSpace for RF layers, addressed
		/// through the Bll4 directory. The create pass sends both data bits and variable data bits,
		/// and the device picks the new layer number.
		/// </summary>
		private void WriteTorvoZo(DataCarrier dc, bool verify)
		{
			if (dc == null)
			{
				throw new ArgumentNullException("dc");
			}

			Trace.Write("Bll4DataCarrierAccess.WriteTorvoZo() entered", Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);
			DateTime startTime = DateTime.Now;

			Bll4.Directory directory = ExtractBll4Directory(dc);
			IList<RFLayer> rfLayers = dc.RetrieveLayers<RFLayer>();

			foreach (RFLayer layer in rfLayers)
			{
				if ((layer.LayerAction == LayerAction.Delete) || (layer.LayerAction == LayerAction.Update))
				{
					DeleteTorvoZoLayer(directory, layer.LayerNumber);
				}
			}

			foreach (RFLayer layer in rfLayers)
			{
				if ((layer.LayerAction == LayerAction.Create) || (layer.LayerAction == LayerAction.Update))
				{
					Bll4.WriteFlags writeFlags = Bll4.WriteFlags.None;
					if (verify)
					{
						writeFlags |= Bll4.WriteFlags.Verify;
					}
					// Layers with application number 32 get the on-card compatibility write flag
					// in addition to any Verify flag.
					if (layer.ApplicationNumber == 32)
					{
						writeFlags |= Bll4.WriteFlags.OnCardCompatibility;
					}

					CreateTorvoZoLayer(directory, layer.ApplicationNumber, layer.CompanyNumber, new Bll4.LayerData(layer.DataBits, layer.VariableDataBits), writeFlags);
				}
			}

			TimeSpan dt = DateTime.Now - startTime;
			Trace.Write("### Bll4DataCarrierAccess.WriteTorvoZo() finished - elapsed time is " + dt.TotalMilliseconds.ToString(CultureInfo.InvariantCulture), Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);
		}

		/// <summary>
		/// The first step of the two-step TorvoZo read, addressed by antenna and read flags.
		/// </summary>
		public PhysicalCardDataCollection ReadCardData(Bll4.ReadUnit antenna, Bll4.ReadFlags options)
		{
			return _bll4Device.ReadTorvoZo(antenna, options);
		}

		/// <summary>
		/// The second step, which takes the collection returned by the first step.
		/// </summary>
		public PhysicalCardDataCollection ReadCardData(PhysicalCardDataCollection cardDatas)
		{
			return _bll4Device.ReadTorvoZo(cardDatas);
		}

		/// <summary>
		/// Reads with no read flags, unlike the serial-number-only path, which passes
		/// SerialNumberOnly.
		/// </summary>
		public Bll4.Directory ReadDirectory(Bll4.ReadUnit antenna)
		{
			return _bll4Device.ReadDirectory(antenna, Bll4.ReadFlags.None);
		}

		public Bll4.Layer ReadLayer(Bll4.Directory directory, int layerNumber)
		{
			// The layer number is narrowed to a byte; in the default unchecked context 256 becomes
			// 0 and 300 becomes 44.
			return _bll4Device.ReadLayer(directory, (byte)layerNumber);
		}

		/// <summary>
		/// Writes at a caller-given layer number; WriteMifare uses it to overwrite Mifare layers in
		/// place.
		/// </summary>
		public void WriteTorvoZoLayer(Bll4.Directory directory, int layerNumber, int applicationNumber, int companyNumber, Bll4.LayerData layerData, Bll4.WriteFlags writeFlags)
		{
			Trace.Write("Bll4DataCarrierAccess.WriteTorvoZoLayer() entered", Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);

			_bll4Device.WriteLayer(directory, layerNumber, applicationNumber, companyNumber, layerData, writeFlags);

			Trace.Write("Bll4DataCarrierAccess.WriteTorvoZoLayer() finished", Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);
		}

		public void DeleteTorvoZoLayer(Bll4.Directory directory, int layerNumber)
		{
			Trace.Write("Bll4DataCarrierAccess.DeleteTorvoZoLayer() entered", Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);

			_bll4Device.DeleteLayer(directory, layerNumber);

			Trace.Write("Bll4DataCarrierAccess.DeleteTorvoZoLayer() finished", Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);
		}

		/// <summary>
		/// Returns the device-assigned number of the new layer; WriteTorvoZo discards it.
		/// </summary>
		public int CreateTorvoZoLayer(Bll4.Directory directory, int applicationNumber, int companyNumber, Bll4.LayerData layerData, Bll4.WriteFlags writeFlags)
		{
			Trace.Write("Bll4DataCarrierAccess.CreateTorvoZoLayer() entered", Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);

			int layerNumber = _bll4Device.CreateLayer(directory, applicationNumber, companyNumber, layerData, writeFlags);

			Trace.Write("Bll4DataCarrierAccess.CreateTorvoZoLayer() finished", Diagnostics.TraceLevel.Verbose, Trace.BLL4, Trace.CDL);
			
			return layerNumber;
		}

		#endregion
	}
}
