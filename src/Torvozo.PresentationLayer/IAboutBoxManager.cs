using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IAboutBoxManager
    /// <summary>
    /// Manages the about box.
    /// </summary>
    public interface IAboutBoxManager : ISecondaryWindowManager,
        IWindowManager, INotifyPropertyChanged, IDisposable
    {
        string HtmlContent { get; set; }
    }
    #endregion IAboutBoxManager
}
