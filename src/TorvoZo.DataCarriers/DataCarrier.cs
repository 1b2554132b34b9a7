/*
 * Models a ticket or chip as an identification, a read/write position, optional card flags, a
 * transaction counter, a free user object and an ordered list of layers (RF, free-space, Mifare,
 * magnet stripe, barcode). The constructors infer or take the read position, and the copy
 * constructor gives deep copies, cloning flags, identification, each layer and any cloneable user
 * object. Callers build the layer list through the AddNew… helpers, which construct a layer and
 * pass it through Add so duplicates are skipped. They then query it with the Contains…,
 * RetrieveLayers and HasPendingLayerUpdates methods before a read or write. The Xml property
 * renders the whole carrier as one compact XML element for display or logging.
 */
#region Using Directives
using System;
using System.Text;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Xml.Serialization;
using System.Xml;
using TorvoZo.Common;
using TorvoZo.Common.Identifications;
#endregion

namespace TorvoZo.DataCarriers {
    /// <summary>
    /// Implementation of the TorvoZo generic data carrier (see system description!)
    /// </summary>
    [Serializable()]
    public class DataCarrier : ICloneable
    {
        #region Member Variables
        // chip data (card flags) and serial number
        private Identification _identification = IdentificationHelper.CreateEmptyRFIDTicketIdentification();

        // transaction counter
        private UInt64 _transactionCounter = 0;

        // flags
        private CardFlags _chipFlags = null;

        // the layers (RF layers, mag stripe layers, barcodes...)
        private XmlSerializableCollection<Layer> _layers = new XmlSerializableCollection<Layer>();

        // position where data must be writen/read
        private DataCarrierReadWritePosition _readPosition = DataCarrierReadWritePosition.InternalAntenna;

        // software defined container for any kind of object...
        private object _tag = null;
        #endregion

        #region Constructors and Destructor
        /// <summary>
        /// Creation of empty data carrier instance
        /// </summary>
        public DataCarrier() { /* empty implementation */ }

        /// <summary>
        /// Initializes a new instance of the <see cref="DataCarrier"/> class.
        /// </summary>
        /// <param name="identification">The identification.</param>
        public DataCarrier(Identification identification) {
            // input validation
            if (identification == null)
                throw new ArgumentNullException("identification");
            // Only barcode and magnet identifications change the position; descriptor, RFID and
            // any other identification type all end up on the internal antenna. For example a
            // MagnetTicketIdentification gives MagnetReader, while an unknown subclass gives
            // InternalAntenna.
            if (identification is BarcodeTicketIdentification)
                _readPosition = DataCarrierReadWritePosition.BarcodeScanner;
            else if (identification is MagnetTicketIdentification)
                _readPosition = DataCarrierReadWritePosition.MagnetReader;
            else if (identification is DataCarrierDescriptor)
                _readPosition = DataCarrierReadWritePosition.InternalAntenna;
            else if (identification is RfidTicketIdentification)
                _readPosition = DataCarrierReadWritePosition.InternalAntenna;
            else
                _readPosition = DataCarrierReadWritePosition.InternalAntenna;

            // Assigned only after validation, so a null argument leaves no partly built instance
            // behind.
            _identification = identification;
        }

        public DataCarrier(Identification identification, DataCarrierReadWritePosition readPosition) {
            // input validation
            if (identification == null)
                throw new ArgumentNullException("identification");

            // Unlike the one-argument constructor, the position is taken as given and not inferred
            // from the identification type; card flags stay null.
            _identification = identification;
            _readPosition = readPosition;
        }

        public DataCarrier(Identification identification, DataCarrierReadWritePosition readPosition, CardFlags cardFlags) {
            // input validation
            if (identification == null)
                throw new ArgumentNullException("identification");

            // Card flags are stored by reference, not cloned, so later changes by the caller show
            // through here.
            _identification = identification;
            _readPosition = readPosition;
            _chipFlags = cardFlags;
        }

        public DataCarrier(Identification identification, CardFlags cardFlags) {
            // input validation
            if (identification == null)
                throw new ArgumentNullException("identification");

            // The read position is not inferred here, so it keeps the field default
            // InternalAntenna even for a barcode or magnet identification.
            _identification = identification;
            _chipFlags = cardFlags;
        }

