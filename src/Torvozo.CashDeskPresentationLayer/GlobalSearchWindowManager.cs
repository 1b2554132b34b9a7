/*
 * Holds the state behind the global search window. It keeps the filter list and the search result
 * table, and raises PropertyChanged only when a different instance is assigned to either one. The
 * constructor sets the big secondary window size, the task layout, localized title and definition
 * texts, and the View icon and image. DoSearchAsynchronously, GetFilterStringFor and
 * DisplayResultFor are virtual. As written here they only check for disposal, and
 * GetFilterStringFor returns an empty string.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    public class GlobalSearchWindowManager : SecondaryWindowManager, IGlobalSearchWindowManager
    {
        # region Localization
        /// <summary>
        /// Domain used for TitleText (entry 0) and DefinitionText (entry 1).
        /// </summary>
        private const int _cLocalizationDomain = 39;

        internal enum LocalizationEnum
        {
            TitleText,
            DefinitionText
        }

        internal static string FindMessage(LocalizationEnum localizationNumber)
        {
            return Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName,
                                                                                           _cLocalizationDomain,
                                                                                           (int) localizationNumber);
        }
        # endregion

        /// <summary>
        /// The icon and bitmap are created for each instance and released in Dispose.
        /// </summary>
        private Icon _defaultIcon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.View");
        private Image _defaultImage = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.View", 32, 32);

        private OneToOneRelationStruct[] _filterList;
        private DataTable _searchResult;

        public GlobalSearchWindowManager()
        {
            Size = Torvozo.PresentationLayer.PresentationLayerHelper.cSecondaryWindowBigSize;
            ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.TaskLayout;

            TitleIcon = _defaultIcon;
            TitleText = FindMessage(LocalizationEnum.TitleText);
            DefinitionImage = _defaultImage;
            DefinitionText = FindMessage(LocalizationEnum.DefinitionText);
        }

        public virtual OneToOneRelationStruct[] FilterList
        {
            get
            {
                // Each member throws ObjectDisposedException once Disposed is true.
                if (Disposed) { throw new ObjectDisposedException(GetType().Name); }
                return _filterList;
            }
            set
            {
                if (Disposed) { throw new ObjectDisposedException(GetType().Name); }
                // The comparison is by reference, so assigning the same array again raises no
                // event, while a new array with equal contents does raise one.
                if (FilterList != value)
                {
                    _filterList = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("FilterList"));
                }
            }
        }

        public virtual DataTable SearchResultDataTable
        {
            get
            {
                if (Disposed) { throw new ObjectDisposedException(GetType().Name); }
                return _searchResult;
            }
            set
            {
                if (Disposed) { throw new ObjectDisposedException(GetType().Name); }
                // The comparison is by reference as well. Adding or removing rows in the existing
                // table raises no "SearchResultDataTable" notification, so the form redraws only
                // when a different table is assigned.
                if (SearchResultDataTable != value)
                {
                    _searchResult = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("SearchResultDataTable"));
                }
            }
        }

        public virtual void DoSearchAsynchronously(string searchText)
        {
            if (Disposed) { throw new ObjectDisposedException(GetType().Name); }
        }

        public virtual string GetFilterStringFor(OneToOneRelationStruct filter)
        {
            if (Disposed) { throw new ObjectDisposedException(GetType().Name); }
            // An empty filter string makes FormGlobalSearch treat the view as unfiltered and list
            // the first rows of the whole table.
            return string.Empty;
        }

        public virtual void DisplayResultFor(DataRow dataRow)
        {
            if (Disposed) { throw new ObjectDisposedException(GetType().Name); }
        }

        /// <summary>
        /// Releases the icon and image created by the field initializers before the base class
        /// disposes.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_defaultIcon != null) { _defaultIcon.Dispose(); }
                if (_defaultImage != null) { _defaultImage.Dispose(); }
            }
            base.Dispose(disposing);
        }
    }
}
