using System;
using System.ComponentModel;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IZipCodeControlManager

    /// <summary>
    /// Inherits MaxLength and DisplayAsMandatory from IStringControlManager, so a zip-code manager
    /// can be used wherever a string manager is expected.
    /// </summary>
    public interface IZipCodeControlManager : IStringControlManager,
        IBaseControlManager, INotifyPropertyChanged, IDisposable
    {
        //*** CONTROL Read Write Properties ***//
        /// <summary>
        /// Gets or Sets if the search starts after setting the zip code
        /// or not.
        /// </summary>
        bool AllowSearch { get; set; }

        //*** CONTROL Methods ***//
        /// <summary>
        /// [SET PROCEDURE] Search
        /// </summary>
        void Search();

    }
    #endregion IZipCodeControlManager
}
