/*
 * Holds the list settings that ControlListData reads: the item list, whether free text and
 * multi-selection are allowed, and a maximum text length, on top of the base data-control state.
 * All of them are set at construction and exposed as read-only properties that throw
 * ObjectDisposedException once the manager is disposed.
 */
using System;

namespace Torvozo.PresentationLayer {
	public class ListDataControlManager : DataControlManager, IListDataControlManager {

		public ListDataControlManager()
			: this(String.Empty) {
		}

		public ListDataControlManager(String name)
			: this(name, null) {
		}

		/// <summary>
		/// The shorter constructors give no list, no free text, single selection and MaxLength 0,
		/// which the control treats as no text limit.
		/// </summary>
		public ListDataControlManager(String name, Object value)
			: this(name, value, false, false, null, false, false, 0) {
		}
		/// <summary>
		/// Every constructor chain ends in the full constructor, which overwrites this initial
		/// value.
		/// </summary>
		private int _maxLength = Int32.MinValue;	
		public ListDataControlManager(String name, Object value, Boolean modified, Boolean useTouchScreenExtension, ListItem[] list, Boolean valueOutsideListAllowed, Boolean multiSelectionAllowed, int maxLength)
			: base(name, value, modified, useTouchScreenExtension) {
			_list = list;
			_valueOutsideListAllowed = valueOutsideListAllowed;
			_multiSelectionAllowed = multiSelectionAllowed;
			_maxLength = maxLength;
		}
		private ListItem[] _list;
		public virtual ListItem[] List {
			get {
				if (Disposed)
					throw new ObjectDisposedException(GetType().Name);

				return _list;
			}
		}
		#region ValueOutsideListAllowed
		private Boolean _valueOutsideListAllowed;
		public virtual Boolean ValueOutsideListAllowed {
			get {
				if (Disposed)
					throw new ObjectDisposedException(GetType().Name);

				return _valueOutsideListAllowed;
			}
		}
		#endregion
		#region MultiSelectionAllowed 
		private Boolean _multiSelectionAllowed;
		public virtual Boolean MultiSelectionAllowed {
			get {
				if (Disposed)
					throw new ObjectDisposedException(GetType().Name);

				return _multiSelectionAllowed;
			}
		}
		#endregion
		#region MaxLength
		public virtual int MaxLength{
			get {
				if (Disposed)
					throw new ObjectDisposedException(GetType().Name);

				return _maxLength;
			}
		}
		#endregion
		#region Dispose methods
		private Boolean Disposed {get; set;}
		/// <summary>
		/// This marks the manager disposed and disposes the base manager. Every getter above then
		/// throws ObjectDisposedException.
		/// </summary>
		protected override void Dispose(Boolean disposing) {
			// The flag makes repeated Dispose calls reach the base only once.
			if (!Disposed) {
				Disposed = true;
				base.Dispose(disposing);
			}
		}
		#endregion

	}
}
