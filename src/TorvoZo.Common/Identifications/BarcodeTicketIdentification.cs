/*
 * Holds a ticket identifier string and a barcode symbology, and turns them into barcode search
 * criteria, copies, comparisons and text. A new instance starts as id "0000000" with
 * Interleaved2Of5. Equality and ordering look only at the ticket id, compared ordinally and
 * ignoring case, so the symbology never affects them. FromString removes a leading "12-" before
 * building an instance, while ToString returns just the id.
 */
using System;
using System.Xml.Serialization;
using TorvoZo.Common.Attributes;

#pragma warning disable 1591
namespace TorvoZo.Common.Identifications
{
	/// <summary>
	/// Contains the information of a (barcode) ticket.
	/// </summary>
	[Serializable]
	public class BarcodeTicketIdentification : Identification
	{
		#region ...Properties...

		// --- TicketId ---------------------------------------------------------------------

		public string TicketId
		{
			get { return _ticketId; }
			set { _ticketId = value; }
		}

		// --- Symbology --------------------------------------------------------------------

		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId = "Symbology")]
		public BarcodeSymbology Symbology
		{
			get { return _symbology; }
			set { _symbology = value; }
		}

		#endregion

		#region ...Fields...

		/// <summary>
		/// The parameterless constructor keeps these defaults. The other constructors overwrite
		/// both fields.
		/// </summary>
		private string _ticketId = "0000000";
		private BarcodeSymbology _symbology = BarcodeSymbology.Interleaved2Of5;

		#endregion

		#region ...Constructor...

		/// <summary>
		/// Initializes an instance of <see cref="BarcodeTicketIdentification"/>.
		/// </summary>
		public BarcodeTicketIdentification()
		{
		}

		public BarcodeTicketIdentification(string identification, BarcodeSymbology symbology)
		{
			if (identification == null) throw new ArgumentNullException("identification");
			_ticketId = identification;
			_symbology = symbology;
		}

		public BarcodeTicketIdentification(string identification)
		{
			if (identification == null) throw new ArgumentNullException("identification");
			_ticketId = identification;
			_symbology = BarcodeSymbology.Interleaved2Of5;
		}


		public BarcodeTicketIdentification(BarcodeTicketIdentification obj)
		{
			// The overloaded == goes through object.Equals, which treats two nulls as equal, so
			// this test is true only when obj is null.
			if (obj == (BarcodeTicketIdentification)null) throw new ArgumentNullException("obj");
			_ticketId = obj._ticketId;
			_symbology = obj._symbology;
		}

		#endregion

		#region ...Methods...

		public override IdentificationSearchCriteria CreateIdentificationSearchCriteria()
		{
			BarcodeIdentificationSearchCriteria criteria = new BarcodeIdentificationSearchCriteria();
			criteria.Identificator = _ticketId;
			// Symbology is copied only when it is not the enum's zero value. Otherwise the
			// criteria keeps whatever Symbology it was created with.
			if (_symbology != 0)
			{
				criteria.Symbology = _symbology;
			}
			return criteria;
		}

		public override object Clone()
		{
			// The copy constructor copies both the id and the symbology, so the clone matches this
			// instance field for field.
			return new BarcodeTicketIdentification(this);
		}

		public override int CompareTo(object obj)
		{
			if (obj == null) return 1;
			BarcodeTicketIdentification objj = obj as BarcodeTicketIdentification;
			// A non-null argument of any other type throws instead of being ordered.
			if (objj == (BarcodeTicketIdentification)null) throw new ArgumentException("incompatible type", "obj");
			return CompareTo(objj);
		}

		public int CompareTo(BarcodeTicketIdentification value)
		{
			if (value == (BarcodeTicketIdentification)null) return 1;
			// For example, "ab12" and "AB12" compare as 0, and a null argument sorts before this
			// instance.
			return string.Compare(TicketId, value.TicketId, StringComparison.OrdinalIgnoreCase);
		}

		public override bool Equals(object obj)
		{
			if (obj == null) return false;
			BarcodeTicketIdentification objj = obj as BarcodeTicketIdentification;
			if (objj == (BarcodeTicketIdentification)null) return false;
			return Equals(objj);
		}

		public bool Equals(BarcodeTicketIdentification obj)
		{
			if ((object)obj == null) return false;
			// Two instances with the same id but different symbologies are equal.
			if (string.Compare(TicketId, obj.TicketId, StringComparison.OrdinalIgnoreCase) != 0) return false;
			return true;
		}

		public static bool operator ==(BarcodeTicketIdentification objA, BarcodeTicketIdentification objB)
		{
			return object.Equals(objA, objB);
		}

		public static bool operator !=(BarcodeTicketIdentification objA, BarcodeTicketIdentification objB)
		{
			return !object.Equals(objA, objB);
		}

		public override int GetHashCode()
		{
			return base.GetHashCode();
		}

		public override string ToString()
		{
			return _ticketId;
		}

		public static BarcodeTicketIdentification FromString(string data)
		{

			// An empty string also throws ArgumentNullException, not only null.
			if (string.IsNullOrEmpty(data)) throw new ArgumentNullException("data");
			// For example, "12-0451" gives id "0451", and "12-" alone gives an empty id.
			if (data.StartsWith("12-"))
			{
				return new BarcodeTicketIdentification(data.Substring("12-".Length));
			}
			return new BarcodeTicketIdentification(data);
		}

		#endregion
	}
}
#pragma warning restore 1591
