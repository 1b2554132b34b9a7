/*
 * Window manager carrying the control manager that a generic capture window displays. Every read
 * and write of it throws ObjectDisposedException once Disposed reports true. Each write raises a
 * ControlManager change, even for the same value.
 */
using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;


namespace Torvozo.PresentationLayer
{
    public class GenericCaptureWindowManager : SecondaryWindowManager, IGenericCaptureWindowManager
	{
        private IGenericDisplayerControlManager _controlManager;

        public GenericCaptureWindowManager()
		{
		}

        public virtual IGenericDisplayerControlManager ControlManager
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                return _controlManager;
            }

            // Only derived managers can set it.
            protected set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                _controlManager = value;
                OnPropertyChanged(new PropertyChangedEventArgs("ControlManager"));
            }
        }

        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
        }
	}
}
