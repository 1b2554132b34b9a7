/*
 * Report viewer window driven by an IReportsWindowManager. The constructor builds the layout,
 * fixes the window position, keeps the designer's action pad as a fallback, hooks the viewer's
 * e-mail button and then assigns the manager. Manager_PropertyChanged maps each manager property
 * onto a control: the pad into the action-pad panel, the report document into the viewer, the
 * window state, the touch-screen extension, and e-mail button visibility and enablement. The
 * manager can also ask the form to open secondary windows and to run work behind a waiting form.
 * Dispose releases the viewer hooks and the fallback pad, then clears Manager, which detaches the
 * manager handlers.
 */
using TorvoZo.Windows.Forms;
using System;
using System.Windows.Forms;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer
{
    public partial class FormReports : SecondaryWindowForm
    {
        #region Control members

        /// <summary>
        /// The designer-created pad, kept so it can be put back into the panel whenever the
        /// manager's ReportsPad is null.
        /// </summary>
        ActionPad _defaultEmptyActionPad;

        #endregion

        #region Business logic members

        IReportsWindowManager _manager;

        #endregion

        #region Constructors and destructors

        /// <summary>
        /// pManager may be null. In that case no handlers are attached and the controls keep their
        /// designer state.
        /// </summary>
        public FormReports(IReportsWindowManager pManager)
        {
            // init dialog
            InitializeComponent();

            // center form on screen
            StartPosition = FormStartPosition.Manual;
            // Location is only honoured because StartPosition was just set to Manual.
            Location = PresentationLayerHelper.cStandardWindowLocation;

            // store the empty pad localy (for restore after big table)
            _defaultEmptyActionPad = actionPad;

            // assign events
            controlReportViewer.EMailClick += ControlReportViewer_EMailClick;

            // set manager
            Manager = pManager;
        }


        #endregion

        #region Properties

        public IReportsWindowManager Manager
        {
            get { return _manager; }
            set
            {
                // Removes the handlers from the old manager before the field changes, then adds
                // them to the new one. Each call returns at once when the current Manager is null.
                AddRemoveEventHandlers(true);
                _manager = value;
                base.Manager = _manager;
                AddRemoveEventHandlers(false);
            }
        }

        #endregion

        #region Privates

        /// <summary>
        /// added/removes all event handlers from/to the current manager.
        /// </summary>
        /// <param name="remove"></param>
        private void AddRemoveEventHandlers(bool remove)
        {
            if (Manager == null)
            {
                return;
            }

            if (remove)
            {
                ((IWindowManager)Manager).SecondaryWindowRequired -= Manager_SecondaryWindowRequired;
                Manager.WaitingFormRequired -= Manager_WaitingFormRequired;
                Manager.PropertyChanged -= Manager_PropertyChanged;
            }
            else
            {
                ((IWindowManager)Manager).SecondaryWindowRequired += Manager_SecondaryWindowRequired;
                Manager.WaitingFormRequired += Manager_WaitingFormRequired;
                Manager.PropertyChanged += Manager_PropertyChanged;

                // Brings every control in line with the newly assigned manager right away instead
                // of waiting for the first change.
                Manager_PropertyChanged(Manager, new System.ComponentModel.PropertyChangedEventArgs("AllProperties"));
            }
        }

        #endregion

        #region Overrides

        protected override void OnClosing(System.ComponentModel.CancelEventArgs e)
        {
            // call base
            base.OnClosing(e);

            // set result and feedback
            if (Manager != null)
            {
                // Copies the form's result to the manager so the manager can read how the window
                // was closed.
                Manager.DialogResult = DialogResult;
            }
        }

        #endregion

        #region VM events

        void Manager_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (Manager == null)
            {
                return;
            }

            // ActionPad
            if (e.PropertyName == "ReportsPad" || e.PropertyName == "AllProperties")
            {
                // Clear removes the controls without disposing them, so the fallback pad survives
                // and can be added again later.
                panelActionPad.Controls.Clear();

                var pad = Manager.ReportsPad;
                if (pad != null)
                {
                    // Fill docking lets a pad supplied by the manager take the whole panel, like
                    // the designer pad.
                    pad.Dock = DockStyle.Fill;
                    panelActionPad.Controls.Add(pad);
                }
                else
                {
                    panelActionPad.Controls.Add(_defaultEmptyActionPad);
                }
            }

            // View model event: Report changed
            if (e.PropertyName == "Report" || e.PropertyName == "AllProperties")
            {
                // UpdateReportViewer reads Manager.Report itself and switches to the UI thread if
                // needed.
                UpdateReportViewer();
            }

            // View model event: WindowState changed
            if (e.PropertyName == "WindowState" || e.PropertyName == "AllProperties")
            {
                // The form takes the window state from the manager. Changes made directly on the
                // form are not written back.
                WindowState = Manager.WindowState;
            }

            // View model event: UseTouchScreenExtension changed
            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
            {
                if (Manager.UseTouchScreenExtension)
                {
                    // Adding and removing follow the manager flag, and Dispose removes the viewer
                    // again in any case.
                    TouchScreenExtension.Add(controlReportViewer);
                }
                else
                {
                    TouchScreenExtension.Remove(controlReportViewer);
                }
            }

            // View model event: ActionsEnabled changed
            if (e.PropertyName == "EnabledActions" || e.PropertyName == "VisibleActions" || e.PropertyName == "AllProperties")
            {
                var enabledActions = Manager.EnabledActions;
                var visibleActions = Manager.VisibleActions;
                // Visibility is checked first, and a hidden e-mail button is also disabled. For
                // example, if VisibleActions contains EMail and EnabledActions does not, the
                // button is shown but disabled.
                if (visibleActions.HasFlag(EnabledActions4ReportsWindowEnum.EMail))
                {
                    controlReportViewer.EMailVisible = true;
                    controlReportViewer.EMailEnabled = enabledActions.HasFlag(EnabledActions4ReportsWindowEnum.EMail);
                }
                else
                {
                    controlReportViewer.EMailVisible = false;
                    controlReportViewer.EMailEnabled = false;
                }
            }
        }


        /// <summary>
        /// sets the Crystal Report viewer to the VM report document.
        /// </summary>
        private void UpdateReportViewer()
        {
            if (controlReportViewer.InvokeRequired)
            {
                // Re-runs this same method on the control's UI thread, where the else branch does
                // the assignment.
                Invoke(new System.Windows.Forms.MethodInvoker(UpdateReportViewer));
            }
            else
            {
                // With no manager, the viewer is cleared to a null document.
                controlReportViewer.ReportDocument = Manager != null ? Manager.Report : null;
            }
        }

        void Manager_SecondaryWindowRequired(object sender, SecondaryWindowEventArgs e)
        {
            // Opening the requested secondary window is left to HelperClass, with this form passed
            // along.
            HelperClass.OnWindowRequired(this, e);
        }

        void Manager_WaitingFormRequired(object sender, WaitingFormEventArgs e)
        {
            // do work asynchronously
            e.AbortableTask.WaitingFormOwner = this;
            // The task runs with this form as owner of its waiting form. Whether the user
            // cancelled is written into the event arguments so the raising manager can read it
            // once the handler returns.
            e.CancelledByUser = e.AbortableTask.DoAbortableWork(e.Worker, 
                                                                e.TimeoutInSeconds, 
                                                                e.ProgressBar, 
                                                                e.CancelButton);
        }

        #endregion

        #region Controls events

        void ControlReportViewer_EMailClick(object sender, EventArgs e)
        {
            // Returns without doing anything when there are no event arguments or no manager.
            if (e == null || Manager == null)
            {
                return;
            }

            // The e-mail action itself is carried out by the manager.
            Manager.SendEMail();
        }

        #endregion


        #region Disposable

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // dispose controls events here
                controlReportViewer.EMailClick -= ControlReportViewer_EMailClick;
                // Removing the viewer here covers the case where the manager had turned the
                // touch-screen extension on.
                TouchScreenExtension.Remove(controlReportViewer);

                if (_defaultEmptyActionPad != null)
                {
                    // The fallback pad may not be in the panel at this point, so it is disposed
                    // explicitly.
                    _defaultEmptyActionPad.Dispose();
                    _defaultEmptyActionPad = null;
                }

                // dispose built in object
                if (components != null) components.Dispose();
            }

            // Manager is cleared after the base disposal. Its setter detaches the handlers from
            // the old manager and also sets base.Manager to null.
            base.Dispose(disposing);

            // remove event handlers
            Manager = null;
        }

        #endregion
    }
}
