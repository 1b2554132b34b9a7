using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Drawing;
using static Avicap32.CaptureWindow;

namespace SelraLia
{
    /// <summary>
    /// A wrapper class for the Video for Windows API
    /// </summary>
    public class WebCamDevice
    {
        #region Win32 API declarations

        // win32 API messages
        private const Int16 WM_CAP = 1024;
        /// <summary>
        /// Message numbers are offsets from WM_CAP (WM_USER, 1024), so WM_CAP_DRIVER_CONNECT is
        /// 1034; the offsets must match the Video for Windows capture messages.
        /// </summary>
        private const Int32 WM_CAP_DRIVER_CONNECT = WM_CAP + 10;
        private const Int32 WM_CAP_DRIVER_DISCONNECT = WM_CAP + 11;
        private const Int32 WM_CAP_EDIT_COPY = WM_CAP + 30;
        private const Int32 WM_CAP_SET_PREVIEW = WM_CAP + 50;
        private const Int32 WM_CAP_SET_OVERLAY = WM_CAP + 51;
        private const Int32 WM_CAP_SET_PREVIEWRATE = WM_CAP + 52;
        private const Int32 WM_CAP_SET_SCALE = WM_CAP + 53;
        private const Int32 WM_CAP_DLG_VIDEOFORMAT = WM_CAP + 41;
        private const Int32 WM_CAP_DLG_VIDEOSOURCE = WM_CAP + 42;
        private const Int32 WM_CAP_DLG_VIDEODISPLAY = WM_CAP + 43;
        private const Int32 WM_CAP_GET_VIDEOFORMAT = WM_CAP + 44;
        private const Int32 WM_CAP_SET_VIDEOFORMAT = WM_CAP + 45;
        /// <summary>
        /// 0x40000000 and 0x10000000: the capture window is made a visible child of the host
        /// control, so it moves and is destroyed with it.
        /// </summary>
        private const Int32 WS_CHILD = 1073741824;
        private const Int32 WS_VISIBLE = 268435456;

        // ReSharper disable InconsistentNaming

        // win32 API functions: capCreateCaptureWindowA, capGetDriverDescriptionA, SendMessage,
        // SetWindowPos and DestroyWindow are the avicap32 stand-in's (stubs/Avicap32), Mono having
        // neither avicap32.dll nor user32.

        #endregion

        /// <summary>
        /// Field order and types must match the Win32 BITMAPINFOHEADER exactly, since the struct is
        /// sent unmanaged with its marshalled size.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        private struct BITMAPINFOHEADER
        {
            public uint biSize;
            public int biWidth;
            public int biHeight;
            public ushort biPlanes;
            public ushort biBitCount;
            public uint biCompression;
            public uint biSizeImage;
            public int biXPelsPerMeter;
            public int biYPelsPerMeter;
            public uint biClrUsed;
            public uint biClrImportant;
        }

        [StructLayout(LayoutKind.Sequential)]
        private struct BITMAPINFO
        {
            public BITMAPINFOHEADER bmiHeader;
            /// <summary>
            /// Holds a single colour-table entry; 24-bit formats use no palette.
            /// </summary>
            public int bmiColors;
        }

        // device member variables
        private int _index;                 // index of device driver
        private string _name;               // name of the device
        private string _version;            // version of the device
        /// <summary>
        /// Stays 0 until ShowWindow runs; Stop, CaptureBitmap and the dialogs all send to this
        /// window.
        /// </summary>
        private int deviceHandle;           // handle to this class instance


        /// <summary>
        /// hidden constructor.
        /// </summary>
        private WebCamDevice(int index, string name, string version)
        {
            _index = index;
            _version = version;
            _name = name;
        }

        /// <summary>
        /// Gets the index of the device driver.
        /// </summary>
        public Int32 Index
        {
            get
            {
                return _index;
            }
        }

        /// <summary>
        /// Gets the name of the device.
        /// </summary>
        public String Name
        {
            get
            {
                return _name;
            }
        }

        /// <summary>
        /// Gets the version of the device.
        /// </summary>
        public String Version
        {
            get
            {
                return _version;
            }
        }

        /// <summary>
        /// Returns the name of the device.
        /// </summary>
        public override String ToString()
        {
            return Name;
        }


