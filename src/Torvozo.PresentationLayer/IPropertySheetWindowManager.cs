/*
 * Declares the contract for a secondary window manager that holds a settable array of selected
 * storable objects and a settable property sheet control, with property-change notification and
 * disposal from the inherited interfaces.
 */
#region Namespaces
using System;
using System.ComponentModel;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;
#endregion

namespace Torvozo.PresentationLayer
{
    #region Managers

    #region IPropertySheetWindowManager
    public interface IPropertySheetWindowManager : ISecondaryWindowManager,
        IWindowManager, INotifyPropertyChanged, IDisposable
    {
        #region PUBLIC PROPERTIES
        // SelectedObjects
        IStorableObject[] SelectedObjects { get; set; }
        // PropertySheetControl
        PropertySheetControl PropertySheetControl { get; set; }
        #endregion PUBLIC PROPERTIES
    }
    #endregion IPropertySheetWindowManager
    #endregion Managers

}
