using System;
using System.Xml.Schema;
using System.Xml.Serialization;
using System.Xml;
using System.Globalization;

namespace TorvoZo.Common
{
	/// <summary>
	/// A Struct representing a Date.
	/// </summary>
	[Serializable]
	public struct Date : IComparable, IXmlSerializable
	{
		/// <summary>
		/// The underlying Date Time of the Date Object.
		/// </summary>
		private DateTime _dateTime;

		/// <summary>
		/// Gets the Underlying DateTime Object of the Date.
		/// </summary>
		public DateTime DateTime
		{
			get { return _dateTime; }
		}

		/// <summary>
		/// Gets the Year of the Date Object.
		/// </summary>
		public int Year
		{
			get { return _dateTime.Year; }
		}

		/// <summary>
		/// Gets the Month of the Date Object.
		/// </summary>
		public int Month
		{
			get { return _dateTime.Month; }
		}

		/// <summary>
		/// Gets the Day of the Date Object.
		/// </summary>
		public int Day
		{
			get { return _dateTime.Day; }
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Date"/> struct.
		/// </summary>
		/// <param name="year">The year of the date.</param>
		/// <param name="month">The month of the date.</param>
		/// <param name="day">The day of the date.</param>
		public Date(int year, int month, int day)
		{
			// Throws ArgumentOutOfRangeException when the parts do not form a real calendar day,
			// such as month 13 or day 31 in a 30-day month.
			_dateTime = new DateTime(year, month, day, 0, 0, 0, 0);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Date"/> struct.
		/// </summary>
		/// <param name="dateTime">A Instance of DateTime from where the Date should be initialized from.</param>
		public Date(DateTime dateTime)
		{
			// Only year, month and day are kept. The time of day is dropped and Kind becomes
			// Unspecified, so every Date sits at midnight and equal days compare equal.
			_dateTime = new DateTime(dateTime.Year, dateTime.Month, dateTime.Day, 0, 0, 0, 0);
		}

		#region Conversions

		/// <summary>
		/// Converts the Date to a string.
		/// </summary>
		/// <returns>
		/// A string that represent the Date.
		/// </returns>
		public override string ToString()
		{
			// Uses the current culture's short date pattern, so the text can differ between
			// machines. WriteXml uses a fixed layout instead.
			return _dateTime.ToShortDateString();
		}

		/// <summary>
		/// Converts the Date to a string using an alternative format.
		/// </summary>
		/// <param name="format">The string format to use.</param>
		/// <returns>
		/// A string representing the value of the Date instance
		/// </returns>
		public string ToString(string format)
		{
			return _dateTime.ToString(format, CultureInfo.CurrentCulture);
		}

		/// <summary>
		/// Converts the Date to a string based on an alternative format and a culture-specific format.
		/// </summary>
		/// <param name="format">The string format to use.</param>
		/// <param name="provider">The culture dependant format to use.</param>
		/// <returns>
		/// A string representing the Date instance
		/// </returns>
		public string ToString(string format, IFormatProvider provider)
		{
			return _dateTime.ToString(format, provider);
		}

		/// <summary>
		/// Converts the Date to a culture dependant string.
		/// </summary>
		/// <param name="provider">The culture dependant format to use.</param>
		/// <returns>
		/// A string expression of the Date value
		/// </returns>
		public string ToString(IFormatProvider provider)
		{
			// The short date format of the provider writes only the date part.
			string date = _dateTime.ToString("d", provider);
			return date;
		}

		/// <summary>
		/// Converts a String to its Date representation.
		/// </summary>
		/// <param name="s">The string to parse.</param>
		/// <returns>A <see cref="Date"/> representing the new value.</returns>
		public static Date Parse(string s)
		{
			// DateTime.Parse uses the current culture and throws FormatException on unreadable
			// text. Any time in the text is discarded by the constructor.
			return new Date(DateTime.Parse(s));
		}

		/// <summary>
		/// Converts a String to its Date representation using an format specified.
		/// </summary>
		/// <param name="s">The string to parse.</param>
		/// <param name="provider">The format to use when converting.</param>
		/// <returns>
		/// A <see cref="Date"/> representing the new value.
		/// </returns>
		public static Date Parse(string s, IFormatProvider provider)
		{
			return new Date(DateTime.Parse(s, provider));
		}

		/// <summary>
		/// Converts a string to its Date representation.
		/// </summary>
		/// <param name="s">The string to parse.</param>
		/// <param name="date">The value representing the date.</param>
		/// <returns><c>true</c> if the string could be converted.</returns>
		public static bool TryParse(string s, out Date? date)
		{
			// date stays null whenever parsing fails, so callers only need to read it after a true
			// result.
			date = null;
			DateTime result;
			bool succeeded = DateTime.TryParse(s, out result);

			if (!succeeded) return false;

			date = new Date(result);
			return true;
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets a value representing the smallest value of Date.
		/// </summary>
		/// <value>The min value.</value>
		public static Date MinValue
		{
			get
			{
				return new Date(DateTime.MinValue);
			}
		}

		/// <summary>
		/// Gets a value representing the maximum value of Date.
		/// </summary>
		/// <value>The max value.</value>
		public static Date MaxValue
		{
			get
			{
				// The constructor drops the time, so MaxValue is midnight at the start of the last
				// representable day, not DateTime.MaxValue itself.
				return new Date(DateTime.MaxValue);
			}
		}

		/// <summary>
		/// Gets a value representing the Current Date.
		/// </summary>
		/// <value>The Date now.</value>
		public static Date Now
		{
			get
			{
				// This is the local clock's date; the time and the Local kind are dropped.
				return new Date(DateTime.Now);
			}
		}
		#endregion

		#region Equality and comparison
		/// <summary>
		/// Returns a value indicating whether the specified <see cref="Date"/>
		/// is equal to the current.
		/// </summary>
		/// <param name="obj">The object to compare with.</param>
		/// <returns>
		/// 	<c>true</c> if the specified <see cref="Date"/> is equal to the current;
		/// otherwise, <c>false</c>.
		/// </returns>
		public override bool Equals(object obj)
		{
			if (!(obj is Date)) return false;

			return _dateTime.Equals(((Date)obj)._dateTime);
		}

		/// <summary>
		/// Returns a value indicating whether the specified <see cref="Date"/>
		/// is equal to the current.
		/// </summary>
		/// <param name="rhs">The Date Object to compare with</param>
		/// <returns>
		/// 	<c>true</c> if the specified <see cref="Date"/> is equal to the current;
		/// otherwise, <c>false</c>.
		/// </returns>
		public bool Equals(Date rhs)
		{
			if (rhs == null) return false;

			return _dateTime.Equals(rhs._dateTime);
		}

		/// <summary>
		/// Returns the hash code for this instance.
		/// </summary>
		/// <returns>
		/// A hash code for this instance.
		/// </returns>
		public override int GetHashCode()
		{
			// Keeps the low 32 bits of Ticks, and equal dates always have equal ticks, so equal
			// values hash alike. Because every value is at midnight, ticks step by 864,000,000,000
			// per day.
			return (int)_dateTime.Ticks;
		}

		/// <summary>
		/// Returns whether the two values Equal each other.
		/// </summary>
		/// <param name="lhs">The LHS.</param>
		/// <param name="rhs">The RHS.</param>
		/// <returns>True if the values Equals otherwise false</returns>
		public static bool operator ==(Date lhs, Date rhs)
		{
			if (object.ReferenceEquals(lhs, rhs)) return true;
			if ((object)lhs == null || (object)rhs == null) return false;

			return lhs._dateTime == rhs._dateTime;
		}

		/// <summary>
		/// Returns whether the two Date Not Equals each other.
		/// </summary>
		/// <param name="lhs">The LHS.</param>
		/// <param name="rhs">The RHS.</param>
		/// <returns>True if the values Not Equals otherwise false</returns>
		public static bool operator !=(Date lhs, Date rhs)
		{
			return !(lhs == rhs);
		}

		/// <summary>
		/// Returns whether the first Date is less than the second.
		/// </summary>
		/// <param name="date1">The first Date to compare with.</param>
		/// <param name="date2">The second Date to compare with.</param>
		/// <returns>True if the first value is less than the second otherwise false</returns>
		public static bool operator <(Date date1, Date date2)
		{
			// Both ordering operators go through CompareTo(Date), so they order by the underlying
			// DateTime just as Equals compares it.
			return date1.CompareTo(date2) < 0;
		}

		/// <summary>
		/// Returns whether the first Date is greater than the second.
		/// </summary>
		/// <param name="date1">The first value to compare with.</param>
		/// <param name="date2">The second value to compare with.</param>
		/// <returns>True if the first value is greater than the second otherwise false</returns>
		public static bool operator >(Date date1, Date date2)
		{
			return date1.CompareTo(date2) > 0;
		}

		/// <summary>
		/// Compares the value of an instance with an object.
		/// </summary>
		/// <param name="obj">The Object to compare with.</param>
		/// <returns>
		/// A Indicating the relative values of the instance and the object
		/// </returns>
		public int CompareTo(object obj)
		{
			// A null obj is not a Date either, so it also throws ArgumentException rather than
			// returning a positive value.
			if (!(obj is Date))
			{
				throw new ArgumentException("Object is not a Date", "obj");
			}

			return _dateTime.CompareTo(((Date)obj)._dateTime);
		}

		/// <summary>
		/// Compares the value of an instance with another Date.
		/// </summary>
		/// <param name="date">The Date that should be compared with.</param>
		/// <returns>
		/// A Indicating the relative values of the instance and the object
		/// </returns>
		public int CompareTo(Date date)
		{
			if (date == null)
				throw new ArgumentNullException("date");

			return _dateTime.CompareTo(date._dateTime);
		}
		#endregion

		#region IXmlSerializable Members

		/// <summary>
		/// Serializes this instance.
		/// </summary>
		/// <param name="writer">The writer.</param>
		public void WriteXml(XmlWriter writer)
		{
			// Writes only the text content; the caller writes the surrounding element, as
			// IXmlSerializable requires. The yyyy-MM-dd layout carries no time.
			writer.WriteString(_dateTime.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture));
		}

		/// <summary>
		/// Deserializes this instance.
		/// </summary>
		/// <param name="reader">The reader.</param>
		public void ReadXml(XmlReader reader)
		{
			// ReadElementString reads the element's text and moves the reader past its end tag,
			// which XmlSerializer expects ReadXml to do.
			_dateTime = DateTime.Parse(reader.ReadElementString(), CultureInfo.InvariantCulture);
		}

		public XmlSchema GetSchema()
		{
			// Returning null is what IXmlSerializable expects here; no inline schema is supplied.
			return null;
		}

		#endregion
	}
}
