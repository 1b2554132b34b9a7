/*
 * Secondary window form bound to an ICustomizedWindowManager. Setting Manager moves the
 * CloseWindowRequired and PropertyChanged subscriptions from the old manager to the new one,
 * passes the manager to the base form, and pushes its current state with the pseudo-name
 * "AllProperties". The accept button caption follows the manager's AcceptButtonText and is applied
 * again on load. On closing, the form's DialogResult is copied to the manager, and an OK close is
 * cancelled while the manager's IsValid returns false.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    public partial class FormCustomized : SecondaryWindowForm
    {
        #region Business logic and members and properties

        ICustomizedWindowManager _manager;

        #endregion

        #region Constructors

        /// <summary>
        /// Starts without a manager, so no handlers are attached and the default button caption
        /// stays.
        /// </summary>
        public FormCustomized()
            : this((ICustomizedWindowManager)null)
        {
        }


        public FormCustomized(ICustomizedWindowManager manager)
        {
            // Must run before Manager is set, because the setter immediately updates the accept
            // button, which must already exist.
            InitializeComponent();
            Manager = manager;
        }

        #endregion
        #region Properties

        public ICustomizedWindowManager Manager
        {
            get
            {
                return _manager;
            }
            set
            {
                // delete old manager
                if (Manager != null)
                {
                    Manager.CloseWindowRequired -= Manager_CloseWindowRequired;
                    Manager.PropertyChanged -= Manager_PropertyChanged;
                }

                // set new manager
                _manager = value;
                // The base form gets the same manager, so both levels of the form work with one
                // object.
                base.Manager = _manager;

                // add new manager
                if (Manager != null)
                {
                    Manager.CloseWindowRequired += Manager_CloseWindowRequired;
                    Manager.PropertyChanged += Manager_PropertyChanged;
                    // "AllProperties" makes the handler apply every property it knows at once.
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }
        #endregion

        #region Overrides

        protected override void OnLoad(EventArgs args)
        {
            base.OnLoad(args);

            if (Manager != null)
            {
                // Applies the caption again once the form is loaded, using whatever accept button
                // is set at that point.
                Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AcceptButtonText"));
            }
        }

        protected override void OnClosing(CancelEventArgs e)
        {
            // call base
            base.OnClosing(e);

            // set result
            if (Manager != null)
            {
                // The result is copied first because the next check reads it back from the
                // manager.
                Manager.DialogResult = DialogResult;
            }

            // cancel?
            if (Manager != null && Manager.DialogResult == DialogResult.OK)
            {
                var oldCursor = Cursor;
                Cursor = Cursors.WaitCursor;
                // Setting Cancel to true keeps the window open, so an invalid state cannot be
                // confirmed with OK.
                e.Cancel = !Manager.IsValid();
                Cursor = oldCursor;
            }
        }


        #endregion
        #region Events

        #region Manager

        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // AcceptButtonText
            if (e.PropertyName == "AcceptButtonText" || e.PropertyName == "AllProperties")
            {
                // Uses the form's AcceptButton if one is set, which must be a Button for the cast;
                // otherwise buttonOK.
                var button = (AcceptButton == null) ? buttonOK : (Button)AcceptButton;
                button.AutoSize = true;
                // A null or empty manager caption leaves the button's current text unchanged.
                if (!String.IsNullOrEmpty(Manager.AcceptButtonText)) button.Text = Manager.AcceptButtonText;
            }
        }

        private void Manager_CloseWindowRequired(object sender, EventArgs e)
        {
            // Closing goes through OnClosing, so copying the result and the validity check also
            // run for closes requested by the manager.
            Close();
        }
        #endregion

        #endregion        
    }
}
