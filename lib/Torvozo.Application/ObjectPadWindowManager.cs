using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.Application
{
    /// <summary>
    /// Object pad whose rows, pages, filters, sort and rights come from an object pad service,
    /// asked on behalf of one login. A derived pad supplies its types, its objects and its
    /// property sheets; after a refresh the pad focuses the object last saved through it.
    /// </summary>
    public class ObjectPadWindowManager : Torvozo.PresentationLayer.ObjectPadWindowManager
    {
        private readonly LoginView _login;
        private readonly IObjectPadService _service;
        private DataTable _objectTable;
        private int _totalObjectsNumber;
        private int _filteredObjectsNumber;
        private int _currentPage = 1;
        private int _totalPagesNumber;
        private object _focusedId;
        private object[] _selectedIds;
        private string _lastUpdatedObjectId;
        private string _sort;

        public ObjectPadWindowManager(LoginView login, IObjectPadService service, ObjectPadLimitationView limitation)
        {
            _login = login;
            _service = service;
            if (_service != null && limitation != null)
            {
                _service.SetLimitation(_login, limitation);
            }
        }

        /// <summary>
        /// The id of the object saved last; the next refresh focuses it and then clears it.
        /// </summary>
        public virtual string LastUpdatedObjectId
        {
            get { return _lastUpdatedObjectId; }
            set { _lastUpdatedObjectId = value; }
        }

        /// <summary>
        /// The pad to choose the value of an object pad attribute from; a pad that offers none
        /// answers null.
        /// </summary>
        public virtual ObjectPadWindowManager GetObjectPadWindowManagerFromAttribute(ObjectPadAttributeTypeView objectPadAttribute)
        {
            return null;
        }

        /// <summary>
        /// The current page; the first is read when the list panel first shows the pad.
        /// </summary>
        public override DataTable ObjectTable
        {
            get
            {
                if (_objectTable == null && _service != null)
                {
                    LoadObjectTable();
                }
                return _objectTable;
            }
        }

        public override int TotalObjectsNumber
        {
            get { return _totalObjectsNumber; }
        }

        public override int FilteredObjectsNumber
        {
            get { return _filteredObjectsNumber; }
        }

        public override int CurrentPage
        {
            get { return _currentPage; }
        }

        public override int TotalPagesNumber
        {
            get { return _totalPagesNumber; }
        }

        /// <summary>
        /// The column of the service's table that holds the objects' ids: "Id" in every service's
        /// table (the column a service flags among its columns to display is the one naming the
        /// object to the user, its code or name).
        /// </summary>
        public override string ObjectIdProperty
        {
            get { return "Id"; }
        }

        public override object FocusedId
        {
            get { return _focusedId; }
            set
            {
                _focusedId = value;
                OnFocusedIdChanged(EventArgs.Empty);
            }
        }

        public override IStorableObject FocusedObject
        {
            get { return GetObject(_focusedId); }
        }

        public override object[] SelectedIds
        {
            get { return _selectedIds; }
            set
            {
                _selectedIds = value;
                OnSelectedIdsChanged(EventArgs.Empty);
            }
        }

        /// <summary>
        /// The short view of the first object selected; null when none is selected.
        /// </summary>
        public ShortView FirstSelectedObjectShortView
        {
            get
            {
                if (_service == null || _selectedIds == null || _selectedIds.Length == 0 || _selectedIds[0] == null)
                {
                    return null;
                }
                return _service.GetShortView(_login, _selectedIds[0].ToString());
            }
        }

        public override bool OpenEnabled
        {
            get { return IsPadFunctionAllowed(ObjectPadFunctionEnum.Open); }
        }

        public override bool AddEnabled
        {
            get { return IsPadFunctionAllowed(ObjectPadFunctionEnum.AddNew); }
        }

        public override bool DuplicateEnabled
        {
            get { return IsPadFunctionAllowed(ObjectPadFunctionEnum.ObjectDuplication); }
        }

        public override bool DeleteEnabled
        {
            get { return IsPadFunctionAllowed(ObjectPadFunctionEnum.ObjectDeletion); }
        }

        /// <summary>
        /// A null answer of the service allows the function; only an explicit false forbids it.
        /// </summary>
        private bool IsPadFunctionAllowed(ObjectPadFunctionEnum function)
        {
            if (_service == null)
            {
                return false;
            }
            ValidationView right = _service.GetObjectPadRight(_login, function);
            return right == null || right.Value;
        }

        public override ColumnDisplay[] GetColumnsToDisplay()
        {
            ColumnToDisplayView[] columns = (_service != null) ? _service.GetColumnsToDisplay() : null;
            if (columns == null)
            {
                return null;
            }
            List<ColumnDisplay> result = new List<ColumnDisplay>();
            foreach (ColumnToDisplayView column in columns)
            {
                result.Add(new ColumnDisplay(column.Id, column.StringRepresentation));
            }
            return result.ToArray();
        }

        public override ColumnSort[] GetDefaultColumnsToSort()
        {
            SortView[] sorts = (_service != null) ? _service.GetDefaultColumnsToSort() : null;
            if (sorts == null)
            {
                return null;
            }
            List<ColumnSort> result = new List<ColumnSort>();
            foreach (SortView sort in sorts)
            {
                if (sort.SortDirection != SortEnum.None)
                {
                    result.Add(new ColumnSort(sort.Id, sort.SortDirection == SortEnum.Desc ? ListSortDirection.Descending : ListSortDirection.Ascending));
                }
            }
            return result.ToArray();
        }

        public override void ApplyFilter(ColumnFilter[] columnFilters)
        {
            List<FilterView> filters = new List<FilterView>();
            if (columnFilters != null)
            {
                foreach (ColumnFilter columnFilter in columnFilters)
                {
                    FilterView filter = new FilterView();
                    filter.Id = columnFilter.ColumnName;
                    filter.Value = columnFilter.FilterObject;
                    filters.Add(filter);
                }
            }
            ValidationView validation = _service.SetFilters(_login, filters.ToArray());
            HelperClass.ShowValidationViewMessage(this, validation);
            _currentPage = 1;
            RefreshData();
        }

        /// <summary>
        /// The list panel applies its sort again each time the table changes: only another sort
        /// reads the page again.
        /// </summary>
        public override void ApplySort(ColumnSort[] columnSortObjects)
        {
            string sort = string.Empty;
            if (columnSortObjects != null)
            {
                foreach (ColumnSort columnSort in columnSortObjects)
                {
                    _service.SetSortDirection(columnSort.ColumnName,
                        columnSort.SortDirection == ListSortDirection.Descending ? SortEnum.Desc : SortEnum.Asc);
                    sort += columnSort.ColumnName + " " + columnSort.SortDirection + ",";
                }
            }
            if (sort != _sort)
            {
                _sort = sort;
                RefreshData();
            }
        }

        /// <summary>
        /// Reads the quantities and the current page again; when an object was saved meanwhile,
        /// its page is read and it becomes the focused object.
        /// </summary>
        public override void RefreshData()
        {
            OnObjectTableRefreshing(EventArgs.Empty);
            bool cancelledByUser;
            DoRefresh(LoadObjectTable, out cancelledByUser);
            if (!cancelledByUser)
            {
                OnTotalObjectsNumberChanged(EventArgs.Empty);
                OnObjectTableChanged(EventArgs.Empty);
                if (!string.IsNullOrEmpty(LastUpdatedObjectId))
                {
                    FocusedId = LastUpdatedObjectId;
                    LastUpdatedObjectId = null;
                }
            }
            OnObjectTableRefreshedChanged(EventArgs.Empty);
        }

        /// <summary>
        /// The quantities are those of the page just read (a service counts its objects as it
        /// reads them); a page past the last one reads the last.
        /// </summary>
        private void LoadObjectTable()
        {
            if (!string.IsNullOrEmpty(LastUpdatedObjectId))
            {
                int page = _service.GetPageFromObject(_login, LastUpdatedObjectId);
                if (page > 0)
                {
                    _currentPage = page;
                }
            }
            _objectTable = _service.GetDataTable(_login, _currentPage);
            _totalObjectsNumber = _service.GetObjectsQuantity(_login, false);
            _filteredObjectsNumber = _service.GetObjectsQuantity(_login, true);
            _totalPagesNumber = _service.GetPagesQuantity(_login);
            if (_currentPage > Math.Max(1, _totalPagesNumber))
            {
                _currentPage = Math.Max(1, _totalPagesNumber);
                _objectTable = _service.GetDataTable(_login, _currentPage);
            }
        }

        public override void GoToFirstPage()
        {
            GoToPage(1);
        }

        public override void GoToPreviousPage()
        {
            GoToPage(_currentPage - 1);
        }

        public override void GoToNextPage()
        {
            GoToPage(_currentPage + 1);
        }

        public override void GoToLastPage()
        {
            GoToPage(_totalPagesNumber);
        }

        private void GoToPage(int page)
        {
            if (page >= 1 && page <= _totalPagesNumber && page != _currentPage)
            {
                _currentPage = page;
                RefreshData();
            }
        }
    }
}
