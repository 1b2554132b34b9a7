using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IAdditionalDataWindowManager
    /// <summary>
    /// Manages the additional data wizard window.
    /// </summary>
    public interface IAdditionalDataWindowManager : ISecondaryWindowManager,
        IWindowManager, INotifyPropertyChanged, IDisposable
    {
        System.Windows.Forms.Control AdditionalDataControl { get; }
        bool ApplyToAll { get; set; }
        void CancelProcess();
        EnabledActions4AdditionalDataWindowEnum EnabledActions { get; }
        bool FinishProcess(bool withSkip);
        void GoToBack();
        void GoToNext(bool withSkip);
    }
    #endregion IAdditionalDataWindowManager
}
