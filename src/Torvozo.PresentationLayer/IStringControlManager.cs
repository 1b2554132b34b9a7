using System;
using System.ComponentModel;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IStringControlManager
    /// <summary>
    /// Editable counterpart of IStringDataControlManager: here MaxLength and DisplayAsMandatory can
    /// be set, not only read.
    /// </summary>
    public interface IStringControlManager : IBaseControlManager,
        INotifyPropertyChanged, IDisposable
    {
        //*** CONTROL Read Write Properties ***//
        /// <summary>
        /// Get or set Maximum number of characters of the String.
        /// </summary>
        int MaxLength { get; set; }
        /// <summary>
        /// Get or Set if the string shall mandatory filled before closing
        /// </summary>
        bool DisplayAsMandatory { get; set; }

    }
    #endregion IStringControlManager
}
