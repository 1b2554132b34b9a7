/*
 * Binds a photo capture control to a picture data manager and keeps a JPEG file on disk in step
 * with it. When the manager's Value is a string, it is a file name joined to the manager's
 * PicturePath. The current photo is written to that file whenever the photo changes or the manager
 * reports a new path or value. Manager property changes also refresh the optional name label and
 * raise Click. Handlers are attached in the Manager setter and detached by setting it to null,
 * which Dispose does last.
 */
using System;
using System.Windows.Forms;

using Torvozo.Internationalization;

namespace Torvozo.PresentationLayer
{
    public class ControlPictureData : UserControl
    {
        // Private members

        private bool _isExistsPhotoFile;
        private IPictureDataControlManager _manager;

        // Constructor

        public ControlPictureData() : this(null) {}

        /// <summary>
        /// Passing null builds the control unbound; a manager can be attached later through
        /// Manager.
        /// </summary>
        public ControlPictureData(IPictureDataControlManager manager)
        {
            InitializeComponent();

            this.Manager = manager;

            if (this.Manager != null && this.Manager.Value != null)
            {
                object value = this.Manager.Value;
                if (value is string)
                {
                    // This runs after Manager is assigned, so the refresh that the setter triggers
                    // in between still sees this flag as false. Later UpdatePhotoFile calls delete
                    // the existing file before saving only if it was present here. Example:
                    // PicturePath "C:\Pics" and Value "a.jpg" check "C:\Pics\a.jpg".
                    this._isExistsPhotoFile = System.IO.File.Exists(
                        System.IO.Path.Combine(this.Manager.PicturePath, (string)value));
                }
            }
        }

        #region Public Properties

        public IPictureDataControlManager Manager
        {
            get
            {
                return this._manager;
            }
            set
            {
                // Detaches from the previous manager first so that it no longer drives this
                // control.
                if (this.Manager != null)
                {
                    this.Manager.PropertyChanged -= new System.ComponentModel.PropertyChangedEventHandler(Manager_PropertyChanged);
                }

                this._manager = value;

                if (this.Manager != null)
                {
                    this.Manager.PropertyChanged += new System.ComponentModel.PropertyChangedEventHandler(Manager_PropertyChanged);

                    // Every branch of the handler accepts the name "AllProperties", so one call
                    // refreshes the label, raises Click and saves the photo.
                    this.Manager_PropertyChanged(this.Manager,
                        new System.ComponentModel.PropertyChangedEventArgs("AllProperties"));
                }
            }
        }

        #endregion

        #region Private Methods

        public void StartCamera()
        {
            this.controlPhoto.StartCamera();
        }

        public void StopCamera()
        {
            this.controlPhoto.StopCamera();
        }

        private void Manager_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (this.Manager == null)
            {
                return;
            }

            // The three checks are separate ifs, not else-ifs, so "AllProperties" runs all of them
            // in order.
            if (e.PropertyName == "Modified" ||
                e.PropertyName == "AllProperties")
            {
                this.OnClick(EventArgs.Empty);
            }
            if (e.PropertyName == "Name" ||
                e.PropertyName == "AllProperties")
            {
                string name = this.Manager.Name;
                if (!string.IsNullOrEmpty(name))
                {
                    // A non-empty name is shown with a localized colon appended. A null or empty
                    // name hides the whole label strip, so the docked photo panel takes its space.
                    this.labelName.Text = name + Torvozo.Internationalization.LocalizedText.Colon;
                    this.panelLabelName.Visible = true;
                }
                else
                {
                    this.panelLabelName.Visible = false;
                }
            }
            if (e.PropertyName == "PicturePath" ||
                e.PropertyName == "Value" ||
                e.PropertyName == "AllProperties")
            {
                this.UpdatePhotoFile();
            }
        }

        /// <summary>
        /// Callers reach this only with a non-null Manager. Nothing is written when Value is not a
        /// string or the photo control holds no photo. The image is encoded as JPEG whatever
        /// extension the file name has.
        /// </summary>
        private void UpdatePhotoFile()
        {
            object value = this.Manager.Value;
            if (value is string)
            {
                if (this.controlPhoto.Photo != null)
                {
                    if (this._isExistsPhotoFile)
                    {
                        System.IO.File.Delete(
                            System.IO.Path.Combine(this.Manager.PicturePath, (string)value));
                    }
                    this.controlPhoto.Photo.Save(
                        System.IO.Path.Combine (this.Manager.PicturePath,(string)value),
                        System.Drawing.Imaging.ImageFormat.Jpeg);
                }   
            }
        }

