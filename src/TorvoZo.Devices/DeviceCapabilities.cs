/*
 * Holds what a device can do: its equipment, tray count, supported chip ids, printing
 * capabilities, ticket feed and eject positions, and a list of function-to-media pairs. Pairs are
 * added one at a time through AddDeviceFunctionality and queried by HasFunctionality and the two
 * Extract methods, each of which scans the whole list in insertion order. The chip id and printing
 * setters refuse null. The position lists are copied on both get and set, so callers never share
 * storage with this object. ToString builds a one-line summary that groups the functions by media
 * type.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using TorvoZo.Common.Identifications;
using TorvoZo.Common.Ticketing;

namespace TorvoZo.Devices
{
    /// <summary>
    /// The nested FunctionToMedia type carries the same attribute because its instances are held in
    /// a field of this class, and binary serialization needs every field's type to be serializable.
    /// </summary>
    [Serializable]
    public class DeviceCapabilities
    {
        #region Fields
        DeviceEquipment _deviceEquipment;
        TrayEquipment _trayEquipment;
        int _trayCount;
        /// <summary>
        /// Every collection and the printing caps start as empty or new objects, so the queries and
        /// ToString work on a freshly created instance without any setup.
        /// </summary>
        ChipIdCollection _supportedChipIds = new ChipIdCollection();
        TicketPrinterCapabilities _printingCaps = new TicketPrinterCapabilities();
        /// <summary>
        /// Positions are stored as arrays and handed out only as new lists, so changing a returned
        /// list never changes these fields.
        /// </summary>
        TicketPosition[] _feedPositions = new TicketPosition[0];
        TicketPosition[] _ejectPositions = new TicketPosition[0];
        List<FunctionToMedia> _functionToMediaList = new List<FunctionToMedia>();
        #endregion

        #region Construction
        /// <summary>
        /// Creates a new instance of the DeviceCapabilities object.
        /// </summary>
        public DeviceCapabilities()
        {
        }
        #endregion

        #region Public Properties

        public DeviceEquipment Equipment
        {
            get { return _deviceEquipment; }
            set { _deviceEquipment = value; }
        }

        public TrayEquipment TrayEquipment
        {
            get { return _trayEquipment; }
            set { _trayEquipment = value; }
        }

        /// <summary>
        /// No range check: any value, including zero or a negative number, is stored as given.
        /// </summary>
        public int TrayCount
        {
            get { return _trayCount; }
            set { _trayCount = value; }
        }

        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage",
            "CA2227:CollectionPropertiesShouldBeReadOnly")]

        public ChipIdCollection SupportedChipIds
        {
            get { return _supportedChipIds; }
            set
            {
                // Refusing null lets ToString and callers enumerate the collection without a null
                // check of their own.
                if (value == null) throw new ArgumentNullException("value");

                _supportedChipIds = value;
            }
        }

        public TicketPrinterCapabilities PrintingCaps
        {
            get { return _printingCaps; }
            set
            {
                // Refusing null lets IsPrintingDevice and ToString use _printingCaps directly.
                if (value == null) throw new ArgumentNullException("value");

                _printingCaps = value;
            }
        }

        /// <summary>
        /// Checks whether the device is capable to act as a ticket printing device or not.
        /// </summary>
        /// <returns></returns>
        public bool IsPrintingDevice()
        {
            // Only bits-per-pixel decides this, so caps reporting 1 give true and caps reporting 0
            // give false, whatever their width and height.
            return (_printingCaps.BitsPerPixel > 0);
        }

        public List<TicketPosition> TicketFeedPositions
        {
            get
            {
                // A new list is built on each call, so adding to it changes nothing here; to
                // change the positions, assign a whole list.
                return new List<TicketPosition>(_feedPositions);
            }
            set
            {
                if (value == null) throw new ArgumentNullException("value");

                // ToArray takes a snapshot, so later changes to the passed list are not seen; an
                // empty list is accepted and clears all positions.
                _feedPositions = value.ToArray();
            }
        }

        public List<TicketPosition> TicketEjectPositions
        {
            get
            {
                return new List<TicketPosition>(_ejectPositions);
            }
            set
            {
                if (value == null) throw new ArgumentNullException("value");

                _ejectPositions = value.ToArray();
            }
        }

        #endregion

        #region public IList<DeviceCapabilities.FunctionToMedia> FunctionList
        /// <summary>
        /// Unlike the position properties, this returns the live backing list, so items added or
        /// removed through it change what HasFunctionality, the Extract methods and ToString see.
        /// </summary>
        public IList<FunctionToMedia> FunctionList
        {
            get { return _functionToMediaList;}
        }
        #endregion

        #region public void AddDeviceFunctionality(DeviceFunction deviceFunction, TicketMediaType ticketMediaType)
        public void AddDeviceFunctionality(DeviceFunction deviceFunction, TicketMediaType ticketMediaType)
        {
            // Duplicates are not filtered, so adding the same pair twice makes it appear twice in
            // the Extract results and in ToString.
            _functionToMediaList.Add(new FunctionToMedia(deviceFunction, ticketMediaType));
        }
        #endregion
        #region public bool HasFunctionality(DeviceFunction requestedFunction, TicketMediaType requestedMedia)

        /// <summary>
        /// Checks whether a given device function (like UIC-Read, UIC-Write)
        /// can be performed by a device on a given ticket type (like KeyCard)
        /// </summary>
        /// <param name="requestedFunction"></param>
        /// <param name="requestedMedia"></param>
        /// <returns></returns>
        public bool HasFunctionality(DeviceFunction requestedFunction, TicketMediaType requestedMedia)
        {
            // Stays false for an empty list; the scan stops at the first pair matching both
            // function and media. For example, with only (A, KeyCard) stored, asking for (A,
            // KeyTicket) returns false.
            bool result = false;
            
            foreach (FunctionToMedia item in _functionToMediaList)
            {
                if ((item.Function == requestedFunction) &&
                    (item.Media == requestedMedia))
                {
                    result = true;
                    break;
                }
            }
            return result;
        }
        #endregion
        #region public List<TicketMediaType> ExtractTicketMediaTypeForFunctionality(DeviceFunction requestedFunction)

        /// <summary>
        /// Extracts from a device a ticket type list (like KeyCard, KayTicket) for a given function
        /// function (like UIC-Read, UIC-Write)
        /// </summary>
        /// <param name="requestedFunction"></param>
        /// <returns></returns>
        public List<TicketMediaType> ExtractTicketMediaTypeForFunctionality(DeviceFunction requestedFunction)
        {
            // Matches keep insertion order and duplicates; with pairs (A, KeyCard), (B, KeyCard),
            // (A, KeyTicket), asking for A yields [KeyCard, KeyTicket]. No match gives an empty
            // list, not null.
            List<TicketMediaType> ticketMediaTypes = new List<TicketMediaType>();
            
            foreach (FunctionToMedia item in _functionToMediaList)
            {
                if (item.Function == requestedFunction)
                {
                    ticketMediaTypes.Add(item.Media);
                }
            }
            return ticketMediaTypes;
        }
        #endregion
        #region public List<DeviceFunction> ExtractFunctionalityForTicketMediaType(TicketMediaType requestedMedia)

        /// <summary>
        /// Extracts from a device a function list (like UIC-Read, UIC-Write) for a given a ticket type
        /// (like KeyCard, KayTicket)
        /// </summary>
        /// <param name="requestedMedia"></param>
        /// <returns></returns>
        public List<DeviceFunction> ExtractFunctionalityForTicketMediaType(TicketMediaType requestedMedia)
        {
            // Same scan as above but keyed on media; with the pairs above, asking for KeyCard
            // yields [A, B].
            List<DeviceFunction> deviceFunctionList = new List<DeviceFunction>();
            
            foreach (FunctionToMedia item in _functionToMediaList)
            {
                if (item.Media == requestedMedia)
                {
                    deviceFunctionList.Add(item.Function);
                }
            }
            return deviceFunctionList;
        }
        #endregion

        #region public class FunctionToMedia
        /// <summary>
        /// One pairing of a device function with the ticket media it applies to; the parameterless
        /// constructor leaves both members at their default values until the setters are used.
        /// </summary>
        [Serializable]
        public class FunctionToMedia
        {
            #region Fields
            DeviceFunction _function;
            TicketMediaType _ticketMediaType;
            #endregion

            #region Construction
            public FunctionToMedia()
            {
            }

            public FunctionToMedia(DeviceFunction function, TicketMediaType media)
            {
                _function = function;
                _ticketMediaType = media;
            }
            #endregion

            #region Public Properties
            public DeviceFunction Function
            {
                get { return _function; }
                set { _function = value; }
            }

            public TicketMediaType Media
            {
                get { return _ticketMediaType; }
                set { _ticketMediaType = value; }
            }
            #endregion
        }
            #endregion

        #region private static List<DeviceFunction> ExtractDeviceFuntionList(List<FunctionToMedia> listFuncToMedia, TicketMediaType ticketMediaType)
        /// <summary>
        /// Takes the list as a parameter so ToString can call it once per media type; on this
        /// instance's list it gives the same result as ExtractFunctionalityForTicketMediaType.
        /// </summary>
        static private List<DeviceFunction> ExtractDeviceFuntionList(List<FunctionToMedia> listFuncToMedia, TicketMediaType ticketMediaType)
        {
            List<DeviceFunction> deviceFunctionList = new List<DeviceFunction>();
            
            foreach (FunctionToMedia item in listFuncToMedia)
            {
                if (item.Media == ticketMediaType)
                {
                    deviceFunctionList.Add(item.Function);
                }
            }
            return deviceFunctionList;
        }
        #endregion

        #region public override string ToString()
        /// <summary>
        /// Sections are written in a fixed order, and a media section appears only when at least
        /// one function is paired with that media, so media types other than the seven checked here
        /// never show up.
        /// </summary>
        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("DeviceCapabilities={");
            sb.Append(" CoderEquipment=(");
            sb.Append(_deviceEquipment.ToString());
            sb.Append("), ");
            sb.Append("TrayEquipment=(");
            sb.Append(_trayEquipment.ToString());
            sb.Append("), ");
            sb.Append("TrayCount=");
            sb.Append(_trayCount.ToString(CultureInfo.InvariantCulture));
            sb.Append(", ");

            List<DeviceFunction> deviceFunctionList;

            // Each listed function is followed by ", ", including the last one, so pairs (A,
            // KeyCard) and (B, KeyCard) produce "Functionality-Keycard=(A, B, ), ".
            deviceFunctionList = ExtractDeviceFuntionList(_functionToMediaList, TicketMediaType.KeyCard);
            if (deviceFunctionList.Count > 0)
            {
                sb.Append("Functionality-Keycard=(");
                foreach (DeviceFunction df in deviceFunctionList)
                {
                    sb.Append(df.ToString());
                    sb.Append(", ");
                }
                sb.Append("), ");
            }

            deviceFunctionList = ExtractDeviceFuntionList(_functionToMediaList, TicketMediaType.KeyTicket);
            if (deviceFunctionList.Count > 0)
            {
                sb.Append("Functionality-Keyticket=(");
                foreach (DeviceFunction df in deviceFunctionList)
                {
                    sb.Append(df.ToString());
                    sb.Append(", ");
                }
                sb.Append("), ");
            }

            deviceFunctionList = ExtractDeviceFuntionList(_functionToMediaList, TicketMediaType.Swatch);
            if (deviceFunctionList.Count > 0)
            {
                sb.Append("Functionality-Swatch=(");
                foreach (DeviceFunction df in deviceFunctionList)
                {
                    sb.Append(df.ToString());
                    sb.Append(", ");
                }
                sb.Append("), ");
            }

            deviceFunctionList = ExtractDeviceFuntionList(_functionToMediaList, TicketMediaType.BarCode);
            if (deviceFunctionList.Count > 0)
            {
                sb.Append("Functionality-Barcode=(");
                foreach (DeviceFunction df in deviceFunctionList)
                {
                    sb.Append(df.ToString());
                    sb.Append(", ");
                }
                sb.Append("), ");
            }

            deviceFunctionList = ExtractDeviceFuntionList(_functionToMediaList, TicketMediaType.MagneticCard);
            if (deviceFunctionList.Count > 0)
            {
                sb.Append("Functionality-Magnetic=(");
                foreach (DeviceFunction df in deviceFunctionList)
                {
                    sb.Append(df.ToString());
                    sb.Append(", ");
                }
                sb.Append("), ");
            }

            deviceFunctionList = ExtractDeviceFuntionList(_functionToMediaList, TicketMediaType.BonCard);
            if (deviceFunctionList.Count > 0)
            {
                sb.Append("Functionality-Bon=(");
                foreach (DeviceFunction df in deviceFunctionList)
                {
                    sb.Append(df.ToString());
                    sb.Append(", ");
                }
                sb.Append("), ");
            }

            deviceFunctionList = ExtractDeviceFuntionList(_functionToMediaList, TicketMediaType.Receipt);
            if (deviceFunctionList.Count > 0)
            {
                sb.Append("Functionality-Receipt=(");
                foreach (DeviceFunction df in deviceFunctionList)
                {
                    sb.Append(df.ToString());
                    sb.Append(", ");
                }
                sb.Append("), ");
            }

            // This test looks at width and height rather than the bits-per-pixel check in
            // IsPrintingDevice, so a device can count as a printer there and still be shown here
            // as "(none)", or the other way round.
            if ((_printingCaps != null) && (PrintingCaps.Width != 0) && (PrintingCaps.Height != 0))
            {
                sb.Append(_printingCaps.ToString());
            }
            else
            {
                sb.Append("TicketPrinterCapabilities=(none)");
            }

            sb.Append(", ");
            sb.Append("TicketFeedPositions=(");
            // The stored arrays are read directly here; no copy is needed since nothing is
            // changed.
            foreach (TicketPosition position in _feedPositions)
            {
                sb.Append(position.ToString());
                sb.Append(", ");
            }
            sb.Append("), ");
            sb.Append("TicketEjectPositions=(");
            foreach (TicketPosition position in _ejectPositions)
            {
                sb.Append(position.ToString());
                sb.Append(", ");
            }
            // This section ends with ") " and no comma, unlike the sections before it.
            sb.Append(") ");

            if (_supportedChipIds != null)
            {
                sb.Append("SupportedChipIds=(");
                foreach (ChipId id in _supportedChipIds)
                {
                    // Chip ids are cast to int and written with the invariant culture, so the
                    // summary shows their numeric values rather than names, the same on every
                    // machine.
                    sb.Append(((int)id).ToString(CultureInfo.InvariantCulture));
                    sb.Append(", ");
                }
                sb.Append(") ");
            }
            else
            {
                sb.Append("SupportedChipIds=(no change)");
            }
            sb.Append("} ");

            return sb.ToString();
        }
    }
    #endregion
}
