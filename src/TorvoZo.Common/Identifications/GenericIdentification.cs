using System;
using System.Xml.Serialization;
using System.Text;


namespace TorvoZo.Common.Identifications
{
    /// <summary>
    /// A GenericIdentification can be used as a placeholder when it is not 
    /// known in advance which Identification will be used.
    /// 
    /// It can be used to create a corresponding GenericIdentificationSearchCriteria.
    /// This class provides functionality for conversions between a string and instances
    /// of this class.    
    /// </summary>
    [Serializable]
    public class GenericIdentification : Identification
    {
        #region Attributes

        private string _identificator;
        private string _type;
        private string _subType;
        private string _externalId;
        #endregion Attributes

        #region Properties
        /// <value>
        /// the identifying part of this identification.
        /// </value>
        public string Identificator
        {
            get { return _identificator; }
            set { _identificator = value; }
        }
        /// <value>
        /// A Type attribute can optionally specify a user defined type of this identification.
        /// </value>
        public string Type
        {
            get { return _type; }
            set { _type = value; }
        }
        /// <value>
        /// A SubType attribute can optionally specify a user defined sub type of this identification.
        /// Sub classes or application could interpret it in an own way.
        /// </value>
        public string SubType
        {
            get { return _subType; }
            set { _subType = value; }
        }
        /// <value>
        /// An ExternalId attribute can optionally specify a user defined id of this identificatio.
        /// Sub classes or application could interpret it in an own way.
        /// </value>
        public string ExternalId
        {
            get { return _externalId; }
            set { _externalId = value; }
        }
        #endregion Properties

        #region Constructors

        // Needed for serialization.
        public GenericIdentification()
        { }
        /// <summary>
        /// A null identificator is refused here, but the default constructor and FromString can
        /// still produce an instance with a null Identificator.
        /// </summary>
        public GenericIdentification(string identificator)
        {
            if (identificator == null) throw new ArgumentNullException("identification");
            _identificator = identificator;
        }
        /// <summary>
        /// Only identificator is checked. Type, subType and externalId may be null.
        /// </summary>
        public GenericIdentification(string identificator, string type, string subType, string externalId)
        {
            if (identificator == null) throw new ArgumentNullException("identification");
            _identificator = identificator;
            _type = type;
            _subType = subType;
            _externalId = externalId;
        }
        /// <summary>
        /// Strings are immutable, so sharing the references still gives an independent copy.
        /// </summary>
        public GenericIdentification(GenericIdentification obj)
        {
            if (obj == null) throw new ArgumentNullException("obj");
            _identificator = obj._identificator;
            _type = obj._type;
            _subType = obj._subType;
            _externalId = obj._externalId;
        }
        #endregion Constructors

        #region Methods

        /// <summary>
        /// Creates a corresponding GenericIdentificationSearchCriteria
        /// </summary>
        /// <returns>the created search criteria</returns>
        public override IdentificationSearchCriteria
            CreateIdentificationSearchCriteria()
        {
            // Null parts are passed on to the criteria unchanged.
            GenericIdentificationSearchCriteria criteria =
                new GenericIdentificationSearchCriteria();
            criteria.Identificator = _identificator;
            criteria.Type = _type;
            criteria.SubType = _subType;
            criteria.ExternalId = _externalId;
            return criteria;
        }

        /// <summary>
        /// Creates a copy of this instance
        /// </summary>
        public override object Clone()
        {
            // The clone is equal to this instance under Equals but is a separate object.
            return new GenericIdentification(this);
        }

        /// <summary>
        /// Checks whether another identification object is less than this
        /// one by comparing their identificator parts
        /// in alphabetic order.
        /// </summary>
        /// <param name="obj">the object to check</param>
        /// <returns>1 if the other identification is less than
        /// 0 if both have the same identificator
        /// -1 if the other identification is greater than</returns>
        public override int CompareTo(object obj)
        {
            // null is always less than an object
            if (obj == null) return 1;
            GenericIdentification identification = obj 
                as GenericIdentification;
            // Any other type, including another Identification subclass, throws instead of being
            // ordered against this one.
            if (identification == null) 
                throw new ArgumentException("incompatible type", "obj");
            return CompareTo(identification);
        }