        /// <summary>
        /// Deep copy used by both Clone methods; the copy's layer list is a fresh collection, so
        /// adding or removing layers on one carrier never affects the other. The transaction
        /// counter and read position are plain values and are copied directly.
        /// </summary>
        public DataCarrier(DataCarrier obj) {
            // validate input object
            if (obj == null)
                throw new ArgumentNullException("obj", "The specified 'data carrier' instance must not be a null reference!");
            
            // copy all member variables
            _transactionCounter = obj._transactionCounter;
            // The source's card flags, user object and identification are each checked for null
            // before cloning, so a null simply stays at this instance's default.
            _readPosition = obj._readPosition;
            if(obj._chipFlags != null)
                _chipFlags = (CardFlags)obj._chipFlags.Clone();
            
            // A user object that is not ICloneable is shared by reference between original and
            // copy.
            if(obj._tag != null && obj._tag is ICloneable)
                _tag = ((ICloneable)obj._tag).Clone();
            else
                _tag = obj._tag;

            // If the source identification is null, the copy keeps its default empty RFID
            // identification instead of becoming null.
            if(obj._identification != null)
                _identification = (Identification)obj._identification.Clone();

            // Each layer is cloned in the source's order, so indexes used with GetLayer and
            // RemoveAt match between original and copy.
            foreach (Layer layer in obj._layers) {
                _layers.Add((Layer)layer.Clone());
            }
        }
        #endregion

        #region Object Implementation
        /// <summary>
        /// create an exact copy of this instance
        /// </summary>
        public DataCarrier Clone() {
            // Returns the strongly typed deep copy, so callers need no cast.
            return new DataCarrier(this);
        }

        #region ICloneable Members

        /// <summary>
        /// Gives ICloneable callers the same deep copy as the public Clone, typed as object.
        /// </summary>
        object ICloneable.Clone() {
            return new DataCarrier(this);
        }
        #endregion
        #endregion

        #region Properties
        /// <summary>
        /// software defined container for any kind of object
        /// </summary>
        [XmlIgnore()]
        public object UserData {
            // Not written by the Xml property either, so it never appears in the XML output.
            get { return _tag; }
            set { _tag = value; }
        }

        /// <summary>
        /// Exposes the live collection: edits through it bypass the duplicate check in Add.
        /// </summary>
        [SuppressMessage("Microsoft.Design", "CA1002:DoNotExposeGenericLists")]
        [SuppressMessage("Microsoft.Usage", "CA2227:CollectionPropertiesShouldBeReadOnly")]
        public XmlSerializableCollection<Layer> LayerList {
            get { return _layers; }
            // Null is rejected so every layer method can enumerate _layers without a null check; a
            // new value replaces the whole list.
            set { if ((object)value == null) throw new ArgumentNullException("value");
                _layers = value; }
        }

        /// <summary>
        /// Data carrier identification (chip ID or barcode value)
        /// </summary>
        public Identification Identification {
            get { return _identification; }
            // Null is refused because ToString and the Xml property call ToString on this field
            // without a check.
            set { if(value == null) throw new ArgumentNullException("value");
                _identification = value; }
        }

        /// <summary>
        /// Data carrier reader type e.g. internal antenna, magnet stripe, powerTag...
        /// </summary>
        public DataCarrierReadWritePosition ReadPosition {
            // Nothing keeps this in step with the identification type once it is set.
            get { return _readPosition; }
            set { _readPosition = value; }
        }

        public CardFlags CardFlags {
            // May be null; the Xml property then writes no card-flag content.
            get { return _chipFlags; }
            set { _chipFlags = value; }
        }

        #region Layer Handling
        /// <summary>
        /// A layer already in the list, by the collection's own Contains test, is silently ignored,
        /// so calling Add twice with the same layer keeps one entry.
        /// </summary>
        public void Add(Layer layer) {
            // input validation
            if (layer == null)
                throw new ArgumentNullException("layer");

            // add layer to list if it does not contain the specified one already
            if (!_layers.Contains(layer))
                _layers.Add(layer);
        }
        
