using System;
using System.Collections.ObjectModel;
using System.Text;

namespace TorvoZo.Devices {
	/// <summary>
	/// A strongly type-save collection for <see cref="PhysicalCardData"/>.
	/// </summary>
	[Serializable]
	public class PhysicalCardDataCollection : Collection<PhysicalCardData> {
		/// <summary>
		/// Adds the data of the specified card list to the collection.
		/// </summary>
		/// <param name="value">The list of the card data to be added to the collection.</param>
		public void AddRange(PhysicalCardData[] value) {
			// A null array throws NullReferenceException on Length. Elements are added as they
			// are, in array order.
			for (int i = 0; i < value.Length; i++) {
				this.Add(value[i]);
			}
		}

		/// <summary>
		/// Adds the data of the specified card list to the collection.
		/// </summary>
		/// <param name="items">The list of the card data to be added to the collection.</param>
		public void AddRange(Collection<PhysicalCardData> items) {
			// Passing this collection to itself fails with InvalidOperationException, since Add
			// modifies the list being enumerated.
			foreach(PhysicalCardData item in items) {
				this.Add(item);
			}
		}

		/// <summary>
		/// Generates a human-readable string containing information about the card data in this collection.
		/// </summary>
		/// <returns>A string with one line of summary information per card.</returns>
		public override string ToString() {
			StringBuilder result = new StringBuilder();
			foreach(PhysicalCardData item in this ) {
				// Each card ends with a line break, so the result carries a trailing newline. An
				// empty collection yields an empty string.
				result.AppendLine(item.ToString());
			}
			return result.ToString();
		}

	}
}
