using System;
using System.ComponentModel;
#region Compatibility with WindowsForms application
#if WinForm   
    using System.Windows.Forms;
#endif
#endregion
#region Compatibility with WPF application
#if WPF
    using System.Windows.Controls;
#endif
#endregion
using TorvoZo.Windows.Forms;
using Torvozo.Internationalized;

namespace Torvozo.PresentationLayer
{
    public interface IPictureDataControlManager : IDataControlManager,
        INotifyPropertyChanged, IDisposable
    {
        //*** CONTROL Read Only Properties ***//
        /// <summary>
        /// GetPicturePath
        /// </summary>
        string PicturePath { get; }
    }
}
