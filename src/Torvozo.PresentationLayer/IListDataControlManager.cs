using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IListDataControlManager
    /// <summary>
    /// Manager of a list data control.
    /// </summary>
    public interface IListDataControlManager : IDataControlManager,
        INotifyPropertyChanged, IDisposable
    {
        ListItem[] List { get; }
        int MaxLength { get; }
        Boolean MultiSelectionAllowed { get; }
        Boolean ValueOutsideListAllowed { get; }
    }
    #endregion IListDataControlManager
}
