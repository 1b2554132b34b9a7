using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using Torvozo.Helpers;

namespace Torvozo.Services
{
    public enum SortEnum
    {
        None = 0,
        Asc = 1,
        Desc = 2
    }

    /// <summary>
    /// What a user may do with one object of a pad.
    /// </summary>
    public enum ObjectFunctionEnum
    {
        Read = 0,
        Create,
        Update,
        Delete,
        Duplicate,
        Details,
        Display,
        BeginChanges,
        EndChanges,
        Add,
        Remove,
        // Asked by the property sheets to know whether they may edit: granted as Update.
        Write = Update
    }

    /// <summary>
    /// What a user may do with an object pad.
    /// </summary>
    public enum ObjectPadFunctionEnum
    {
        Select = 0,
        Open,
        Add,
        AddNew,
        Create,
        CreateNewObject,
        Filter,
        Export,
        CountData,
        GetCurrentPage,
        DisplayNextPage,
        DisplayPreviousPage,
        DisplaySpecificPage,
        ObjectSelection,
        ObjectCreation,
        ObjectDeletion,
        ObjectDuplication,
        LimitationProvided,
        RefreshProvided,
        FilterSetProvided,
        DisplayOptionsSetProvided,
        TotalObjectsNumberRequired,
        FilteredObjectsNumberRequired,
        StoreLocation,
        StoreWithScrollFilter,
        StoreWithSelectFilter,
        ExportProvided,
        PrintProvided,
        PrepareExport,
        Print,
        Import,
        ChangeConfiguration,
        DeleteConfiguration,
        PreferenceEdition,
        DisplayPreference,
        // One function under the names the parts give it: adding an object (first NewObject), and
        // opening an object in its sheet (first ObjectEdition).
        New = AddNew,
        ManageObjectPadCreate = AddNew,
        ObjectUpdate = Open
    }

    /// <summary>
    /// Restricts the objects an object pad shows.
    /// </summary>
    [Serializable]
    public class ObjectPadLimitationView : BaseView
    {
        public ObjectPadLimitationView(Enum limitationType, string[] limitationIds)
        {
            LimitationType = limitationType;
            LimitationIds = limitationIds;
        }

        /// <summary>
        /// The kind of limitation, a value of the enum of the pad's objects.
        /// </summary>
        public Enum LimitationType { get; private set; }

        /// <summary>
        /// The ids of the objects the pad is limited to; null when the kind says all.
        /// </summary>
        public string[] LimitationIds { get; private set; }
    }

    [Serializable]
    public class FilterView : BaseView
    {
        public object Value { get; set; }
    }

    /// <summary>
    /// A column an object pad shows: name, caption, type, image, and whether it is the key column.
    /// </summary>
    [Serializable]
    public class ColumnToDisplayView : BaseView
    {
        public ColumnToDisplayView(string name, string caption, Type dataType, object image, bool isKey)
        {
            Id = name;
            StringRepresentation = caption;
            DataType = dataType;
            Image = image;
            IsKey = isKey;
        }

        public Type DataType { get; set; }
        public object Image { get; set; }
        public bool IsKey { get; set; }
    }

    [Serializable]
    public class SortView : BaseView
    {
        public SortView(string columnName, SortEnum sortDirection)
        {
            Id = columnName;
            SortDirection = sortDirection;
        }

        public SortEnum SortDirection { get; set; }
    }

    /// <summary>
    /// The questions an object pad asks its service: pages of objects, filters, sorting, rights,
    /// and the changes to its objects.
    /// </summary>
    public interface IObjectPadService
    {
        ColumnToDisplayView[] GetColumnsToDisplay();
        DataTable GetDataTable(LoginView login, int currentPageNumber);
        SortView[] GetDefaultColumnsToSort();
        ShortView[] GetFilterItems(LoginView login, string columnName);
        BaseView GetFullView(LoginView login, string id);
        ShortView GetShortView(LoginView login, string id);
        ValidationView GetObjectPadRight(LoginView login, ObjectPadFunctionEnum function);
        ValidationView GetObjectRight(LoginView login, ShortView shortObject, ObjectFunctionEnum function);
        int GetObjectsQuantity(LoginView login, bool filtered);
        int GetPagesQuantity(LoginView login);
        int GetPageFromObject(LoginView login, string objectId);
        ValidationView SetFilters(LoginView login, FilterView[] filters);
        ValidationView SetLimitation(LoginView login, ObjectPadLimitationView limitation);
        ValidationView SetSortDirection(string columnName, SortEnum sortDirection);
        ValidationView UpdateObject(LoginView login, BaseView baseObject);
        ValidationView RemoveObject(LoginView login, BaseView baseObject);
        BaseView DuplicateObject(LoginView login, BaseView baseObject);
    }

