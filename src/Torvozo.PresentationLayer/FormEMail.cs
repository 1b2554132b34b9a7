/*
 * Edits an e-mail through an IEMailWindowManager. It copies the manager's EMail into the base
 * form, closes when the manager requests it, and shows send failures in a standard message box.
 * The touch-screen extension is applied to this form directly and to the child address dialog when
 * that dialog loads. _isFirstLoad is reset whenever the setting changes, so the next dialog load
 * applies it again. Setting Manager rewires the close and property-change subscriptions and
 * replays all properties.
 */
using System;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;
using Torvozo.Helpers;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region (class) FormEMail

    public class FormEMail : TorvoZo.Windows.Forms.EMailForm
    {
        #region constructor

        public FormEMail()
            : this(new EMailWindowManager())
        {
        }
        /// <summary>
        /// The exception and dialog-load handlers stay for the form's lifetime, whichever manager
        /// is assigned; Dispose removes them.
        /// </summary>
        public FormEMail(IEMailWindowManager manager)
        {
            InitializeComponent();

            SendExceptionOccurred += FormEMail_SendExceptionOccurred;
            EnterEMailAddressForm.Load += EnterEMailAddressForm_Load;

            Manager = manager;
        }
        #endregion

        #region properties

        public IEMailWindowManager Manager
        {
            get { return _manager; }
            set
            {
                if (Manager != null)
                {
                    Manager.CloseWindowRequired -= Manager_CloseWindowRequired;
                    ((INotifyPropertyChanged)Manager).PropertyChanged -= Manager_PropertyChanged;
                }

                _manager = value;
                // The base form receives the same manager, so both levels work on one object.
                base.Manager = _manager;

                if (Manager != null)
                {
                    // The cast on the next line requires the manager to implement
                    // INotifyPropertyChanged; otherwise InvalidCastException is thrown after the
                    // close handler is already attached.
                    Manager.CloseWindowRequired += Manager_CloseWindowRequired;
                    ((INotifyPropertyChanged)Manager).PropertyChanged += Manager_PropertyChanged;

                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }
        #endregion

        #region private

        #region fields

        private IEMailWindowManager _manager;
        private IContainer components;
        #endregion

        #region methods

        #region fields

        private bool _isFirstLoad = true;
        #endregion

        #region event consumer

        /// <summary>
        /// Logs the exception, then builds the message from the whole inner-exception chain, one
        /// line per level. An outer "Send failed" wrapping "Timeout" gives two lines, and the full
        /// ToString goes into Details.
        /// </summary>
        private void FormEMail_SendExceptionOccurred(object sender, ExceptionEventArgs exceptionEventArgs)
        {
            if (exceptionEventArgs != null && exceptionEventArgs.Exception != null)
            {
                TraceHelper.WriteException(exceptionEventArgs.Exception);

                //use StandardMessageBox
                StringBuilder messageBuilder = new StringBuilder();
                Exception exception = exceptionEventArgs.Exception;
                while (exception != null)
                {
                    messageBuilder.AppendLine(exception.Message);
                    exception = exception.InnerException;
                }

                StandardMessageBoxParameter standardMessageBoxParameter = new StandardMessageBoxParameter();
                standardMessageBoxParameter.Owner = this;
                standardMessageBoxParameter.Caption = Text;
                standardMessageBoxParameter.StandardMessageBoxIcon = StandardMessageBoxIcon.Error;
                standardMessageBoxParameter.Text = messageBuilder.ToString();
                standardMessageBoxParameter.Details = exceptionEventArgs.Exception.ToString();

                PresentationLayerHelper.ShowStandardMessageBox(Manager, new StandardMessageBoxEventArgs(standardMessageBoxParameter));
            }
        }

        private void Manager_CloseWindowRequired(object sender, EventArgs e)
        {
            Close();
        }

        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "EMail" || e.PropertyName == "AllProperties")
            {
                // Email is the base form's property; the manager's object is handed over, not
                // copied field by field.
                Email = Manager.EMail;
            }
            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
            {
                // Resetting the flag makes the address dialog pick up the new setting on its next
                // load.
                _isFirstLoad = true;
                if (Manager.UseTouchScreenExtension)
                {
                    TouchScreenExtension.Add(this);
                }
                else
                {
                    TouchScreenExtension.Remove(this);
                }
            }
        }

        private void EnterEMailAddressForm_Load(object sender, EventArgs e)
        {
            // The sender must be a Form because it is cast below.
            if (Manager == null || !(sender is Form)) return;

            // The address dialog is registered on its first load and again on the next load after
            // the setting has changed.
            if (_isFirstLoad)
            {
                if (Manager.UseTouchScreenExtension)
                {
                    TouchScreenExtension.Add((Form)sender);
                }
                else
                {
                    TouchScreenExtension.Remove((Form)sender);
                }
            }

            // Later loads skip registration until the setting changes again.
            _isFirstLoad = false;
        }
        #endregion

        /// <summary>
        /// Both forms are removed from the touch-screen extension and the handlers are detached
        /// before base disposal; clearing Manager last removes the manager subscriptions.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                TouchScreenExtension.Remove(this);
                TouchScreenExtension.Remove(EnterEMailAddressForm);

                SendExceptionOccurred -= FormEMail_SendExceptionOccurred;
                EnterEMailAddressForm.Load -= EnterEMailAddressForm_Load;

                if (components != null) components.Dispose();
            }

            base.Dispose(disposing);

            Manager = null;
        }

        private void InitializeComponent()
        {
            components = new Container();
            AutoScaleMode = AutoScaleMode.Dpi;
            Text = "FormEMail";
        }
        #endregion
        #endregion
    }
    #endregion
}