        /// <summary>
        /// Checks whether another identification object is less than this
        /// one by comparing 
        /// 1. their identificator parts
        /// 2. their type parts
        /// 3. their subtype parts
        /// 4. their extenalId parts
        /// in alphabetic order.
        /// </summary>
        /// <param name="value">the object to check</param>
        /// <returns>1 if the other identification is less than
        /// 0 if both have the same identificator
        /// -1 if the other identification is greater than</returns>
        public int CompareTo(GenericIdentification value)
        {
            // null is always less than an object
            if (value == null) return 1;
            // If the fields of subject has a value and the fields of object has no value
            // it is also bigger.
            if (Identificator != null && value.Identificator == null) return 1;
            // If the fields of subject is null and the fields of object has a value it
            // is also smaller.
            if (Identificator == null && value.Identificator != null) return -1;
            // When both are set, the text decides unless it ties. When both are null, it counts as
            // a tie and Type decides.
            if (Identificator != null && value.Identificator != null)
            {
                // Equals is ordinal, while String.CompareTo uses the current culture, so the tie
                // test and the ordering may follow different rules.
                if (Identificator.Equals(value.Identificator)) return CompareToUsingType(value);
                else                                           return Identificator.CompareTo(value.Identificator);
            }
            else
            {
                return CompareToUsingType(value);
            }
        }
        /// <summary>
        /// Each later part uses the same scheme: a set value sorts after null, two set values
        /// compare as text, and a tie passes on to the next part.
        /// </summary>
        private int CompareToUsingType(GenericIdentification value)
        {
            // If the fields of subject has a value and the fields of object has no value
            // it is also bigger.
            if (Type != null && value.Type == null) return 1;
            // If the fields of subject is null and the fields of object has a value it
            // is also smaller.
            if (Type == null && value.Type != null) return -1;
            if (Type != null && value.Type != null)
            {
                if (Type.Equals(value.Type)) return CompareToUsingSubType(value);
                else                         return Type.CompareTo(value.Type);
            }
            return CompareToUsingSubType(value);
        }
        private int CompareToUsingSubType(GenericIdentification value)
        {
            // If the fields of subject has a value and the fields of object has no value
            // it is also bigger.
            if (SubType != null && value.SubType == null) return 1;
            // If the fields of subject is null and the fields of object has a value it
            // is also smaller.
            if (SubType == null && value.SubType != null) return -1;
            if (SubType != null && value.SubType != null)
            {
                if (SubType.Equals(value.SubType)) return CompareToUsingExternalId(value);
                else                               return SubType.CompareTo(value.SubType);
            }
            return CompareToUsingExternalId(value);
        }
        private int CompareToUsingExternalId(GenericIdentification value)
        {
            // If the fields of subject has a value and the fields of object has no value
            // it is also bigger.
            if (ExternalId != null && value.ExternalId == null) return 1;
            // If the fields of subject is null and the fields of object has a value it
            // is also smaller.
            if (ExternalId == null && value.ExternalId != null) return -1;
            if (ExternalId != null && value.ExternalId != null)
                return ExternalId.CompareTo(value.ExternalId);
            // This is reached only when every part is null on both sides or ordinally equal, which
            // is the same condition under which Equals returns true.
            return 0;
        }


        /// <summary>
        /// Checks whether another object is equal to this one.
        /// </summary>
        /// <param name="obj">the object to compare</param>
        /// <returns>true if the other object is equal to this one
        /// false otherwise</returns>
        public override bool Equals(object obj)
        {
            if (obj == null) return false;
            GenericIdentification identification = obj 
                as GenericIdentification;
            if (identification == null) return false;
            return Equals(identification);
        }

        /// <summary>
        /// Checks whether another GenericIdentification is equal to this one
        /// </summary>
        /// <param name="obj">the GenericIdentification to check</param>
        /// <returns>true if both GenericIdentification share the same identification
        /// false otherwise</returns>
        public bool Equals(GenericIdentification obj)
        {
            // The cast to object bypasses the overloaded == operator, which would call back into
            // Equals.
            if ((object)obj == null) return false;
            // Each part must be null on both sides or ordinally equal. The parts are checked in
            // the same order that CompareTo uses.
            if (Identificator == null && obj.Identificator != null ||
                Identificator != null && obj.Identificator == null)
                return false;
            else if (Identificator != null && obj.Identificator != null &&
                !Identificator.Equals(obj.Identificator))
                return false;
            else if (Type == null && obj.Type != null ||
                Type != null && obj.Type == null)
                return false;
            else if (Type != null && obj.Type != null &&
                !Type.Equals(obj.Type))
                return false;
            else if (SubType == null && obj.SubType != null ||
                SubType != null && obj.SubType == null)
                return false;
            else if (SubType != null && obj.SubType != null &&
                !SubType.Equals(obj.SubType))
                return false;
            else if (ExternalId == null && obj.ExternalId != null ||
                ExternalId != null && obj.ExternalId == null)
                return false;
            else if (ExternalId != null && obj.ExternalId != null &&
                !ExternalId.Equals(obj.ExternalId))
                return false;
            return true;
        }

