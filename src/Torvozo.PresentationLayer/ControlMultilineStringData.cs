using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;

#pragma warning disable 1591

namespace Torvozo.PresentationLayer
{
    #region public class ControlMultilineStringData : ControlStringData
    /// <summary>
    /// Control to capture multiline string data.
    /// </summary>
    public class ControlMultilineStringData : ControlStringData
    {
        /// <summary>
        /// The form whose KeyPreview was switched off, kept so its earlier value can be restored once the
        /// control has left it.
        /// </summary>
        private System.Windows.Forms.Form _parentForm;
        private bool _parentFormKeyPreview;
        private System.ComponentModel.IContainer components;

        #region public ControlMultilineStringData()
        /// <summary>
        /// Initializes a new instance of the <see cref="ControlMultilineStringData"/> class.
        /// </summary>
        public ControlMultilineStringData()
            : this(null)
        {
        }//ControlMultilineStringData()
        #endregion

        #region public ControlMultilineStringData(IMultilineStringDataControlManager manager)
        /// <summary>
        /// Initializes a new instance of the <see cref="ControlMultilineStringData"/> class.
        /// </summary>
        /// <param name="manager">The manager of the control.</param>
        public ControlMultilineStringData(IMultilineStringDataControlManager manager)
        {
            this.InitializeComponent();
            Manager = manager;
        }//ControlMultilineStringData(IMultilineStringDataControlManager)
        #endregion

        #region protected override void OnParentChanged(EventArgs e)
        /// <summary>
        /// Disables the key preview of the parent form while the control is on it, and restores it when removed.
        /// </summary>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        protected override void OnParentChanged(EventArgs e)
        {
            // While this control sits on a form, KeyPreview is off. The form then does not get key
            // events ahead of the multiline text box.
            if (this.FindForm() != null)
            {
                if (_parentForm != this.FindForm())
                {
                    _parentForm = this.FindForm();
                    _parentFormKeyPreview = _parentForm.KeyPreview;
                }
                _parentForm.KeyPreview = false;
            }
            else if(_parentForm!=null)
            {
                // On removal KeyPreview is restored to the value it had before the control
                // was added.
                _parentForm.KeyPreview = _parentFormKeyPreview;
                _parentForm = null;
            }            
            // The base handling runs after KeyPreview is adjusted.
            base.OnParentChanged(e);
        }
        #endregion

        #region protected override void Dispose(bool disposing)
        /// <summary>
        /// Releases the unmanaged resources used by the <see cref="ControlMultilineStringData"/> and 
        /// optionally releases the managed resources.
        /// </summary>
        /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Dispose here your managed resources
                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }
            // Dispose here your unmanaged resources
            base.Dispose(disposing);
        }//Dispose(bool)
        #endregion

        #region private void InitializeComponent()
        /// <summary>
        /// Required method for Designer support - do not modify the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();

            //Text Box
            this.textBox.Multiline = true;
            this.textBox.Size = new System.Drawing.Size(259, 20);

            //Main form
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Name = "ControlMultilineStringData";
            this.ResumeLayout(false);

        }//InitializeComponent()
        #endregion
    }
    #endregion
}
