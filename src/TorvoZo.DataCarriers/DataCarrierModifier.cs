#region Using directives

using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Diagnostics.CodeAnalysis;
using TorvoZo.Common.Identifications;

#endregion

namespace TorvoZo.DataCarriers
{
    ///<summary>
    ///This class is an abstract helper class supporting various methods for modifying a <see cref="DataCarrier"/> instance.
    ///</summary>
    ///<include file="include.xml" path="Comment[@id='SampleDataCarrier.CreateRFLayer.ApplNr32']/*"/>
    ///<seealso cref="DataCarrier"/>
    public class DataCarrierModifier
    {
        ///<summary>
        /// This constructor is only for reasons of subclassing this class to prevent instantiation of the subclass.
        ///</summary>
        protected DataCarrierModifier()
        {
        }
        #region Public methods

        ///<summary>
        ///Creates an <see cref="RFLayer"/> instance to the specified <see cref="DataCarrier"/> instance.
        ///</summary>
        ///<param name="dc">the place where to create the layer; must not be <see langword="null"/></param>
        ///<param name="applicationNumber">application number value of the new RF layer</param>
        ///<param name="companyNumber">company number value of the new RF layer</param>
        ///<param name="fixedData">byte array containing fixed data.; must not be <see langword="null"/> but may contain no data.</param>
        ///<param name="variableData">bit array containing variable date. must not be <see langword="null"/> but may contain no data.</param>
        ///<returns>a fully initialized instance of <see cref="RFLayer"/></returns>
        ///<exception cref="ArgumentNullException">invalid data carrier instance specified</exception>
        ///<remarks>
        ///Each RF layer will be added with layer action 'Create' which has to be executed on writing to a 
        ///data carrier.
        ///</remarks>
        ///<seealso cref="RFLayer"/>
        ///<seealso cref="CreateRFLayer(DataCarrier, int, int, DateTime, bool, BitArray, BitArray, bool)"/>
        public static RFLayer CreateRFLayer (DataCarrier dc, int applicationNumber, int companyNumber, BitArray fixedData, BitArray variableData)
        {
            // Only the data carrier is checked here. Any checks on the bit arrays are left to
            // AddNewRFLayer.
            if (dc == null)
            {
                throw new ArgumentNullException("dc", "specified data carrier instance must not be a null reference!");
            }

            // The layer number is passed as 0, the same value the other create methods use. The
            // new layer is marked Create so that it is written with the carrier.
            RFLayer layer = dc.AddNewRFLayer(LayerAction.Create, 0, applicationNumber, companyNumber, fixedData, variableData);

            return layer;
        }

        ///<overloads>This method has two overloads</overloads>
        ///<summary>
        ///Creates an <see cref="RFLayer"/> instance to the specified <see cref="DataCarrier"/> instance.
        ///</summary>
        ///<param name="dc">the place where to create the layer; must not be <see langword="null"/></param>
        ///<param name="applNr">application number value of the new RF layer</param>
        ///<param name="compNr">company number value of the new RF layer</param>
        ///<param name="expDate">expiration date to set</param>
        ///<param name="invalidated">specifies if card should be invalidate</param>
        ///<param name="fixedData">byte array containing fixed data.; must not be <see langword="null"/> but may contain no data.</param>
        ///<param name="variableData">bit array containing variable date. must not be <see langword="null"/> but may contain no data.</param>
        ///<returns>a fully initialized instance of <see cref="RFLayer"/></returns>
        ///<exception cref="ArgumentNullException">invalid data carrier instance specified</exception>
        public static RFLayer CreateRFLayer(DataCarrier dc, int applNr, int compNr, DateTime expDate, bool invalidated, BitArray fixedData, BitArray variableData)
        {
            // This overload passes false, so the expiry date is always placed ahead of the fixed
            // data rather than written over its first bytes.
            return CreateRFLayer(dc, applNr, compNr, expDate, invalidated, fixedData, variableData, false);
        }
        
