/*
 * Describes a data carrier by three numbers (chip id, serial number and Luhn number) and treats
 * two carriers as equal only when all three match. Ordering compares the same fields in that
 * order. ToString and FromString round-trip the value as "chip-serial-luhn" in invariant-culture
 * digits. CreateIdentificationSearchCriteria turns it into search criteria keyed by the serial
 * number's text.
 */
using System;
using System.Text;
using System.Globalization;
using System.Diagnostics.CodeAnalysis;


namespace TorvoZo.Common.Identifications
{
    [Serializable]
    public class DataCarrierDescriptor : Identification
    {
        #region Fields

        private uint _chipId;
        private ulong _serialNumber;
        private uint _luhnNumber;

        #endregion

        #region Properties

        [CLSCompliant(false)]
        public uint ChipId
        {
            get { return this._chipId; }
            set { this._chipId = value; }
        }

        [CLSCompliant(false)]
        public ulong SerialNumber
        {
            get { return this._serialNumber; }
            set { this._serialNumber = value; }
        }

        [CLSCompliant(false)]
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "Luhn")]
        public uint LuhnNumber
        {
            get { return this._luhnNumber; }
            set { this._luhnNumber = value; }
        }

        #endregion

        #region Cloning

        /// <summary>
        /// Goes through the copy constructor; all three fields are value types, so the clone shares
        /// no state with this instance.
        /// </summary>
        public override object Clone()
        {
            return new DataCarrierDescriptor(this);
        }

        #endregion

        #region Constructors

        public DataCarrierDescriptor()
        {
        }

        [CLSCompliant(false)]
        public DataCarrierDescriptor(uint chipId, ulong serialNumber, uint luhnNumber)
        {
            this._chipId = chipId;
            this._serialNumber = serialNumber;
            this._luhnNumber = luhnNumber;
        }


        public DataCarrierDescriptor(DataCarrierDescriptor obj)
        {
            // This check goes through the overloaded == operator, which uses Object.Equals and is
            // true only when obj is null.
            if ((DataCarrierDescriptor)obj == null)
                throw new ArgumentNullException("obj");
            this._chipId = obj._chipId;
            this._serialNumber = obj._serialNumber;
            this._luhnNumber = obj._luhnNumber;
        }

        #endregion

        #region Public methods

        /// <summary>
        /// The serial number becomes the generic Identificator as decimal text, while chip id and
        /// Luhn number are carried as typed fields.
        /// </summary>
        public override IdentificationSearchCriteria CreateIdentificationSearchCriteria()
        {
            DataCarrierDescriptorSearchCriteria tmpSearchCriteria = new DataCarrierDescriptorSearchCriteria();

            tmpSearchCriteria.Identificator = this._serialNumber.ToString();
            tmpSearchCriteria.ChipId = this._chipId;
            tmpSearchCriteria.LuhnNumber = this._luhnNumber;

            return tmpSearchCriteria;
        }

        #endregion

        #region Object members

        /// <summary>
        /// A null argument sorts before this instance, and a non-null object of another type throws
        /// instead of returning false as Equals does.
        /// </summary>
        public override Int32 CompareTo(Object obj)
        {
            if (obj == null) return 1;
            DataCarrierDescriptor tmpSkiPassDescriptor = obj as DataCarrierDescriptor;
            if (tmpSkiPassDescriptor == null)
                throw new ArgumentException("incompatible type", "obj");
            return this.CompareTo(tmpSkiPassDescriptor);
        }

        /// <summary>
        /// The comparison is lexicographic: chip id first, then serial number, then Luhn number.
        /// For example, (1,5,9) against (1,7,0) has equal chips, so 5 versus 7 decides and the
        /// result is negative.
        /// </summary>
        public Int32 CompareTo(DataCarrierDescriptor value)
        {
            if (value == null) return 1;
            if (this.ChipId == value.ChipId)
            {
                if (this.SerialNumber == value.SerialNumber)
                    return this.LuhnNumber.CompareTo(value.LuhnNumber);
                return this.SerialNumber.CompareTo(value.SerialNumber);
            }
            return this.ChipId.CompareTo(value.ChipId);
        }

        public override bool Equals(Object obj)
        {
            if (obj == null) return false;
            DataCarrierDescriptor tmpSkiPassDescriptor = obj as DataCarrierDescriptor;
            if (tmpSkiPassDescriptor == null)
                return false;
            return this.Equals(tmpSkiPassDescriptor);
        }

        /// <summary>
        /// The cast to Object makes the null test bypass the overloaded ==, which would call back
        /// into Equals.
        /// </summary>
        public Boolean Equals(DataCarrierDescriptor obj)
        {
            if ((Object)obj == null) return false;
            if (this.ChipId != obj.ChipId) return false;
            if (this.SerialNumber != obj.SerialNumber) return false;
            if (this.LuhnNumber != obj.LuhnNumber) return false;

            return true;
        }

        /// <summary>
        /// Object.Equals returns true for two nulls and false for exactly one null. Otherwise it
        /// dispatches to the virtual Equals, so mixed-null comparisons never throw.
        /// </summary>
        public static bool operator ==(DataCarrierDescriptor objA, DataCarrierDescriptor objB)
        {
            return Object.Equals(objA, objB);
        }

        public static bool operator !=(DataCarrierDescriptor objA, DataCarrierDescriptor objB)
        {
            return !Object.Equals(objA, objB);
        }

        public override Int32 GetHashCode()
        {
            return base.GetHashCode();
        }

        /// <summary>
        /// Invariant culture keeps the digits free of culture-specific formatting, so FromString
        /// can parse the result back. For example, chip 12, serial 3400 and Luhn 7 give
        /// "12-3400-7".
        /// </summary>
        public override String ToString()
        {
            StringBuilder tmpStringBuilder = new StringBuilder();
            tmpStringBuilder.Append(this._chipId.ToString(CultureInfo.InvariantCulture));
            tmpStringBuilder.Append("-");
            tmpStringBuilder.Append(this._serialNumber.ToString(CultureInfo.InvariantCulture));
            tmpStringBuilder.Append("-");
            tmpStringBuilder.Append(this._luhnNumber.ToString(CultureInfo.InvariantCulture));
            return tmpStringBuilder.ToString();
        }

        /// <summary>
        /// An empty string is rejected with ArgumentNullException, the same as null.
        /// </summary>
        public static DataCarrierDescriptor FromString(String data)
        {
            // Format: ChipId-SerialNumber-LuhnNumber
            if (String.IsNullOrEmpty(data))
                throw new ArgumentNullException("data");
            DataCarrierDescriptor tmpDataCarrierDescriptor = null;
            // The input needs exactly three parts, so "1-2" or "1--2-3" fails the length check.
            // Parts that are not plain unsigned numbers, or that are too large, make the Parse
            // calls throw.
            String[] dataStrings = data.Split('-');
            if (dataStrings.Length == 3)
            {
                uint chipId = UInt32.Parse(dataStrings[0], CultureInfo.InvariantCulture);
                ulong serialNumber = UInt64.Parse(dataStrings[1], CultureInfo.InvariantCulture);
                uint luhnNumber = UInt32.Parse(dataStrings[2], CultureInfo.InvariantCulture);
                tmpDataCarrierDescriptor = new DataCarrierDescriptor(chipId, serialNumber, luhnNumber);
            }
            else
                throw new ArgumentException("data do not describe a 'DataCarrierDescriptor'", "data");
            return tmpDataCarrierDescriptor;
        }

        #endregion
    }
}