        /// <summary>
        /// Removing a layer that is not in the list is a no-op, not an error.
        /// </summary>
        public void Remove(Layer layer) {
            // input validation
            if (layer == null)
                throw new ArgumentNullException("layer");

            // remove layer from list
            if(_layers.Contains(layer))
                _layers.Remove(layer);
        }

        /// <summary>
        /// The index goes straight to the collection, with no range check here.
        /// </summary>
        public void RemoveAt(int index) {
            _layers.RemoveAt(index);
        }

        /// <summary>
        /// Read-only typed view of the same collection, not a copy; changes made through it act on
        /// this carrier's layers.
        /// </summary>
        public ICollection<Layer> Layers { get { return _layers; } }

        /// <summary>
        /// The index goes straight to the collection indexer.
        /// </summary>
        public Layer GetLayer(int index) {
            return _layers[index];
        }

        /// <summary>
        /// Only RFLayer or a subclass of it counts here; free-space and Mifare layers do not.
        /// </summary>
        public bool ContainsTorvoZoLayer() {
            bool containsTorvozoLayer = false;

            foreach (Layer layer in _layers) {
                if (layer is RFLayer) {
                    containsTorvozoLayer = true;
                    break;
                }
            }

            return containsTorvozoLayer;
        }

        /// <summary>
        /// Wider than ContainsTorvoZoLayer: any RF, free-space or Mifare layer makes this true.
        /// </summary>
        public bool ContainsRfidLayer() {
            bool containsRfidLayer = false;

            foreach (Layer layer in _layers) {
                if (layer is RFLayer ||
                        layer is FreeSpaceLayer || 
                        layer is MifareLayer) {
                    containsRfidLayer = true;
                    break;
                }
            }

            return containsRfidLayer;
        }

        /// <summary>
        /// Stops at the first match; an empty list yields false, as with all the Contains… checks.
        /// </summary>
        public bool ContainsFreeSpaceLayer() {
            bool containsFreeSpaceLayer = false;

            foreach (Layer layer in _layers) {
                if (layer is FreeSpaceLayer) {
                    containsFreeSpaceLayer = true;
                    break;
                }
            }

            return containsFreeSpaceLayer;
        }

        /// <summary>
        /// The is test also matches subclasses of MifareLayer.
        /// </summary>
        public bool ContainsMifareLayer() {
            bool containsMifareLayer = false;

            foreach (Layer layer in _layers) {
                if (layer is MifareLayer) {
                    containsMifareLayer = true;
                    break;
                }
            }

            return containsMifareLayer;
        }

        /// <summary>
        /// True as soon as one magnet stripe layer is found.
        /// </summary>
        public bool ContainsMagnetLayer() {
            bool containsMagnetLayer = false;

            foreach (Layer layer in _layers) {
                if (layer is MagnetLayer) {
                    containsMagnetLayer = true;
                    break;
                }
            }

            return containsMagnetLayer;
        }

        /// <summary>
        /// True as soon as one barcode layer is found.
        /// </summary>
        public bool ContainsBarcodeLayer() {
            bool containsBarcodeLayer = false;

            foreach (Layer layer in _layers) {
                if (layer is BarcodeLayer) {
                    containsBarcodeLayer = true;
                    break;
                }
            }

            return containsBarcodeLayer;
        }

        // AddNewLayer methods
        public BarcodeLayer AddNewBarcodeLayer(LayerAction layerAction, BarcodeSymbology symbology, byte[] data, BarcodePosition writePosition) {
            // input validation
            if (data == null)
                throw new ArgumentNullException("data");

            // The layer is built before being added, and the same instance is returned, so the
            // caller can keep editing it after it is in the list.
            BarcodeLayer newLayer = new BarcodeLayer(layerAction, symbology, data, writePosition);

            Add(newLayer);

            return newLayer;
        }

