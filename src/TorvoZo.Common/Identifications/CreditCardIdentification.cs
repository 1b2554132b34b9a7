using System;
using System.Text;
using TorvoZo.Common;

namespace TorvoZo.Common.Identifications
{
    /// <summary>
    /// This class represents static information of a credit card. <br />
    /// Implements the <see cref="IIdentification"/> interface.
    /// </summary>

    [Serializable]
    public class CreditCardIdentification : Identification
    {
        private string _hashedNumber;
        private string _maskedNumber;
        private string _cardType;

        /// <summary>
        /// The hashed number of this credit card.
        /// </summary>
        public string HashedNumber
        {
            get { return _hashedNumber; }
            set { _hashedNumber = value; }
        }

        /// <summary>
        /// The masked number of this credit card.
        /// </summary>
        public string MaskedNumber
        {
            get { return _maskedNumber; }
            set { _maskedNumber = value; }
        }

        /// <summary>
        /// The type of the credit card.
        /// </summary>
        public string CardType
        {
            get { return _cardType; }
            set { _cardType = value; }
        }

        /// <summary>
        /// Constructs an empty CreditCardIdentification object.
        /// </summary>
        public CreditCardIdentification()
        {

        }

        /// <summary>
        /// Constructs a CreditCardIdentification object.
        /// </summary>
        /// <param name="hashedNumber"></param>
        public CreditCardIdentification(String hashedNumber)
        {
            if (hashedNumber == null)
            {
                throw new ArgumentNullException("hashedNumber");
            }

            this._hashedNumber = hashedNumber;
        }

        /// <summary>
        /// Constructs a CreditCardIdentification object.
        /// </summary>
        /// <param name="hashedNumber"></param>
        /// <param name="maskedNumber"></param>
        /// <param name="cardType"></param>
        public CreditCardIdentification(String hashedNumber, String maskedNumber, String cardType)
        {
            // This overload requires all three values, whereas the single-argument one leaves
            // masked number and card type null.
            if (hashedNumber == null)
            {
                throw new ArgumentNullException("hashedNumber");
            }

            if (maskedNumber == null)
            {
                throw new ArgumentNullException("maskedNumber");
            }

            if (cardType == null)
            {
                throw new ArgumentNullException("cardType");
            }

            this._hashedNumber = hashedNumber;
            this._maskedNumber = maskedNumber;
            this._cardType = cardType;
        }

        /// <summary>
        /// Constructs a CreditCardIdentification object.
        /// </summary>
        /// <param name="obj"></param>
        public CreditCardIdentification(CreditCardIdentification obj)
        {
            if (obj == null)
            {
                throw new ArgumentNullException("obj");
            }

            this._hashedNumber = obj._hashedNumber;
            this._maskedNumber = obj._maskedNumber;
            this._cardType = obj._cardType;
        }

        /// <summary>
        /// Creates a Identification search criteria for this ID.
        /// </summary>
        public override IdentificationSearchCriteria CreateIdentificationSearchCriteria()
        {
            CreditCardIdentificationSearchCriteria criteria = new CreditCardIdentificationSearchCriteria();

            // The hashed number is the search identifier. Masked number and card type are copied
            // as they are, null included.
            criteria.Identificator = _hashedNumber;
            criteria.CardType = _cardType;
            criteria.MaskedNumber = _maskedNumber;

            return criteria;
        }

        #region IIdentification Interface

        /// <summary>
        /// Creates a object of type CreditCardIdentification.
        /// </summary>
        public override object Clone()
        {
            // Copies the three field references. Strings are immutable, so later setter calls on
            // either object leave the other unchanged.
            return new CreditCardIdentification(this);
        }

        /// <summary>
        /// Compares the current CreditCardIdentification to the specified value.
        /// </summary>
        /// <param name="obj">an object of CreditCardIdentification</param>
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
            CreditCardIdentification value = obj as CreditCardIdentification;
            if (value == null)
            {
                throw new ArgumentException("incompatible type", "obj");
            }
            return this.CompareTo(value);
        }
        #endregion

        #region IComparable<CreditCardIdentification> interface

        /// <summary>
        /// Compares the current CreditCardIdentification to the specified value.
        /// </summary>
        /// <param name="value">a CreditCardIdentification object</param>
        /// <returns>
        /// The return value has these meanings:
        /// Value | Meaning
        /// value &lt; 0 - This instance is less than value. 
        /// value = 0 - This instance is equal to value. 
        /// value &gt; 0 - This instance is greater than value. -or- value is null.
        /// </returns>
        public int CompareTo(CreditCardIdentification value)
        {
            if ((Object)value == null)
            {
                // the current instance occurs after null in the sort order
                return 1;
            }

            // Ordinal, case-insensitive comparison of the ToString keys, so values that differ
            // only in letter case compare as 0.
            return String.Compare(this.ToString(), value.ToString(), StringComparison.OrdinalIgnoreCase);
        }
        #endregion

        #region IEquatable<CreditCardIdentification> interface

        // returns true if current object = obj
        // returns false if current object != obj
        /// <summary>
        /// Determines whether the specified CreditCardIdentification object is equal to the current id object.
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

            CreditCardIdentification idVal = obj as CreditCardIdentification;
            if ((Object)idVal == null)
            {
                return false;
            }

            return Equals(idVal);
        }

        /// <summary>
        /// Determines whether the specified CreditCardIdentification object is equal to the current id object.
        /// </summary>
        /// <param name="obj">CreditCardIdentification object</param>
        /// <returns>Returns true, if obj is equal to current id object. 
        /// Returns false, if obj is not equal to current id object.</returns>
        public bool Equals(CreditCardIdentification obj)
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

        public static bool operator ==(CreditCardIdentification objA, CreditCardIdentification objB)
        {
            // object.Equals treats two nulls as equal and one null as unequal before calling the
            // overridden Equals.
            return object.Equals(objA, objB);
        }

        public static bool operator !=(CreditCardIdentification objA, CreditCardIdentification objB)
        {
            return !object.Equals(objA, objB);
        }

        #endregion

        /// <summary>
        /// Gets the hash code for the current CreditCardIdentification object.
        /// The returning hashcode is based on the implemented ToString().
        /// </summary>
        /// <returns></returns>
        public override int GetHashCode()
        {
            // Uses the same text and comparer as Equals, so equal cards hash alike. The setters
            // change this key, so a card must not be changed while it is a key in a hashed
            // collection.
            return StringComparer.OrdinalIgnoreCase.GetHashCode(this.ToString());
        }

        /// <summary>
        /// Returns a String that represents the current Object.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // Equality, ordering and hashing all use this hashed-masked-cardType text. A null
            // field gives an empty segment, so null and "" match. The parameterless constructor
            // yields "--", so all such empty instances are equal to each other.
            StringBuilder idVal = new StringBuilder();

            if (_hashedNumber != null)
            {
                idVal.Append(_hashedNumber);
            }

            idVal.Append("-");
            if (_maskedNumber != null)
            {
                idVal.Append(_maskedNumber);
            }
            idVal.Append("-");
            if (_cardType != null)
            {
                idVal.Append(_cardType);
            }
            
            return idVal.ToString();
        }
    }
}
