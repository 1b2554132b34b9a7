/*
 * Hosts an object pad window driven by an IObjectPadWindowManager. Assigning the manager hands it
 * to the base form's Manager and ObjectPadManager properties, subscribes to its property changes
 * and to its close and secondary-window requests, and then replays all properties. On load, the
 * manager can rename the accept button. On closing, the form records its DialogResult in the
 * manager and lets FinishProcess veto the close. Key presses the form leaves unhandled are
 * forwarded to the manager.
 */
using TorvoZo.Windows.Forms;
using System;
using System.Windows.Forms;
using Torvozo.Helpers;
using System.ComponentModel;

namespace Torvozo.PresentationLayer
{
    public partial class ObjectPadForm : TorvoZo.Windows.Forms.ObjectPadForm
    {
        public ObjectPadForm(IObjectPadWindowManager pManager)
            : base()
        {
            InitializeComponent();

            this.MyObjectPadWindowManager = pManager;

            // The designer sets StartPosition to Manual, so this standard location is the one
            // used.
            this.Location = PresentationLayerHelper.cStandardWindowLocation;
        }

        #region Torvozo - Manager handling

        private IObjectPadWindowManager _manager;

        public IObjectPadWindowManager MyObjectPadWindowManager
        {
            get { return _manager; }
            // The manager must also implement INotifyPropertyChanged and IWindowManager, as the
            // casts require. The old manager's handlers are removed before the new one is stored,
            // so a replaced manager no longer drives this form.
            set
            {
                if (MyObjectPadWindowManager != null)
                {
                    ((INotifyPropertyChanged)MyObjectPadWindowManager).PropertyChanged -= Manager_PropertyChanged;
                    ((IWindowManager)MyObjectPadWindowManager).CloseWindowRequired -= Manager_CloseWindowRequired;
                    ((IWindowManager)MyObjectPadWindowManager).SecondaryWindowRequired -= Manager_SecondaryWindowRequired;
                }

                _manager = value;

                this.Manager = value;
                this.ObjectPadManager = value;

                if (MyObjectPadWindowManager != null)
                {
                    ((INotifyPropertyChanged)MyObjectPadWindowManager).PropertyChanged += Manager_PropertyChanged;
                    ((IWindowManager)MyObjectPadWindowManager).CloseWindowRequired += Manager_CloseWindowRequired;
                    ((IWindowManager)MyObjectPadWindowManager).SecondaryWindowRequired += Manager_SecondaryWindowRequired;

                    // Replays every property so the form reflects the new manager immediately.
                    Manager_PropertyChanged(MyObjectPadWindowManager, new System.ComponentModel.PropertyChangedEventArgs("AllProperties"));
                }
            }
        }

        protected override void OnLoad(EventArgs args)
        {
            base.OnLoad(args);


            if (this.MyObjectPadWindowManager != null && !string.IsNullOrEmpty(this.MyObjectPadWindowManager.AcceptButtonText))
            {
                // Falls back to buttonOK when no AcceptButton is set. AutoSize lets the button
                // widen to fit a longer caption.
                var button = this.AcceptButton == null ? this.buttonOK : (Button)this.AcceptButton;

                button.AutoSize = true;
                button.Text = this.MyObjectPadWindowManager.AcceptButtonText;
            }
        }

        protected override void OnClosing(System.ComponentModel.CancelEventArgs e)
        {
            base.OnClosing(e);
            if (this.MyObjectPadWindowManager != null)
            {
                // DialogResult is copied before FinishProcess so the manager can see how the
                // window is being closed. A false result cancels the close.
                this.MyObjectPadWindowManager.DialogResult = this.DialogResult;

                if (!this.MyObjectPadWindowManager.FinishProcess())
                    e.Cancel = true;
            }
        }

        private void Manager_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (MyObjectPadWindowManager == null) return;

            if (e.PropertyName == "ObjectPadManager" || e.PropertyName == "AllProperties")
            {
                // Re-pushes the same manager object into the base form's ObjectPadManager.
                this.ObjectPadManager = MyObjectPadWindowManager;
            }

            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
            {
                if (MyObjectPadWindowManager.UseTouchScreenExtension)
                {
                    // Adds or removes the touch-screen extension on the form's user control to
                    // follow the manager flag.
                    TouchScreenExtension.Add(this.UserControl);
                }
                else
                {
                    TouchScreenExtension.Remove(this.UserControl);
                }
            }
        }

        #region Manager events handling

        private void Manager_CloseWindowRequired(object sender, EventArgs e)
        {
            // Close runs through OnClosing, so FinishProcess can still cancel a close that the
            // manager itself requested.
            Close();
        }

        private void Manager_SecondaryWindowRequired(object sender, SecondaryWindowEventArgs e)
        {
            PresentationLayerHelper.OnSecondaryWindowRequired(this, e);
        }

        private void Manager_StandardMessageBoxRequired(object sender, StandardMessageBoxEventArgs e)
        {
            // The caller doesn't provide a parent window...
            if (e.Parameters.Owner == null)
            {
                e.Parameters.Owner = this;
            }

            e.Result = StandardMessageBox.Show(e.Parameters);
            e.Handled = true;
        }
       


        #endregion

        #endregion

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            // Forwards the key only when the base handling left it unhandled.
            if (!e.Handled && this.MyObjectPadWindowManager != null)
            {
                this.MyObjectPadWindowManager.ProcessKeyPress(e);
            }
        }

    }
}