        public BarcodeLayer AddNewBarcodeLayer(LayerAction layerAction, BarcodeSymbology symbology, Int32 xPos, Int32 yPos, Int32 height, BarcodeDirection direction, TicketSide ticketSide, String barcodeData) {
            // A null string raises ArgumentException, not ArgumentNullException as in the overload
            // above.
            if (barcodeData == null)
                throw new ArgumentException("barcode data must not be null", "barcodeData");

            // Encoding.ASCII turns each non-ASCII character into '?', so for example "AÄ" is
            // stored as the two bytes of "A?".
            BarcodeLayer newLayer = new BarcodeLayer(layerAction, symbology, xPos, yPos, height, direction, ticketSide, 0, Encoding.ASCII.GetBytes(barcodeData));

            Add(newLayer);

            return newLayer;
        }

        /// <summary>
        /// Unlike the barcode overloads, data is not checked here; any validation is left to the
        /// MagnetLayer constructor.
        /// </summary>
        public MagnetLayer AddNewMagnetLayer(LayerAction layerAction, MagnetRecordingType recordingType, int trackNumber, int bitDensity, byte[] data) {
            MagnetLayer newLayer = new MagnetLayer(layerAction, trackNumber, recordingType, bitDensity, data);

            Add(newLayer);

            return newLayer;
        }

        [Obsolete("Do not use any more!")]
        public RFLayer AddNewRFLayer(LayerAction layerAction, Int32 layerNumber, Int32 applicationNumber, Int32 companyNumber, DateTime expiryDate, bool invalidated) {
            // Builds an RF layer with no fixed or variable bit data; kept only for older callers.
            RFLayer newLayer = new RFLayer(layerAction, layerNumber, applicationNumber, companyNumber, expiryDate, invalidated);

            Add(newLayer);

            return newLayer;
        }

        public RFLayer AddNewRFLayer(LayerAction layerAction, Int32 layerNumber, Int32 applicationNumber, Int32 companyNumber, DateTime expiryDate, BitArray fixedData, BitArray variableData, bool dataContainsExpiryDate) {
            // The bit arrays are passed as given, so the new layer holds the caller's BitArray
            // instances.
            RFLayer newLayer = new RFLayer(layerAction, layerNumber, applicationNumber, companyNumber, expiryDate, fixedData, variableData, dataContainsExpiryDate);

            Add(newLayer);

            return newLayer;
        }

        public RFLayer AddNewRFLayer(LayerAction layerAction, Int32 layerNumber, Int32 applicationNumber, Int32 companyNumber, DateTime expiryDate, Byte[] fixedData, Byte[] variableData, bool dataContainsExpiryDate) {
            // new BitArray(byte[]) gives eight bits per byte, so 2 bytes become a 16-bit layer
            // with no trimming; a null array throws while building the BitArray.
            RFLayer newLayer = new RFLayer(layerAction, layerNumber, applicationNumber, companyNumber, expiryDate, new BitArray(fixedData), new BitArray(variableData), dataContainsExpiryDate);

            Add(newLayer);

            return newLayer;
        }

        /// <summary>
        /// add one RF layer to the data carrier instance
        /// </summary>
        public RFLayer AddNewRFLayer(LayerAction layerAction, Int32 layerNumber, Int32 applicationNumber, Int32 companyNumber, BitArray fixedData, BitArray variableData) {
            // calc expiry date from fixed block/layer data
            DateTime expiryDate = DataCarrierHelper.ExpiryDateFromLayerData(applicationNumber, fixedData);
            
            // get invalidation flag from fixed block/layer data
            bool invalidated = DataCarrierHelper.InvalidatedFlagFromLayerData(applicationNumber, fixedData);
            
            // The expiry flag is passed as true because the expiry date was just read from the
            // fixed data.
            RFLayer newLayer = new RFLayer(layerAction, layerNumber, applicationNumber, companyNumber, expiryDate, fixedData, variableData, true);
            // The invalidated flag is set after construction because this RFLayer constructor has
            // no parameter for it.
            newLayer.Invalidated = invalidated;

            Add(newLayer);

            return newLayer;
        }

