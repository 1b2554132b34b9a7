/*
 * Serializable settings for one data carrier read. They cover which positions to try, the
 * technology, the read and secure-read options, whether to eject or only create, how many retries
 * to make, and an optional whitelist of RFID ticket manufacturers. Callers fill it through
 * constructors and setters. ContainsReadPosition answers whether a given position is among those
 * to try, and ToString renders the settings for logs. Range rules live in the setters: positions
 * and the manufacturer list can't be null, and the retry count is clamped into 1 to 7.
 */
using System;
using System.Text;
using System.Collections.Generic;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
    [Serializable]
    public class DataCarrierReadParams : ProductionParamsBase
    {
        private bool _eject = false;
        private DataCarrierTechnology _technology = DataCarrierTechnology.TorvoZo;
        private DataCarrierReadOption _readOption = DataCarrierReadOption.None;
        private SecureReadOptions _secureReadFlags = SecureReadOptions.None;
        private bool _createOnly = false;

        /// <summary>
        /// A fresh instance reads at the internal antenna only, so
        /// ContainsReadPosition(InternalAntenna) is true before anything is set.
        /// </summary>
        private DataCarrierReadWritePosition[] _readPositions =
            new DataCarrierReadWritePosition[] { DataCarrierReadWritePosition.InternalAntenna }; // default ticket position
        private bool _checkRfidTicketManufactures = false;
        private List<RfidTicketManufacturer> _allowedRfidTicketManufacturers = new List<RfidTicketManufacturer>();

        private int _readRetryCount = 3;

        public DataCarrierReadParams()
        {
        }

        public DataCarrierReadParams(DataCarrierReadWritePosition readPosition)
        {
            // Wraps the single position in a one-element array, replacing the default.
            _readPositions = new DataCarrierReadWritePosition[] { readPosition };
        }

        public DataCarrierReadParams(DataCarrierReadWritePosition[] readPositions)
        {
            // Unlike the ReadPositions setter, this constructor also rejects an empty array, so a
            // params object built here always has at least one position.
            if (readPositions == null)
            {
                throw new ArgumentNullException("readPositions");
            }
            if (readPositions.Length == 0)
            {
                throw new ArgumentException("The length of the read position array must not be 0!", "readPositions");
            }

            _readPositions = readPositions;
        }

        public bool Eject
        {
            get
            {
                return _eject;
            }

            set
            {
                _eject = value;
            }
        }

        public DataCarrierTechnology Technology
        {
            get
            {
                return _technology;
            }

            set
            {
                _technology = value;
            }
        }

        public DataCarrierReadOption ReadOption
        {
            get
            {
                return _readOption;
            }

            set
            {
                _readOption = value;
            }
        }

        public SecureReadOptions SecureReadOptions
        {
            get
            {
                return _secureReadFlags;
            }

            set
            {
                _secureReadFlags = value;
            }
        }

        public bool CreateOnly
        {
            get
            {
                return _createOnly;
            }

            set
            {
                _createOnly = value;
            }
        }

        public DataCarrierReadWritePosition[] ReadPositions
        {
            get
            {
                return _readPositions;
            }

            set
            {
                // Null throws, but an empty array is accepted; ContainsReadPosition then returns
                // false for every position.
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                _readPositions = value;
            }
        }

        /// <summary>
        /// Linear scan that stops at the first match; duplicates in the array make no difference to
        /// the answer.
        /// </summary>
        public bool ContainsReadPosition(DataCarrierReadWritePosition positionRequested)
        {
            bool b = false;

            foreach (DataCarrierReadWritePosition availablePosition in _readPositions)
            {
                if (availablePosition == positionRequested)
                {
                    b = true;
                    break;
                }
            }

            return b;
        }

        public List<RfidTicketManufacturer> AllowedRfidTicketManufacturers
        {
            get
            {
                return _allowedRfidTicketManufacturers;
            }

            set
            {
                // Null throws, so the ToString loop can always enumerate the list. The list is
                // kept by reference, so later changes by the caller are seen here.
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                _allowedRfidTicketManufacturers = value;
            }
        }

        /// <summary>
        /// When false, the manufacturer list is kept but left out of the ToString output.
        /// </summary>
        public bool CheckAllowedRfidTicketManufactures
        {
            get
            {
                return _checkRfidTicketManufactures;
            }

            set
            {
                _checkRfidTicketManufactures = value;
            }
        }

        public int RetriesOnError
        {
            get
            {
                return _readRetryCount;
            }

            set
            {
                // Clamps rather than throws: 0 or -5 become 1, 10 becomes 7, and 1 to 7 are kept;
                // the default is 3.
                if (value < 1)
                {
                    _readRetryCount = 1;
                    return;
                }
                if (value > 7)
                {
                    _readRetryCount = 7;
                    return;
                }

                _readRetryCount = value;
            }
        }

        /// <summary>
        /// Builds a single-line summary in which each read position and each manufacturer is
        /// followed by ", ". Two positions A and B give "ReadPositions=(A, B, ), ". RetriesOnError
        /// is not part of the output.
        /// </summary>
        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();

            sb.Append("DataCarrierReadParams {");

            // ReadPositions
            sb.Append("ReadPositions=(");
            if (_readPositions != null)
            {
                foreach (DataCarrierReadWritePosition readPos in _readPositions)
                {
                    sb.Append(readPos.ToString());
                    sb.Append(", ");
                }
            }
            else
            {
                sb.Append("none");
            }
            sb.Append("), ");

            // Technology		
            sb.Append("RfidTechnology=(");
            sb.Append(_technology.ToString());
            sb.Append("), ");

            // ReadOption		
            sb.Append("RfidReadOption=");
            sb.Append(_readOption.ToString());
            sb.Append(", ");

            // SecureReadOptions
            sb.Append("RfidSecureOptions=(");
            sb.Append(_secureReadFlags.ToString());
            sb.Append("), ");

            // CheckAllowedRfidTicketManufactures
            sb.Append("RfidCheckAllowedManufacturers=");
            sb.Append(CheckAllowedRfidTicketManufactures.ToString());
            sb.Append(", ");

            // AllowedRfidTicketManufacturers
            if (CheckAllowedRfidTicketManufactures)
            {
                // The allowed list is written only when the check flag is on, as "Name (Code), "
                // per entry.
                sb.Append("RfidAllowedManufacturerList=(");

                foreach (RfidTicketManufacturer rtm in _allowedRfidTicketManufacturers)
                {
                    sb.Append(rtm.Name);
                    sb.Append(" (");
                    sb.Append(rtm.Code);
                    sb.Append("), ");
                }

                sb.Append("), ");
            }

            sb.Append("CreateOnly=");
            sb.Append(_createOnly.ToString());
            sb.Append(", ");

            // eject
            sb.Append("Eject=");
            sb.Append(_eject.ToString());


            sb.Append("} ");

            return sb.ToString();
        }
    }
}
