using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Torvozo.Internationalization;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region (class) ControlStringData

    /// <summary>
    /// Labelled text input whose length limit, caption, touch keyboard and value come from an
    /// IStringDataControlManager; edits are written back to it and mark it modified.
    /// </summary>
    public class ControlStringData : UserControl
    {
        #region constructor

        public ControlStringData()
            : this(null)
        {
        }
        public ControlStringData(IStringDataControlManager manager)
        {
            InitializeComponent();
            Manager = manager;
        }
        #endregion

        #region properties

        public IStringDataControlManager Manager
        {
            get { return _manager; }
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
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }
        #endregion

        #region protected fields

        protected TextBox textBox;
        #endregion

        #region private

        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (Manager == null) return;

            if (e.PropertyName == "MaxLength" || e.PropertyName == "AllProperties")
            {
                // Zero or less leaves the text unlimited.
                if (Manager.MaxLength > 0)
                {
                    textBox.MaxLength = Manager.MaxLength;
                }
            }
            if (e.PropertyName == "Name" || e.PropertyName == "AllProperties")
            {
                var name = Manager.Name;
                if (!string.IsNullOrEmpty(name))
                {
                    labelName.Text = name + LocalizedText.Colon;
                }
                panelLabelName.Visible = !string.IsNullOrEmpty(name);
            }
            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
            {
                if (Manager.UseTouchScreenExtension)
                {
                    TouchScreenExtension.Add(textBox, PresentationLayerHelper.PadKeyboard);
                }
                else
                {
                    TouchScreenExtension.Remove(textBox);
                }
            }
            if (e.PropertyName == "Value" || e.PropertyName == "AllProperties")
            {
                // A null value is shown as empty text.
                object obj = Manager.Value;
                string text = (obj == null) ? string.Empty : obj.ToString();
                if (textBox.Text != text)
                {
                    _managerRefreshing = true;
                    textBox.Text = text;
                    _managerRefreshing = false;
                }
            }
        }

        private void ControlValueTextChanged(object sender, EventArgs e)
        {
            if (Manager == null || _managerRefreshing) return;

            Manager.Value = textBox.Text;
            Manager.Modified = true;
        }

        private IStringDataControlManager _manager;
        private bool _managerRefreshing;
        private IContainer components;
        private Panel panelMain;
        private Panel panelValue;
        private Panel panelLabelName;
        private Label labelName;

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                TouchScreenExtension.Remove(textBox);
                if (components != null) components.Dispose();
            }

            base.Dispose(disposing);

            Manager = null;
        }

        private void InitializeComponent()
        {
            panelMain = new Panel();
            panelValue = new Panel();
            textBox = new TextBox();
            panelLabelName = new Panel();
            labelName = new Label();
            panelMain.SuspendLayout();
            panelValue.SuspendLayout();
            panelLabelName.SuspendLayout();
            SuspendLayout();
            //
            // panelMain
            //
            panelMain.Dock = DockStyle.Fill;
            panelMain.Controls.Add(panelValue);
            panelMain.Controls.Add(panelLabelName);
            panelMain.Name = "panelMain";
            panelMain.TabIndex = 0;
            //
            // panelValue
            //
            panelValue.Controls.Add(textBox);
            panelValue.Dock = DockStyle.Fill;
            panelValue.Name = "panelValue";
            panelValue.TabIndex = 0;
            //
            // textBox
            //
            textBox.Dock = DockStyle.Fill;
            textBox.Name = "textBox";
            textBox.Size = new Size(259, 20);
            textBox.TabIndex = 0;
            textBox.TextChanged += ControlValueTextChanged;
            //
            // panelLabelName
            //
            panelLabelName.Controls.Add(labelName);
            panelLabelName.Dock = DockStyle.Top;
            panelLabelName.Name = "panelLabelName";
            panelLabelName.Size = new Size(259, 26);
            panelLabelName.TabIndex = 1;
            //
            // labelName
            //
            labelName.Dock = DockStyle.Fill;
            labelName.Name = "labelName";
            labelName.TextAlign = ContentAlignment.MiddleLeft;
            //
            // ControlStringData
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
    }
    #endregion
}
