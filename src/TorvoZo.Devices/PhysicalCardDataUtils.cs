using System;

namespace TorvoZo.Devices
{
	/// <summary>
	/// contains static methods to simplify working with a collection of physical card datas (e.g. from DataCarrier).
	/// </summary>
	public sealed class PhysicalCardDataUtils
		{
		/// <summary>
		/// Static helpers only; no instances.
		/// </summary>
		private PhysicalCardDataUtils() {}

		/// <summary>
		/// returns true if the list contains an object of type Bll4OnlineId, which can be an IStorageTag.
		/// </summary>
		/// <param name="cardDatas"></param>
		/// <returns></returns>
		public static bool CardDataListContainsBllOnlineId(PhysicalCardDataCollection cardDatas)
			{
			return CardDataListContainsType(cardDatas, typeof(Bll4.OnlineId));
			}

		/// <summary>
		/// returns true if the list contains an object of type Bll4.Directory, which can be an IStorageTag.
		/// </summary>
		/// <param name="cardDatas"></param>
		/// <returns></returns>
		public static bool CardDataListContainsBllDirectory(PhysicalCardDataCollection cardDatas)
			{
			return CardDataListContainsType(cardDatas, typeof(Bll4.Directory));
			}

		/// <summary>
		/// returns true if the list contains an object of type Bll4.Layer, which can be an IStorageTag.
		/// </summary>
		/// <param name="cardDatas"></param>
		/// <returns></returns>
		public static bool CardDataListContainsBllLayer(PhysicalCardDataCollection cardDatas)
			{
			return CardDataListContainsType(cardDatas, typeof(Bll4.Layer));
			}

		/// <summary>
		/// returns true if the list contains an object of type type, which can be an IStorageTag.
		/// </summary>
		/// <param name="cardDatas"></param>
		/// <param name="type"></param>
		/// <returns></returns>
		public static bool CardDataListContainsType(PhysicalCardDataCollection cardDatas, Type type)
			{
			bool itsInIt = false;
			foreach (PhysicalCardData nextTag in cardDatas)
				{
				// IsAssignableFrom also matches derived types. A null list throws
				// NullReferenceException at the foreach.
				if (type.IsAssignableFrom(nextTag.GetType()))
					{
					itsInIt = true;
					break;
					}
				}
			return itsInIt;
			}

		/// <summary>
		/// static method to extract the first BLL4 OnlineId from a list of card datas. The OnlineId in BLL4 is
		/// a constellation of [sstttttt][bbbbbbb][ll] where s is SectorId, t is Timestamp, b is board ORTS-Id and l
		/// is Layer number.
		/// </summary>
		/// <param name="cardDatas">a string of tags from the card</param>
		/// <returns>the Bll4 object, or null if not found</returns>
		public static Bll4.OnlineId CardDataListExtractBll4OnlineId(PhysicalCardDataCollection cardDatas)
			{
			Bll4.OnlineId oid = null;
			foreach (PhysicalCardData tag in cardDatas)
				{
				// "as" also matches derived types and skips null entries; the first match wins and
				// later ones are ignored.
				oid = tag as Bll4.OnlineId;
				if (oid != null)
					{
					break;
					}
				}
			// Null for an empty list or when nothing matches.
			return oid;
			}

		/// <summary>
		/// static method to get the Bll4.Directory  protocol constellation from the list of carddata objects.
		/// <para>CardData object list are used by the DataCarrier pass through, when it is part of ticket applications.</para>
		/// </summary>
		/// <param name="cardDatas"></param>
		/// <returns>the directory or null if not found</returns>
		public static Bll4.Directory CardDataListExtractBll4Directory(PhysicalCardDataCollection cardDatas)
			{
			Bll4.Directory dir = null;
			foreach (PhysicalCardData tag in cardDatas)
				{
				dir = tag as Bll4.Directory;
				if (dir != null)
					{
					break;
					}
				}
			return dir;
			}

		/// <summary>
		/// static method to get the Bll4.FreeSpaceDirectory protocol constellation from the list of carddata objects.
		/// </summary>
		/// <param name="cardDatas"></param>
		/// <returns>the freespacedirectory or null if not found</returns>
		public static Bll4.FreeSpaceDirectory CardDataListExtractFreeSpaceDirectory(PhysicalCardDataCollection cardDatas)
			{
			Bll4.FreeSpaceDirectory freeSpacedir = null;
			Bll4.FreeSpaceDirectory freeSpacedirTag = null;
			foreach (PhysicalCardData tag in cardDatas)
				{
				freeSpacedirTag = tag as Bll4.FreeSpaceDirectory;
				if (freeSpacedirTag != null)
					{
					// Same rule as the other extractors: the first match, or null.
					freeSpacedir = freeSpacedirTag;
					break;
					}
				}
			return freeSpacedir;
			}

		/// <summary>
		/// static method to get the first Bll4.Layer protocol constellation from the list of carddata objects.
		/// </summary>
		/// <param name="cardDatas"></param>
		/// <returns>the first layer, or null if not found</returns>
		public static Bll4.Layer CardDataListExtractFirstBllLayer(PhysicalCardDataCollection cardDatas)
			{
			Bll4.Layer layer = null;
			foreach (PhysicalCardData tag in cardDatas)
				{
				layer = tag as Bll4.Layer;
				if (layer != null)
					{
					break;
					}
				}
			return layer;
			}

		}
	}
