/*
 * Shows one string value in a masked text box under an optional caption and keeps it in step with
 * a manager object in both directions. Manager changes arrive as PropertyChanged notifications and
 * are copied onto the box, the caption and the touch-screen registration. Typing writes the text
 * back to the manager's Value and sets Modified. Assigning Manager replays every property through
 * the pseudo-name "AllProperties", so a manager set after construction shows its full state at
 * once. While the control and its form are visible, the form's Activated event is tracked so the
 * touch-screen extension can open when this control is the active one.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Torvozo.Internationalization;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region (class) ControlFormatedStringData

    public class ControlFormatedStringData : UserControl
    {
        #region constructor

        public ControlFormatedStringData()
            : this (null)
        {
        }
        /// <summary>
        /// InitializeComponent must run before Manager is set, because the setter's replay writes
        /// into the child controls it creates; a null manager leaves the control with its designer
        /// defaults and no subscription.
        /// </summary>
        public ControlFormatedStringData(IFormatedStringDataControlManager manager)
        {
            InitializeComponent();
            Manager = manager;
        }
        #endregion

        #region properties

        public IFormatedStringDataControlManager Manager
        {
            get { return _manager; }
            // The old manager is unhooked before the field is replaced, so the control listens to
            // at most one manager; assigning null only unhooks.
            set
            {
                if (Manager != null)
                {
                    Manager.PropertyChanged -= Manager_PropertyChanged;
                }

                _manager = value;

                if (Manager != null)
                {
                    Manager.PropertyChanged += Manager_PropertyChanged;

                    // The replay makes every branch of the handler run once, so the control shows
                    // the new manager's state without waiting for a change.
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }
        #endregion

        #region private

        #region event consumers

        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (Manager == null) return;

            // "AllProperties" matches every branch below, so their order is also the order of a
            // full refresh.
            if (e.PropertyName == "Format" || e.PropertyName == "AllProperties")
            {
                var mask = Manager.Format;
                maskedTextBox.Mask = mask;
            }
            if (e.PropertyName == "MaxLength" || e.PropertyName == "AllProperties")
            {
                var maxLength = Manager.MaxLength;
                // A length cap is applied only when there is no mask and the length is positive:
                // with Format "" and MaxLength 20 input stops at 20 characters, while with Format
                // "000" MaxLength is ignored.
                if (string.IsNullOrEmpty(Manager.Format) && maxLength > 0)
                {
                    maskedTextBox.MaxLength = maxLength;
                }
            }
            if (e.PropertyName == "Modified" || e.PropertyName == "AllProperties")
            {
                // Raising this control's Click lets its listeners react to the modified flag
                // changing.
                OnClick(EventArgs.Empty);
            }
            if (e.PropertyName == "Name" || e.PropertyName == "AllProperties")
            {
                var name = Manager.Name;
                if (!string.IsNullOrEmpty(name))
                {
                    labelName.Text = name + LocalizedText.Colon;
                    panelLabelName.Visible = true;
                }
                else
                {
                    // An empty name hides the whole caption row; a later non-empty name sets the
                    // text and shows the row again.
                    panelLabelName.Visible = false;
                }
            }
            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
            {
                if (Manager.UseTouchScreenExtension)
                {
                    TouchScreenExtension.Add(maskedTextBox, PresentationLayerHelper.PadKeyboard);
                }
                else
                {
                    TouchScreenExtension.Remove(maskedTextBox);
                }
            }
            if (e.PropertyName == "Value" || e.PropertyName == "AllProperties")
            {
                // A null Value is shown as an empty box; any other non-string value makes the cast
                // throw InvalidCastException.
                object obj = Manager.Value;
                if (obj == null) obj = String.Empty;
                // When the text differs, writing Text fires TextChanged, which runs
                // ControlValueTextChanged and writes the text back to the manager.
                maskedTextBox.Text = (string)obj;
                if (string.IsNullOrEmpty(maskedTextBox.Text))
                {
                    // An empty box normalises the manager's Value, so a null Value becomes an
                    // empty string.
                    Manager.Value = string.Empty;
                }
            }
        }
        #endregion

        #region fields

        private IFormatedStringDataControlManager _manager;
        private Form _parentForm;
        private IContainer components;
        private Panel panelMain;
        private Panel panelValue;
        private MaskedTextBox maskedTextBox;
        private Panel panelLabelName;
        private Label labelName;
        #endregion
        #endregion
        #region protected

        #region methods

        /// <summary>
        /// Activated is subscribed only while both this control and the form are visible, and
        /// removed otherwise; _parentForm remembers the form, so the handler can still be removed
        /// after the control leaves it and ParentForm becomes null.
        /// </summary>
        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);

            if (ParentForm != null)
            {
                _parentForm = ParentForm;

                if (Visible && _parentForm.Visible)
                {
                    _parentForm.Activated += ParentForm_Activated;
                }
                else
                {
                    _parentForm.Activated -= ParentForm_Activated;
                }
            }
            else if(_parentForm != null)
            {
                _parentForm.Activated -= ParentForm_Activated;
                _parentForm = null;
            }
        }

        #endregion
        #endregion

        #region private
        #region methods

        #region event consumer

        /// <summary>
        /// When the form becomes active again and this control is its active control, the extension
        /// opens for the box, but only if the manager asks for it.
        /// </summary>
        private void ParentForm_Activated(object sender, EventArgs e)
        {
            if (_parentForm != null)
            {
                if (Manager != null && Manager.UseTouchScreenExtension && _parentForm.ActiveControl == this)
                {
                    TouchScreenExtension.ShowTouchScreenExtension(maskedTextBox);
                }
            }
        }

        private void ControlValueClick(object sender, EventArgs e)
        {
            if (Manager == null) return;

            //to be able to set the SelectionStart to the end of the text
            if (maskedTextBox.SelectionStart > maskedTextBox.Text.Length)
            {
                maskedTextBox.SelectionStart = maskedTextBox.Text.Length;
            }
        }

        private void ControlValueEnter(object sender, EventArgs e)
        {
            if (sender == maskedTextBox && maskedTextBox.Text.Length > 0)
            {
                // BeginInvoke throws InvalidOperationException when no window handle exists; any
                // exception is swallowed, so the selection is simply skipped.
                try
                {
                    //cannot set the cursor on the start of the even text, the textbox marks wrong letters/sellects too much > BeginInvoke is required
                    BeginInvoke((MethodInvoker)(() =>
                    {
                        maskedTextBox.SelectionStart = 0;
                        maskedTextBox.SelectionLength = maskedTextBox.Text.Length;
                    }));

                }
                catch (Exception)
                {

                }
            }
        }

        private void ControlValueTextChanged(object sender, EventArgs e)
        {
            if (Manager == null) return;

            // Every text change, including those caused by the Value branch above, is copied to
            // the manager and marks it modified, then raises Click.
            Manager.Value = maskedTextBox.Text;
            Manager.Modified = true;

            OnClick(EventArgs.Empty);
        }
        #endregion

        /// <summary>
        /// The box and the Activated handler are detached before the child controls are disposed;
        /// Manager is cleared last, which removes the PropertyChanged subscription.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                TouchScreenExtension.Remove(maskedTextBox);

                if (_parentForm != null)
                {
                    _parentForm.Activated -= ParentForm_Activated;
                }

                if (components != null) components.Dispose();
            }

            base.Dispose(disposing);

            Manager = null;
        }

        /// <summary>
        /// A caption row docked to the top sits above a filling panel that holds the box. With a
        /// space as prompt and ExcludePromptAndLiterals, Text holds only the characters the user
        /// entered.
        /// </summary>
        private void InitializeComponent()
        {
            panelMain = new Panel();
            panelValue = new Panel();
            maskedTextBox = new MaskedTextBox();
            panelLabelName = new Panel();
            labelName = new Label();
            panelMain.SuspendLayout();
            panelValue.SuspendLayout();
            panelLabelName.SuspendLayout();
            SuspendLayout();
            //
            // panelMain
            //
            panelMain.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            panelMain.Controls.Add(panelValue);
            panelMain.Controls.Add(panelLabelName);
            panelMain.Location = new Point(3, 3);
            panelMain.Name = "panelMain";
            panelMain.Size = new Size(259, 46);
            panelMain.TabIndex = 0;
            //
            // panelValue
            //
            panelValue.Controls.Add(maskedTextBox);
            panelValue.Dock = DockStyle.Fill;
            panelValue.Location = new Point(0, 26);
            panelValue.Name = "panelValue";
            panelValue.Size = new Size(259, 20);
            panelValue.TabIndex = 0;
            //
            // maskedTextBox
            //
            maskedTextBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            maskedTextBox.HidePromptOnLeave = true;
            maskedTextBox.Location = new Point(0, 0);
            maskedTextBox.Name = "maskedTextBox";
            maskedTextBox.PromptChar = ' ';
            maskedTextBox.ResetOnPrompt = false;
            maskedTextBox.ResetOnSpace = false;
            maskedTextBox.Size = new Size(259, 20);
            maskedTextBox.TabIndex = 0;
            maskedTextBox.TextMaskFormat = MaskFormat.ExcludePromptAndLiterals;
            maskedTextBox.Enter += ControlValueEnter;
            maskedTextBox.TextChanged += ControlValueTextChanged;
            maskedTextBox.Click += ControlValueClick;
            //
            // panelLabelName
            //
            panelLabelName.Controls.Add(labelName);
            panelLabelName.Dock = DockStyle.Top;
            panelLabelName.Location = new Point(0, 0);
            panelLabelName.Name = "panelLabelName";
            panelLabelName.Size = new Size(259, 26);
            panelLabelName.TabIndex = 0;
            //
            // labelName
            //
            labelName.Dock = DockStyle.Fill;
            labelName.Location = new Point(0, 0);
            labelName.Name = "labelName";
            labelName.Size = new Size(259, 26);
            labelName.TabIndex = 0;
            labelName.Text = "labelName";
            labelName.TextAlign = ContentAlignment.MiddleLeft;
            //
            // ControlFormatedStringData
            //
            AutoScaleMode = AutoScaleMode.Inherit;
            Controls.Add(panelMain);
            Name = "ControlStringData";
            Size = new Size(265, 52);
            panelMain.ResumeLayout(false);
            panelValue.ResumeLayout(false);
            panelValue.PerformLayout();
            panelLabelName.ResumeLayout(false);
            ResumeLayout(false);
        }
        #endregion
        #endregion
    }
    #endregion
}
