using System;
using System.ComponentModel;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region ISimpleListControManager
    /// <summary>
    /// Unlike the data-bound managers this derives from IBaseControlManager, so the list is
    /// supplied through List rather than bound.
    /// </summary>
    public interface ISimpleListControManager : IBaseControlManager,
        INotifyPropertyChanged, IDisposable
    {
        //*** CONTROL READ WRITE PROPERTIES ***//
        /// <summary>
        /// Gets or Sets Filtered List; this list will be
        /// displayed on the User Interface (UI).
        /// </summary>
        ListItem[] List { get; set; }
        /// <summary>
        /// When true, the list is meant to offer an entry standing for no object besides the items
        /// in List.
        /// </summary>
        bool WithNullObject { get; set; }
        IStringControlManager StringValueManager { get; set; }
        bool DisplayAsMandatory { get; set; }

    }
    #endregion ISimpleListControManager
}
