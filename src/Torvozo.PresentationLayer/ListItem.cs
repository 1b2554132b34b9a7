/*
 * A named list entry with a string Id; the parameterless and name-only constructors give it a new
 * GUID string as its Id, and ToString returns Name, so a list box shows the name.
 */
using System;

namespace Torvozo.PresentationLayer {

	public class ListItem {

		public ListItem()
			: this(null) {
		}

		public ListItem(string name)
			: this(System.Guid.NewGuid().ToString(), name) {
		}


		public ListItem(string id, string name) {
			Id = id;
			Name = name;
		}

		private string _id;
		public String Id {
			get { return _id; }
			set { _id = value; }
		}

		private string _name;
		public String Name {
			get { return _name; }
			set { _name = value; }
		}

		public override String ToString() {
			return Name;
		}
	}
}
