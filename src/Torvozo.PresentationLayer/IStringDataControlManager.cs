using System;
using System.ComponentModel;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IStringDataControlManager

    /// <summary>
    /// Data-bound string manager; MaxLength is read-only here, unlike IStringControlManager, so
    /// only the implementation sets the limit.
    /// </summary>
    public interface IStringDataControlManager : IDataControlManager,
        INotifyPropertyChanged, IDisposable
    {
        //*** CONTROL Read Only Properties ***//
        /// <summary>
        /// Get Maximum number of characters of the String.
        /// </summary>
        int MaxLength { get; }

    }
    #endregion IStringDataControlManager
}
