using System;
using System.Globalization;

namespace TorvoZo.Common.Identifications
{
	/// <summary>
	/// Identification of an RFID Ticket.
	/// </summary>
	[Serializable]
	public class RfidTicketIdentification : Identification
	{
		private UInt64 _serialNumber;

		/// <summary>
		/// UInt64 is not a CLS type, so languages without unsigned integers cannot use this
		/// property. The range is 0 to 18446744073709551615.
		/// </summary>
		[CLSCompliant( false )]
		public UInt64 SerialNumber
		{
			get
			{
				return _serialNumber;
			}
			// Changing the value of an instance that is already a dictionary key or set member
			// changes its hash code.
			set
			{
				_serialNumber = value;
			}
		}

		public override object Clone()
		{
			// The only field is a value type, so the copy shares no state with the original.
			return new RfidTicketIdentification( this );
		}

		/// <summary>
		/// A public parameterless constructor is required by XmlSerializer; the serial number then
		/// starts at 0.
		/// </summary>
		public RfidTicketIdentification() { }

		public RfidTicketIdentification( UInt64 serialNumber )
		{
			_serialNumber = serialNumber;
		}

		/// <summary>
		/// Default copy constructor.
		/// </summary>
		/// <param name="obj">Object to copy.</param>
		/// <exception cref="ArgumentNullException">Thrown when referenced instance is null.</exception>
		public RfidTicketIdentification( RfidTicketIdentification obj )
		{
			if( (object) obj == null )
			{
				throw new ArgumentNullException( @"obj" );
			}

			_serialNumber = obj._serialNumber;
		}

		/// <summary>
		/// Creates the corresponding search criteria for the identification.<br/>
		/// The search criteria can be used to find the instance to an identification.<br/>
		/// See also: <see cref="IdentificationSearchCriteria"/>.
		/// </summary>
		/// <remarks>
		/// Avoids concept violation when not returning null.
		/// </remarks>
		/// <returns>
		/// The search criteria that can be used to find object instances using an identification.
		/// </returns>
		public override IdentificationSearchCriteria CreateIdentificationSearchCriteria()
		{
			RfidIdentificationSearchCriteria result = new RfidIdentificationSearchCriteria();
			// The identificator holds the serial number as decimal digits, e.g. 42 becomes "42".
			result.Identificator = _serialNumber.ToString();
			return result;
		}

		/// <summary>
		/// Compares the instance to a given object, see <see cref="IComparable.CompareTo"/>.<br/>
		/// If obj is null, the method will return a positive value indicating that this instance preceeds obj.
		/// </summary>
		/// <param name="obj">Object to compare to.</param>
		/// <returns>
		/// A negative integer if this instance is considered 'less than' the compared object,
		/// zero if both instances are considered equal,
		/// 1 if this instance is considered 'greater than' the compared object,
		/// or the compared object is null.
		/// </returns>
		public override int CompareTo( object obj )
		{
			if( obj == null )
			{
				// Null sorts before every instance, so this instance counts as greater.
				return 1;
			}

			RfidTicketIdentification objIdentification = obj as RfidTicketIdentification;

			if( (object) objIdentification == null )
			{
				// Other identification types cannot be ordered against this one, so sorting a
				// mixed list throws ArgumentException.
				throw new ArgumentException( @"incompatible type", @"obj" );
			}

			return CompareTo( objIdentification );
		}

		/// <summary>
		/// Compares the instance to a given RFID identification, returns the result of the number's <see cref="IComparable.CompareTo"/> attribute.<br/>
		/// If value is null, the method will return a positive value indicating that this instance preceeds value.
		/// </summary>
		/// <param name="value">RFID identification to compare to.</param>
		/// <returns>
		/// A negative integer if this instance is considered 'less than' the compared object.<br/>
		/// Zero if both instances are considered equal.<br/>
		/// 1 if this instance is considered 'greater than' the compared object,<br/>
		/// or the compared object is null.
		/// </returns>
		public int CompareTo( RfidTicketIdentification value )
		{
			if( (object) value == null )
			{
				return 1;
			}

			// The comparison is unsigned, so 18446744073709551615 sorts after 1 rather than before
			// it.
			return _serialNumber.CompareTo( value._serialNumber );
		}