        /// <summary>
        /// Checks two identifications for equality.
        /// </summary>
        /// <param name="objA">the first object to compare</param>
        /// <param name="objB">the second object to compare</param>
        /// <returns>true if both objects are equal</returns>
        public static bool operator ==(GenericIdentification objA,
            GenericIdentification objB)
        {
            // This calls the static object.Equals. It returns true for two nulls and false when
            // only one is null, before Equals(object) is reached, so the operator never calls
            // itself.
            return Equals(objA, objB);
        }

        /// <summary>
        /// Checks two identifications for inequality.
        /// </summary>
        /// <param name="objA">the first object to compare</param>
        /// <param name="objB">the second object to compare</param>
        /// <returns>true if both objects are not equal</returns>
        public static bool operator !=(GenericIdentification objA,
            GenericIdentification objB)
        {
            return !Equals(objA, objB);
        }

        /// <summary>
        /// Returns the "unique" hash code for this instance
        /// </summary>
        /// <returns>the hash code</returns>
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        /// <summary>
        /// Returns the identification as a string. The following format
        /// is used: 
        /// Identificator-Type-Subtype-ExternalId
        /// If a property is not set, then it is represented by an empty 
        /// string.
        /// </summary>
        /// <returns>the identification as a string</returns>
        public override String ToString()
        {
            // Null parts are written as nothing, so the three dashes are always present; an
            // instance with all parts null gives "---".
            StringBuilder buf = new StringBuilder();
            if (_identificator != null) buf.Append(_identificator);
            buf.Append("-");
            if (_type != null) buf.Append(_type);
            buf.Append("-");
            if (_subType != null) buf.Append(_subType);
            buf.Append("-");
            if (_externalId != null) buf.Append(_externalId);

            return buf.ToString();
        }

        /// <summary>
        /// Creates a GenericIdentification based on a text string. The following
        /// format is used:
        /// Identificator-Type-SubType-ExternalId.
        /// This format is the same as the one used in the ToString method.
        /// </summary>
        /// <exception cref="ArgumentNullException">
        /// Will be thrown, if the specified data is null or "".
        /// </exception>
        /// <exception cref="ArgumentException">
        /// Will be thrown, if the specified data does not describe a 
        /// GenericIdentification.
        /// </exception>
        /// <param name="data">a text string describing a identification</param>
        /// <returns>a GenericIdentification instance</returns>
        public static GenericIdentification FromString(string data)
        {
            // An empty string is rejected with ArgumentNullException, the same as null, not with
            // ArgumentException.
            if (String.IsNullOrEmpty(data))
                throw new ArgumentNullException("data");
            GenericIdentification identification = null;
            string[] parts = data.Split('-');

            // Exactly four pieces are required, so a part that itself contains '-' yields extra
            // pieces and the text is rejected; such an instance cannot be rebuilt from its own
            // ToString output.
            if (parts.Length == 4)
            {
                identification = new GenericIdentification();
                // Empty pieces become null, so "" and null are not told apart after parsing.
                // Example: "A-B--D" gives Identificator "A", Type "B", SubType null and ExternalId
                // "D", and "---" gives all four parts null.
                if (!String.IsNullOrEmpty(parts[0]))
                    identification._identificator = parts[0];
                if (!String.IsNullOrEmpty(parts[1]))
                    identification._type = parts[1];
                if (!String.IsNullOrEmpty(parts[2]))
                    identification._subType = parts[2];
                if (!String.IsNullOrEmpty(parts[3]))
                    identification._externalId = parts[3];
            }
            else
            {
                throw new ArgumentException("the specified data do not describe " +
                                            "a 'GenericIdentification'", "data");
            }
            return identification;
        }
        #endregion Methods

    }

}
