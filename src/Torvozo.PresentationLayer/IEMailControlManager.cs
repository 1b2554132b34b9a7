using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IEMailControlManager
    /// <summary>
    /// Manager of an e-mail address capture, which can open a mail to the address.
    /// </summary>
    public interface IEMailControlManager : IStringControlManager, IBaseControlManager,
        INotifyPropertyChanged, IDisposable
    {
        void SendEMail();
    }
    #endregion IEMailControlManager
}