        private void controlPhoto_PhotoChanged(object sender, System.EventArgs e)
        {
            if (this.Manager != null)
            {
                // Modified is set before saving, so the edit stays recorded even if writing the
                // file throws.
                this.Manager.Modified = true;
                this.UpdatePhotoFile();
            }

            // Click is raised even when no manager is attached.
            this.OnClick(EventArgs.Empty);
        }
        #endregion

        #region Dispose

        /// <summary>
        /// The camera is stopped before the photo control is disposed. Manager is cleared after
        /// base disposal, which detaches the PropertyChanged handler.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            { 
                this.controlPhoto.StopCamera();
                this.controlPhoto.Dispose();

                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }
            base.Dispose(disposing);
            this.Manager = null;
        }

        #endregion

        #region Windows Forms Designer generated code

        private System.ComponentModel.IContainer components;

        /// <summary>
        /// panelLabelName is added to panelMain after panelPhoto, so WinForms docks it first at the
        /// top, 26 pixels high. panelPhoto then fills the remaining 286.
        /// </summary>
        private void InitializeComponent()
        {
            this.panelMain = new System.Windows.Forms.Panel();
            this.panelPhoto = new System.Windows.Forms.Panel();
            this.controlPhoto = new Torvozo.AddOnCGL.ControlPhoto();
            this.panelLabelName = new System.Windows.Forms.Panel();
            this.labelName = new System.Windows.Forms.Label();
            this.panelMain.SuspendLayout();
            this.panelPhoto.SuspendLayout();
            this.panelLabelName.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelMain
            // 
            this.panelMain.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top
                        | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.panelMain.Controls.Add(this.panelPhoto);
            this.panelMain.Controls.Add(this.panelLabelName);
            this.panelMain.Location = new System.Drawing.Point(3, 3);
            this.panelMain.Name = "panelMain";
            this.panelMain.Size = new System.Drawing.Size(613, 312);
            this.panelMain.TabIndex = 8;
            // 
            // panelPhoto
            // 
            this.panelPhoto.Controls.Add(this.controlPhoto);
            this.panelPhoto.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelPhoto.Location = new System.Drawing.Point(0, 26);
            this.panelPhoto.Name = "panelPhoto";
            this.panelPhoto.Size = new System.Drawing.Size(613, 286);
            this.panelPhoto.TabIndex = 13;
            // 
            // controlPhoto
            // 
            this.controlPhoto.Dock = System.Windows.Forms.DockStyle.Fill;
            this.controlPhoto.Location = new System.Drawing.Point(0, 0);
            this.controlPhoto.Name = "controlPhoto";
            this.controlPhoto.Size = new System.Drawing.Size(613, 286);
            this.controlPhoto.TabIndex = 0;
            this.controlPhoto.PhotoChanged += new System.EventHandler(this.controlPhoto_PhotoChanged);
            // 
            // panelLabelName
            // 
            this.panelLabelName.Controls.Add(this.labelName);
            this.panelLabelName.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelLabelName.Location = new System.Drawing.Point(0, 0);
            this.panelLabelName.Name = "panelLabelName";
            this.panelLabelName.Size = new System.Drawing.Size(613, 26);
            this.panelLabelName.TabIndex = 7;
            // 
            // labelName
            // 
            this.labelName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelName.Location = new System.Drawing.Point(0, 0);
            this.labelName.Name = "labelName";
            this.labelName.Size = new System.Drawing.Size(613, 26);
            this.labelName.TabIndex = 1;
            this.labelName.Text = "labelName";
            this.labelName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // ControlPictureData
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.panelMain);
            this.Name = "ControlPictureData";
            this.Size = new System.Drawing.Size(619, 318);
            this.panelMain.ResumeLayout(false);
            this.panelPhoto.ResumeLayout(false);
            this.panelLabelName.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion

        private System.Windows.Forms.Panel panelMain;
        private System.Windows.Forms.Panel panelLabelName;
        private System.Windows.Forms.Label labelName;
        private Torvozo.AddOnCGL.ControlPhoto controlPhoto;
        private System.Windows.Forms.Panel panelPhoto;
    }
}
