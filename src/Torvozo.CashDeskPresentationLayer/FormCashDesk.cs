/*
 * Main cash desk window: a CashDeskControl filling the form, driven by an ICashDeskWindowManager
 * used as view-model. The Manager setter moves every event subscription from the old manager to
 * the new one, hands it to cashDeskControl, and replays the title and touch-screen properties.
 * Form life-cycle steps go to the manager: shown, closing (which the manager can veto), closed,
 * cursor changes and some keys. Requests raised by the manager come back through handlers that
 * close the form, run abortable work under a waiting form owned by this form, open secondary
 * windows, show message boxes or run the open-file dialog.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using TorvoZo;
using TorvoZo.Drawing;
using TorvoZo.Windows.Forms;
using TorvoZo.Windows.Forms.CrystalReportControls;
using SDP = TorvoZo.Windows.Forms.SecondaryWindowForm.ValidationLayoutEnum;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    ///     This is the main <see cref="Form"/> of the TorvoZo cash desk application.
    ///     <para>
    ///         This <see cref="Form"/> provides all screens for the custumer to select ski tickets and
    ///         buy them.
    ///     </para>
    /// </summary>
    /// <seealso cref="Manager"/>
    public partial class FormCashDesk : Form
    {
        /// <summary>
        ///     Initializes a <see cref="FormCashDesk"/> object.
        /// </summary>
        public FormCashDesk() : this((ICashDeskWindowManager)new CashDeskWindowManager())
        {
        }
        /// <summary>
        /// Field initializers run before the constructor body, so the font exists when the
        /// constructor assigns it. The designer-file Dispose disposes it.
        /// </summary>
        private Font _defaultFont = Fonts.GetControlDefaultFont();
        /// <summary>
        ///     Initializes a <see cref="FormCashDesk"/> object.
        /// </summary>
        /// <param name="manager">This <see cref="FormCashDesk"/> should use.</param>
        public FormCashDesk(ICashDeskWindowManager manager)
        {
            InitializeComponent();
            Font = _defaultFont; //Fix for design font and runtime font were different
            // Assigned last because the setter writes cashDeskControl.Manager, and that control
            // only exists after InitializeComponent.
            Manager = manager;
        }

        #region Manager

        /// <summary>
        ///     Gets the manager of this <see cref="FormCashDesk"/>.
        /// </summary>
        /// <value>
        ///     This <see cref="FormCashDesk"/> uses this manager as view-model.
        /// </value>
        public ICashDeskWindowManager Manager
        {
            get
            {
                return _manager;
            }
            set
            {
                // Unhooks the previous manager so it no longer drives this form. Removing with a
                // new delegate instance works because delegates compare equal by target and
                // method.
                if (Manager != null)
                {
                    Manager.CloseWindowRequired -= new EventHandler(Manager_CloseWindowRequired);
                    Manager.WaitingFormRequired -= new WaitingFormEventHandler(Manager_WaitingFormRequired);
                    Manager.SecondaryWindowRequired -= new SecondaryWindowEventHandler(Manager_SecondaryWindowRequired);
                    Manager.DataCarrierViewWindowRequired -= new DataCarrierViewWindowEventHandler(Manager_DataCarrierViewWindowRequired);
                    Manager.StandardMessageBoxRequired -= new StandardMessageBoxEventHandler(Manager_StandardMessageBoxRequired);
                    Manager.StandardMessageBoxCustomRequired -= new StandardMessageBoxCustomEventHandler(Manager_StandardMessageBoxCustomRequired);
                    ((INotifyPropertyChanged)Manager).PropertyChanged -= new PropertyChangedEventHandler(Manager_PropertyChanged);
                    Manager.OpenFileDialogRequired -= new OpenFileDialogEventHandler(Manager_OpenFileDialogRequired);
                }
                _manager = value;
                // The inner control always gets the same manager as the form, including null.
                cashDeskControl.Manager = Manager;
                if (Manager != null)
                {
                    Manager.CloseWindowRequired += new EventHandler(Manager_CloseWindowRequired);
                    Manager.WaitingFormRequired += new WaitingFormEventHandler(Manager_WaitingFormRequired);
                    Manager.SecondaryWindowRequired += new SecondaryWindowEventHandler(Manager_SecondaryWindowRequired);
                    Manager.DataCarrierViewWindowRequired += new DataCarrierViewWindowEventHandler(Manager_DataCarrierViewWindowRequired);
                    Manager.StandardMessageBoxRequired += new StandardMessageBoxEventHandler(Manager_StandardMessageBoxRequired);
                    Manager.StandardMessageBoxCustomRequired += new StandardMessageBoxCustomEventHandler(Manager_StandardMessageBoxCustomRequired);
                    ((INotifyPropertyChanged)Manager).PropertyChanged += new PropertyChangedEventHandler(Manager_PropertyChanged);
                    Manager.OpenFileDialogRequired += new OpenFileDialogEventHandler(Manager_OpenFileDialogRequired);
                    // Replays these three properties so the form shows the new manager's icon,
                    // title and touch-screen setting at once. Cursor and DialogResult are not
                    // replayed.
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("TitleIcon"));
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("TitleText"));
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("UseTouchScreenExtension"));
                }
            }
        }
        private ICashDeskWindowManager _manager;

        #endregion

        #region Protected region

        /// <summary>
        ///     See <see cref="Control.OnShown"/>.
        /// </summary>
        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            // Processes pending window messages so the form is drawn before the control update and
            // the manager's OnShown run.
            Application.DoEvents();
            this.cashDeskControl.UpdateAfterOnShown();
            if (Manager != null)
            {
                Manager.OnShown();
            }
        }
        /// <summary>
        ///     See <see cref="Form.OnClosing"/>.
        /// </summary>
        protected override void OnClosing(CancelEventArgs e)
        {
            base.OnClosing(e);
            if (Manager == null)
            {
                return;
            }
            // Copied before FinishProcess so the manager knows how the form is being closed. If
            // FinishProcess returns false, the close is cancelled and the window stays open.
            Manager.DialogResult = DialogResult;
            if (!Manager.FinishProcess())
            {
                e.Cancel = true;
            }
        }
        /// <summary>
        ///     See <see cref="Form.OnClosed"/>.
        /// </summary>
        protected override void OnClosed(EventArgs e)
        {
            base.OnClosed(e);
            if (Manager != null)
            {
                // Copied again after closing, so the manager ends with the form's final result.
                Manager.DialogResult = DialogResult;
            }
        }
        /// <summary>
        ///     See <see cref="Form.OnKeyPress"/>.
        /// </summary>
        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            // A key already handled by an earlier handler is not passed on.
            if (e.Handled || (Manager == null))
            {
                return;
            }
            Manager.ProcessKeyPress(e);
        }
        /// <summary>
        ///     See <see cref="Form.OnKeyDown"/>.
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled)
            {
                return;
            }
            // Escape closes even without a manager. Close still runs OnClosing, so a manager's
            // FinishProcess can keep the window open.
            if (e.KeyCode == Keys.Escape)
            {
                Close();
                return;
            }
            if (Manager == null)
            {
                return;
            }
            // Both the numeric-pad plus and the main-keyboard plus key add. A flag counts as
            // enabled only when its bit is set in EnabledActions, so an EnabledActions value
            // without the AddCurrentOperation bit ignores the key.
            if ((e.KeyCode == Keys.Add) || (e.KeyCode == Keys.Oemplus))
            {
                if ((Manager.EnabledActions & EnabledActions4CashDeskWindowEnum.AddCurrentOperation) == EnabledActions4CashDeskWindowEnum.AddCurrentOperation)
                {
                    Manager.AddCurrentOperation();
                }
            }
            else if (e.KeyCode == Keys.Delete)
            {
                // Delete and Insert act only on a selected operation with a non-empty Identifier,
                // and only when the matching action bit is set.
                if ((Manager.SelectedOperation != null) && !String.IsNullOrEmpty(Manager.SelectedOperation.Identifier) &&
                    ((Manager.EnabledActions & EnabledActions4CashDeskWindowEnum.DeleteOperation) == EnabledActions4CashDeskWindowEnum.DeleteOperation))
                {
                    Manager.DeleteOperation(Manager.SelectedOperation.Identifier);
                }
            }
            else if (e.KeyCode == Keys.Insert)
            {
                if ((Manager.SelectedOperation != null) && !String.IsNullOrEmpty(Manager.SelectedOperation.Identifier) &&
                    ((Manager.EnabledActions & EnabledActions4CashDeskWindowEnum.EditOperation) == EnabledActions4CashDeskWindowEnum.EditOperation))
                {
                    Manager.EditOperation(Manager.SelectedOperation.Identifier);
                }
            }
        }
        /// <summary>
        ///     See <see cref="Control.OnCursorChanged"/>.
        /// </summary>
        protected override void OnCursorChanged(EventArgs e)
        {
            base.OnCursorChanged(e);
            if (Manager != null)
            {
                // Pushes the form's cursor to the manager. The "Cursor" branch of
                // Manager_PropertyChanged copies it back the other way, so the two stay in step.
                Manager.Cursor = Cursor;
            }
        }

        #endregion

        #region Manager event handling

        private void Manager_CloseWindowRequired(object sender, EventArgs e)
        {
            Close();
        }
        private void Manager_WaitingFormRequired(object sender, WaitingFormEventArgs e)
        {
            // Hooked only around the work, so any waiting form the task opens is owned by this
            // form. It is unhooked afterwards so the task keeps no handler pointing here.
            e.AbortableTask.WaitingFormIsRequired += WaitingFormRequired;
            // The value returned by DoAbortableWork is reported back as CancelledByUser.
            e.CancelledByUser = e.AbortableTask.DoAbortableWork(e.Worker, e.TimeoutInSeconds, e.ProgressBar, e.CancelButton);
            e.AbortableTask.WaitingFormIsRequired -= WaitingFormRequired;
        }
        private void WaitingFormRequired(object sender, EventArgs e)
        {
            ((AbortableTask)sender).WaitingFormOwner = this;
        }
        private void Manager_SecondaryWindowRequired(object sender, SecondaryWindowEventArgs e)
        {
            // Secondary windows and data carrier view windows both go to
            // HelperClass.OnWindowRequired, with this form passed along.
            HelperClass.OnWindowRequired(this, e);
        }
        private void Manager_DataCarrierViewWindowRequired(object sender, DataCarrierViewWindowEventArgs e)
        {
            HelperClass.OnWindowRequired(this, e);
        }
        private void Manager_StandardMessageBoxRequired(object sender, StandardMessageBoxEventArgs e)
        {
            // An owner chosen by the manager is kept. Otherwise this form becomes the owner, so
            // the box is parented here.
            if (e.Parameters.Owner == null)
            {
                e.Parameters.Owner = this;
            }
            e.Result = StandardMessageBox.Show(e.Parameters);
            // Handled tells the manager the box was shown and Result holds the user's answer.
            e.Handled = true;
        }
        private void Manager_StandardMessageBoxCustomRequired(object sender, StandardMessageBoxCustomEventArgs e)
        {
            if (e.Parameters.Owner == null)
            {
                e.Parameters.Owner = this;
            }
            e.Result = StandardMessageBox.Show(e.Parameters);
            e.Handled = true;
        }
        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (Manager == null)
            {
                return;
            }
            // Property names not listed here are ignored.
            switch (e.PropertyName)
            {
                case "TitleIcon": Icon = Manager.TitleIcon; break;
                case "TitleText": Text = Manager.TitleText; break;
                case "Cursor": Cursor = Manager.Cursor; break;
                case "DialogResult": DialogResult= Manager.DialogResult; break;
                case "UseTouchScreenExtension": this.cashDeskControl.UseTouchScreenExtension=Manager.UseTouchScreenExtension; break;
            }
        }
        private void Manager_OpenFileDialogRequired(object sender, OpenFileDialogEventArgs e)
        {
            Cursor oldCursor = Cursor;
            Cursor = Cursors.WaitCursor;
            // Seeds the dialog from the requested name. For "C:\data\fw.bin", InitialDirectory
            // becomes "C:\data" and DefaultExt ".bin". A wait cursor shows while it is configured.
            openFileDialog.InitialDirectory = Path.GetDirectoryName(e.FileName);
            openFileDialog.FileName = e.FileName;
            openFileDialog.DefaultExt = Path.GetExtension(e.FileName);
            openFileDialog.Filter = e.Filter;
            // A normal cursor is shown while the modal dialog is open. The wait cursor comes back
            // while pending messages are processed afterwards.
            Cursor = Cursors.Default;
            e.DialogResult = openFileDialog.ShowDialog(this);
            Cursor = Cursors.WaitCursor;
            Application.DoEvents();
            // The chosen name is written back only on OK, so after Cancel the caller still holds
            // its original FileName.
            if (e.DialogResult == DialogResult.OK)
            {
                e.FileName = openFileDialog.FileName;
            }
            // Restores whatever cursor was active before the request, not simply the default.
            Cursor = oldCursor;
        }

        #endregion

    }
}