        [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
        public FreeSpaceLayer AddNewFreeSpaceLayer(LayerAction layerAction, int layerNumber, int errorCode, byte layerFlags, byte directoryFlags, DateTime? expiryDate, byte[] layerHeaderData, byte[] layerData) {
            // The nullable expiry date is passed straight to the FreeSpaceLayer constructor.
            FreeSpaceLayer newLayer = new FreeSpaceLayer(layerAction, layerNumber, errorCode, layerFlags, directoryFlags, expiryDate, layerHeaderData, layerData);

            Add(newLayer);

            return newLayer;
        }

        [Obsolete("use method 'AddNewFreeSpaceLayer()' with DateTime as expiration date instead!")]
        [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
        public FreeSpaceLayer AddNewFreeSpaceLayer(LayerAction layerAction, int layerNumber, int errorCode, byte layerFlags, byte directoryFlags, byte[] expiryDate, byte[] layerHeaderData, byte[] layerData) {
            // The raw expiry bytes go to the matching FreeSpaceLayer constructor unchanged.
            FreeSpaceLayer newLayer = new FreeSpaceLayer(layerAction, layerNumber, errorCode, layerFlags, directoryFlags, expiryDate, layerHeaderData, layerData);

            Add(newLayer);

            return newLayer;
        }

        public MifareLayer AddNewMifareLayer(LayerAction layerAction, Int32 layerNumber, Int32 applicationNumber, Int32 companyNumber, BitArray data) {
            // The data bit array is passed to the layer as given.
            MifareLayer newLayer = new MifareLayer(layerAction, layerNumber, applicationNumber, companyNumber, data);

            Add(newLayer);

            return newLayer;
        }
        #endregion

        #region Retrieving Layer Handling
        /// <summary>
        /// retrieve all layers of the specified type
        /// </summary>
        /// <param name="layerType">any Type</param>
        public IList<Layer> RetrieveLayers(Type layerType) {
            // IsAssignableFrom makes subclasses match too, so passing typeof(Layer) returns every
            // layer. The result is a new list holding the same layer instances.
            List<Layer> tmpList = new List<Layer>();

            foreach (Layer layer in _layers) {
                if (layerType.IsAssignableFrom(layer.GetType()))
                    tmpList.Add(layer);
            }

            return tmpList;
        }
        
        /// <summary>
        /// retrieve all layers of the specified type and layer action
        /// </summary>
        public List<Layer> RetrieveLayers(Type layerType, LayerAction layerAction) {
            // CompareTo returns 0 only for the identical enum value, so both type and action must
            // match.
            List<Layer> tmpList = new List<Layer>();

            foreach (Layer layer in _layers) {
                if (layerType.IsAssignableFrom(layer.GetType())
                        && layerAction.CompareTo(layer.LayerAction) == 0)
                    tmpList.Add(layer);
            }

            return tmpList;
        }

        /// <summary>
        /// retrieve all layers of the specified type
        /// </summary>
        [SuppressMessage("Microsoft.Design", "CA1004:GenericMethodsShouldProvideTypeParameter")]
        public List<T> RetrieveLayers<T>() where T : Layer {
            // Same filtering as the Type overload, but the result is already cast to T.
            List<T> tmpList = new List<T>();

            foreach (Layer layer in _layers) {
                if (layer is T)
                    tmpList.Add((T)layer);
            }

            return tmpList;
        }

        /// <summary>
        /// retrieve all layers of the specified type and layer action
        /// </summary>
        [SuppressMessage("Microsoft.Design", "CA1004:GenericMethodsShouldProvideTypeParameter")]
        public List<T> RetrieveLayers<T>(LayerAction layerAction) where T : Layer {
            // Only layers that are of type T and have exactly the given action are kept.
            List<T> tmpList = new List<T>();

            foreach (Layer layer in _layers) {
                if (layer is T && layerAction.CompareTo(layer.LayerAction) == 0)
                    tmpList.Add((T)layer);
            }

            return tmpList;
        }
        #endregion

        /// <summary>
        /// Builds the XML afresh on every read: a DC element with ID, optional Type, RP, then the
        /// card flags and each layer in list order.
        /// </summary>
        public String Xml {
            get {
                // The StringBuilder outlives both writers, so the text can still be read after
                // they are closed.
                StringBuilder sb = new StringBuilder();
                StringWriter sbw = null;
                // Once the XmlTextWriter exists it owns the StringWriter and closes it on dispose;
                // the finally block disposes it only if that constructor failed.
                try {
                    sbw = new StringWriter(sb, CultureInfo.InvariantCulture);
                    using (XmlTextWriter w = new XmlTextWriter(sbw)) {
                        // prevent the Dispose() method to be called on the embedded StringWriter handler automatically
                        // because it needs to be accessed later after the XmlTextWriter has been Disposed
                        // -> the StringBuilder will be needed afterwards to construct the result string!
                        sbw = null;

                        // No indentation or line breaks, so the result is a single line.
                        w.Formatting = Formatting.None;
                        w.WriteStartElement("DC");
                        
                        // The ID attribute is always written, so the identification must not be
                        // null when this runs.
                        w.WriteAttributeString("ID", _identification.ToString());

                        // if chip ID identifies iso 14443A Mifare Chip -> add more detailed type information!
                        DataCarrierDescriptor dataCarrierDescriptor = _identification as DataCarrierDescriptor;
                        // The Type attribute appears only for a descriptor whose chip id ChipInfo
                        // classifies as ISO 14443A Mifare.
                        if (dataCarrierDescriptor != null && ChipInfo.IsIso14443AMifare(dataCarrierDescriptor.ChipId)) {
                            // The chip id shifted right by five bits selects the
                            // Iso14443AMifareType value written as text.
                            Iso14443AMifareType mifareType = (Iso14443AMifareType)(dataCarrierDescriptor.ChipId >> 5);
                            w.WriteAttributeString("Type", "Iso14443A Mifare - " + mifareType);
                        }

                        // position where data has to be written (internal antenna, external antenna, ...)
                        w.WriteAttributeString("RP", _readPosition.ToString());

                        // Card flags write themselves into the open DC element.
                        if (_chipFlags != null)
                            _chipFlags.Xml(w);

                        // write xml string for any layer in this collection
                        foreach (Layer layer in _layers) {
                            // Each layer appends its own XML through the shared writer, so order
                            // in the output follows the list.
                            layer.Xml(w);
                        }

                        // Closes DC before the writer is disposed, so the string is complete when
                        // read.
                        w.WriteEndElement();
                    }
                }
                finally
                {
                    // if still not disposed...
                    if (sbw != null)
                        sbw.Dispose();
                }
                
                // Read only after the using block has flushed and closed the writers.
                return sb.ToString();
            }
        }
        #endregion

        #region Additional Programm Logic
        /// <summary>
        /// check whether one ore more layers contained in this 'data carrier' instance needs to be updated before write operation
        /// is called
        /// </summary>
        public bool HasPendingLayerUpdates() {
            // Any action other than Read or Unspecified counts as pending; an empty list yields
            // false.
            bool hasPendingUpdates = false;

            foreach (Layer layer in Layers) {
                if (layer.LayerAction != LayerAction.Read && layer.LayerAction != LayerAction.Unspecified) {
                    hasPendingUpdates = true;
                    break;
                }
            }

            return hasPendingUpdates;
        }

        /// <summary>
        /// check whether one ore more layers with the specified types contained in this 'data carrier' instance needs to be updated before 
        /// write operation is called
        /// </summary>
        public bool HasPendingLayerUpdates(params Type[] layerTypes) {
            // An explicit call with no types passes an empty array, which yields false.
            if (layerTypes == null)
                throw new ArgumentNullException("layerTypes");

            bool hasPendingUpdates = false;

            // Types are compared exactly with ==, so a subclass layer does not match its base
            // type, unlike RetrieveLayers.
            foreach (Type type in layerTypes) {
                foreach (Layer layer in Layers) {
                    if (layer.GetType() == type && layer.LayerAction != LayerAction.Read && layer.LayerAction != LayerAction.Unspecified) {
                        hasPendingUpdates = true;
                        // This break leaves only the inner loop; the check below then ends the
                        // outer loop too.
                        break;
                    }
                }

                if (hasPendingUpdates == true)
                    break;
            }

            return hasPendingUpdates;
        }

        /// <summary>
        /// get a string representation of `this` instance
        /// </summary>
        /// <returns>string representation of `this` instance</returns>
        public override string ToString() {
            // Delegates to the identification, which the setter and constructors keep non-null.
            return _identification.ToString();
        }
        #endregion
    }
}
