/*
 * Dialog window hosting a ControlGenericDisplayer bound to the ControlManager of an
 * IGenericCaptureWindowManager. The Manager setter subscribes to property and close-request
 * events, then replays an AllProperties change to bind and focus the displayer. A close request
 * from the manager simply closes the window. On closing, the dialog result is written back to the
 * manager, and an OK close is cancelled while the control manager's values fail validation.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;


namespace Torvozo.PresentationLayer
{
	public partial class FormGenericCapture : SecondaryWindowForm
	{
		#region variables

		private IGenericCaptureWindowManager _manager;

		#endregion

	    #region constructors

	    public FormGenericCapture()
            : this(null)
        {
        }

        public FormGenericCapture(IGenericCaptureWindowManager manager)
        {
            InitializeComponent();

            Manager = manager;
        }

        #endregion


        #region public properties

        public IGenericCaptureWindowManager Manager
		{
		    get
		    {
		        return _manager;
		    }

            set
            {
                if(Manager!=null)
                {
                    Manager.CloseWindowRequired -= Manager_CloseWindowRequired;
                    Manager.PropertyChanged -= Manager_PropertyChanged;
                }

                _manager = value;
                // Also assigns the base window's Manager so both refer to the same object.
                base.Manager = _manager;

                if (Manager != null)
                {
                    Manager.CloseWindowRequired += Manager_CloseWindowRequired;
                    Manager.PropertyChanged += Manager_PropertyChanged;
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }
        
        #endregion

        #region protected methods


        protected override void OnClosing(CancelEventArgs e)
        {
            // base.OnClosing runs first, so the Closing handlers see the event before the cancel
            // below is set.
            base.OnClosing(e);

            if(Manager!=null)
            {
                Manager.DialogResult = DialogResult;
                // Only an OK close is validated; any other result closes without checking, and so
                // does OK when there is no control manager.
                if(Manager.DialogResult==DialogResult.OK)
                {
                    if(Manager.ControlManager!=null)
                    {
                        e.Cancel = !Manager.ControlManager.ValidateValues();
                    }
                }
            }
        }

        #endregion

		#region events, eventhandling, overrides

        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName=="ControlManager" || e.PropertyName=="AllProperties")
            {
                controlGenericDisplayer.Manager = Manager.ControlManager;
                // Select and Focus move input to the newly bound displayer.
                controlGenericDisplayer.Select();
                controlGenericDisplayer.Focus();
            }
        }

        private void Manager_CloseWindowRequired(object sender, EventArgs e)
        {
            Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null)) components.Dispose();

            base.Dispose(disposing);

            // Runs after base disposal; it unhooks both manager handlers and clears base.Manager
            // as well.
            Manager = null;
        }

        #endregion
    }
}