        ///<overloads>This method has two overloads</overloads>
        ///<summary>
        ///Creates an <see cref="RFLayer"/> instance to the specified <see cref="DataCarrier"/> instance.
        ///</summary>
        ///<param name="dc">the place where to create the layer; must not be <see langword="null"/></param>
        ///<param name="applNr">application number value of the new RF layer</param>
        ///<param name="compNr">company number value of the new RF layer</param>
        ///<param name="expDate">expiration date to set</param>
        ///<param name="invalidated">specifies if card should be invalidate</param>
        ///<param name="fixedData">byte array containing fixed data.; must not be <see langword="null"/> but may contain no data.</param>
        ///<param name="variableData">bit array containing variable date. must not be <see langword="null"/> but may contain no data.</param>
        ///<param name="dataContainsExpiryDate">when set to TRUE the fixed data contains already an expiration date (256 years OCC or 256 days Standard)</param>
        ///<returns>a fully initialized instance of <see cref="RFLayer"/></returns>
        ///<exception cref="ArgumentNullException">invalid data carrier instance specified</exception>
        ///<include file="include.xml" path="Comment[@id='SampleDataCarrier.CreateRFLayer.ApplNr32']/*"/>
        ///<seealso cref="CreateRFLayer(DataCarrier, int, int, BitArray, BitArray)"/>
        public static RFLayer CreateRFLayer(DataCarrier dc, int applNr, int compNr, DateTime expDate, bool invalidated, BitArray fixedData, BitArray variableData, Boolean dataContainsExpiryDate)
        {
            // All three arguments are checked before the layer is added, so a bad argument leaves
            // the carrier unchanged. An exception thrown later, after line 535, leaves the layer
            // already added.
            if (dc == null)
            {
                throw new ArgumentNullException("dc", "specified data carrier instance must not be a null reference!");
            }

            //check data parameters for null 
            if (fixedData == null)
            {
                throw new ArgumentNullException("fixedData");
            }
            if (variableData == null)
            {
                throw new ArgumentNullException("variableData");
            }

            // The layer is added to the carrier first and filled in afterwards through SetData and
            // SetVariableData, so the returned object is the same one the carrier holds.
            RFLayer layer = dc.AddNewRFLayer(LayerAction.Create, 0, applNr, compNr, expDate, invalidated);

            Byte[] fixedDataByteArray = new byte[0];
            int fixedBitCount = 0;
            // When this flag is set, the fixed data already has room for the expiry date. The date
            // is written over its leading bytes and the bit count stays the same.
            if (dataContainsExpiryDate)
            {
                fixedDataByteArray = DataCarrierHelper.BitArrayToByteArray(fixedData);
                fixedBitCount = fixedData.Length;
                // Application number 32 takes the four-byte OCC date field; every other number
                // takes the two-byte standard field.
                if (applNr == 32)
                {
                    DataCarrierHelper.FillFixDataWithExpirationDateOCC(ref fixedDataByteArray, expDate, invalidated);
                }
                else
                {
                    DataCarrierHelper.FillFixDataWithExpirationDateStandard(ref fixedDataByteArray, expDate, invalidated);
                }
            }
            else
            {
                Byte[] fixedDataByteArrayTemp = DataCarrierHelper.BitArrayToByteArray(fixedData);
                int fixedDataBits = fixedData.Length;
                if (applNr == 32)
                {
                    // Four bytes are reserved ahead of the caller's data for the OCC date, and the
                    // bit count grows by 32. For 20 fixed bits, 3 bytes become 7 bytes and the
                    // count becomes 52 bits.
                    fixedDataByteArray = new byte[4 + fixedDataByteArrayTemp.Length];
                    fixedBitCount = 32 + fixedDataBits;
                    // The date is written while the array is still otherwise empty, and the copy
                    // below starts at byte 4. This only holds if the OCC fill stays inside the
                    // first four bytes.
                    DataCarrierHelper.FillFixDataWithExpirationDateOCC(ref fixedDataByteArray, expDate, invalidated);
                    System.Array.Copy(fixedDataByteArrayTemp, 0, fixedDataByteArray, 4, fixedDataByteArrayTemp.Length);
                }
                else
                {
                    // Two bytes are reserved for the standard date, and the bit count grows by 16.
                    // For 20 fixed bits, 3 bytes become 5 bytes and the count becomes 36 bits.
                    fixedDataByteArray = new byte[2 + fixedDataByteArrayTemp.Length];
                    fixedBitCount = 16 + fixedDataBits;
                    DataCarrierHelper.FillFixDataWithExpirationDateStandard(ref fixedDataByteArray, expDate, invalidated);
                    // The copy starts at byte 2, right after the date field that was filled in
                    // before it.
                    System.Array.Copy(fixedDataByteArrayTemp, 0, fixedDataByteArray, 2, fixedDataByteArrayTemp.Length);
                }
            }
            // The bit count is passed on its own because the byte array is rounded up to whole
            // bytes. For 52 bits, 7 bytes are stored.
            layer.SetData(fixedDataByteArray, fixedBitCount);
            layer.SetVariableData(variableData);

            return layer;
        }

