using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace Torvozo.PresentationLayer
{
    #region IGenericSelectorControlManager
    /// <summary>
    /// Manager of the generic selector, which shows one generic displayer per control manager
    /// and lets the user add (by search or fast) and delete them.
    /// </summary>
    public interface IGenericSelectorControlManager : INotifyPropertyChanged, IDisposable
    {
        string Name { get; }
        List<IGenericDisplayerControlManager> ControlManagers { get; }
        bool AllowManagement { get; }
        string CustomAddWithSearchToolTipText { get; }
        string CustomAddFastToolTipText { get; }
        string CustomDeleteToolTipText { get; }
        void AddNewControlManagers(bool withSearch);
        void DeleteControlManager(IGenericDisplayerControlManager controlManager);
        bool ValidateValues();
    }
    #endregion IGenericSelectorControlManager
}
