using System;
using System.Text;
using TorvoZo.Common;

namespace TorvoZo.Common.Identifications
{
    /// <summary>
    /// This class represents static information of an license plate. <br />
    /// Implements the <see cref="IIdentification"/> interface.
    /// </summary>

    [Serializable]
    public class LicensePlateIdentification : Identification
    {
        private string _licenseNumber;
        private CountryCode _country;
        private string _province;
        private string _vehicle;
        private string _licenseType;

        /// <summary>
        /// The license number of this license plate.
        /// </summary>
        public string LicenseNumber
        {
            get { return _licenseNumber; }
            set { _licenseNumber = value; }
        }

        /// <summary>
        /// The country of this license plate.
        /// </summary>
        public CountryCode Country
        {
            get { return _country; }
            set { _country = value; }
        }

        /// <summary>
        /// The province of this license plate.
        /// </summary>
        public string Province
        {
            get { return _province; }
            set { _province = value; }
        }

        /// <summary>
        /// The vehicle type of this license plate.
        /// </summary>
        public string Vehicle
        {
            get { return _vehicle; }
            set { _vehicle = value; }
        }

        /// <summary>
        /// The type of this license plate. E.g.: regular, temporary, ...
        /// </summary>
        public string LicenseType
        {
            get { return _licenseType; }
            set { _licenseType = value; }
        }

        /// <summary>
        /// Protected.
        /// </summary>
        protected LicensePlateIdentification()
        { }

        /// <summary>
        /// Constructs a LicensePlateIdentification object.
        /// </summary>
        /// <param name="licenseNumber"></param>
        public LicensePlateIdentification(String licenseNumber)
        {
            // Only the licence number is required; the other fields may stay null and then give
            // empty segments in ToString.
            if (licenseNumber == null)
            {
                throw new ArgumentNullException("licenseNumber");
            }
            this._licenseNumber = licenseNumber;
        }

        /// <summary>
        /// Constructs a LicensePlateIdentification object.
        /// </summary>
        /// <param name="licenseNumber"></param>
        /// <param name="licenseType"></param>
        /// <param name="country"></param>
        /// <param name="province"></param>
        /// <param name="vehicle"></param>
        public LicensePlateIdentification(String licenseNumber, String licenseType,
                                          CountryCode country, String province, String vehicle)
        {
            if (licenseNumber == null)
            {
                throw new ArgumentNullException("licenseNumber");
            }

            this._licenseNumber = licenseNumber;
            this._licenseType = licenseType;
            this._country = country;
            this._province = province;
            this._vehicle = vehicle;
        }

        /// <summary>
        /// Constructs a LicensePlateIdentification object.
        /// </summary>
        /// <param name="obj"></param>
        public LicensePlateIdentification(LicensePlateIdentification obj)
        {
            if (obj == null)
            {
                throw new ArgumentNullException("obj");
            }
            this._licenseNumber = obj._licenseNumber;
            this._licenseType = obj._licenseType;
            this._country = obj._country;
            this._province = obj._province;
            this._vehicle = obj._vehicle;
        }

        /// <summary>
        /// Creates a Identification search criteria for this ID.
        /// </summary>
        public override IdentificationSearchCriteria CreateIdentificationSearchCriteria()
        {
            LicensePlateIdentificationSearchCriteria criteria = new LicensePlateIdentificationSearchCriteria();

            criteria.Identificator = _licenseNumber;
            criteria.LicenseType = _licenseType;
            // For CountryCode.None the criteria's CountryCode is left untouched, so the search
            // gets no country from this plate.
            if (_country != CountryCode.None)
            {
                criteria.CountryCode = _country;
            }

            criteria.Province = _province;
            criteria.Vehicle = _vehicle;

            return criteria;
        }

        #region IIdentification Interface

        /// <summary>
        /// Creates a object of type LicensePlateIdentification.
        /// </summary>
        public override object Clone()
        {
            // Copies the field references. Strings are immutable, so later setter calls on either
            // object leave the other unchanged.
            return new LicensePlateIdentification(this);
        }

        /// <summary>
        /// Compares the current LicensePlateIdentification to the specified value.
        /// </summary>
        /// <param name="obj">an object of LicensePlateIdentification</param>
        /// <returns></returns>
        public override int CompareTo(Object obj)
        {
            if (obj == null)
            {
                // the current instance occurs after null in the sort order
                return 1;
            }

            // Subclasses pass this cast. Any other type throws here, whereas Equals returns false
            // for it.
            LicensePlateIdentification value = obj as LicensePlateIdentification;
            if (value == null)
            {
                throw new ArgumentException("incompatible type", "obj");
            }
            return this.CompareTo(value);
        }
        #endregion