        ///<summary>
        ///Creates a <see cref="FreeSpaceLayer"/> instance to the specified <see cref="DataCarrier"/> instance.
        ///</summary>
        ///<param name="dc"> data carrier where to create the layer; must not be <see langword="null"/></param>
        ///<param name="layerFlags">byte value indicating the layer flags</param>
        ///<param name="directoryFlags">byte value indicating the directory flags</param>
        ///<param name="expiryDate">expiration date for the flexspace layer</param>
        ///<param name="layerData">byte array containing the flexspace layer bytes; must have a maximum size of 40 bytes</param>
        ///<returns>a fully initialized instance of <see cref="FreeSpaceLayer"/></returns>
        ///<exception cref="ArgumentNullException">invalid data carrier instance specified</exception>
        ///<exception cref="ArgumentException"><i>data</i> is larger than 40 bytes</exception>
        ///<remarks>
        ///Creates a <see cref="FreeSpaceLayer"/> instance and adds it into the <see cref="DataCarrier.Layers"/> property
        ///of the specified data carrier. The new layer is added with layer action <see cref="LayerAction.Create"/> which has
        ///to be executed on writing to a data carrier. The value for layer number is fixed to 0, since each card has not more
        ///than one free space layer.
        ///</remarks>
        [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
        public static FreeSpaceLayer CreateFreeSpaceLayer(DataCarrier dc, byte layerFlags, byte directoryFlags, DateTime? expiryDate, byte[] layerData)
        {
            // The 40-byte limit is checked here, before the carrier is touched, so data that is
            // too long never adds a layer.
            if (dc == null)
            {
                throw new ArgumentNullException("dc", "specified data carrier instance must not be a null reference!");
            }
            if (layerData == null)
            {
                // The exception names "data" as the parameter, although the parameter is called
                // layerData.
                throw new ArgumentNullException("data", "specified layer data must not be a null reference!");
            }
            if (layerData.Length > 40)
            {
                throw new ArgumentException("layer data length must not be greater than 40 bytes", "data");
            }

            // Layer number and error code are both 0, and an empty array is passed in the slot
            // before the layer data. A null expiry date is passed through as it is.
            FreeSpaceLayer freeSpaceLayer = dc.AddNewFreeSpaceLayer(LayerAction.Create, 0, 0, layerFlags, directoryFlags, expiryDate, new byte[0], layerData);

            return freeSpaceLayer;
        }

        ///<summary>
        ///Creates a <see cref="FreeSpaceLayer"/> instance to the specified <see cref="DataCarrier"/> instance.
        ///</summary>
        ///<param name="dc"> data carrier where to create the layer; must not be <see langword="null"/></param>
        ///<param name="layerFlags">byte value indicating the layer flags</param>
        ///<param name="directoryFlags">byte value indicating the directory flags</param>
        ///<param name="expiryDate">expiration date for the flexspace layer; must not be <see langword="null"/>;Length of array must be 2 bytes.</param>
        ///<param name="layerData">byte array containing the flexspace layer bytes; must have a maximum size of 40 bytes</param>
        ///<returns>a fully initialized instance of <see cref="FreeSpaceLayer"/></returns>
        ///<exception cref="ArgumentNullException">invalid data carrier instance specified</exception>
        ///<exception cref="ArgumentException"><i>data</i> is larger than 40 bytes</exception>
        ///<remarks>
        ///Creates a <see cref="FreeSpaceLayer"/> instance and adds it into the <see cref="DataCarrier.Layers"/> property
        ///of the specified data carrier. The new layer is added with layer action <see cref="LayerAction.Create"/> which has
        ///to be executed on writing to a data carrier. The value for layer number is fixed to 0, since each card has not more
        ///than one free space layer.
        ///</remarks>
        [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
        [Obsolete("use method 'CreateFreeSpaceLayer()' with DateTime as expiration date instead!")]
        public static FreeSpaceLayer CreateFreeSpaceLayer(DataCarrier dc, byte layerFlags, byte directoryFlags, byte[] expiryDate, byte[] layerData)
        {
            if (dc == null)
            {
                throw new ArgumentNullException("dc", "specified data carrier instance must not be a null reference!");
            }
            // The date must be exactly two bytes. Null and every other length are rejected before
            // the carrier is changed.
            if (expiryDate == null)
            {
                throw new ArgumentNullException("expiryDate", "specified expiry date must not be a null reference!");
            }
            if (expiryDate.Length < 2)
            {
                throw new ArgumentException("expiry date length must not be less than 2 bytes", "expiryDate");
            }
            if (expiryDate.Length > 2)
            {
                throw new ArgumentException("expiry date length must not be greater than 2 bytes", "expiryDate");
            }
            if (layerData == null)
            {
                throw new ArgumentNullException("data", "specified layer data must not be a null reference!");
            }
            if (layerData.Length > 40)
            {
                throw new ArgumentException("layer data length must not be greater than 40 bytes", "data");
            }

            DateTime? dateTime = null;

			// Both bytes are tested. If both bytes are 0, no date is set at all.
			if (expiryDate[0] != 0 || expiryDate[1] != 0)
			{
				dateTime = DataCarrierHelper.CreateFreeSpaceDate(expiryDate);
			}

			// The layer is added with a null date whenever both date bytes are 0.
			FreeSpaceLayer freeSpaceLayer = dc.AddNewFreeSpaceLayer(LayerAction.Create, 0, 0, layerFlags, directoryFlags, dateTime, new byte[0], layerData);

            return freeSpaceLayer;
        }

        ///<summary>
        ///Creates an <see cref="MagnetLayer"/> instance to the specified <see cref="DataCarrier"/> instance.
        ///</summary>
        ///<param name="dc">the place where to create the layer; must not be <see langword="null"/></param>
        ///<param name="trackNumber">the track where to write the data to</param>
        ///<param name="recordingType">the coding type of the magnet layer to define the magnetic properties</param>
        ///<param name="bitDensity">bit density of the magnet layer</param>
        ///<param name="data">byte array of data to write</param>
        ///<returns>a fully initialized instance of <see cref="MagnetLayer"/></returns>
        ///<exception cref="ArgumentNullException">invalid data carrier instance specified</exception>
        public static MagnetLayer CreateMagnetLayer(DataCarrier dc, int trackNumber, MagnetRecordingType recordingType, int bitDensity, byte[] data)
        {
            if (dc == null)
            {
                throw new ArgumentNullException("dc", "specified data carrier instance must not be a null reference!");
            }

			// Unlike the ISO overloads, this one does not check track number, density or data
			// length; the values go to AddNewMagnetLayer as given.
			MagnetLayer magnetLayer = dc.AddNewMagnetLayer(LayerAction.Create, recordingType, trackNumber, bitDensity, data);

			return magnetLayer;
        }

        ///<overloads>This method has two overloads</overloads>
        ///<summary>
        ///Creates an <see cref="MagnetLayer"/> instance to the specified <see cref="DataCarrier"/> instance.
        ///</summary>
        ///<param name="dc">the place where to create the layer; must not be <see langword="null"/></param>
        ///<param name="trackNumber">the track where to write the data to</param>
        ///<param name="data">ISO identification number to write</param>
        ///<returns>a fully initialized instance of <see cref="MagnetLayer"/></returns>
        ///<exception cref="ArgumentNullException">invalid data carrier instance specified</exception>
        public static MagnetLayer CreateIsoMagnetLayer(DataCarrier dc, int trackNumber, string data)
        {
            // The string is turned into ASCII bytes; characters outside ASCII become the encoder's
            // replacement byte. A null string throws in GetBytes before the carrier is checked.
            return CreateIsoMagnetLayer(dc, trackNumber, Encoding.ASCII.GetBytes(data));
        }

        ///<summary>
        ///Creates an <see cref="MagnetLayer"/> instance to the specified <see cref="DataCarrier"/> instance.
        ///</summary>
        ///<param name="dc">the place where to create the layer; must not be <see langword="null"/></param>
        ///<param name="trackNumber">the ISO track specification where to write the <paramref name="data"/></param>
        ///<param name="data">ISO identification number to write</param>
        ///<returns>a fully initialized instance of <see cref="MagnetLayer"/></returns>
        ///<exception cref="ArgumentNullException">invalid data carrier instance specified</exception>
        public static MagnetLayer CreateIsoMagnetLayer(DataCarrier dc, int trackNumber, Byte[] data)
        {
            if (dc == null)
            {
                throw new ArgumentNullException("dc", "specified data carrier instance must not be a null reference!");
            }
            // Only tracks 1 to 3 are accepted, and the data length checks below depend on that.
            if (trackNumber < 1)
            {
                throw new ArgumentOutOfRangeException("trackNumber");
            }
            if (trackNumber > 3)
            {
                throw new ArgumentOutOfRangeException("trackNumber");
            }
            if (trackNumber == 1)
            {
                // A null data array throws a NullReferenceException here, since data is never
                // checked for null.
                if (data.Length > 76)
                {
                    throw new ArgumentException("data exceeds maximum of 76 characters for track 1!", "data");
                }
            }
            else if ( trackNumber == 2 )
            {
                if (data.Length > 37)
                {
                    throw new ArgumentException("data exceeds maximum of 37 characters for track 2!", "data");
                }
            }
            else if (trackNumber == 3)
            {
                // The limits are 76 bytes for track 1, 37 for track 2 and 104 for track 3.
                if (data.Length > 104)
                {
                    throw new ArgumentException("data exceeds maximum of 104 numbers of track 3!", "data");
                }
            }

            // Tracks 1 and 3 are written at density 210 and track 2 at 75.
            int kBPI = 210;
            if (trackNumber == 2)
            {
                kBPI = 75;
            }

            MagnetLayer magnetLayer = dc.AddNewMagnetLayer(LayerAction.Create,
                MagnetRecordingType.ISO, trackNumber, kBPI, data);

			return magnetLayer;
        }

        ///<overloads>This method has two overloads</overloads>
        ///<summary>
        ///Creates an <see cref="BarcodeLayer"/> instance to the specified <see cref="DataCarrier"/> instance.
        ///</summary>
        ///<param name="dc">the place where to create the layer; must not be <see langword="null"/></param>
        ///<param name="barcodeData">string containing barcode data to write</param>
        ///<returns>a fully initialized instance of <see cref="BarcodeLayer"/></returns>
        ///<exception cref="ArgumentNullException">invalid data carrier instance specified</exception>
        public static BarcodeLayer CreateBarcodeLayer(DataCarrier dc, String barcodeData)
        {
            if (dc == null)
            {
                throw new ArgumentNullException("dc", "specified data carrier instance must not be a null reference!");
            }
            if (barcodeData == null)
            {
                throw new ArgumentNullException("barcodeData", "specified layer data must not be a null reference!");
            }

            // Barcodes are always created as Code128 with ASCII bytes, and this overload uses a
            // default BarcodePosition.
            BarcodeLayer barcodeLayer = dc.AddNewBarcodeLayer(LayerAction.Create, BarcodeSymbology.Code128, System.Text.Encoding.ASCII.GetBytes(barcodeData), new BarcodePosition());

            return barcodeLayer;
        }

        ///<overloads>This method has two overloads</overloads>
        ///<summary>
        ///Creates an <see cref="BarcodeLayer"/> instance to the specified <see cref="DataCarrier"/> instance.
        ///</summary>
        ///<param name="dc">the place where to create the layer; must not be <see langword="null"/></param>
        ///<param name="barcodeData">string containing barcode data to write</param>
        ///<param name="writePosition">position of layer on specified data carrier</param>
        ///<returns>a fully initialized instance of <see cref="BarcodeLayer"/></returns>
        ///<exception cref="ArgumentNullException">invalid data carrier instance specified</exception>
        public static BarcodeLayer CreateBarcodeLayer(DataCarrier dc, String barcodeData, BarcodePosition writePosition)
        {
            // If barcodeData is null, GetBytes throws here before the null checks in the overload
            // that takes bytes.
            return DataCarrierModifier.CreateBarcodeLayer(dc, System.Text.Encoding.ASCII.GetBytes(barcodeData), writePosition);
        }

        ///<summary>
        ///Creates an <see cref="BarcodeLayer"/> instance to the specified <see cref="DataCarrier"/> instance.
        ///</summary>
        ///<param name="dc">the place where to create the layer; must not be <see langword="null"/></param>
        ///<param name="barcodeData">byte array containing barcode data to write</param>
        ///<param name="writePosition">position of layer on specified data carrier</param>
        ///<returns>a fully initialized instance of <see cref="BarcodeLayer"/></returns>
        ///<exception cref="ArgumentNullException">invalid data carrier instance specified</exception>
        public static BarcodeLayer CreateBarcodeLayer(DataCarrier dc, Byte[] barcodeData, BarcodePosition writePosition)
        {
            if (dc == null)
            {
                throw new ArgumentNullException("dc", "specified data carrier instance must not be a null reference!");
            }
            if (barcodeData == null)
            {
                throw new ArgumentNullException("barcodeData", "specified layer data must not be a null reference!");
            }

            BarcodeLayer barcodeLayer = dc.AddNewBarcodeLayer(LayerAction.Create, BarcodeSymbology.Code128, barcodeData, writePosition);

			return barcodeLayer;
        }

        ///<summary>
        ///Invalidates the expiration date field (6 Bit) in NEXT G2 Specification identifications
        ///</summary>
        ///<param name="dc">The <see cref="DataCarrier"/> where to invalidate the rfid layer; must not be <see langword="null"/></param>
        ///<param name="layer">the <see cref="RFLayer"/> to invalidate; must not be <see langword="null"/></param>
        ///<returns><see cref="Layer"/> on success; <see langword="null"/> on error</returns>
        ///<exception cref="ArgumentNullException">invalid data carrier or layer instance specified</exception>
        public static Layer InvalidateRFLayer(DataCarrier dc, RFLayer layer)
        {
            if (dc == null)
            {
                throw new ArgumentNullException("dc", "specified data carrier instance must not be a null reference!");
            }
            if (layer == null)
            {
                throw new ArgumentNullException("layer", "specified layer instance must not be a null reference!");
            }

            // make a copy of the specified layer
            RFLayer newRFLayer = (RFLayer)layer.Clone();
            // The bit count is taken from the original layer, so the data keeps its exact length
            // in bits and does not get rounded up to whole bytes.
            int tempNumBits = layer.DataBits.Length;
            // The date is rewritten with the invalidated flag set. The expiry date itself is kept,
            // and only the copy is changed.
            byte[] tempData = layer.GetData();

            // Check application number
            if (layer.ApplicationNumber == 32)
            {
                // The field width is chosen by the application number in the same way as when the
                // layer is created, so that the invalidation lands on the same bytes.
                DataCarrierHelper.FillFixDataWithExpirationDateOCC(ref tempData,
                        newRFLayer.ExpiryDate, true);
            }
            else
            {
                DataCarrierHelper.FillFixDataWithExpirationDateStandard(ref tempData,
                        newRFLayer.ExpiryDate, true);
            }

            // The copy is marked Update below, and the original layer is left unchanged.
            newRFLayer.SetData(tempData, tempNumBits);

            // Change layer file related properties
            newRFLayer.Invalidated = true;
            // Unlike UpdateLayer, this method does not require the source layer to be marked Read.
            newRFLayer.LayerAction = LayerAction.Update;

            // update layer
            dc.Add(newRFLayer);

            return newRFLayer;
        }

        ///<summary>
        ///Flags the specified <paramref name="layer"/> with layer action <see cref="LayerAction.Delete"/>
        ///</summary>
        ///<param name="dc">The <see cref="DataCarrier"/> where to delete the layer; must not be <see langword="null"/></param>
        ///<param name="layer">the <see cref="Layer"/> instance to delete; must not be <see langword="null"/></param>
        ///<returns><see cref="Layer"/> on success; <see langword="null"/> on error</returns>
        ///<exception cref="ArgumentNullException">invalid data carrier or layer instance specified</exception>
        public static Layer DeleteLayer(DataCarrier dc, Layer layer)
        {
            if (dc == null)
            {
                throw new ArgumentNullException("dc", "specified data carrier instance must not be a null reference!");
            }
            if (layer == null)
            {
                throw new ArgumentNullException("layer", "specified layer instance must not be a null reference!");
            }

            // make a copy of the given layer
            Layer newLayer = (Layer)layer.Clone();
            // Only the copy is marked Delete, and the caller's layer keeps its action.
            newLayer.LayerAction = LayerAction.Delete;

            // delete layer
            dc.Add(newLayer);

            return newLayer;
        }

        ///<summary>
        ///Deletets all available layers on specified <see cref="DataCarrier"/>
        ///</summary>
        ///<param name="dc">The <see cref="DataCarrier"/> where to delete all layers on; must not be <see langword="null"/></param>
        ///<exception cref="ArgumentNullException">invalid data carrier specified</exception>
        public static void DeleteAllLayers(DataCarrier dc)
        {
            if (dc == null)
            {
                throw new ArgumentNullException("dc", "specified data carrier instance must not be a null reference!");
            }

            // Only layers marked Read are deleted. Layers that are still waiting to be created or
            // updated are left alone.
            if (dc.Layers.Count > 0)
            {
                // The list is taken before the loop starts, so the Add call inside DeleteLayer
                // cannot change the collection being looped over.
                List<Layer> allLayers = dc.RetrieveLayers(typeof(Layer), LayerAction.Read);
                foreach (Layer layer in allLayers)
                {
                    DeleteLayer(dc, layer);
                }
            }
        }

        ///<summary>
        ///Updates the layer on the <see cref="DataCarrier"/> specified
        ///</summary>
        ///<param name="dc">The <see cref="DataCarrier"/> where to update the layer; must not be <see langword="null"/></param>
        ///<param name="layer">the <see cref="RFLayer"/> instance to update; must not be <see langword="null"/></param>
        ///<param name="newExpiryDate">the new expiration date</param>
        ///<param name="newFixedData">the new fixed data (bit array); must not be <see langword="null"/></param>
        ///<param name="newVariableData">the new variable data (bit array); must not be <see langword="null"/></param>
        ///<returns><see cref="Layer"/> on success; <see langword="null"/> on error</returns>
        ///<exception cref="ArgumentException">invalid layer action within layet specified</exception>
        ///<exception cref="ArgumentNullException">invalid data carrier, layer instance, fixed data or variable data specified</exception>
        [SuppressMessage("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")]
        public static Layer UpdateLayer(DataCarrier dc, RFLayer layer, DateTime newExpiryDate, BitArray newFixedData, BitArray newVariableData)
        {
            if (layer == null)
            {
                throw new ArgumentNullException("layer", "layer instance must not be a null instance!");
            }
            // The layer's current invalidated state is carried over, so this update never changes
            // that state.
            return UpdateLayer(dc, layer, newExpiryDate, layer.Invalidated, newFixedData, newVariableData);
        }

        ///<summary>
        ///Updates the layer on the <see cref="DataCarrier"/> specified
        ///</summary>
        ///<param name="dc">The <see cref="DataCarrier"/> where to update the layer; must not be <see langword="null"/></param>
        ///<param name="layer">the <see cref="RFLayer"/> instance to update; must not be <see langword="null"/></param>
        ///<param name="newExpiryDate">the new expiration date</param>
        ///<param name="newInvalidated">value indicating invalidation state</param>
        ///<param name="newFixedData">the new fixed data (bit array); must not be <see langword="null"/></param>
        ///<param name="newVariableData">the new variable data (bit array); must not be <see langword="null"/></param>
        ///<returns><see cref="Layer"/> on success; <see langword="null"/> on error</returns>
        ///<exception cref="ArgumentException">invalid layer action within layet specified</exception>
        ///<exception cref="ArgumentNullException">invalid data carrier, layer instance, fixed data or variable data specified</exception>
        [SuppressMessage("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")]
        public static Layer UpdateLayer(DataCarrier dc, RFLayer layer, DateTime newExpiryDate, bool newInvalidated, BitArray newFixedData, BitArray newVariableData)
        {
            if (dc == null)
            {
                throw new ArgumentNullException("dc", "data carrier instance must not be a null instance!");
            }
            if (layer == null)
            {
                throw new ArgumentNullException("layer", "layer instance must not be a null instance!");
            }
            if (newFixedData == null)
            {
                throw new ArgumentNullException("newFixedData", "layer data must not be a null instance!");
            }
            if (newVariableData == null)
            {
                throw new ArgumentNullException("newVariableData", "layer data must not be a null instance!");
            }

            // Layer must have read action only
            if (layer.LayerAction != LayerAction.Read)
            {
                throw new ArgumentException("only layer with layer action 'Read' are allowed for modifications!");
            }

            // make a copy of the given layer
            RFLayer newRFLayer = (RFLayer)layer.Clone();
            newRFLayer.LayerAction = LayerAction.Update;
            newRFLayer.ExpiryDate = newExpiryDate;
            newRFLayer.Invalidated = newInvalidated;

            // update data
            int dataLenInByte = (int)Math.Ceiling( newFixedData.Length / (float)8 );
            byte[] tempData = new byte[dataLenInByte];
            // CopyTo packs the bits starting from the low bit of each byte.
            newFixedData.CopyTo(tempData, 0);

            // Check application number
            if (newRFLayer.ApplicationNumber == 32)
            {
                DataCarrierHelper.FillFixDataWithExpirationDateOCC(ref tempData,
                    newExpiryDate, newInvalidated);
            }
            else
            {
                DataCarrierHelper.FillFixDataWithExpirationDateStandard(ref tempData,
                    newExpiryDate, newInvalidated);
            }
            // The bit count is passed here, as in the create and invalidate paths, so padding
            // bits in the last byte are not taken as data.
            newRFLayer.SetData(tempData, newFixedData.Length);
            newRFLayer.SetVariableData(newVariableData);

            // update layer
            dc.Add(newRFLayer);

            return newRFLayer;
        }

        ///<summary>
        ///Updates the <see cref="Layer">layer</see> with the specifies new data.
        ///</summary>
        ///<param name="dc">The <see cref="DataCarrier"/> where to update the layer; must not be <see langword="null"/></param>
        ///<param name="layer">the <see cref="MifareLayer"/> instance to update; must not be <see langword="null"/></param>
        ///<param name="newLayerData">BitArray data to update</param>
        ///<returns><see cref="Layer"/> on success; <see langword="null"/> on error</returns>
        ///<exception cref="ArgumentNullException">invalid data carrier, layer instance or new layer data specified</exception>
        ///<exception cref="ArgumentException">invalid layer action within layet specified</exception>
        ///<seealso cref="Layer.LayerAction"/>
        public static Layer UpdateLayer(DataCarrier dc, MifareLayer layer, BitArray newLayerData)
        {
            if (dc == null)
            {
                throw new ArgumentNullException("dc", "specified data carrier instance must not be a null reference!");
            }
            if (layer == null)
            {
                throw new ArgumentNullException("layer", "specified layer instance must not be a null reference!");
            }
            if (newLayerData == null)
            {
                throw new ArgumentNullException("newLayerData", "specified bit array must not be a null reference!");
            }
            if (layer.LayerAction != LayerAction.Read)
            {
                throw new ArgumentException("Only layer with layer action 'Read' are allowed for modifications!");
            }

            // The number, application and company are taken from the read layer, and only the data
            // is replaced.
            MifareLayer mifareLayer = dc.AddNewMifareLayer(LayerAction.Update,
                layer.LayerNumber, layer.ApplicationNumber, layer.CompanyNumber, newLayerData);

            return mifareLayer;
        }

        ///<summary>
        ///Replaces the expiration date in a <see cref="FreeSpaceLayer">Torvozo FreeSpace Layer</see> 
        ///</summary>
        ///<param name="dc">The <see cref="DataCarrier"/> where to update the FreeSpaceLayer; must not be <see langword="null"/></param>
        ///<param name="layer">the <see cref="FreeSpaceLayer"/> instance to update; must not be <see langword="null"/></param>
        ///<param name="newLayerFlags">new layer flags value to set</param>
        ///<param name="newDirectoryFlags">new directory flags to set</param>
        ///<param name="newExpiryDate">the new expiration date as byte array; must never be <see langword="null"/>. Length of array must be 2 bytes.</param>
        ///<param name="newLayerData">new layer data byte array; must never be <see langword="null"/>. Length of array must be less than 41 bytes.</param>
        ///<returns><see cref="Layer"/> on success; <see langword="null"/> on error</returns>
        ///<exception cref="ArgumentNullException">invalid data carrier, layer instance, expiration date or new layer data specified</exception>
        ///<exception cref="ArgumentException">invalid layer action within layet specified</exception>
        ///<seealso cref="Layer.LayerAction"/>
        [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
        [Obsolete("use method 'DataCarrierModifier.UpdateLayer(...) with DateTime as expiration date instead!")]
        public static Layer UpdateLayer(DataCarrier dc, FreeSpaceLayer layer, byte newLayerFlags, byte newDirectoryFlags, byte[] newExpiryDate, byte[] newLayerData)
        {
            if (dc == null)
            {
                throw new ArgumentNullException("dc", "specified data carrier instance must not be a null reference!");
            }
            if (layer == null)
            {
                throw new ArgumentNullException("layer", "specified layer instance must not be a null reference!");
            }
            if (newExpiryDate == null)
            {
                throw new ArgumentNullException("newExpiryDate", "specified expiry date must not be a null reference!");
            }
            if (newExpiryDate.Length < 2)
            {
                throw new ArgumentException("expiry date length must not be less than 2 bytes", "newExpiryDate");
            }
            if (newExpiryDate.Length > 2)
            {
                throw new ArgumentException("expiry date length must not be greater than 2 bytes", "newExpiryDate");
            }
            if (newLayerData == null)
            {
                throw new ArgumentNullException("newData", "specified layer data must not be a null reference!");
            }
            if (newLayerData.Length > 40)
            {
                throw new ArgumentException("layer data length must not be greater than 40 bytes", "newData");
            }
            if (layer.LayerAction != LayerAction.Read)
            {
                throw new ArgumentException("only layer with layer action 'Read' are allowed for modifications!");
            }

            DateTime? dateTime = null;

            // As in create, both bytes are tested. If both bytes are 0, the date
            // becomes null.
            if (newExpiryDate[0] != 0 || newExpiryDate[1] != 0)
            {
                dateTime = DataCarrierHelper.CreateFreeSpaceDate(newExpiryDate);
            }

            FreeSpaceLayer freeSpaceLayer;
            // The layer number and error code are carried over from the read layer, so the update
            // replaces that layer.
            freeSpaceLayer = dc.AddNewFreeSpaceLayer( LayerAction.Update,
				layer.LayerNumber, layer.ErrorCode, newLayerFlags, newDirectoryFlags, dateTime, new byte[0], newLayerData);

            return freeSpaceLayer;
        }

        ///<summary>
        ///Replaces the expiration date in a <see cref="FreeSpaceLayer">Torvozo FreeSpace Layer</see> 
        ///</summary>
        ///<param name="dc">The <see cref="DataCarrier"/> where to update the FreeSpaceLayer; must not be <see langword="null"/></param>
        ///<param name="layer">the <see cref="FreeSpaceLayer"/> instance to update; must not be <see langword="null"/></param>
        ///<param name="newLayerFlags">new layer flags value to set</param>
        ///<param name="newDirectoryFlags">new directory flags to set</param>
        ///<param name="newExpiryDate">the new expiration date</param>
        ///<param name="newLayerData">new layer data byte array; must never be <see langword="null"/>. Length of array must be less than 41 bytes.</param>
        ///<returns><see cref="Layer"/> on success; <see langword="null"/> on error</returns>
        ///<exception cref="ArgumentNullException">invalid data carrier, layer instance or new layer data specified</exception>
        ///<exception cref="ArgumentException">invalid layer action within layet specified</exception>
        ///<seealso cref="Layer.LayerAction"/>
        [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
        public static Layer UpdateLayer (DataCarrier dc, FreeSpaceLayer layer, byte newLayerFlags, byte newDirectoryFlags, DateTime? newExpiryDate, byte[] newLayerData)
        {
            if (dc == null)
            {
                throw new ArgumentNullException("dc", "specified data carrier instance must not be a null reference!");
            }
            if (layer == null)
            {
                throw new ArgumentNullException("layer", "specified layer instance must not be a null reference!");
            }
            if (newLayerData == null)
            {
                throw new ArgumentNullException("newLayerData", "specified layer data must not be a null reference!");
            }
            if (newLayerData.Length > 40)
            {
                throw new ArgumentException("layer data length must not be greater than 40 bytes", "newLayerData");
            }
            if (layer.LayerAction != LayerAction.Read)
            {
                throw new ArgumentException("only layer with layer action 'Read' are allowed for modifications!");
            }

            FreeSpaceLayer freeSpaceLayer;
            // A null new expiry date is passed through as it is.
            freeSpaceLayer = dc.AddNewFreeSpaceLayer(LayerAction.Update,
                layer.LayerNumber, layer.ErrorCode, newLayerFlags, newDirectoryFlags, newExpiryDate, new byte[0], newLayerData);

            return freeSpaceLayer;
        }

        ///<summary>
        ///Replaces the expiration date in a <see cref="FreeSpaceLayer">Torvozo FreeSpace Layer</see> 
        ///</summary>
        ///<param name="dc">The <see cref="DataCarrier"/> where to update the FreeSpaceLayer; must not be <see langword="null"/></param>
        ///<param name="layer">the <see cref="FreeSpaceLayer"/> instance to update; must not be <see langword="null"/></param>
        ///<param name="newLayerFlags">new layer flags value to set</param>
        ///<param name="newDirectoryFlags">new directory flags to set</param>
        ///<param name="newExpiryDate">the new expiration date as byte array; must never be <see langword="null"/>. Length of array must be 2 bytes.</param>
        ///<param name="newLayerData">new layer data byte array; must never be <see langword="null"/>. Length of array must be less than 41 bytes.</param>
        ///<returns><see cref="Layer"/> on success; <see langword="null"/> on error</returns>
        ///<exception cref="ArgumentNullException">invalid data carrier, layer instance, expiration date or new layer data specified</exception>
        ///<exception cref="ArgumentException">invalid layer action within layet specified</exception>
        ///<seealso cref="Layer.LayerAction"/>
        [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
        [Obsolete("use method 'DataCarrierModifier.UpdateLayer(...) instead!")]
        public static Layer UpdateFreeSpaceLayer(DataCarrier dc, FreeSpaceLayer layer, byte newLayerFlags, byte newDirectoryFlags, byte[] newExpiryDate, byte[] newLayerData)
        {
            // This call goes to the obsolete byte-array UpdateLayer, so it keeps all of that
            // method's checks.
            return DataCarrierModifier.UpdateLayer(dc, layer, newLayerFlags, newDirectoryFlags, newExpiryDate, newLayerData);
        }

        ///<summary>
        ///Replaces byte array data for the specified <see cref="MagnetLayer">MagnetLayer</see> instance.
        ///</summary>
        ///<param name="dc">The <see cref="DataCarrier"/> where to update the MagnetLayer; must not be <see langword="null"/></param>
        ///<param name="layer">the <see cref="MagnetLayer"/> instance to update; must not be <see langword="null"/></param>
        ///<param name="newData">new layer data byte array; must never be <see langword="null"/>.</param>
        ///<returns><see cref="Layer"/> on success; <see langword="null"/> on error</returns>
        ///<exception cref="ArgumentNullException">invalid data carrier, layer instance or new data specified</exception>
        ///<exception cref="ArgumentException">invalid new data length specified</exception>
        ///<exception cref="ArgumentException">invalid layer action within layet specified</exception>
        ///<seealso cref="Layer.LayerAction"/>
        public static Layer UpdateMagnetLayer(DataCarrier dc, MagnetLayer layer, byte[] newData)
        {
            if (dc == null)
            {
                throw new ArgumentNullException("dc", "specified data carrier instance must not be a null reference!");
            }
            if (layer == null)
            {
                throw new ArgumentNullException("layer", "specified layer instance must not be a null reference!");
            }
            // Unlike the other update methods, the layer action is checked before the data, so a
            // layer that is not Read fails first even when the data is null.
            if (layer.LayerAction != LayerAction.Read)
            {
                throw new ArgumentException("only layer with layer action 'Read' are allowed for modifications!");
            }
            if (newData == null)
            {
                throw new ArgumentNullException("newData", "specified layer data must not be a null reference!");
            }
            // Empty data is rejected here but not when a magnet layer is created.
            if (newData.Length == 0)
            {
                throw new ArgumentException("layer data length must be greater than 0 bytes", "newData");
            }

            // The coding type, track and density are kept from the read layer, and only the data
            // changes.
            MagnetLayer magnetLayer = dc.AddNewMagnetLayer(LayerAction.Update,
                layer.CodingType, layer.TrackNumber, layer.BitDensity, newData);

            return magnetLayer;
        }

        ///<summary>
        ///Revert the layer action for specified layer to <see cref="LayerAction.Unspecified"/> and thus preventing layer from 
        ///being processed.
        ///</summary>
        ///<param name="dc">The <see cref="DataCarrier"/> where to invalidate the rfid layer; must not be <see langword="null"/></param>
        ///<param name="layer">the <see cref="Layer"/> to to operate with; must not be <see langword="null"/></param>
        ///<returns><see cref="Layer"/> on success; <see langword="null"/> on error</returns>
        ///<exception cref="ArgumentNullException">invalid data carrier or layer specified</exception>
        public static Layer RevertLayerAction (DataCarrier dc, Layer layer)
        {
            if (dc == null)
            {
                throw new ArgumentNullException("dc", "specified data carrier instance must not be a null reference!");
            }
            if (layer == null)
            {
                throw new ArgumentNullException("layer", "specified data carrier instance must not be a null reference!");
            }

            // This changes the caller's layer itself, with no copy and no Add. The carrier sees
            // the change only if it holds this same instance.
            layer.LayerAction = LayerAction.Unspecified;

            return layer;
        }

        ///<summary>
        ///Checks if the specified <paramref name="dataCarrier">data carrier.</paramref> has pending updates (<see cref="LayerAction.Create"/>, <see cref="LayerAction.Delete"/>, <see cref="LayerAction.Update"/>)
        ///</summary>
        ///<param name="dataCarrier">The data carrier to check</param>
        ///<returns><see langword="true"/> if the data carrier has pending updates; <see langword="false"/> if not</returns>
        ///<exception cref="ArgumentNullException">invalid data carrier specified</exception>
        [Obsolete("use mehod 'DataCarrier.HasPendingLayerUpdates()' instead!")]
        public static bool HasPendingLayerUpdates(DataCarrier dataCarrier)
        {
            if (dataCarrier == null)
            {
                throw new ArgumentNullException("dataCarrier");
            }

            bool pendingUpdates = false;
            foreach (TorvoZo.DataCarriers.Layer layer in dataCarrier.Layers)
            {
                // Unspecified counts as not pending, so a layer reverted with RevertLayerAction
                // drops out of this check.
                if ((layer.LayerAction != LayerAction.Read) && (layer.LayerAction != LayerAction.Unspecified))
                {
                    pendingUpdates = true;
                    break;
                }
            }
            return pendingUpdates;
        }
        #endregion
    }
}
