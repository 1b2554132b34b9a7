/*
 * Manager for the list window: it holds the objects to show, set at construction, and a selected
 * object that raises PropertyChanged("SelectedObject") only when a different reference is
 * assigned. Both properties throw ObjectDisposedException after disposal, and the window size is
 * set to the small secondary size.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer {

	public class ListWindowManager : SecondaryWindowManager, IListWindowManager {

		public ListWindowManager()
			: this(null, String.Empty, String.Empty, null, String.Empty) {
		}

		public ListWindowManager(Icon titleIcon, String titleText, String controlHeader, Image definitionImage, String definitionText)
			: this(titleIcon, titleText, controlHeader, definitionImage, definitionText, null) {
		}

		public ListWindowManager(Icon titleIcon, String titleText, String controlHeader, Image definitionImage, String definitionText, Object[] objects)
			: this(titleIcon, titleText, controlHeader, definitionImage, definitionText, objects, null, false) {
		}

		private readonly Object[] _objects;
		public ListWindowManager(Icon titleIcon, String titleText, String controlHeader, Image definitionImage, String definitionText, Object[] objects, Object selectedObject, Boolean useTouchscreenExtension)
			: base(titleIcon, titleText, controlHeader, definitionImage, definitionText) {
			_objects = objects;
			// Assigned through the property, so the change notification is raised during
			// construction for a non-null value.
			SelectedObject = selectedObject;

			Size = PresentationLayerHelper.cSecondaryWindowSmallSize;

			UseTouchScreenExtension = useTouchscreenExtension;
		}
		public virtual Object[] Objects {
			get {
				if (Disposed)
					throw new ObjectDisposedException(GetType().Name);

				return _objects;
			}
		}
		private Object _selectedObject;
		public virtual Object SelectedObject {
			get {
				if (Disposed)
					throw new ObjectDisposedException(GetType().Name);

				return _selectedObject;
			}

			set {
				if (Disposed)
					throw new ObjectDisposedException(GetType().Name);

				// != on object compares references, so assigning the same instance again raises
				// nothing; this ends the round trip through FormList's handler.
				if (SelectedObject != value) {
					_selectedObject = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SelectedObject"));
				}
			}
		}
	}
}
