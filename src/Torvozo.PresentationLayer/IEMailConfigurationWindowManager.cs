using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IEMailConfigurationWindowManager
    /// <summary>
    /// Manages the e-mail configuration window.
    /// </summary>
    public interface IEMailConfigurationWindowManager : ISecondaryWindowManager,
        IWindowManager, INotifyPropertyChanged, IDisposable
    {
        string FeedbackEMailAddress { get; set; }
        EMailConfigurationValidityEnum IsEMailConfigurationValid();
        string Login { get; set; }
        string Password { get; set; }
        int SMTPPortNumber { get; set; }
        string SMTPServerAddress { get; set; }
        string ShipperAddress { get; set; }
        bool UseSSLEncryption { get; set; }
    }
    #endregion IEMailConfigurationWindowManager
}
