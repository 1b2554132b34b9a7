/*
 * Shows a picture whose file is named by a manager's Value inside the folder in its PicturePath.
 * The picture appears as a scaled thumbnail on a bordered panel. The user can replace that file by
 * dragging a bitmap or a file onto the panel, or click the panel to ask the manager for a capture.
 * Setting Manager subscribes to the manager's PropertyChanged event and replays every property
 * once under the pseudo-name "AllProperties"; each later change updates only the matching part of
 * the display. The picture panel moves between a mandatory-styled host and a plain one depending
 * on DisplayAsMandatory, and this control creates and disposes the panel's BackgroundImage itself.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Windows.Forms;
using Torvozo.Internationalization;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer 
{
    public class ControlPicture : ControlBaseCapture 
    {
        /// <summary>
        /// Bounding box, in pixels, that thumbnails are scaled into while keeping their aspect
        /// ratio; it fits inside the 104x124 picture panel.
        /// </summary>
        const int _cDisplayedWidth = 100;
        
        const int _cDisplayedHeight = 120;

        /// <summary>
        /// Backing field for Manager; the setter also hands the same object to the base class so
        /// both levels track one manager.
        /// </summary>
        IPictureControlManager _manager = null;

        public ControlPicture() : this(null)
        { }

        /// <summary>
        /// The manager goes to the base constructor first and is assigned through Manager only at
        /// the end, so the initial replay of its properties runs against fully built and laid-out
        /// panels.
        /// </summary>
        public ControlPicture(IPictureControlManager manager) : base(manager) 
        {
            InitializeComponent();

            // Layout is suspended while the panel sizes are set, so the docked panels are arranged
            // once, by PerformLayout, instead of after every assignment.
            panelCapture.SuspendLayout();
            panelMandatory.SuspendLayout();
            this.SuspendLayout();

            // panelCapture
            this.panelCapture.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelCapture.Location = new System.Drawing.Point(0, 0);
            this.panelCapture.Margin = new System.Windows.Forms.Padding(0);
            // Equal minimum and maximum sizes pin the capture area at 108x128 whatever size
            // docking would otherwise give it.
            this.panelCapture.MaximumSize = new Size(108, 128);
            this.panelCapture.MinimumSize = new Size(108, 128);
            this.panelCapture.Padding = new System.Windows.Forms.Padding(0);
            this.panelCapture.Size = new System.Drawing.Size(108, 128);
            this.panelCapture.TabIndex = 2;

            // panelUsual
            this.panelUsual.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelUsual.Location = new System.Drawing.Point(0, 128);
            this.panelUsual.Margin = new System.Windows.Forms.Padding(0);
            this.panelUsual.MaximumSize = new System.Drawing.Size(108, 128);
            this.panelUsual.MinimumSize = new System.Drawing.Size(108, 128);
            this.panelUsual.Padding = new System.Windows.Forms.Padding(2);
            this.panelUsual.Size = new System.Drawing.Size(108, 128);
            this.panelUsual.TabIndex = 1;

            // panelMandatory
            this.panelMandatory.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelMandatory.Location = new System.Drawing.Point(0, 0);
            this.panelMandatory.Margin = new System.Windows.Forms.Padding(0);
            this.panelMandatory.MaximumSize = new Size(108, 128);
            this.panelMandatory.MinimumSize = new Size(108, 128);
            this.panelMandatory.Padding = new System.Windows.Forms.Padding(2);
            this.panelMandatory.Size = new System.Drawing.Size(108, 128);
            this.panelMandatory.TabIndex = 0;

            // panelPicture
            this.panelPicture.AllowDrop = true;
            this.panelPicture.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.panelPicture.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panelPicture.Location = new System.Drawing.Point(2, 2);
            this.panelPicture.Margin = new System.Windows.Forms.Padding(0);
            this.panelPicture.Padding = new System.Windows.Forms.Padding(0);
            this.panelPicture.Size = new System.Drawing.Size(104, 124);
            this.panelPicture.TabIndex = 0;

            // ControlPicture
            this.MaximumSize = new Size(0, 128);
            this.MinimumSize = new Size(144, 128);
            this.Size = new System.Drawing.Size(144, 128);
            
            // Tells the base class which child is the capture area; Manager_PropertyChanged later
            // resizes it to match whichever host panel is shown.
            base.SpecificCaptureControl = this.panelCapture;

            panelCapture.ResumeLayout(false);
            panelMandatory.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

            Manager = manager;
        }

        public IPictureControlManager Manager
        {
            get
            { return _manager; }

            set
            {
                // Handlers are detached from the previous manager before switching; without this
                // the old manager would keep calling into this control.
                if (this.Manager != null)
                {
                    Manager.ValueCheckedFailed -= new ValueCheckedFailedEventHandler(Manager_ValueCheckedFailed);
                    Manager.PropertyChanged -= new PropertyChangedEventHandler(Manager_PropertyChanged);
                }

                _manager = value;

                // The base class receives the same manager, so clearing Manager also clears it
                // there.
                base.Manager = _manager;

                if (this.Manager != null)
                {
                    Manager.ValueCheckedFailed += new ValueCheckedFailedEventHandler(Manager_ValueCheckedFailed);
                    Manager.PropertyChanged += new PropertyChangedEventHandler(Manager_PropertyChanged);

                    // Initialize the control with the properties of the manager
                    Manager_PropertyChanged(this.Manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }

        /// <summary>
        /// Applies one manager property to the UI, or all of them when the name is "AllProperties".
        /// The sender is ignored and this.Manager is read instead. Each block tests its own
        /// property names, so one event can run several blocks.
        /// </summary>
        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (this.Manager == null)
            {
                // Exit when no manager is defined
                return;
            }

            // Read once so the panel swap, visibility and sizing blocks below all use the same
            // value.
            bool displayAsMandatory = Manager.DisplayAsMandatory;

            if (e.PropertyName == "AllowUpdate" || 
                e.PropertyName == "AllProperties")
            {
                // Disabling the whole control also blocks clicks and drops on the picture; the
                // change raises EnabledChanged, which re-runs the DisplayAsMandatory branch.
                this.Enabled = Manager.AllowUpdate;
            }

            if (e.PropertyName == "DisplayAsMandatory" ||
                e.PropertyName == "AllProperties")
            {
                if (displayAsMandatory == true)
                {
                    // Removing before adding keeps panelPicture in exactly one parent, and the
                    // Contains checks make a repeated call with the same value change nothing.
                    panelPicture.Location = new Point(2, 2);

                    if (panelUsual.Contains(panelPicture) == true)
                    {
                        panelUsual.Controls.Remove(panelPicture);
                    }

                    if (panelMandatory.Contains(panelPicture) == false)
                    {
                        panelMandatory.Controls.Add(panelPicture);
                    }
                }
                else
                {
                    panelPicture.Location = new Point(0, 0);

                    if (panelMandatory.Contains(panelPicture) == true)
                    {
                        panelMandatory.Controls.Remove(panelPicture);
                    }

                    if (panelUsual.Contains(panelPicture) == false)
                    {
                        panelUsual.Controls.Add(panelPicture);
                    }
                }
                
                // Exactly one host is shown, the one that now holds panelPicture.
                panelMandatory.Visible = displayAsMandatory;
                panelUsual.Visible = !displayAsMandatory;
            }

            if (e.PropertyName == "Text" ||
                e.PropertyName == "AllProperties")
            {
                string text = Manager.Text;

                if (string.IsNullOrEmpty(text) == false)
                {
                    // A non-empty caption gets LocalizedText.Colon appended; null or empty text
                    // clears the label.
                    baseLabelText.Text = text + LocalizedText.Colon;
                }
                else
                {
                    baseLabelText.Text = String.Empty;
                }
            }

            if (e.PropertyName == "Value" ||
                e.PropertyName == "PicturePath" ||
                e.PropertyName == "AllProperties")
            {
                // Either the file name or its folder changed, so the thumbnail is reloaded from
                // disk.
                UpdatePanelPhoto();
            }

            if (e.PropertyName == "AllProperties" ||
                e.PropertyName == "DisplayAsMandatory")
            {
                if (displayAsMandatory == true)
                {
                    // The capture area takes the size limits of the visible host and is then set
                    // to its minimum; as both hosts are set to 108x128 in the constructor, the
                    // result is the same in either branch.
                    SpecificCaptureControl.MaximumSize = panelMandatory.MaximumSize;
                    SpecificCaptureControl.MinimumSize = panelMandatory.MinimumSize;
                }
                else
                {
                    SpecificCaptureControl.MaximumSize = panelUsual.MaximumSize;
                    SpecificCaptureControl.MinimumSize = panelUsual.MinimumSize;
                }

                SpecificCaptureControl.Size = SpecificCaptureControl.MinimumSize;
            }
        }

        /// <summary>
        /// When the manager reports a failed value check, input focus moves to the picture panel.
        /// </summary>
        private void Manager_ValueCheckedFailed(object sender, ValueCheckedFailedEventArgs e)
        {
            if (this.Manager == null)
            {
                return;
            }

            this.panelPicture.Select();
            this.panelPicture.Focus();
        }


        /// <summary>
        /// Rebuilds the thumbnail from the file at PicturePath combined with Value. When either is
        /// null or empty, or the file is missing or cannot be decoded, the panel ends with no
        /// background image.
        /// </summary>
        private void UpdatePanelPhoto()
        {
            if (Manager == null)
            {
                // Exit when no manager is defined
                return;
            }

            Image image = null;
            string strPhotoPath = Manager.PicturePath;
            // The cast throws InvalidCastException if Value holds a non-string object; null passes
            // through.
            string photoPath = (string) Manager.Value;

            if (string.IsNullOrEmpty(strPhotoPath) == false
                && string.IsNullOrEmpty(photoPath) == false)
            {
                string path = Path.Combine(Manager.PicturePath, photoPath);

                if (string.IsNullOrEmpty(path) == false
                    && File.Exists(path) == true)
                {
                    try
                    {
                        // FileShare.ReadWrite lets the file be opened even while another handle
                        // has it open for writing.
                        using (FileStream pictureStream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                        {
                            using (Image loadedImage = Image.FromStream(pictureStream))
                            {
                                // GDI+ needs the source stream alive for as long as an Image
                                // decoded from it, so the pixels are copied into a new Bitmap that
                                // stays valid after the stream and loadedImage are disposed.
                                image = new Bitmap(loadedImage);
                            }
                            pictureStream.Close();
                        }
                    }
                    catch
                    {
                    }
                }
            }
            
            // The previous thumbnail was created by this method, so it is disposed here before
            // being replaced or cleared.
            if (panelPicture.BackgroundImage != null)
            {
                panelPicture.BackgroundImage.Dispose();
            }

            // Scales into the 100x120 box with integer arithmetic. Wide, 400x300: width 100,
            // height 300*100/400 = 75. Tall, 300x600: height 120, width 300*120/600 = 60. Nearly
            // square, 110x120: width 110*120/120 = 110 exceeds 100, so width becomes 100 and
            // height 120*100/110 = 109.
            if (image != null)
            {
                int newHeight = 0;
                int newWidth = 0;

                // Compute size for displayed image
                if (image.Width > image.Height)
                {
                    // Wide image
                    newWidth = _cDisplayedWidth;
                    newHeight = image.Height * _cDisplayedWidth / image.Width;

                    if (newHeight > _cDisplayedHeight)
                    {
                        newHeight = _cDisplayedHeight;
                        newWidth = newWidth * _cDisplayedHeight / newHeight;
                    }
                }
                else
                {
                    // Tall image
                    newHeight = _cDisplayedHeight;
                    newWidth = image.Width * _cDisplayedHeight / image.Height;

                    if (newWidth > _cDisplayedWidth)
                    {
                        newWidth = _cDisplayedWidth;
                        // Recomputed from the original dimensions so the ratio is kept after the
                        // width is clamped.
                        newHeight = image.Height * _cDisplayedWidth / image.Width;
                    }
                }

                // Create a bitmap for the image
                Bitmap thumbBitmap = new Bitmap(newWidth, newHeight);
                thumbBitmap.SetResolution(300.0F, 300.0F);
                using (Graphics g = Graphics.FromImage(thumbBitmap))
                {
                    // The source is drawn once at thumbnail size; the full-size image is disposed
                    // afterwards and only the thumbnail stays on the panel.
                    g.InterpolationMode = InterpolationMode.HighQualityBilinear;
                    g.DrawImage(image, 0, 0, newWidth, newHeight);
                }

                // The panel now holds the thumbnail until the next UpdatePanelPhoto call or
                // Dispose releases it.
                panelPicture.BackgroundImage = thumbBitmap;
                image.Dispose();
            }
            else
            {
                panelPicture.BackgroundImage = null;
            }
        }

        /// <summary>
        /// A drop overwrites the file already named by PicturePath and Value, so nothing happens
        /// unless both are set; the new picture is written as JPEG whatever the target's extension.
        /// </summary>
        private void panelPicture_DragDrop(object sender, DragEventArgs e)
        {
            if (Manager == null)
            {
                return;
            }

            string path = null;

            string strPhotoPath = Manager.PicturePath;
            string photoPath = (string)Manager.Value;

            if (string.IsNullOrEmpty(strPhotoPath) == false
            && string.IsNullOrEmpty(photoPath) == false)
            {
                path = Path.Combine(Manager.PicturePath, (string) Manager.Value);
            }

            if (string.IsNullOrEmpty(path) == true)
            {
                return;
            }

            if (e.Data.GetDataPresent(DataFormats.Bitmap) == true)
            {
                // The dragged data is a bitmap --> permanently save it
                Image image = (Image)e.Data.GetData(DataFormats.Bitmap);
                // Written straight to the target path, replacing any existing file.
                image.Save(path, System.Drawing.Imaging.ImageFormat.Jpeg);

                // Only the concrete PictureControlManager exposes OnValueChanged; other
                // IPictureControlManager implementations get no notification here.
                if (Manager is PictureControlManager)
                {
                    // Inform the manager that the picture file has changed
                    (Manager as PictureControlManager).OnValueChanged(ValueChangedEventArgs.Empty);
                }
            }
            else if (e.Data.GetDataPresent(DataFormats.FileDrop) == true)
            {
                // The dragged data is file path(s) --> get first one of them
                string sourceFilePath = String.Empty;

                // A plain string or a string array is accepted, and with several files only the
                // first is used; any other type leaves the path empty and the drop is ignored.
                object fileDropData = e.Data.GetData(DataFormats.FileDrop);
                if (fileDropData is string)
                {
                    sourceFilePath = fileDropData.ToString();
                }
                else if (fileDropData is string[])
                {
                    sourceFilePath = (fileDropData as string[])[0];
                }

                if (string.IsNullOrEmpty(sourceFilePath) == true
                    || File.Exists(sourceFilePath) == false)
                {
                    return;
                }

                // Permanently save it
                try
                {
                    // The source is decoded and re-encoded as JPEG at the target path; any read,
                    // decode or write error is swallowed, and the refresh below shows whatever is
                    // then on disk.
                    using (FileStream pictureStream = new FileStream(sourceFilePath, FileMode.Open))
                    {
                        using (Image image = Image.FromStream(pictureStream))
                        {
                            if (image != null)
                            {
                                image.Save(path, System.Drawing.Imaging.ImageFormat.Jpeg);

                                if (Manager is PictureControlManager)
                                {
                                    // Inform the manager that the picture file has changed
                                    (Manager as PictureControlManager).OnValueChanged(ValueChangedEventArgs.Empty);
                                }
                            }
                            
                            pictureStream.Close();
                        }
                    }
                }
                catch
                {
                }
            }

            // Reloads the thumbnail from the target file after either kind of drop, so the panel
            // shows what was written.
            UpdatePanelPhoto();
        }

        /// <summary>
        /// Only bitmaps and dropped files get the Copy effect; any other data is refused with
        /// DragDropEffects.None.
        /// </summary>
        private void panelPicture_DragEnter(object sender, DragEventArgs e)
        {
            if (Manager == null)
            {
                return;
            }

            if (e.Data.GetDataPresent(DataFormats.Bitmap) == true
                || e.Data.GetDataPresent(DataFormats.FileDrop) == true)
            {
                e.Effect = DragDropEffects.Copy;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }
        }

        /// <summary>
        /// Re-applies the host panel, visibility and sizing for the current DisplayAsMandatory
        /// value whenever Enabled changes, including when AllowUpdate toggles it.
        /// </summary>
        private void ControlPicture_EnabledChanged(object sender, EventArgs e)
        {
            if (Manager == null)
            {
                return;
            }

            Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("DisplayAsMandatory"));
        }

        #region Manager update

        /// <summary>
        /// Clicking the picture asks the manager for a new photo; PictureControlManager's own
        /// CapturePhoto only checks for disposal, so any capture comes from a subclass.
        /// </summary>
        private void panelPicture_Click(object sender, EventArgs e)
        {
            if (Manager == null)
            {
                return;
            }

            Manager.CapturePhoto();
        }

        #endregion

        #region Dispose

        /// <summary>
        /// Disposes the thumbnail this control created, then the base; setting Manager to null
        /// afterwards detaches both event handlers and clears the base class's manager too.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing == true)
            {
                // Release hosted objects
                if (this.panelPicture.BackgroundImage != null)
                {
                    this.panelPicture.BackgroundImage.Dispose();
                    this.panelPicture.BackgroundImage = null;
                }

                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);

            // By setting the manager to null, we force the clean up of all those events and the binding system.
            this.Manager = null;
        }

        #endregion

        #region Visual Studio Code

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panelCapture;
        private System.Windows.Forms.Panel panelUsual;
        private TorvoZo.Windows.Forms.MandatoryPanel panelMandatory;
        private System.Windows.Forms.Panel panelPicture;
        
        /// <summary>
        /// Builds the panel tree: panelCapture holds panelUsual and panelMandatory, and
        /// panelPicture starts inside panelMandatory. It also wires the picture's click and drag
        /// events and the control's EnabledChanged.
        /// </summary>
        private void InitializeComponent()
        {
            this.panelCapture = new System.Windows.Forms.Panel();
            this.panelUsual = new System.Windows.Forms.Panel();
            this.panelMandatory = new TorvoZo.Windows.Forms.MandatoryPanel();
            this.panelPicture = new System.Windows.Forms.Panel();
            this.panelCapture.SuspendLayout();
            this.panelMandatory.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelCapture
            // 
            this.panelCapture.Controls.Add(this.panelUsual);
            this.panelCapture.Controls.Add(this.panelMandatory);
            this.panelCapture.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelCapture.Location = new System.Drawing.Point(0, 0);
            this.panelCapture.Margin = new System.Windows.Forms.Padding(0);
            this.panelCapture.MaximumSize = new System.Drawing.Size(108, 128);
            this.panelCapture.MinimumSize = new System.Drawing.Size(108, 128);
            this.panelCapture.Name = "panelCapture";
            this.panelCapture.Size = new System.Drawing.Size(108, 128);
            this.panelCapture.TabIndex = 2;
            // 
            // panelUsual
            // 
            this.panelUsual.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelUsual.Location = new System.Drawing.Point(0, 128);
            this.panelUsual.Margin = new System.Windows.Forms.Padding(0);
            this.panelUsual.MaximumSize = new System.Drawing.Size(108, 128);
            this.panelUsual.MinimumSize = new System.Drawing.Size(108, 128);
            this.panelUsual.Name = "panelUsual";
            this.panelUsual.Padding = new System.Windows.Forms.Padding(2);
            this.panelUsual.Size = new System.Drawing.Size(108, 128);
            this.panelUsual.TabIndex = 1;
            // 
            // panelMandatory
            // 
            this.panelMandatory.Controls.Add(this.panelPicture);
            this.panelMandatory.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelMandatory.Location = new System.Drawing.Point(0, 0);
            this.panelMandatory.Margin = new System.Windows.Forms.Padding(0);
            this.panelMandatory.MaximumSize = new System.Drawing.Size(108, 128);
            this.panelMandatory.MinimumSize = new System.Drawing.Size(108, 128);
            this.panelMandatory.Name = "panelMandatory";
            this.panelMandatory.Padding = new System.Windows.Forms.Padding(2);
            this.panelMandatory.Size = new System.Drawing.Size(108, 128);
            this.panelMandatory.TabIndex = 0;
            // 
            // panelPicture
            // 
            this.panelPicture.AllowDrop = true;
            this.panelPicture.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.panelPicture.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panelPicture.Location = new System.Drawing.Point(2, 2);
            this.panelPicture.Margin = new System.Windows.Forms.Padding(0);
            this.panelPicture.Name = "panelPicture";
            this.panelPicture.Size = new System.Drawing.Size(104, 124);
            this.panelPicture.TabIndex = 0;
            this.panelPicture.Click += new System.EventHandler(this.panelPicture_Click);
            this.panelPicture.DragDrop += new System.Windows.Forms.DragEventHandler(this.panelPicture_DragDrop);
            this.panelPicture.DragEnter += new System.Windows.Forms.DragEventHandler(this.panelPicture_DragEnter);
            // 
            // ControlPicture
            // 
            this.MaximumSize = new System.Drawing.Size(0, 128);
            this.MinimumSize = new System.Drawing.Size(144, 128);
            this.Name = "ControlPicture";
            this.Size = new System.Drawing.Size(144, 128);
            this.SpecificCaptureControl = this.panelCapture;
            this.EnabledChanged += new System.EventHandler(this.ControlPicture_EnabledChanged);
            this.panelCapture.ResumeLayout(false);
            this.panelMandatory.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
