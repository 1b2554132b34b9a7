/*
 * Plain data holders for what a Co460 reader reports about a card: a chip identity copied from a
 * Bll4 online id, one magnetic track with its recording type, density, error byte and data, and
 * one barcode block with side, position, direction, line thickness, height and data. The types
 * share no state and need no call order. Each setter checks or clamps only its own value, so one
 * property can change without touching the others. Both track and block start with an empty data
 * array rather than null.
 */
using System;

namespace TorvoZo.Devices
{
    public class Co460BllOnlineId : PhysicalCardData
    {
        public uint ChipId { get; set; }
        public ulong SerialNumber { get; set; }

        public Bll4.ReadUnit ReadUnit { get; set; }

        public int ChipFlagsVersion { get; set; }
        public byte[] ChipFlagsBytes { get; set; }

        /// <summary>
        /// Builds a new instance by copying ReadUnit, ChipId, SerialNumber, ChipFlagsVersion and
        /// ChipFlagsBytes from bll4OnlineId. The byte array reference is assigned, not copied, so
        /// later changes to the source array show up here.
        /// </summary>
        public static Co460BllOnlineId Create(
            Co460.TransportPosition readPosition,
            Co460.SensorFlags readSensor,
            Bll4.OnlineId bll4OnlineId)
        {
            return new Co460BllOnlineId() 
                { 
                    ReadUnit = bll4OnlineId.ReadUnit,
                    ChipId = bll4OnlineId.ChipId,
                    SerialNumber = bll4OnlineId.SerialNumber,
                    ChipFlagsVersion = bll4OnlineId.ChipFlagsVersion,
                    ChipFlagsBytes = bll4OnlineId.ChipFlagsBytes
                };
        }
    }

    public class Co460MagneticTrack : PhysicalCardData
    {
        private Co460.RecordingType _recordingType = Co460.RecordingType.Unknown;
        /// <summary>
        /// Defaults to track 1, the lowest value the TrackNumber setter accepts.
        /// </summary>
        private byte _trackNumber = 1;
        private byte _bitDensity;
        private byte _trackError;
        private byte[] _trackData = new byte[0];

        public Co460.RecordingType RecordingType
        {
            get
            {
                return _recordingType;
            }

            set
            {
                _recordingType = value;
            }
        }

        public byte TrackNumber
        {
            get
            {
                return _trackNumber;
            }

            set
            {
                // Only tracks 1, 2 and 3 are accepted; 0 or 4 throws ArgumentOutOfRangeException
                // and leaves the stored number unchanged.
                if ((value < 1) || (value > 3))
                {
                    throw new ArgumentOutOfRangeException("value", "TrackNumber valid value range is 1 to 3.");
                }
                _trackNumber = value;
            }
        }

        public byte BitDensity
        {
            get
            {
                return _bitDensity;
            }

            set
            {
                _bitDensity = value;
            }
        }

        /// <summary>
        /// Exposes the _trackError field; the value is stored as given, with no range check.
        /// </summary>
        public byte ReadError
        {
            get
            {
                return _trackError;
            }

            set
            {
                _trackError = value;
            }
        }

        public byte[] TrackData
        {
            get
            {
                return _trackData;
            }

            set
            {
                _trackData = value;
            }
        }
    }

    public class Co460BarcodeBlock : PhysicalCardData
    {
        private Co460.RecordingType _recordingType;
        private Co460.TicketSide _readSide;
        private int _readDensity;
        private byte _blockError;
        private int _xPos;
        private int _yPos;
        private Co460.BarcodeDirection _direction;
        private bool _border;
        /// <summary>
        /// Stays 0 until Thickness is set, so a block that was never assigned a thickness reports
        /// 0, even though the setter itself never stores a value below 1.
        /// </summary>
        private byte _lineThickness;
        private int _height;
        private byte[] _blockData = new byte[0];

        public Co460.RecordingType RecordingType
        {
            get
            {
                return _recordingType;
            }
            set
            {
                _recordingType = value;
            }
        }

        public Co460.TicketSide ReadSide
        {
            get
            {
                return _readSide;
            }
            set
            {
                // The zero value of TicketSide is rejected with a DeviceException carrying
                // MessageInvalidParameter, so a side must be set explicitly before it is stored.
                if (value == 0)
                {
                    throw new DeviceException(DeviceErrorCode.MessageInvalidParameter);
                }
                _readSide = value;
            }
        }

        public int ReadDensity
        {
            get
            {
                return _readDensity;
            }
            set
            {
                _readDensity = value;
            }
        }

        public byte ReadError
        {
            get
            {
                return _blockError;
            }
            set
            {
                _blockError = value;
            }
        }

        public int PositionX
        {
            get
            {
                return _xPos;
            }
            set
            {
                // Negative coordinates throw ArgumentException; 0 and any positive value are kept.
                if (value < 0)
                {
                    throw new ArgumentException("x-position must not be less than 0", "value");
                }
                _xPos = value;
            }
        }

        public int PositionY
        {
            get
            {
                return _yPos;
            }
            set
            {
                // Same rule as PositionX: negatives throw, while 0 and above are kept.
                if (value < 0)
                {
                    throw new ArgumentException("x-position must not be less than 0", "value");
                }
                _yPos = value;
            }
        }

        public Co460.BarcodeDirection Direction
        {
            get
            {
                return _direction;
            }
            set
            {
                _direction = value;
            }
        }

        public bool Border
        {
            get
            {
                return _border;
            }
            set
            {
                _border = value;
            }
        }

        public byte Thickness
        {
            get
            {
                return _lineThickness;
            }
            set
            {
                // Clamps instead of throwing: 0 becomes 1, 9 becomes 4, and 1 to 4 are stored as
                // given.
                if (value < 1)
                {
                    _lineThickness = 1;
                    return;
                }

                if (value > 4)
                {
                    _lineThickness = 4;
                    return;
                }

                _lineThickness = value;
            }
        }

        public int Height
        {
            get
            {
                return _height;
            }
            set
            {
                _height = value;
            }
        }

        public byte[] BlockData
        {
            get
            {
                return _blockData;
            }
            set
            {
                // Null is rejected, so BlockData never returns null; an empty array is allowed and
                // is also the default.
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                _blockData = value;
            }
        }
    }
}