		/// <summary>
		/// Compares the instance to a given object.
		/// </summary>
		/// <param name="obj">Object to compare to.</param>
		/// <returns>True, if the object is not null and <see cref="Equals(RfidTicketIdentification)"/> is also true.</returns>
		public override bool Equals( object obj )
		{
			if( obj == null )
			{
				return false;
			}

			RfidTicketIdentification objIdentification = obj as RfidTicketIdentification;

			if( (object) objIdentification == null )
			{
				// An identification of another type is never equal to this one, even when its text
				// looks the same.
				return false;
			}

			return Equals( objIdentification );
		}

		/// <summary>
		/// Compares the instance to a given RFID identification by using the inner RFID serial numbers.
		/// </summary>
		/// <param name="obj">Object to compare to.</param>
		/// <returns>
		/// True, if both RFID identifications can be considered equal - meaning their serial numbers are identical.
		/// </returns>
		public bool Equals( RfidTicketIdentification obj )
		{
			if( (object) obj == null )
			{
				return false;
			}

			return _serialNumber.Equals( obj._serialNumber );
		}

		/// <summary>
		/// Checks an RFID identifications for equality.<br/>
		/// See also: <see cref="Equals(RfidTicketIdentification)"/>.
		/// </summary>
		/// <param name="objA">First object instance.</param>
		/// <param name="objB">Second object instance.</param>
		/// <returns>
		/// True, if both RFID identifications can be considered equal - meaning their serial numbers are identical.
		/// </returns>
		public static bool operator ==( RfidTicketIdentification objA, RfidTicketIdentification objB )
		{
			// This ends in the typed Equals through the virtual Equals(object), so two separate
			// instances with the same serial number are equal.
			return object.Equals( objA, objB );
		}

		/// <summary>
		/// Checks an RFID identifications for inequality.<br/>
		/// See also: <see cref="Equals(RfidTicketIdentification)"/>.
		/// </summary>
		/// <param name="objA">First object instance.</param>
		/// <param name="objB">Second object instance.</param>
		/// <returns>
		/// True, if both RFID identifications can't be considered equal - meaning their serial numbers are not identical.
		/// </returns>
		public static bool operator !=( RfidTicketIdentification objA, RfidTicketIdentification objB )
		{
			return !object.Equals( objA, objB );
		}

		/// <summary>
		/// HashCode using the <see cref="Object.GetHashCode"/> result of the serial number member.
		/// </summary>
		/// <returns>Hashcode of the serial number.</returns>
		public override int GetHashCode()
		{
			// Equal serial numbers always give equal hash codes, which matches Equals.
			return _serialNumber.GetHashCode();
		}

		/// <summary>
		/// Creates a string representation of the RFID ticket identification.
		/// </summary>
		/// <returns>String representation of the RFID ticket identification.</returns>
		public override string ToString()
		{
			// Invariant culture gives a plain digit string that FromString reads back, e.g. 1234
			// becomes "1234".
			return _serialNumber.ToString( CultureInfo.InvariantCulture );
		}

		/// <summary>
		/// Creates an RFID Identification from an RFID serial number representation given by a string.
		/// </summary>
		/// <remarks>
		/// If conversion fails, an exception is thrown.
		/// </remarks>
		/// <param name="data">Data string.</param>
		/// <exception cref="ArgumentNullException">Thrown when referenced instance is null.</exception>
		public static RfidTicketIdentification FromString( string data )
		{
			// An empty string is also reported as ArgumentNullException.
			if( string.IsNullOrEmpty( data ) )
			{
				throw new ArgumentNullException( @"data" );
			}

			// Non-numeric text throws FormatException, and values outside 0 to
			// 18446744073709551615, such as "-1", throw OverflowException. Leading and trailing
			// white space is accepted.
			UInt64 value = UInt64.Parse( data, System.Globalization.CultureInfo.InvariantCulture );
			return new RfidTicketIdentification( value );
		}
	}
}
