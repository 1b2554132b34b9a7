/*
 * Declares the cash-desk contract for data carriers: listing reading and recycling media, checking
 * and translating carrier identifiers, reading a carrier, recycling carriers, and working at three
 * nested levels (the carrier, an application on it, and a permission inside that application).
 * Most members take the same login, shift, transaction and product operation, and each deeper
 * level adds the view from the level above, so a call on a permission also needs its carrier and
 * application views. Each level repeats one pattern: list reports and build one, list actions,
 * validate an action, get and set its attributes, perform it, and derive product operations from
 * it.
 */
namespace Torvozo.CashDeskServices {
    using Torvozo.Services;
    /// <summary>
    /// Checks and commands return a Torvozo.Services.ValidationView, while lookups return view
    /// objects or arrays of them, so the outcome of a command is read from the returned view.
    /// </summary>
    public interface IDataCarrierService {
        
        /// <summary>
        /// Checks one DataCarrierFunctionEnum against the login, shift and transaction. Unlike most
        /// members below it takes no product operation, so the answer is not tied to any product
        /// operation passed in.
        /// </summary>
        Torvozo.Services.ValidationView GetDataCarrierRight(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.DataCarrierFunctionEnum function);
        
        /// <summary>
        /// Returns the choices as a single ListAttributeTypeView, not an array. ReadDataCarrier,
        /// RecycleDataCarriers and StartRecycleDataCarrier each take their medium as an
        /// AttributeView.
        /// </summary>
        Torvozo.Services.ListAttributeTypeView GetReadingMedia(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation);
        
        /// <summary>
        /// Takes the carrier identifier as a raw string alongside the full context and reports the
        /// result as a ValidationView, not as a bool.
        /// </summary>
        Torvozo.Services.ValidationView ValidateDataCarrierId(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, string id);

        /// <summary>
        /// Maps one string identifier to another within the same context. The signature has no
        /// separate failure channel, so the implementation decides what comes back for an
        /// identifier it cannot map.
        /// </summary>
        string TranslateDataCarrierId(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, string id);

        /// <summary>
        /// Returns a ReadDataCarrierExView, which is a different type from the DataCarrierView that
        /// the report, action, application and update members below take.
        /// </summary>
        Torvozo.CashDeskServices.ReadDataCarrierExView ReadDataCarrier(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.Services.AttributeView medium);

        /// <summary>
        /// Lists report descriptors for one carrier. GetDataCarrierReportDocument takes one of
        /// these ReportView values, together with the same context and carrier, to build the
        /// document.
        /// </summary>
        Torvozo.Services.ReportView[] GetDataCarrierReports(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier);

        /// <summary>
        /// Returns a Crystal Reports ReportDocument, so anything that compiles against this
        /// interface must reference the CrystalDecisions engine assembly.
        /// </summary>
        CrystalDecisions.CrystalReports.Engine.ReportDocument GetDataCarrierReportDocument(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.Services.ReportView report);

        /// <summary>
        /// The DataCarrierActionView type returned here is also the type returned by
        /// GetApplicationActions and GetPermissionActions. Which level an action is handled at
        /// depends on the family of methods it is passed to.
        /// </summary>
        Torvozo.CashDeskServices.DataCarrierActionView[] GetDataCarrierActions(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier);

        /// <summary>
        /// Receives the action and carrier but no attribute values, unlike
        /// PerformDataCarrierAction, which takes the full attribute array.
        /// </summary>
        Torvozo.Services.ValidationView ValidateDataCarrierAction(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierActionView action);

        /// <summary>
        /// Describes the inputs of the action as AttributeTypeView entries.
        /// SetDataCarrierActionAttribute and PerformDataCarrierAction take AttributeView values
        /// instead.
        /// </summary>
        Torvozo.Services.AttributeTypeView[] GetDataCarrierActionAttributeTypes(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierActionView action);

        /// <summary>
        /// Takes one attribute value and returns an AttributeTypeView array, the same type that
        /// GetDataCarrierActionAttributeTypes returns, so a caller can refresh its list of types
        /// after setting each value.
        /// </summary>
        Torvozo.Services.AttributeTypeView[] SetDataCarrierActionAttribute(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierActionView action, Torvozo.Services.AttributeView attribute);

        /// <summary>
        /// Takes the complete AttributeView array in one call and answers with a ValidationView.
        /// GetProductOperationsFromDataCarrierAction takes exactly the same arguments but returns
        /// product operations.
        /// </summary>
        Torvozo.Services.ValidationView PerformDataCarrierAction(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierActionView action, Torvozo.Services.AttributeView[] attributes);

        /// <summary>
        /// Has the same parameter list as PerformDataCarrierAction. It yields ProductOperationView
        /// entries, which is the same type as the productOperation argument that most members here
        /// take.
        /// </summary>
        Torvozo.CashDeskServices.ProductOperationView[] GetProductOperationsFromDataCarrierAction(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierActionView action, Torvozo.Services.AttributeView[] attributes);
        
