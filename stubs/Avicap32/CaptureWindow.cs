// Stand-in for Windows' Video for Windows capture library (avicap32.dll) and the user32 calls
// that drive its capture window, which Mono has not. This machine has one capture driver, the
// image-file camera: its picture is an image file the user picks in the video source dialog (as
// the Torvozo.AddOnCGL stand-in takes its photos); the capture window is a picture box placed in
// the given parent control, showing that picture while the driver is connected.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Avicap32
{
    public static class CaptureWindow
    {
        // The capture messages handled (WM_USER + n, as Windows numbers them).
        private const int WM_CAP_DRIVER_CONNECT = 1034;
        private const int WM_CAP_DRIVER_DISCONNECT = 1035;
        private const int WM_CAP_EDIT_COPY = 1054;
        private const int WM_CAP_DLG_VIDEOFORMAT = 1065;
        private const int WM_CAP_DLG_VIDEOSOURCE = 1066;
        private const int WM_CAP_SET_PREVIEW = 1074;
        private const int WM_CAP_SET_SCALE = 1077;

        private const string DriverName = "Image file camera";
        private const string DriverVersion = "avicap32 stand-in";

        // The capture windows made, by handle, and whether each is connected to the driver.
        private static readonly Dictionary<int, PictureBox> Windows = new Dictionary<int, PictureBox>();
        private static readonly HashSet<int> Connected = new HashSet<int>();

        // The picture of the image-file camera, once the user has picked one.
        private static Image _picture;

        /// <summary>
        /// The name and version of capture driver <paramref name="wDriverIndex"/>; false past the
        /// last driver. Names longer than the caller's buffer are cut, as Windows does.
        /// </summary>
        public static bool capGetDriverDescriptionA(short wDriverIndex, ref string lpszName, int cbName, ref string lpszVer, int cbVer)
        {
            if (wDriverIndex != 0)
            {
                return false;
            }
            lpszName = DriverName.Substring(0, Math.Min(DriverName.Length, cbName - 1));
            lpszVer = DriverVersion.Substring(0, Math.Min(DriverVersion.Length, cbVer - 1));
            return true;
        }

        /// <summary>
        /// A capture window at the given place in the parent window; 0 when the parent is not a
        /// window of this program.
        /// </summary>
        public static int capCreateCaptureWindowA(ref string lpszWindowName, int dwStyle, int x, int y, int nWidth, int nHeight, int hWndParent, int nID)
        {
            Control parent = Control.FromHandle(new IntPtr(hWndParent));
            if (parent == null)
            {
                return 0;
            }
            var window = new PictureBox { Name = lpszWindowName, Bounds = new Rectangle(x, y, nWidth, nHeight), SizeMode = PictureBoxSizeMode.Normal };
            parent.Controls.Add(window);
            int handle = window.Handle.ToInt32();
            Windows[handle] = window;
            return handle;
        }

        /// <summary>
        /// A capture message sent to a capture window; what it answers, 0 when it failed. Only a
        /// window connected to the driver takes messages other than the connection.
        /// </summary>
        public static int SendMessage(int hwnd, int wMsg, int wParam, object lParam)
        {
            PictureBox window;
            if (!Windows.TryGetValue(hwnd, out window))
            {
                return 0;
            }
            if (wMsg == WM_CAP_DRIVER_CONNECT)
            {
                if (wParam != 0)
                {
                    return 0;
                }
                Connected.Add(hwnd);
                return 1;
            }
            if (!Connected.Contains(hwnd))
            {
                return 0;
            }
            switch (wMsg)
            {
                case WM_CAP_DRIVER_DISCONNECT:
                    Connected.Remove(hwnd);
                    window.Image = null;
                    break;
                case WM_CAP_SET_PREVIEW:
                    window.Image = wParam != 0 ? _picture : null;
                    break;
                case WM_CAP_SET_SCALE:
                    window.SizeMode = wParam != 0 ? PictureBoxSizeMode.Zoom : PictureBoxSizeMode.Normal;
                    break;
                case WM_CAP_EDIT_COPY:
                    if (_picture == null)
                    {
                        return 0;
                    }
                    Clipboard.SetImage(_picture);
                    break;
                case WM_CAP_DLG_VIDEOSOURCE:
                    using (var dialog = new OpenFileDialog())
                    {
                        dialog.Title = DriverName;
                        dialog.Filter = "Images|*.jpg;*.jpeg;*.png;*.bmp;*.gif";
                        if (dialog.ShowDialog(window.FindForm()) != DialogResult.OK)
                        {
                            return 0;
                        }
                        using (Image image = Image.FromFile(dialog.FileName))
                        {
                            _picture = new Bitmap(image);
                        }
                    }
                    window.Image = _picture;
                    break;
                case WM_CAP_DLG_VIDEOFORMAT:
                    MessageBox.Show(window.FindForm(), _picture == null ? "-" : _picture.Width + " x " + _picture.Height + ", " + _picture.PixelFormat, DriverName);
                    break;
            }
            // Other messages (preview rate, video format) change nothing the picture shows.
            return 1;
        }

        /// <summary>
        /// Sizes (and, without SWP_NOMOVE, places) a capture window.
        /// </summary>
        public static int SetWindowPos(int hwnd, int hWndInsertAfter, int x, int y, int cx, int cy, int wFlags)
        {
            PictureBox window;
            if (!Windows.TryGetValue(hwnd, out window))
            {
                return 0;
            }
            if ((wFlags & 1) == 0)
            {
                window.Size = new Size(cx, cy);
            }
            if ((wFlags & 2) == 0)
            {
                window.Location = new Point(x, y);
            }
            return 1;
        }

        public static bool DestroyWindow(int hwnd)
        {
            PictureBox window;
            if (!Windows.TryGetValue(hwnd, out window))
            {
                return false;
            }
            Windows.Remove(hwnd);
            Connected.Remove(hwnd);
            window.Dispose();
            return true;
        }
    }
}
