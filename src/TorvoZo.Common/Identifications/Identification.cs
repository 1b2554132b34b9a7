using System;
using System.Xml.Serialization;

namespace TorvoZo.Common.Identifications
{
	/// <summary>
	/// Serialisierbares und vergleichbares Objekt, welches zur Identifikationsfindung benutzt werden kann (z.B. bei GET-Requests).<br/>
	/// Ähnlich dem Vorgehen beim Request-Response-Pattern, existiert zu jedem Identifikationsobjekt ein entsprechendes Suchkriterium um dessen eigentliche Inhalte, sofern im System vorhanden, finden bzw. validieren zu können.
	/// Von Identification soll nicht direkt innerhalb der Anwendung Gebrauch gemacht werden,
	/// stattdessen soll man eine konkrete Identifikationsklasse wie <see cref="BarcodeTicketIdentification"/> etc. verwenden.
	/// </summary>
	[Serializable]
	[XmlInclude( typeof(RfidTicketIdentification) )]
	[XmlInclude( typeof(GenericIdentification) )]
	[XmlInclude( typeof(LicensePlateIdentification) )]
	[XmlInclude( typeof(CreditCardIdentification) )]
	[XmlInclude( typeof(DataCarrierDescriptor) )]
	[XmlInclude( typeof(BarcodeTicketIdentification) )]
	[XmlInclude( typeof(MagnetTicketIdentification) )]
	[XmlInclude( typeof(Identification) )]
	public abstract class Identification :
		ICloneable,
		IComparable
	{
		/// <summary>
		/// Returns the corresponding search criteria, that can be used for finding objects.<br/>
		/// See also: <see cref="IdentificationSearchCriteria"/>.
		/// </summary>
		/// <returns>The corresponding search criteria used to find specific objects.</returns>
		public abstract IdentificationSearchCriteria CreateIdentificationSearchCriteria();
		/// <summary>
		/// Clones the object, creating a new instance with equal members.
		/// </summary>
		/// <returns>Deep copy of object instance.</returns>
		public abstract object Clone();

		#region Constants

		/// <summary>
		/// Constant representations of identification values.
		/// </summary>
		protected sealed class Constants
		{
			/// <summary>
			/// Prefix of barcode sources.
			/// </summary>
			public const string BarcodePrefix = @"12-";
			/// <summary>
			/// Prefix of magnetic ticket sources.
			/// </summary>
			public const string MagneticPrefix = @"0-";

			// HIDE
			private Constants() { }
		}

		#endregion

		#region Comparators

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
		public abstract int CompareTo(object obj);

		/// <summary>
		/// Less-than operator for ticket identifications.
		/// </summary>
		/// <param name="objA">First object instance.</param>
		/// <param name="objB">Second object instance.</param>
		/// <exception cref="ArgumentNullException">Thrown when referenced instance is null.</exception>
		/// <returns>True if the first descriptor is less than the second descriptor.</returns>
		public static bool operator <( Identification objA, Identification objB )
		{
			// The cast to object makes this a reference check, so the overloaded equality operator
			// of this class is not used here. Only the left operand must be set; a null right
			// operand is passed to CompareTo, which decides its order.
			if( (object) objA == null )
			{
				throw new ArgumentNullException( @"objA" );
			}

			// CompareTo is dispatched on the runtime type of objA, so comparing two different
			// concrete identification types follows that subclass's rules and may throw.
			return objA.CompareTo( objB ) < 0;
		}

		/// <summary>
		/// Greater-than operator for ticket identifications.
		/// </summary>
		/// <param name="objA">First object instance.</param>
		/// <param name="objB">Second object instance.</param>
		/// <exception cref="ArgumentNullException">Thrown when referenced instance is null.</exception>
		/// <returns>True, if the first descriptor greater than the second descriptor.</returns>
		public static bool operator >( Identification objA, Identification objB )
		{
			if( (object) objA == null )
			{
				throw new ArgumentNullException( @"objA" );
			}

			return objA.CompareTo( objB ) > 0;
		}

		/// <summary>
		/// Equality operator for ticket identifications.
		/// </summary>
		/// <param name="objA">First object instance.</param>
		/// <param name="objB">Second object instance.</param>
		/// <returns>True, if both instances are considered equal.</returns>
		public static bool operator ==( Identification objA, Identification objB )
		{
			// object.Equals returns true for two nulls, false if only one is null, and otherwise
			// calls the virtual Equals of objA, so the concrete subclass decides equality.
			return object.Equals( objA, objB );
		}

		/// <summary>
		/// Inequality operator for ticket identifications.
		/// </summary>
		/// <param name="objA">First object instance.</param>
		/// <param name="objB">Second object instance.</param>
		/// <returns>True, if both instances are not considered equal.</returns>
		public static bool operator !=( Identification objA, Identification objB )
		{
			// Kept as the exact negation of the equality operator so that both operators always
			// agree.
			return !object.Equals( objA, objB );
		}

		#endregion

		#region Overridden Methods

		/// <summary>
		/// Hashcode of the object instance.
		/// </summary>
		/// <returns>Hashcode of the object instance.</returns>
		public override int GetHashCode()
		{
			return base.GetHashCode();
		}

		/// <summary>
		/// Returns a boolean whether the object instances are equal.
		/// </summary>
		/// <param name="obj">Object instance to compare to.</param>
		/// <returns>Equality of the objects.</returns>
		public override bool Equals( object obj )
		{
			if( obj == null )
			{
				return false;
			}

			Identification objDescriptor = obj as Identification;
			// Reference check through object, so the overloaded operators are not involved.
			if( (object) objDescriptor == null )
			{
				return false;
			}

			// Here any two non-null identifications pass; concrete subclasses override Equals to
			// compare their own values.
			return true;
		}

		#endregion
	}
}