        /// <summary>
        /// Initializes the video data of the device driver in a Windows Control.
        /// </summary>
        private Boolean Init(int windowHeight, int windowWidth, int handle)
        {
            // The driver index as text becomes the capture window's title.
            string strName = Convert.ToString(_index);

            // create a capture device window
            deviceHandle = capCreateCaptureWindowA(ref strName, WS_VISIBLE | WS_CHILD, 0, 0, windowWidth, windowHeight, handle, 0);

            // connect to the device and initialize video stream
            if (SendMessage(deviceHandle, WM_CAP_DRIVER_CONNECT, _index, 0) > 0)
            {
                //default video format
                // setup BITMAPINFO structure for the image capture 
                BITMAPINFO strBmpFormat = new BITMAPINFO {bmiHeader = new BITMAPINFOHEADER()};
                // The driver checks biSize against the header size (40 bytes), so it must be set
                // before the format is sent.
                strBmpFormat.bmiHeader.biSize = (UInt32)Marshal.SizeOf(strBmpFormat.bmiHeader);
                // Requests 320x240 at 24 bits per pixel; a driver may refuse, and its reply is not
                // checked.
                strBmpFormat.bmiHeader.biWidth = 320;
                strBmpFormat.bmiHeader.biHeight = 240;
                strBmpFormat.bmiHeader.biPlanes = 1;
                strBmpFormat.bmiHeader.biBitCount = 24;

                // set the video format
                SendMessage(deviceHandle, WM_CAP_SET_VIDEOFORMAT,
                            Marshal.SizeOf(strBmpFormat), strBmpFormat);

                // enable scaling
                SendMessage(deviceHandle, WM_CAP_SET_SCALE, -1, 0);

                // set the framerate to 15 frames per second
                SendMessage(deviceHandle, WM_CAP_SET_PREVIEWRATE, 15, 0);

                // start previewing the image from the camera
                SendMessage(deviceHandle, WM_CAP_SET_PREVIEW, -1, 0);

                // resize the window to the size of the display control on the parent form
                SetWindowPos(deviceHandle, 1, 0, 0, windowWidth, windowHeight, 6);

                // True only when the driver connected; the preview is then running.
                return true;
            }
            // On a failed connect the capture window created above is still there, and
            // deviceHandle still refers to it.
            return false;
        }

        /// <summary>
        /// Shows the video capture in a Windows Control.
        /// </summary>
        public Boolean ShowWindow(Control windowsControl)
        {
            // Width and height are swapped here into Init's height-first order; the control's
            // handle becomes the parent window.
            return Init(windowsControl.Height, windowsControl.Width, windowsControl.Handle.ToInt32());
        }

        /// <summary>
        /// Stops the video capture.
        /// </summary>
        public void Stop()
        {
            // disable windows
            SendMessage(deviceHandle, WM_CAP_DRIVER_DISCONNECT, _index, 0);

            // clear allocated resources
            DestroyWindow(deviceHandle);
        }

        /// <summary>
        /// Captures the video stream and returns it as a bitmap.
        /// </summary>
        public Bitmap CaptureBitmap()
        {
            // copy the current video frame to the clipboard
            SendMessage(deviceHandle, WM_CAP_EDIT_COPY, _index, 0);

            // retrieve the image contained in the clipboard
            var handle = Clipboard.GetDataObject();
            // Clipboard access needs an STA thread. The copy overwrites whatever the user had on
            // the clipboard.
            if (!handle.GetDataPresent(typeof(Bitmap)))
            {
                // Null, not an exception, when the driver put no frame on the clipboard, e.g.
                // before ShowWindow or after Stop.
                return null;
            }

            var result = (Bitmap)handle.GetData(typeof(Bitmap));

            // return the current image
            return result;
        }

        /// <summary>
        /// Displays the video format configuration dialog box.
        /// </summary>
        public void ShowDialogVideoFormat()
        {
            // The dialog only does something once the driver is connected through ShowWindow.
            SendMessage(deviceHandle, WM_CAP_DLG_VIDEOFORMAT, _index, 0);
        }


        /// <summary>
        /// Displays the video source configuration dialog box.
        /// </summary>
        public void ShowDialogVideoSource()
        {
            SendMessage(deviceHandle, WM_CAP_DLG_VIDEOSOURCE, _index, 0);
        }


        /// <summary>
        /// Retrieves the available video source devices.
        /// </summary>
        public static WebCamDevice[] GetAllDevices()
        {
            // Indices with no driver are skipped, so Index may have gaps and the array can be
            // empty.
            var result = new List<WebCamDevice>();

            // only up to 10 devices allowed
            for (Int16 i = 0; i < 10; i++)
            {
                // 256-character null-filled buffers; their length is passed as the size limit, and
                // the trailing nulls are trimmed afterwards.
                string strName = new string('\0', 256);
                string strVer = new string('\0', 256);

                // get the higher-level capabilities of each video source
                if (capGetDriverDescriptionA(i, ref strName, strName.Length, ref strVer, strVer.Length))
                {
                    // create a device class object
                    var handle = new WebCamDevice(i, strName.TrimEnd('\0'), strVer.TrimEnd('\0'));
                    // add it to the collection
                    result.Add(handle);
                }
            }
            // return the available devices
            return result.ToArray();
        }

        // ReSharper restore InconsistentNaming
    }
}
