// Stand-in for the webcam photo control of the Torvozo CGL add-on, whose camera driver is not
// available here. The "camera" is an image file: while the camera is started, "Take photo"
// lets the user pick an image, which becomes Photo and raises PhotoChanged.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Torvozo.AddOnCGL
{
    public class ControlPhoto : UserControl
    {
        private PictureBox pictureBoxPreview;
        private Button buttonTakePhoto;
        private Image _photo;

        public ControlPhoto()
        {
            pictureBoxPreview = new PictureBox();
            pictureBoxPreview.Dock = DockStyle.Fill;
            pictureBoxPreview.SizeMode = PictureBoxSizeMode.Zoom;
            buttonTakePhoto = new Button();
            buttonTakePhoto.Dock = DockStyle.Bottom;
            buttonTakePhoto.Text = "Take photo";
            buttonTakePhoto.Enabled = false;
            buttonTakePhoto.Click += ButtonTakePhoto_Click;
            Controls.Add(pictureBoxPreview);
            Controls.Add(buttonTakePhoto);
        }

        /// <summary>
        /// Starts with the given photo shown; it stays Photo until another one is taken.
        /// </summary>
        public ControlPhoto(Image photo)
            : this()
        {
            _photo = photo;
            pictureBoxPreview.Image = photo;
        }

        /// <summary>
        /// The last photo taken; null until one is taken.
        /// </summary>
        public Image Photo
        {
            get { return _photo; }
        }

        public event EventHandler PhotoChanged;

        public void StartCamera()
        {
            buttonTakePhoto.Enabled = true;
        }

        public void StopCamera()
        {
            buttonTakePhoto.Enabled = false;
        }

        private void ButtonTakePhoto_Click(object sender, EventArgs e)
        {
            using (OpenFileDialog dialog = new OpenFileDialog())
            {
                dialog.Filter = "Images|*.jpg;*.jpeg;*.png;*.bmp;*.gif";
                if (dialog.ShowDialog(this) != DialogResult.OK) return;
                using (Image image = Image.FromFile(dialog.FileName))
                {
                    _photo = new Bitmap(image);
                }
            }
            pictureBoxPreview.Image = _photo;
            if (PhotoChanged != null)
            {
                PhotoChanged(this, EventArgs.Empty);
            }
        }
    }
}
