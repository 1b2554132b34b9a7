using System;
using System.ComponentModel;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    /// <summary>
    /// Manages a window that offers items to check; after OK, SelectedItems holds the checked ones
    /// in the order they are offered.
    /// </summary>
    public interface ICheckListWindowManager : ISecondaryWindowManager,
        IWindowManager, INotifyPropertyChanged, IDisposable
    {
        OneToNRelationStruct[] AvailableItems { get; set; }
        OneToNRelationStruct[] SelectedItems { get; set; }
    }

    public class CheckListWindowManager : SecondaryWindowManager, ICheckListWindowManager
    {
        private OneToNRelationStruct[] _availableItems;
        private OneToNRelationStruct[] _selectedItems;

        public virtual OneToNRelationStruct[] AvailableItems
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);
                return _availableItems;
            }
            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);
                _availableItems = value;
                OnPropertyChanged(new PropertyChangedEventArgs("AvailableItems"));
            }
        }

        public virtual OneToNRelationStruct[] SelectedItems
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);
                return _selectedItems;
            }
            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);
                _selectedItems = value;
                OnPropertyChanged(new PropertyChangedEventArgs("SelectedItems"));
            }
        }
    }

    /// <summary>
    /// The check list window: one check box per available item; closing with OK stores the checked
    /// items in the manager.
    /// </summary>
    public class FormCheckList : SecondaryWindowForm
    {
        private readonly ICheckListWindowManager _manager;
        private readonly CheckedListBox _checkedListBox = new CheckedListBox();

        public FormCheckList(ICheckListWindowManager manager)
            : base(manager)
        {
            _manager = manager;
            _checkedListBox.Dock = DockStyle.Fill;
            _checkedListBox.CheckOnClick = true;
            _checkedListBox.Font = PresentationLayerHelper.cFont_Family10Normal;
            panelUserControl.Controls.Add(_checkedListBox);
            if (_manager.AvailableItems != null)
            {
                foreach (OneToNRelationStruct item in _manager.AvailableItems)
                {
                    _checkedListBox.Items.Add(item, _manager.SelectedItems != null && Array.IndexOf(_manager.SelectedItems, item) >= 0);
                }
            }
        }

        protected override void OnClosing(CancelEventArgs e)
        {
            base.OnClosing(e);
            if (DialogResult == DialogResult.OK)
            {
                OneToNRelationStruct[] selectedItems = new OneToNRelationStruct[_checkedListBox.CheckedItems.Count];
                _checkedListBox.CheckedItems.CopyTo(selectedItems, 0);
                _manager.SelectedItems = selectedItems;
            }
            _manager.DialogResult = DialogResult;
        }
    }
}
