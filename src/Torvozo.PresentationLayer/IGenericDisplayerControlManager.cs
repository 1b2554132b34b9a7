using System;
using System.Collections.Generic;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IGenericDisplayerControlManager
    /// <summary>
    /// Manager of the generic displayer, which lays out one capture per control manager.
    /// </summary>
    public interface IGenericDisplayerControlManager : INotifyPropertyChanged, IDisposable
    {
        bool AllowFastPicture { get; }
        bool AllowSelection { get; }
        List<IBaseControlManager> ControlManagers { get; }
        string CustomSelectionToolTipText { get; }
        bool EnabledSelection { get; }
        int MaximumHeight { get; }
        string SourceId { get; }
        void Select();
        bool ValidateValues();
    }
    #endregion IGenericDisplayerControlManager
}