    /// <summary>
    /// Default object pad service: every question is traced as not implemented and answered with
    /// null (0 for the quantities); a provider overrides what it serves.
    /// </summary>
    public class ObjectPadService : IObjectPadService
    {
        private static object NotImplemented(MethodBase method)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(method);
            }
            return null;
        }

        public virtual ColumnToDisplayView[] GetColumnsToDisplay() { return (ColumnToDisplayView[])NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual DataTable GetDataTable(LoginView login, int currentPageNumber) { return (DataTable)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual SortView[] GetDefaultColumnsToSort() { return (SortView[])NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual ShortView[] GetFilterItems(LoginView login, string columnName) { return (ShortView[])NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual BaseView GetFullView(LoginView login, string id) { return (BaseView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual ShortView GetShortView(LoginView login, string id) { return (ShortView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual ValidationView GetObjectPadRight(LoginView login, ObjectPadFunctionEnum function) { return (ValidationView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual ValidationView GetObjectRight(LoginView login, ShortView shortObject, ObjectFunctionEnum function) { return (ValidationView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual int GetObjectsQuantity(LoginView login, bool filtered) { NotImplemented(MethodBase.GetCurrentMethod()); return 0; }
        public virtual int GetPagesQuantity(LoginView login) { NotImplemented(MethodBase.GetCurrentMethod()); return 0; }
        public virtual int GetPageFromObject(LoginView login, string objectId) { NotImplemented(MethodBase.GetCurrentMethod()); return 0; }
        public virtual ValidationView SetFilters(LoginView login, FilterView[] filters) { return (ValidationView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual ValidationView SetLimitation(LoginView login, ObjectPadLimitationView limitation) { return (ValidationView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual ValidationView SetSortDirection(string columnName, SortEnum sortDirection) { return (ValidationView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual ValidationView UpdateObject(LoginView login, BaseView baseObject) { return (ValidationView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual ValidationView RemoveObject(LoginView login, BaseView baseObject) { return (ValidationView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual BaseView DuplicateObject(LoginView login, BaseView baseObject) { return (BaseView)NotImplemented(MethodBase.GetCurrentMethod()); }
    }

    /// <summary>
    /// Base of the managers of object pad services: forwards each question to the registered
    /// services. Rights are what all services grant; any other answer is the first one given.
    /// </summary>
    public abstract class ObjectPadServiceManager : IObjectPadService
    {
        private List<IObjectPadService> _registeredServices;

        public List<IObjectPadService> RegisteredServices
        {
            get
            {
                if (_registeredServices == null)
                {
                    _registeredServices = new List<IObjectPadService>();
                }
                return _registeredServices;
            }
        }

        private object Call(MethodBase method, params object[] parameters)
        {
            return ServicesHelper.CallMethod(RegisteredServices, method, parameters);
        }

        private static int ToInt(object answer)
        {
            return (answer is int) ? (int)answer : 0;
        }

        /// <summary>
        /// A quantity: a service that does not count answers 0, so it is the largest answer.
        /// </summary>
        private int Quantity(MethodBase method, params object[] parameters)
        {
            int[] answers = (int[])ServicesHelper.CallMethodWithUnion(RegisteredServices, method, parameters);
            return (answers == null || answers.Length == 0) ? 0 : answers.Max();
        }

        public ColumnToDisplayView[] GetColumnsToDisplay() { return (ColumnToDisplayView[])ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), null); }
        public DataTable GetDataTable(LoginView login, int currentPageNumber) { return (DataTable)Call(MethodBase.GetCurrentMethod(), login, currentPageNumber); }
        public SortView[] GetDefaultColumnsToSort() { return (SortView[])ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), null); }
        public ShortView[] GetFilterItems(LoginView login, string columnName) { return (ShortView[])Call(MethodBase.GetCurrentMethod(), login, columnName); }
        public BaseView GetFullView(LoginView login, string id) { return (BaseView)Call(MethodBase.GetCurrentMethod(), login, id); }
        public ShortView GetShortView(LoginView login, string id) { return (ShortView)Call(MethodBase.GetCurrentMethod(), login, id); }
        public ValidationView GetObjectPadRight(LoginView login, ObjectPadFunctionEnum function) { return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), login, function); }
        public ValidationView GetObjectRight(LoginView login, ShortView shortObject, ObjectFunctionEnum function) { return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), login, shortObject, function); }
        public int GetObjectsQuantity(LoginView login, bool filtered) { return Quantity(MethodBase.GetCurrentMethod(), login, filtered); }
        public int GetPagesQuantity(LoginView login) { return Quantity(MethodBase.GetCurrentMethod(), login); }
        public int GetPageFromObject(LoginView login, string objectId) { return ToInt(Call(MethodBase.GetCurrentMethod(), login, objectId)); }
        public ValidationView SetFilters(LoginView login, FilterView[] filters) { return (ValidationView)Call(MethodBase.GetCurrentMethod(), login, filters); }
        public ValidationView SetLimitation(LoginView login, ObjectPadLimitationView limitation) { return (ValidationView)Call(MethodBase.GetCurrentMethod(), login, limitation); }
        public ValidationView SetSortDirection(string columnName, SortEnum sortDirection) { return (ValidationView)Call(MethodBase.GetCurrentMethod(), columnName, sortDirection); }
        public ValidationView UpdateObject(LoginView login, BaseView baseObject) { return (ValidationView)Call(MethodBase.GetCurrentMethod(), login, baseObject); }
        public ValidationView RemoveObject(LoginView login, BaseView baseObject) { return (ValidationView)Call(MethodBase.GetCurrentMethod(), login, baseObject); }
        public BaseView DuplicateObject(LoginView login, BaseView baseObject) { return (BaseView)Call(MethodBase.GetCurrentMethod(), login, baseObject); }
    }
}