        #region IComparable<LicensePlateIdentification> interface

        /// <summary>
        /// Compares the current LicensePlateIdentification to the specified value.
        /// </summary>
        /// <param name="value">a LicensePlateIdentification object</param>
        /// <returns>
        /// The return value has these meanings:
        /// Value | Meaning
        /// value &lt; 0 - This instance is less than value. 
        /// value = 0 - This instance is equal to value. 
        /// value &gt; 0 - This instance is greater than value. -or- value is null.
        /// </returns>
        public int CompareTo(LicensePlateIdentification value)
        {
            if ((Object)value == null)
            {
                // the current instance occurs after null in the sort order
                return 1;
            }

            // Ordinal, case-insensitive comparison of the ToString keys, so "ab12" and "AB12"
            // compare as 0 when the other fields match.
            return String.Compare(this.ToString(), value.ToString(), StringComparison.OrdinalIgnoreCase);
        }
        #endregion

        #region IEquatable<LicensePlateIdentification> interface

        // returns true if current object = obj
        // returns false if current object != obj
        /// <summary>
        /// Determines whether the specified LicensePlateIdentification object is equal to the current id object.
        /// </summary>
        /// <param name="obj">The object to compare with the current id object.</param>
        /// <returns>Returns true, if obj is equal to current id object. 
        /// Returns false, if obj is not equal to current id object.</returns>
        public override bool Equals(Object obj)
        {
            if ((Object)obj == null)
            {
                return false;
            }

            LicensePlateIdentification idVal = obj as LicensePlateIdentification;
            if ((Object)idVal == null)
            {
                return false;
            }

            return Equals(idVal);
        }

        /// <summary>
        /// Determines whether the specified LicensePlateIdentification object is equal to the current id object.
        /// </summary>
        /// <param name="obj">LicensePlateIdentification object</param>
        /// <returns>Returns true, if obj is equal to current id object. 
        /// Returns false, if obj is not equal to current id object.</returns>
        public bool Equals(LicensePlateIdentification obj)
        {
            if ((Object)obj == null)
            {
                return false;
            }

            // Uses the same key and comparer as CompareTo, so Equals is true exactly when
            // CompareTo returns 0.
            if (String.Compare(this.ToString(), obj.ToString(), StringComparison.OrdinalIgnoreCase) != 0)
            {
                return false;
            }

            return true;
        }
        #endregion

        #region Public operators

        public static bool operator ==(LicensePlateIdentification objA, LicensePlateIdentification objB)
        {
            // object.Equals returns true for two nulls and false when only one is null, before
            // calling the overridden Equals.
            return object.Equals(objA, objB);
        }

        public static bool operator !=(LicensePlateIdentification objA, LicensePlateIdentification objB)
        {
            return !object.Equals(objA, objB);
        }

        #endregion

        /// <summary>
        /// Gets the hash code for the current LicensePlateIdentification object.
        /// The returning hashcode is based on the implemented ToString().
        /// </summary>
        /// <returns></returns>
        public override int GetHashCode()
        {
            // Uses the same text and comparer as Equals, so equal plates hash alike. Every field
            // is settable, and changing one while the object is a key in a hashed collection
            // changes its hash.
            return StringComparer.OrdinalIgnoreCase.GetHashCode(this.ToString());
        }

        /// <summary>
        /// Returns a String that represents the current Object.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // This text is the key for equality, ordering and hashing:
            // number-type-country-province. Vehicle is left out, so plates that differ only in
            // Vehicle are equal and hash alike. A null field gives an empty segment, so null and
            // "" match. For example, number "AB12" with no type and province "ZH" gives "AB12--",
            // then the country text, then "-ZH".
            StringBuilder idVal = new StringBuilder();

            if (_licenseNumber != null)
            {
                idVal.Append(_licenseNumber);
            }

            idVal.Append("-");
            if (_licenseType != null)
            {
                idVal.Append(_licenseType);
            }
            idVal.Append("-");
            idVal.Append(_country.ToString());
            idVal.Append("-");
            if (_province != null)
            {
                idVal.Append(_province);
            }

            return idVal.ToString();
        }
    }
}
