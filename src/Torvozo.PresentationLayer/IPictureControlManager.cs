using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IPictureControlManager
    /// <summary>
    /// Manager of a picture capture, kept as a file under PicturePath.
    /// </summary>
    public interface IPictureControlManager : IBaseControlManager,
        INotifyPropertyChanged, IDisposable
    {
        void CapturePhoto();
        bool DisplayAsMandatory { get; set; }
        string PicturePath { get; set; }
    }
    #endregion IPictureControlManager
}
