/*
 * Holds the display state of an object pad window: title, icon, definition text and image, header,
 * validation layout, enabled actions, size, cursor, touch-screen flag and dialog result. Each
 * change is announced through PropertyChanged under the property's name for a window such as
 * ObjectPadForm to apply. The class also raises requests to close the window, show standard
 * message boxes or open a secondary window. Its FinishProcess and key hooks default to accepting
 * the close and leaving keys unhandled. Every setter, request raiser and hook throws
 * ObjectDisposedException once Dispose has run, while getters keep returning the last values.
 */
using Torvozo.Helpers;
using TorvoZo.Windows.Forms;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    public class ObjectPadWindowManager : TorvoZo.Windows.Forms.ObjectPadManager, ISecondaryWindowManager, IObjectPadWindowManager
    {
        #region Fields

        private Image _definitionImage;
        private Icon _titleIcon;

        private bool _useTouchScreenExtension;

        private DialogResult _dialogResult;

        #endregion

        #region Constructors

        /// <summary>
        /// Chains to the two-argument constructor with null arguments.
        /// </summary>
        public ObjectPadWindowManager()
            : this(null)
        {
        }
        public ObjectPadWindowManager(IWindowManager windowManagerOwner)
            : this(windowManagerOwner, null)
        {
        }


        private string _controlHeader = string.Empty;
        private string _definitionText = string.Empty;

        private SecondaryWindowForm.ValidationLayoutEnum _validationLayout = SecondaryWindowForm.ValidationLayoutEnum.SaveCancel;
        
        private SecondaryWindowForm.EnabledActionsEnum _availableActions = SecondaryWindowForm.EnabledActionsEnum.All;
        
        private string _titleText = string.Empty;
        private Cursor _cursor = Cursors.Default;
        /// <summary>
        /// The constructor replaces this 600 by 400 default with the standard window size.
        /// </summary>
        private Size _size = new Size(600, 400);

        /// <summary>
        /// Seeds the title icon and text and the definition image and text from MyTypeDisplay, and
        /// sets the standard size. Each assignment goes through its setter and so raises
        /// PropertyChanged.
        /// </summary>
        public ObjectPadWindowManager(IWindowManager windowManagerOwner, ObjectPadManager objectPadManager)
        {
            this.TitleIcon = MyTypeDisplay.Icon;
            this.TitleText = MyTypeDisplay.SingularText;
            this.DefinitionImage = MyTypeDisplay.Image;
            this.DefinitionText = MyTypeDisplay.GlossaryDefinition;
            this.Size = PresentationLayerHelper.cStandardWindowSize;
        }

        #endregion

        #region IObjectPadWindowManager members

        /// <summary>
        /// The default accepts every close. ObjectPadForm cancels its closing when an override
        /// returns false.
        /// </summary>
        public virtual bool FinishProcess()
        {
            if (Disposed) throw new ObjectDisposedException(GetType().Name);

            return true;
        }

        #endregion

        #region ISecondaryWindowManager members

        /// <summary>
        /// Like every setter here, it checks for disposal, stores the value, and raises
        /// PropertyChanged named after the property through OnPropertyChanged(MethodBase).
        /// </summary>
        public virtual string ControlHeader
        {
            get { return _controlHeader; }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                _controlHeader = value;
                OnPropertyChanged(MethodBase.GetCurrentMethod());
            }
        }

        public virtual Image DefinitionImage
        {
            get { return _definitionImage; }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                _definitionImage = value;
                OnPropertyChanged(MethodBase.GetCurrentMethod());
            }
        }

        public virtual string DefinitionText
        {
            get { return _definitionText; }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                _definitionText = value;
                OnPropertyChanged(MethodBase.GetCurrentMethod());
            }
        }

        public virtual SecondaryWindowForm.ValidationLayoutEnum ValidationLayout
        {
            get { return _validationLayout; }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                _validationLayout = value;
                OnPropertyChanged(MethodBase.GetCurrentMethod());
            }
        }

        public virtual SecondaryWindowForm.EnabledActionsEnum AvailableActions
        {
            get { return _availableActions; }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                _availableActions = value;
                OnPropertyChanged(MethodBase.GetCurrentMethod());
            }
        }

        public virtual Icon TitleIcon
        {
            get { return _titleIcon; }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                _titleIcon = value;
                OnPropertyChanged(MethodBase.GetCurrentMethod());
            }
        }

        public virtual string TitleText
        {
            get { return _titleText; }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                _titleText = value;
                OnPropertyChanged(MethodBase.GetCurrentMethod());
            }
        }

        #endregion

        #region IWindowManager members

        /// <summary>
        /// ObjectPadForm adds or removes the touch-screen extension on its user control when this
        /// changes.
        /// </summary>
        public virtual bool UseTouchScreenExtension
        {
            get { return _useTouchScreenExtension; }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                _useTouchScreenExtension = value;
                OnPropertyChanged(MethodBase.GetCurrentMethod());
            }
        }

        public virtual Cursor Cursor
        {
            get { return _cursor; }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                _cursor = value;
                OnPropertyChanged(MethodBase.GetCurrentMethod());
            }
        }

        public virtual Size Size
        {
            get { return _size; }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                _size = value;
                OnPropertyChanged(MethodBase.GetCurrentMethod());
            }
        }

        /// <summary>
        /// ObjectPadForm writes this while closing, just before calling FinishProcess, so an
        /// override can read how the window was closed.
        /// </summary>
        public virtual DialogResult DialogResult
        {
            get { return _dialogResult; }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);
                _dialogResult = value;
                OnPropertyChanged(MethodBase.GetCurrentMethod());
            }
        }

        public virtual event EventHandler CloseWindowRequired;
        /// <summary>
        /// Each raiser checks for disposal, then invokes the handlers if any are attached; with no
        /// subscribers nothing happens. ObjectPadForm closes itself on this event.
        /// </summary>
        protected virtual void OnCloseWindowRequired(EventArgs e)
        {
            if (Disposed) throw new ObjectDisposedException(GetType().Name);

            if (CloseWindowRequired != null)
            {
                CloseWindowRequired(this, e);
            }
        }

        public virtual event StandardMessageBoxEventHandler StandardMessageBoxRequired;
        protected virtual void OnStandardMessageBoxRequired(StandardMessageBoxEventArgs e)
        {
            if (Disposed) throw new ObjectDisposedException(GetType().Name);

            if (StandardMessageBoxRequired != null)
            {
                StandardMessageBoxRequired(this, e);
            }
        }

        public virtual event StandardMessageBoxCustomEventHandler StandardMessageBoxCustomRequired;
        protected virtual void OnStandardMessageBoxCustomRequired(StandardMessageBoxCustomEventArgs e)
        {
            if (Disposed) throw new ObjectDisposedException(GetType().Name);

            if (StandardMessageBoxCustomRequired != null)
            {
                StandardMessageBoxCustomRequired(this, e);
            }
        }

        public virtual event SecondaryWindowEventHandler SecondaryWindowRequired;
        /// <summary>
        /// Public, unlike the other raisers, so outside code can request a secondary window.
        /// ObjectPadForm passes the request to PresentationLayerHelper.
        /// </summary>
        public virtual void OnSecondaryWindowRequired(SecondaryWindowEventArgs e)
        {
            if (Disposed) throw new ObjectDisposedException(GetType().Name);

            if (SecondaryWindowRequired != null)
            {
                SecondaryWindowRequired(this, e);
            }
        }

        /// <summary>
        /// The defaults leave every key unhandled; overrides set Handled to true to consume a key.
        /// </summary>
        public virtual void ProcessKeyPress(KeyPressEventArgs e)
        {
            if (Disposed) throw new ObjectDisposedException(GetType().Name);
            e.Handled = false;
        }

        public virtual void ProcessKeyDown(KeyEventArgs e)
        {
            if (Disposed) throw new ObjectDisposedException(GetType().Name);
            e.Handled = false;
        }

        public virtual void ProcessKeyUp(KeyEventArgs e)
        {
            if (Disposed) throw new ObjectDisposedException(GetType().Name);
            e.Handled = false;
        }

        public virtual event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Unlike the setters and the other raisers, this one has no disposal check.
        /// </summary>
        protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, e);
            }
        }
        protected virtual void OnPropertyChanged(MethodBase propertyMethodBase)
        {
            if (propertyMethodBase == null) return;

            // Property setters are methods named "set_" plus the property name, so dropping the
            // first four characters leaves the property name: "set_TitleText" becomes "TitleText".
            // A null method raises nothing.
            var propertyName = propertyMethodBase.Name.Substring(4);
            OnPropertyChanged(new PropertyChangedEventArgs(propertyName));
        }

        #endregion

        #region IDisposable members

        /// <summary>
        /// The setter is private, so only Dispose(bool) turns this on, and nothing turns it off.
        /// </summary>
        protected bool Disposed { get; private set; }

        public void Dispose()
        {
            Dispose(true);
            // Finalization is suppressed after the flag is set.
            GC.SuppressFinalize(this);
        }
        protected virtual void Dispose(bool disposing)
        {
            // Only marks the manager disposed, which makes later setters, raisers and hooks throw.
            if (!Disposed)
            {
                Disposed = true;
            }
        }

        #endregion

    }
}
