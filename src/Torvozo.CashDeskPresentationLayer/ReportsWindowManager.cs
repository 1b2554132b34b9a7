/*
 * View model behind the reports window. It holds the action pad, the Crystal Reports document, the
 * window state and the enabled and visible action flags, and each setter raises PropertyChanged
 * with the property name only on a change. A form maps those names onto its controls. The manager
 * also raises WaitingFormRequired to have a form run long work with a waiting dialog, and the
 * subscriber writes the outcome back into the event arguments. SendEMail here only checks for
 * disposal.
 */
using System.ComponentModel;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    public class ReportsWindowManager : SecondaryWindowManager, IReportsWindowManager
    {
        #region Business logic member

        /// <summary>
        /// Pad shown in the window. A null value lets the form fall back to its own default pad.
        /// </summary>
        ActionPad _reportsPad;
        /// <summary>
        /// Document handed to the report viewer. Null clears the viewer.
        /// </summary>
        ReportDocument _report;
        /// <summary>
        /// Starts at the enum default, FormWindowState.Normal.
        /// </summary>
        FormWindowState _windowState;
        /// <summary>
        /// Separate flag sets: an action is shown only if its flag is in VisibleActions, and usable
        /// only if it is also in EnabledActions.
        /// </summary>
        EnabledActions4ReportsWindowEnum _enabledActions;
        EnabledActions4ReportsWindowEnum _visibleActions;

        #endregion

        #region Constructors and destructors

        public ReportsWindowManager()
        {
        }

        #endregion

        #region Properties

        public virtual ActionPad ReportsPad
        {
            get
            {
                if (Disposed) throw new System.ObjectDisposedException(GetType().Name);

                return _reportsPad;
            }
            set
            {
                if (Disposed) throw new System.ObjectDisposedException(GetType().Name);

                // Reference comparison, so setting the same pad again raises nothing.
                if (ReportsPad != value)
                {
                    _reportsPad = value;
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("ReportsPad"));
                }
            }
        }
        public virtual ReportDocument Report
        {
            get
            {
                if (Disposed) throw new System.ObjectDisposedException(GetType().Name);

                return _report;
            }
            set
            {
                if (Disposed) throw new System.ObjectDisposedException(GetType().Name);

                // Reference comparison on the document. Changes inside the same document raise no
                // event.
                if (Report != value)
                {
                    _report = value;
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("Report"));
                }
            }
        }
        public FormWindowState WindowState
        {
            get
            {
                if (Disposed) throw new System.ObjectDisposedException(GetType().Name);

                return _windowState;
            }
            set
            {
                if (Disposed) throw new System.ObjectDisposedException(GetType().Name);

                // Enum values are compared by value, so only a different state raises
                // PropertyChanged.
                if (WindowState != value)
                {
                    _windowState = value;
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("WindowState"));
                }
            }
        }
        public EnabledActions4ReportsWindowEnum EnabledActions
        {
            get
            {
                if (Disposed) throw new System.ObjectDisposedException(GetType().Name);

                return _enabledActions;
            }
            set
            {
                if (Disposed) throw new System.ObjectDisposedException(GetType().Name);

                if (EnabledActions != value)
                {
                    _enabledActions = value;
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("EnabledActions"));
                }
            }
        }

        public EnabledActions4ReportsWindowEnum VisibleActions
        {
            get
            {
                if (Disposed) throw new System.ObjectDisposedException(GetType().Name);

                return _visibleActions;
            }
            set
            {
                if (Disposed) throw new System.ObjectDisposedException(GetType().Name);

                if (VisibleActions != value)
                {
                    _visibleActions = value;
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("VisibleActions"));
                }
            }
        }
        #endregion

        #region Events and delegates

        // waiting dialog event
        public event WaitingFormEventHandler WaitingFormRequired;
        /// <summary>
        /// Raised synchronously. When it returns, results set by a subscriber, such as
        /// CancelledByUser, can be read from e.
        /// </summary>
        protected virtual void OnWaitingFormRequired(WaitingFormEventArgs e)
        {
            if (Disposed) throw new System.ObjectDisposedException(GetType().Name);

            if (WaitingFormRequired != null)
            {
                WaitingFormRequired(this, e);
            }
        }

        #endregion

        #region IReportsWindowManager Members

        /// <summary>
        /// Only checks for disposal here. A derived manager supplies the actual sending.
        /// </summary>
        public virtual void SendEMail()
        {
            if (Disposed) throw new System.ObjectDisposedException(GetType().Name);
        }

        #endregion
    }
}
