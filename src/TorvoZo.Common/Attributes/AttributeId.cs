using System;

namespace TorvoZo.Common.Attributes
{
	/// <summary>
	/// Identification of an <see cref="AttributeInstance"/>. It is essentially
	/// a combination of an <see cref="AttributeType"/> and optionally an instance name.
	/// <para/>
	/// Use the method <see cref="Identifies(AttributeInstance)"/> to 
	/// test whether an AttributeId identifies an instance.
	/// </summary>
	[Serializable]
	public struct AttributeId
	{
		private AttributeType _type;
		private string _attributeInstanceName;

		internal AttributeType AttributeType
		{
			get
			{
				return this._type;
			}
		}

		/// <summary>
		/// Instantiates an identifier for specified attribute.
		/// </summary>
		/// <param name="attribute">The attribute to refer to.</param>
		public AttributeId(AttributeInstance attribute)
		{
			if (attribute == null)
				throw new ArgumentNullException("attribute");

			// The name is kept as given. Null and empty stay distinct for == and Identifies,
			// though GetHashCode treats both as having no name.
			_type = attribute.AttributeType;
			_attributeInstanceName = attribute.Name;
		}

		/// <summary>
		/// Gets a value indicating whether this identifier matches specified instance.
		/// </summary>
		public bool Identifies(AttributeInstance attribute)
		{
			if (attribute == null)
				throw new ArgumentNullException("attribute");

			// The name must match exactly, ordinal and case-sensitive; a null name only matches a
			// null name.
			if (string.CompareOrdinal(_attributeInstanceName, attribute.Name) != 0)
				return false;

			// This type check is looser than the Id check in ==. A type related by assignability
			// or by a shared base type also matches.
			return attribute.AttributeType.IsAssignableFrom(_type) || attribute.AttributeType.HasSameBaseType(_type);
		}

		/// <summary>
		/// Returns a value indicating whether this instance is equal to a specified object.
		/// </summary>
		/// <param name="obj">An <see cref="AttributeId"/> object to compare with this instance.</param>
		/// <returns>true, if obj is an instance of AttributeId and equals the value of this instance; otherwise false.</returns>
		public override bool Equals(object obj)
		{
			// Only a boxed AttributeId can be equal; null or any other type gives false.
			return obj is AttributeId && this == (AttributeId)obj;
		}

		/// <summary>
		/// Returns a hash code for this instance.
		/// </summary>
		/// <returns>A hash code for this instance.</returns>
		public override int GetHashCode()
		{
			// If an instance name is supplied the hash code is dependent on the name only and not
			// the type.
			return !string.IsNullOrEmpty(this._attributeInstanceName)
				? this._attributeInstanceName.GetHashCode()
				: this._type.GetHashCode();
		}

		/// <summary>
		/// Returns a value indicating whether a specified AttributeId structure is equivalent to the
		/// current AttributeId structure.
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns>true, if the identifiers are equal.</returns>
		public static bool operator ==(AttributeId x, AttributeId y)
		{
			if (string.CompareOrdinal(x._attributeInstanceName, y._attributeInstanceName) != 0)
				return false;

			// The names are compared first, then the types by Id alone.
			if ((object)x._type == null || (object)y._type == null)
				return (object)x._type == (object)y._type;
			return x._type.Id == y._type.Id;
		}

		/// <summary>
		/// Returns a value indicating whether a specified AttributeId structure is different to the
		/// current AttributeId structure.
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns>true, if the identifiers are different.</returns>
		public static bool operator !=(AttributeId x, AttributeId y)
		{
			return !(x == y);
		}

		/// <summary>
		/// Returns a string representation of the type that this AttributeId identifies.
		/// </summary>
		/// <returns>The AttributeId as a string.</returns>
		/// <remarks>The instance name is NOT included in the returned string.</remarks>
		public override string ToString()
		{
			// A default AttributeId has no type, so the struct's own type name is returned
			// instead.
			return this._type != null ? this._type.ToString() : base.ToString();
		}
	}
}
