/*
 * Describes one selectable filter with a fixed identifier, a caption held as CustomText, an
 * optional picture and a free Tag object. Every constructor ends in one of the two four-argument
 * forms. Only Tag can change afterwards, and its setter raises PropertyChanged so that bound views
 * can refresh.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer {
	public class Filter : INotifyPropertyChanged {
		private string _identifier;
		/// <summary>
		/// Default caption in the 10-point normal font. The string constructors only set its Text,
		/// while the CustomText constructor replaces the whole instance.
		/// </summary>
		private CustomText _filterName = new CustomText(PresentationLayerHelper.cFont_Family10Normal, string.Empty, Control.DefaultForeColor);
		private Image _filterPicture;
		private Object _tag;

		/// <summary>
		/// Without arguments, a new GUID string becomes the identifier, and the tag ends up as
		/// string.Empty through the three-argument form.
		/// </summary>
		public Filter() : this(Guid.NewGuid().ToString()) { }
		public Filter(string identifier)
			: this(identifier, string.Empty, null) { }
		public Filter(string identifier, string filterName, Image filterPicture)
			: this(identifier, filterName, filterPicture, string.Empty) { }
		public Filter(string identifier, string filterName, Image filterPicture, object tag) {
			_identifier = identifier;
			_filterName.Text = filterName;
			_filterPicture = filterPicture;
			Tag = tag;
		}
		public Filter(string identifier, CustomText filterName, Image filterPicture, object tag) {
			_identifier = identifier;
			_filterName = filterName;
			_filterPicture = filterPicture;
			Tag = tag;
		}
		public string Identifier { get { return _identifier; } }
		public CustomText FilterName { get { return _filterName; } }
		public Image FilterPicture { get { return _filterPicture; } }
		public Object Tag {
			get { return _tag; }
			set {
				// Tag is compared as object, which means by reference, so an equal value in
				// another boxed object still counts as a change and raises the event.
				if(Tag != value) {
					_tag = value;
					OnPropertyChanged(new PropertyChangedEventArgs("Tag"));
				}
			}
		}
		#region Events
		public event PropertyChangedEventHandler PropertyChanged;
		protected virtual void OnPropertyChanged(PropertyChangedEventArgs e) {
			if(PropertyChanged != null) { PropertyChanged(this, e); }
		}
		#endregion
	}
}
