using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region ILoginWindowManager
    /// <summary>
    /// Manages the login window.
    /// </summary>
    public interface ILoginWindowManager : ISecondaryWindowManager,
        IWindowManager, INotifyPropertyChanged, IDisposable
    {
        LoginValidityEnum IsLoginValid();
        string User { get; set; }
        System.Windows.Forms.CharacterCasing UserCharacterCasing { get; }
        int UserMaxLength { get; }
        string UserPassword { get; set; }
    }
    #endregion ILoginWindowManager
}