        /// <summary>
        /// Has the same parameters and return type as GetReadingMedia.
        /// </summary>
        Torvozo.Services.ListAttributeTypeView GetRecyclingMedia(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation);
        
        /// <summary>
        /// This plural form works from a medium alone and takes no DataCarrierView.
        /// RecycleDataCarrier below takes a single carrier view instead.
        /// </summary>
        Torvozo.Services.ValidationView RecycleDataCarriers(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.Services.AttributeView medium);
        
        /// <summary>
        /// Returns the DataCarrierView type that ValidateRecycleDataCarrier and RecycleDataCarrier
        /// accept.
        /// </summary>
        Torvozo.CashDeskServices.DataCarrierView StartRecycleDataCarrier(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.Services.AttributeView medium);
        
        /// <summary>
        /// Takes neither a medium nor a carrier, so any link to an earlier StartRecycleDataCarrier
        /// call is not carried by these arguments.
        /// </summary>
        Torvozo.CashDeskServices.DataCarrierView ContinueRecycleDataCarrier(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation);
        
        /// <summary>
        /// Returns a RecycleDataCarrierValidationView, which is more specific than the plain
        /// ValidationView that RecycleDataCarrier returns for the same arguments.
        /// </summary>
        Torvozo.CashDeskServices.RecycleDataCarrierValidationView ValidateRecycleDataCarrier(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier);
        
        /// <summary>
        /// Takes one DataCarrierView with the full context, where RecycleDataCarriers above takes a
        /// medium instead.
        /// </summary>
        Torvozo.Services.ValidationView RecycleDataCarrier(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier);
        
        /// <summary>
        /// The only member with no parameters at all, so it acts without any login, shift,
        /// transaction or carrier context.
        /// </summary>
        Torvozo.Services.ValidationView EjectDataCarrier();
        
        /// <summary>
        /// Opens the second level: the DataCarrierApplicationView values returned here are the type
        /// that every application and permission member takes.
        /// </summary>
        Torvozo.CashDeskServices.DataCarrierApplicationView[] GetApplications(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier);
        
        /// <summary>
        /// Application-level counterpart of GetDataCarrierReports, with the application view added
        /// to the carrier-level arguments.
        /// </summary>
        Torvozo.Services.ReportView[] GetApplicationReports(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application);
        
        /// <summary>
        /// Takes one ReportView from GetApplicationReports together with the same context, carrier
        /// and application, and returns a Crystal Reports document.
        /// </summary>
        CrystalDecisions.CrystalReports.Engine.ReportDocument GetApplicationReportDocument(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application, Torvozo.Services.ReportView report);
        
        /// <summary>
        /// Takes only the login, shift and a HyperLinkClickEventArgs from TorvoZo.Windows.Forms, so
        /// besides login and shift the clicked link arguments are its only input.
        /// IPaymentOperationService declares a member with this same signature.
        /// </summary>
        CrystalDecisions.CrystalReports.Engine.ReportDocument GetLinkedReportDocument(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, TorvoZo.Windows.Forms.HyperLinkClickEventArgs e);

        /// <summary>
        /// The application action members repeat the carrier action pattern, each with one extra
        /// DataCarrierApplicationView parameter placed after the carrier.
        /// </summary>
        Torvozo.CashDeskServices.DataCarrierActionView[] GetApplicationActions(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application);

        /// <summary>
        /// Like ValidateDataCarrierAction, it takes no attribute values.
        /// </summary>
        Torvozo.Services.ValidationView ValidateApplicationAction(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application, Torvozo.CashDeskServices.DataCarrierActionView action);

        /// <summary>
        /// Returns AttributeTypeView descriptions for the action. Values are passed back as
        /// AttributeView through the Set and Perform members below.
        /// </summary>
        Torvozo.Services.AttributeTypeView[] GetApplicationActionAttributeTypes(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application, Torvozo.CashDeskServices.DataCarrierActionView action);

        /// <summary>
        /// Takes one value and returns the AttributeTypeView array, so a caller can refresh the
        /// attribute types after each value is set.
        /// </summary>
        Torvozo.Services.AttributeTypeView[] SetApplicationActionAttribute(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application, Torvozo.CashDeskServices.DataCarrierActionView action, Torvozo.Services.AttributeView attribute);

        /// <summary>
        /// Takes all attribute values at once and answers with a ValidationView.
        /// </summary>
        Torvozo.Services.ValidationView PerformApplicationAction(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application, Torvozo.CashDeskServices.DataCarrierActionView action, Torvozo.Services.AttributeView[] attributes);

        /// <summary>
        /// Has the same arguments as PerformApplicationAction but returns product operations
        /// instead of a validation result.
        /// </summary>
        Torvozo.CashDeskServices.ProductOperationView[] GetProductOperationsFromApplicationAction(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application, Torvozo.CashDeskServices.DataCarrierActionView action, Torvozo.Services.AttributeView[] attributes);
        
