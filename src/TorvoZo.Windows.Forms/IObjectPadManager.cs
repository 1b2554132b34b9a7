/*
 * Declares the contract between a paged, filterable list of storable objects and the forms that
 * show it. Implementers expose the rows as a DataTable, report object counts and the current page,
 * and state which features are enabled, such as massive edition, filters, navigation, multi-sort
 * and reports. The focused, selected and bold ids can be set, and each has a matching change
 * event. Callers get property sheets, filter dialogs, filter controls and Crystal Reports
 * documents through its methods. Older members are kept alongside their replacements, so an
 * implementation must supply both.
 */
namespace TorvoZo.Windows.Forms
{
	using System;
	using System.Collections.Generic;
	using System.Data;

    using Resourcestorvozo = TorvoZo.Resources;
	using CrystalDecisions.CrystalReports.Engine;

	public interface IObjectPadManager
	{
		/// <summary>
		/// The Obsolete attribute passes false, so using this member only raises a compiler
		/// warning; an implementation must still return a value, and MyTypeDisplay is the
		/// replacement.
		/// </summary>
		[Obsolete("From V02.02.00: Use MyTypeDisplay instead.", false)]
		IVisualObject VisualObject
        {
            get;
        }

        TypeDisplay MyTypeDisplay
        {
            get;
        }

        TypeDisplay[] HandledTypes
        {
            get;
        }

        Int32 TotalObjectsNumber
        {
            get;
        }

        Int32 FilteredObjectsNumber
        {
            get;
        }

        Int32 CurrentPage
        {
            get;
        }

        Int32 TotalPagesNumber
        {
            get;
        }

        Boolean AllowMassiveEdition
        {
            get;
        }

		/// <summary>
		/// Each obsolete Is... property is paired with an Allow... property; both are still part of
		/// the interface, so every implementation must provide both.
		/// </summary>
		[Obsolete("From V02.03.03: Use AllowMassiveEdition property instead!")]
        Boolean IsMassiveEditionAllowed
		{
			get;
        }

        Boolean AllowAdditionalFilters
        {
            get;
        }

		[Obsolete("From V02.03.03: Use AllowAdditionalFilters property instead!")]
		Boolean IsAdditionalFiltersAllowed
		{
			get;
        }

        Boolean AllowAdvancedFilters
        {
            get;
        }

		[Obsolete("From V02.03.03: Use AllowAdvancedFilters property instead!")]
		Boolean IsAdvancedFilterAllowed
		{
			get;
        }

        Boolean AllowNavigation
        {
            get;
        }

		[Obsolete("From V02.03.03: Use AllowNavigation property instead!")]
		Boolean IsNavigationAllowed
		{
			get;
        }

        Boolean AllowMultiSort
        {
            get;
        }

        DataTable ObjectTable
        {
            get;
        }

        String ObjectIdProperty
        {
            get;
        }

        List<OneToOneRelationStruct> AdditionalReports
        {
            get;
        }

        IAdvancedFilter[] AdvancedFilters
        {
            get;
        }

        IObjectPadManager AdvancedFilterPadManager
        {
            get;
        }

        /// <summary>
        /// FocusedId is settable, unlike most members here; its change is announced through
        /// FocusedIdChanged.
        /// </summary>
        Object FocusedId
        {
            get;
            set;
        }

        IStorableObject FocusedObject
        {
            get;
        }

        /// <summary>
        /// Selection and bold marking are both held as arrays of ids, not objects;
        /// SelectedIdsChanged and BoldIdsChanged are their matching events.
        /// </summary>
        Object[] SelectedIds
        {
            get;
            set;
        }

        Object[] BoldIds
        {
            get;
            set;
        }

        ColumnFilter[] DefaultColumnFilters
        {
            get;
        }

        AdditionalFilter[] DefaultAdditionalFilters
        {
            get;
        }

        IAdvancedFilter DefaultAdvancedFilter
        {
            get;
        }

        Boolean OpenEnabled
        {
            get;
        }

        Boolean AddEnabled
        {
            get;
        }

        Boolean DuplicateEnabled
        {
            get;
        }

        Boolean DeleteEnabled
        {
            get;
        }

        System.Windows.Forms.FormWindowState PropertySheetWindowState
        {
            get;
        }

        System.Drawing.Point PropertySheetLocation
        {
            get;
        }

        String AcceptButtonText
        {
            get;
        }

        Boolean AllowGridReport
        {
            get;
        }

        Boolean AllowReportSheet
        {
            get;
        }

        /// <summary>
        /// Every event uses plain EventHandler with no data, so a handler must read the matching
        /// property again to get the new value.
        /// </summary>
        event EventHandler TotalObjectsNumberChanged;
        event EventHandler ObjectTableChanged;
        event EventHandler ObjectTableRefreshing;
        event EventHandler ObjectTableRefreshed;
        event EventHandler AdvancedFiltersChanged;
        event EventHandler AdvancedFilterPadManagerChanged;
        event EventHandler FocusedIdChanged;
        event EventHandler SelectedIdsChanged;
        event EventHandler BoldIdsChanged;
        
        /// <summary>
        /// A single call returns both the sheet control and a size, which comes back through the
        /// out parameter.
        /// </summary>
        PropertySheetControl GetPropertySheetControl(Object id, out System.Drawing.Size propertySheetSize);
        IStorableObject GetObject(Object id);
        FilterDialogBase GetFilterDialog(String columnName);
        System.Windows.Forms.UserControl GetAdditionalFiltersControl();
        AdditionalFilter[] GetUpdatedAdditionalFilters();
        String GetAdditionalFiltersString(AdditionalFilter[] additionalFilters);
        /// <summary>
        /// The overloads with an out cancelledByUser flag replace the obsolete ones without it, so
        /// callers can tell when the user cancelled.
        /// </summary>
        void ApplyFilter(IAdvancedFilter advancedFilter, out Boolean cancelledByUser);
		[Obsolete("From V02.03.01: Use ApplyFilter(IAdvancedFilter, out bool) instead!")]
		void ApplyFilter(IAdvancedFilter advancedFilter);
        /// <summary>
        /// This overload takes column and additional filters together, while the next one takes
        /// column filters only.
        /// </summary>
        void ApplyFilter(ColumnFilter[] columnFilters, AdditionalFilter[] additionalFilters, out Boolean cancelledByUser);
        void ApplyFilter(ColumnFilter[] columnFilters, out Boolean cancelledByUser);
		[Obsolete("From V02.03.01: Use ApplyFilter(ColumnFilter[], out bool) instead!")]
		void ApplyFilter(ColumnFilter[] columnFilterObjects);
        void ApplySort(ColumnSort[] columnSortObjects);
        void RefreshData();
        ReportDocument GetReportSheet(Object objectId);
        ReportDocument GetGridReport();
        /// <summary>
        /// The argument has the same type as the entries of the AdditionalReports list.
        /// </summary>
        ReportDocument GetAdditionalReport(OneToOneRelationStruct additionalReport);
        ColumnDisplay[] GetColumnsToDisplay();
        ColumnSort[] GetDefaultColumnsToSort();
        IStorableObject AddNewObject(Type objectType);
        /// <summary>
        /// The paging methods return nothing, so the new position has to be read from CurrentPage
        /// and TotalPagesNumber.
        /// </summary>
        void GoToFirstPage();
        void GoToPreviousPage();
        void GoToNextPage();
        void GoToLastPage();
	}
}
