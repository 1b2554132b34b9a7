/*
 * Extends the secondary window manager with a caption for the accept button and a validity check.
 * The caption setter compares strings by value and raises PropertyChanged only on a real change.
 * IsValid is virtual and here always returns true, so an OK close is never blocked unless a
 * derived class overrides it.
 */
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    public class CustomizedWindowManager : SecondaryWindowManager, ICustomizedWindowManager
    {
        string _acceptButtonText;

        #region Constructors and destructors

        public CustomizedWindowManager()
        {
            // empty
        }
        #endregion
        #region ICustomizedWindowManager Members

        public virtual string AcceptButtonText
        {
            get
            {
                if (Disposed) throw new System.ObjectDisposedException(GetType().Name);

                return _acceptButtonText;
            }
            set
            {
                if (Disposed) throw new System.ObjectDisposedException(GetType().Name);

                if (AcceptButtonText != value)
                {
                    _acceptButtonText = value;
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("AcceptButtonText"));
                }
            }
        }

        /// <summary>
        /// FormCustomized calls this when the window is closing with OK; returning false keeps the
        /// window open.
        /// </summary>
        public virtual bool IsValid()
        {
            if (Disposed) throw new System.ObjectDisposedException(GetType().Name);

            return true;
        }
        #endregion


        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
        }
    }
}