        /// <summary>
        /// Opens the third level: it needs both the carrier and the application, and the returned
        /// DataCarrierPermissionView is the type that every permission member takes.
        /// </summary>
        Torvozo.CashDeskServices.DataCarrierPermissionView[] GetPermissions(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application);
        
        /// <summary>
        /// Permission-level counterpart of GetApplicationReports, with the permission view added.
        /// </summary>
        Torvozo.Services.ReportView[] GetPermissionReports(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application, Torvozo.CashDeskServices.DataCarrierPermissionView permission);
        
        /// <summary>
        /// Builds a Crystal Reports document from one ReportView returned by GetPermissionReports,
        /// with the full carrier, application and permission chain.
        /// </summary>
        CrystalDecisions.CrystalReports.Engine.ReportDocument GetPermissionReportDocument(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application, Torvozo.CashDeskServices.DataCarrierPermissionView permission, Torvozo.Services.ReportView report);

        /// <summary>
        /// Permission actions are DataCarrierActionView values, the same type used at the carrier
        /// and application levels.
        /// </summary>
        Torvozo.CashDeskServices.DataCarrierActionView[] GetPermissionActions(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application, Torvozo.CashDeskServices.DataCarrierPermissionView permission);
        
        /// <summary>
        /// Receives no attribute values, like the validators at the other two levels.
        /// </summary>
        Torvozo.Services.ValidationView ValidatePermissionAction(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application, Torvozo.CashDeskServices.DataCarrierPermissionView permission, Torvozo.CashDeskServices.DataCarrierActionView action);

        /// <summary>
        /// Describes the inputs of a permission action as AttributeTypeView entries.
        /// </summary>
        Torvozo.Services.AttributeTypeView[] GetPermissionActionAttributeTypes(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application, Torvozo.CashDeskServices.DataCarrierPermissionView permission, Torvozo.CashDeskServices.DataCarrierActionView action);

        /// <summary>
        /// Takes one AttributeView and returns the attribute types, as the setters at the other
        /// levels do.
        /// </summary>
        Torvozo.Services.AttributeTypeView[] SetPermissionActionAttribute(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application, Torvozo.CashDeskServices.DataCarrierPermissionView permission, Torvozo.CashDeskServices.DataCarrierActionView action, Torvozo.Services.AttributeView attribute);

        /// <summary>
        /// Takes the full attribute array and returns a ValidationView.
        /// </summary>
        Torvozo.Services.ValidationView PerformPermissionAction(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application, Torvozo.CashDeskServices.DataCarrierPermissionView permission, Torvozo.CashDeskServices.DataCarrierActionView action, Torvozo.Services.AttributeView[] attributes);

        /// <summary>
        /// Has the same arguments as PerformPermissionAction but yields ProductOperationView
        /// entries.
        /// </summary>
        Torvozo.CashDeskServices.ProductOperationView[] GetProductOperationsFromPermissionAction(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application, Torvozo.CashDeskServices.DataCarrierPermissionView permission, Torvozo.CashDeskServices.DataCarrierActionView action, Torvozo.Services.AttributeView[] attributes);
        
        /// <summary>
        /// The longest parameter list in the interface: every level from carrier through
        /// application, permission and action, plus attribute values, in one call that returns a
        /// PropertySheetView.
        /// </summary>
        Torvozo.CashDeskServices.PropertySheetView GetPropertySheetControl(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier, Torvozo.CashDeskServices.DataCarrierApplicationView application, Torvozo.CashDeskServices.DataCarrierPermissionView permission, Torvozo.CashDeskServices.DataCarrierActionView action, Torvozo.Services.AttributeView[] attributes);
        
        /// <summary>
        /// Takes the carrier with the full context and returns a ValidationView.
        /// UpdateProductOperationFromDataCarrier has the identical parameter list.
        /// </summary>
        Torvozo.Services.ValidationView UpdateTransactionFromDataCarrier(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier);
        
        /// <summary>
        /// Same arguments as UpdateTransactionFromDataCarrier. Only the name tells which of
        /// transaction and product operation is the target.
        /// </summary>
        Torvozo.Services.ValidationView UpdateProductOperationFromDataCarrier(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier);

        /// <summary>
        /// Carrier-level counterpart of the GetProductOperationsFrom…Action members, without any
        /// action or attribute values.
        /// </summary>
        Torvozo.CashDeskServices.ProductOperationView[] GetProductOperationsFromDataCarrier(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier);
        
        /// <summary>
        /// Returns a plain bool, not a ValidationView, for the same carrier arguments as the
        /// members above.
        /// </summary>
        bool WarnIfNullProductOperationsOnDataCarrierSelection(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.DataCarrierView dataCarrier);
    }
}
