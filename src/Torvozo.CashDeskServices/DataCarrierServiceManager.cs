/*
 * Exposes the data carrier operations of IDataCarrierService through one process-wide instance and
 * hands each call on to the services held in RegisteredServices. Every forwarding method passes
 * that list, its own MethodBase from MethodBase.GetCurrentMethod() and its arguments in declared
 * order to a ServicesHelper call, then casts the returned object to its return type. The helper is
 * fixed per method: CallMethodWithIntersection for the four Validate...Action and
 * ValidateDataCarrierId checks, CallMethodWithUnion for most array results, for performing actions
 * and for bulk recycling, and CallMethod for the rest. The list starts empty, so a call reaches
 * only services added to it beforehand.
 */
using System.Collections.Generic;
using System.Reflection;
using CrystalDecisions.CrystalReports.Engine;
using TorvoZo.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    // Manager for Dispense-, Read- and RecycleDataCarrier
    public sealed class DataCarrierServiceManager : IDataCarrierService
    {
        #region MyInstance

        /// <summary>
        /// Holds the single manager; stays null until MyInstance is first read, so no manager
        /// exists before something asks for it.
        /// </summary>
        private static DataCarrierServiceManager _myInstance;

        // hide the constructor
        private DataCarrierServiceManager()
        {
        }

        /// <summary>
        /// Builds the manager on the first read and returns that same object on every later read;
        /// with the constructor private, this is the only way to get an instance.
        /// </summary>
        public static DataCarrierServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                    _myInstance = new DataCarrierServiceManager();

                return _myInstance;
            }
        }

        #endregion MyInstance

        #region RegisteredServices

        /// <summary>
        /// Backing list for RegisteredServices; null until the property is first read.
        /// </summary>
        private List<IDataCarrierService> _registeredServices;

        /// <summary>
        /// Returns the field itself, not a copy, so callers register or remove services by changing
        /// this list, and every forwarding method sees the change on its next call.
        /// </summary>
        public List<IDataCarrierService> RegisteredServices
        {
            get
            {
                // Creating the list here means callers can Add to RegisteredServices at once
                // without a null check.
                if (_registeredServices == null)
                    _registeredServices = new List<IDataCarrierService>();

                return _registeredServices;
            }
        }

        #endregion RegisteredServices

        #region IDataCarrierService

        #region GetDataCarrierRight

        /// <summary>
        /// Asks the registered services whether the given DataCarrierFunctionEnum function may be
        /// used for this login, shift and transaction, through CallMethod.
        /// </summary>
        public ValidationView GetDataCarrierRight(LoginView login, ShiftView shift, TransactionView transaction, DataCarrierFunctionEnum function)
        {
            // GetCurrentMethod gives this method's own MethodBase, so the helper gets the name and
            // parameters of GetDataCarrierRight; the values follow the signature's order and must
            // stay in step if it changes. A null result stays null after the cast, while an object
            // of another type makes the cast throw InvalidCastException.
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, function);
        }

        #endregion GetDataCarrierRight

        #region GetReadingMedia

        /// <summary>
        /// Returns a single ListAttributeTypeView through CallMethod, not an array.
        /// </summary>
        public ListAttributeTypeView GetReadingMedia(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            return (ListAttributeTypeView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation);
        }

        #endregion GetReadingMedia

        #region ValidateDataCarrierId

        /// <summary>
        /// Unlike TranslateDataCarrierId, which takes the same arguments, this check goes through
        /// CallMethodWithIntersection.
        /// </summary>
        public ValidationView ValidateDataCarrierId(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, string id)
        {
            return (ValidationView)ServicesHelper.CallMethodWithIntersection(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, id);
        }

        #endregion ValidateDataCarrierId

        #region TranslateDataCarrierId

        /// <summary>
        /// Same arguments as ValidateDataCarrierId, but through CallMethod and cast to string, so a
        /// null result comes back as null.
        /// </summary>
        public string TranslateDataCarrierId(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, string id)
        {
            return (string)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, id);
        }

        #endregion TranslateDataCarrierId

        #region ReadDataCarrier

        /// <summary>
        /// Forwards the chosen medium unchanged and casts the result to ReadDataCarrierExView.
        /// </summary>
        public ReadDataCarrierExView ReadDataCarrier(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeView medium)
        {
            return (ReadDataCarrierExView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, medium);
        }

        #endregion ReadDataCarrier

        #region GetDataCarrierReports

        /// <summary>
        /// Report list for a data carrier, gathered through CallMethodWithUnion with the same
        /// arguments GetDataCarrierActions takes.
        /// </summary>
        public ReportView[] GetDataCarrierReports(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
        {
            return (ReportView[])ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier);
        }

        #endregion GetDataCarrierReports

        #region GetDataCarrierReportDocument

        /// <summary>
        /// Returns one Crystal Reports ReportDocument for the given report through CallMethod; the
        /// report is the only argument added to those of GetDataCarrierReports.
        /// </summary>
        public ReportDocument GetDataCarrierReportDocument(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, ReportView report)
        {
            return (ReportDocument)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, report);
        }

        #endregion GetDataCarrierReportDocument

        #region GetDataCarrierActions

        /// <summary>
        /// Action list for a data carrier, through CallMethodWithUnion.
        /// </summary>
        public DataCarrierActionView[] GetDataCarrierActions(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
        {
            return (DataCarrierActionView[])ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier);
        }

        #endregion GetDataCarrierActions

        #region ValidateDataCarrierAction

        /// <summary>
        /// Validates one action through CallMethodWithIntersection, the same helper as the other
        /// Validate...Action methods.
        /// </summary>
        public ValidationView ValidateDataCarrierAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierActionView action)
        {
            return (ValidationView)ServicesHelper.CallMethodWithIntersection(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, action);
        }

        #endregion ValidateDataCarrierAction

        #region GetDataCarrierActionAttributeTypes

        /// <summary>
        /// Attribute types for an action, through CallMethodWithUnion.
        /// </summary>
        public AttributeTypeView[] GetDataCarrierActionAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierActionView action)
        {
            return (AttributeTypeView[])ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, action);
        }

        #endregion GetDataCarrierActionAttributeTypes

        #region SetDataCarrierActionAttribute

        /// <summary>
        /// Setting one attribute also answers with AttributeTypeView[] through CallMethodWithUnion;
        /// the attribute is passed last.
        /// </summary>
        public AttributeTypeView[] SetDataCarrierActionAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierActionView action, AttributeView attribute)
        {
            return (AttributeTypeView[])ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, action, attribute);
        }

        #endregion SetDataCarrierActionAttribute

        #region PerformDataCarrierAction

        /// <summary>
        /// Performing the action takes the whole attributes array and goes through
        /// CallMethodWithUnion, not the intersection used by ValidateDataCarrierAction.
        /// </summary>
        public ValidationView PerformDataCarrierAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierActionView action, AttributeView[] attributes)
        {
            return (ValidationView)ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, action, attributes);
        }

        #endregion PerformDataCarrierAction

        #region GetProductOperationsFromDataCarrierAction

        /// <summary>
        /// Same arguments as PerformDataCarrierAction but through CallMethod, cast to
        /// ProductOperationView[].
        /// </summary>
        public ProductOperationView[] GetProductOperationsFromDataCarrierAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierActionView action, AttributeView[] attributes)
        {
            return (ProductOperationView[])ServicesHelper.CallMethod(RegisteredServices,
                                                                     MethodBase.GetCurrentMethod(), login, shift,
                                                                     transaction, productOperation, dataCarrier, action, attributes);
        }

        #endregion GetProductOperationsFromDataCarrierAction

        #region GetRecyclingMedia

        /// <summary>
        /// Recycling counterpart of GetReadingMedia with the same four arguments, through
        /// CallMethod.
        /// </summary>
        public ListAttributeTypeView GetRecyclingMedia(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            return (ListAttributeTypeView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation); ;
        }

        #endregion GetRecyclingMedia

        #region RecycleDataCarriers

        /// <summary>
        /// Recycles for a whole medium through CallMethodWithUnion, while RecycleDataCarrier for a
        /// single carrier uses CallMethod.
        /// </summary>
        public ValidationView RecycleDataCarriers(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeView medium)
        {
            return (ValidationView)ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, medium);
        }

        #endregion RecycleDataCarriers

        #region StartRecycleDataCarrier

        /// <summary>
        /// Starts from a medium and returns a DataCarrierView through CallMethod.
        /// </summary>
        public DataCarrierView StartRecycleDataCarrier(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeView medium)
        {
            return (DataCarrierView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, medium);
        }

        #endregion StartRecycleDataCarrier

        #region ContinueRecycleDataCarrier

        /// <summary>
        /// Takes neither a medium nor a data carrier, only the four context arguments, and returns
        /// a DataCarrierView.
        /// </summary>
        public DataCarrierView ContinueRecycleDataCarrier(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            return (DataCarrierView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation);
        }

        #endregion ContinueRecycleDataCarrier

        #region ValidateRecycleDataCarrier

        /// <summary>
        /// Returns the dedicated RecycleDataCarrierValidationView type and goes through CallMethod,
        /// not the intersection helper the other validations use.
        /// </summary>
        public RecycleDataCarrierValidationView ValidateRecycleDataCarrier(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
        {
            return (RecycleDataCarrierValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier);
        }

        #endregion ValidateRecycleDataCarrier

        #region RecycleDataCarrier

        /// <summary>
        /// Recycles one given data carrier through CallMethod, returning a ValidationView.
        /// </summary>
        public ValidationView RecycleDataCarrier(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
        {
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier);
        }

        #endregion RecycleDataCarrier

        #region Ejecting

        /// <summary>
        /// The only forwarding method without arguments.
        /// </summary>
        public ValidationView EjectDataCarrier()
        {
            // Passes only the MethodBase, so the helper receives an empty argument list.
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod());
        }

        #endregion Ejecting

        #region GetApplications

        /// <summary>
        /// Application list for a data carrier, through CallMethodWithUnion; the application-level
        /// methods below take one of these as an extra argument.
        /// </summary>
        public DataCarrierApplicationView[] GetApplications(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
        {
            return (DataCarrierApplicationView[])ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier);
        }

        #endregion GetApplications

        #region GetApplicationReports

        /// <summary>
        /// Application-level twin of GetDataCarrierReports: the application is passed after the
        /// data carrier, merged through CallMethodWithUnion.
        /// </summary>
        public ReportView[] GetApplicationReports(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application)
        {
            return (ReportView[])ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application);
        }

        #endregion GetApplicationReports

        #region GetApplicationReportDocument

        /// <summary>
        /// Single ReportDocument for an application report, through CallMethod.
        /// </summary>
        public ReportDocument GetApplicationReportDocument(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, ReportView report)
        {
            return (ReportDocument)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application, report);
        }

        #endregion GetApplicationReportDocument

        #region GetApplicationActions

        /// <summary>
        /// Application actions through CallMethodWithUnion.
        /// </summary>
        public DataCarrierActionView[] GetApplicationActions(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application)
        {
            return (DataCarrierActionView[])ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application);
        }

        #endregion GetApplicationActions

        #region ValidateApplicationAction

        /// <summary>
        /// Validates an application action through CallMethodWithIntersection.
        /// </summary>
        public ValidationView ValidateApplicationAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierActionView action)
        {
            return (ValidationView)ServicesHelper.CallMethodWithIntersection(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application, action);
        }

        #endregion ValidateApplicationAction

        #region GetApplicationActionAttributeTypes

        /// <summary>
        /// Attribute types for an application action, through CallMethodWithUnion.
        /// </summary>
        public AttributeTypeView[] GetApplicationActionAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierActionView action)
        {
            return (AttributeTypeView[])ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application, action);
        }

        #endregion GetApplicationActionAttributeTypes

        #region SetApplicationActionAttribute

        /// <summary>
        /// Sets one attribute on an application action and returns AttributeTypeView[] through
        /// CallMethodWithUnion.
        /// </summary>
        public AttributeTypeView[] SetApplicationActionAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierActionView action, AttributeView attribute)
        {
            return (AttributeTypeView[])ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application, action, attribute);
        }

        #endregion SetApplicationActionAttribute

        #region PerformApplicationAction

        /// <summary>
        /// Performs an application action with its attributes through CallMethodWithUnion.
        /// </summary>
        public ValidationView PerformApplicationAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierActionView action, AttributeView[] attributes)
        {
            return (ValidationView)ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application, action, attributes);
        }

        #endregion PerformApplicationAction

        #region GetProductOperationsFromApplicationAction

        /// <summary>
        /// Same arguments as PerformApplicationAction but through CallMethod, returning
        /// ProductOperationView[].
        /// </summary>
        public ProductOperationView[] GetProductOperationsFromApplicationAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierActionView action, AttributeView[] attributes)
        {
            return (ProductOperationView[])ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application, action, attributes);
        }

        #endregion GetProductOperationsFromApplicationAction

        #region GetPermissions

        /// <summary>
        /// Permission list for an application, through CallMethodWithUnion; the permission-level
        /// methods below add one of these after the application.
        /// </summary>
        public DataCarrierPermissionView[] GetPermissions(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application)
        {
            return (DataCarrierPermissionView[])ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application);
        }

        #endregion GetPermissions

        #region GetPermissionReports

        public ReportView[] GetPermissionReports(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission)
        {
            return (ReportView[])ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application, permission);
        }

        #endregion GetPermissionReports

        #region GetPermissionReportDocument

        /// <summary>
        /// Single ReportDocument for a permission report, through CallMethod.
        /// </summary>
        public ReportDocument GetPermissionReportDocument(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission, ReportView report)
        {
            return (ReportDocument)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application, permission, report);
        }

        #endregion GetPermissionReportDocument

        #region GetPermissionActions

        public DataCarrierActionView[] GetPermissionActions(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission)
        {
            return (DataCarrierActionView[])ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application, permission);
        }

        #endregion GetPermissionActions

        #region ValidatePermissionAction

        /// <summary>
        /// Validates a permission action through CallMethodWithIntersection.
        /// </summary>
        public ValidationView ValidatePermissionAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission, DataCarrierActionView action)
        {
            return (ValidationView)ServicesHelper.CallMethodWithIntersection(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application, permission, action);
        }

        #endregion ValidatePermissionAction

        #region GetPermissionActionAttributeTypes

        public AttributeTypeView[] GetPermissionActionAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission, DataCarrierActionView action)
        {
            return (AttributeTypeView[])ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application, permission, action);
        }

        #endregion GetPermissionActionAttributeTypes

        #region SetPermissionActionAttribute

        /// <summary>
        /// Sets one attribute on a permission action; the attribute is passed last, after
        /// permission and action.
        /// </summary>
        public AttributeTypeView[] SetPermissionActionAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission, DataCarrierActionView action, AttributeView attribute)
        {
            return (AttributeTypeView[])ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application, permission, action, attribute);
        }

        #endregion SetPermissionActionAttribute

        #region PerformPermissionAction

        public ValidationView PerformPermissionAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission, DataCarrierActionView action, AttributeView[] attributes)
        {
            return (ValidationView)ServicesHelper.CallMethodWithUnion(
                RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application, permission, action, attributes);
        }

        #endregion PerformPermissionAction

        #region GetProductOperationsFromPermissionAction

        /// <summary>
        /// Same arguments as PerformPermissionAction but through CallMethod, returning
        /// ProductOperationView[].
        /// </summary>
        public ProductOperationView[] GetProductOperationsFromPermissionAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission, DataCarrierActionView action, AttributeView[] attributes)
        {
            return (ProductOperationView[])ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application, permission, action, attributes);
        }

        #endregion GetProductOperationsFromPermissionAction

        #region GetPropertySheetControl

        /// <summary>
        /// Takes the fullest argument list of the permission level and returns a PropertySheetView
        /// through CallMethod.
        /// </summary>
        public PropertySheetView GetPropertySheetControl(
            LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation,
            DataCarrierView dataCarrier, DataCarrierApplicationView application,
            DataCarrierPermissionView permission, DataCarrierActionView action,
            AttributeView[] attributes)
        {
            return (PropertySheetView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier, application, permission, action, attributes);
        }

        #endregion GetPropertySheetControl

        #region UpdateTransactionFromDataCarrier

        /// <summary>
        /// Updates the transaction from a data carrier through CallMethod, returning a
        /// ValidationView.
        /// </summary>
        public ValidationView UpdateTransactionFromDataCarrier(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
        {
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier);
        }

        #endregion UpdateTransactionFromDataCarrier

        #region UpdateProductOperationFromDataCarrier

        /// <summary>
        /// Same arguments as UpdateTransactionFromDataCarrier, aimed at the product operation.
        /// </summary>
        public ValidationView UpdateProductOperationFromDataCarrier(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
        {
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier);
        }

        #endregion UpdateProductOperationFromDataCarrier

        #region GetProductOperationsFromDataCarrier

        /// <summary>
        /// Product operations read from the data carrier itself, with no action or attributes,
        /// through CallMethod.
        /// </summary>
        public ProductOperationView[] GetProductOperationsFromDataCarrier(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
        {
            return (ProductOperationView[])ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier);
        }

        #endregion GetProductOperationsFromDataCarrier

        #region WarnIfNullProductOperationsOnDataCarrierSelection

        public bool WarnIfNullProductOperationsOnDataCarrierSelection(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
        {
            // Keeps the raw object instead of casting at once, because the return type is a value
            // type.
            object ret = ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, productOperation, dataCarrier);

            // The only method that does not cast directly: a null or non-bool result gives false
            // instead of throwing, so the answer is true only when the helper returns true.
            return ret is bool ? (bool)ret : false;
        }

        #endregion WarnIfNullProductOperationsOnDataCarrierSelection

        #region GetLinkedReportDocument

        /// <summary>
        /// Takes only login, shift and the hyperlink click event args from TorvoZo.Windows.Forms,
        /// with no transaction or data carrier.
        /// </summary>
        public ReportDocument GetLinkedReportDocument(LoginView login, ShiftView shift, HyperLinkClickEventArgs e)
        {
            return (ReportDocument)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, e); ;
        }

        #endregion GetLinkedReportDocument

        #endregion IDataCarrierService
    }
}
