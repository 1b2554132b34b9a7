/*
 * Provides IDataCarrierService with a default implementation whose members are all virtual and
 * behave alike. If TraceHelper.UseMethodCallTracking is true, the member hands its own MethodBase
 * to ServicesHelper.TraceMethodNotImplemented, then returns null, or false for the one bool
 * member. The class has no fields, so nothing is carried from one call to the next and no call
 * order is enforced here. The signatures nest data carrier, application and permission. Each level
 * offers reports, report documents and an action sequence: list, validate, attribute types, set
 * attribute, perform, derive product operations. Reading, recycling and transaction-update entry
 * points sit alongside.
 */
using System.Data.SqlClient;
using System.Reflection;
using CrystalDecisions.CrystalReports.Engine;
using Torvozo.CashDeskServices;
using Torvozo.Helpers;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskServices
{
	#region IDataCarrierService Members

	public class DataCarrierService : IDataCarrierService
	{
		/// <summary>
		/// Takes a DataCarrierFunctionEnum instead of a product operation; the default returns a
		/// null ValidationView for every function value.
		/// </summary>
		public virtual ValidationView GetDataCarrierRight(LoginView login, ShiftView shift, TransactionView transaction, DataCarrierFunctionEnum function)
		{
			// Only the tracing depends on this flag; the returned value below is identical whether
			// tracking is on or off, and every member in this class follows these same two steps.
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Returns a ListAttributeTypeView, null by default; ReadDataCarrier, RecycleDataCarriers
		/// and StartRecycleDataCarrier take their medium as a single AttributeView instead.
		/// </summary>
		public virtual ListAttributeTypeView GetReadingMedia(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// The default does not inspect the id, so null, empty and any other string all give a null
		/// ValidationView.
		/// </summary>
		public virtual ValidationView ValidateDataCarrierId(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, string id)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Maps one string id to another; the default returns null, not the input, so the id is not
		/// passed through unless a subclass overrides.
		/// </summary>
		public virtual string TranslateDataCarrierId(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, string id)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Reads through the given medium and returns a ReadDataCarrierExView; null by default, so
		/// no carrier data is produced.
		/// </summary>
		public virtual ReadDataCarrierExView ReadDataCarrier(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeView medium)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Carrier-level report list; its ReportView element type is what
		/// GetDataCarrierReportDocument takes as its report argument.
		/// </summary>
		public virtual ReportView[] GetDataCarrierReports(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Takes the carrier plus one ReportView and returns a Crystal ReportDocument; the default
		/// builds no document.
		/// </summary>
		public virtual ReportDocument GetDataCarrierReportDocument(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, ReportView report)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// First step of the carrier-level action sequence; the default returns null rather than an
		/// empty array.
		/// </summary>
		public virtual DataCarrierActionView[] GetDataCarrierActions(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Validates a single DataCarrierActionView against the carrier; the default returns null,
		/// not a ValidationView.
		/// </summary>
		public virtual ValidationView ValidateDataCarrierAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierActionView action)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Returns the attribute types an action asks for; null by default, so there are no types
		/// to build AttributeView values from.
		/// </summary>
		public virtual AttributeTypeView[] GetDataCarrierActionAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierActionView action)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Takes one AttributeView and returns an AttributeTypeView array, the same type as
		/// GetDataCarrierActionAttributeTypes, so an override can report an updated set of types
		/// after each value; the default returns null.
		/// </summary>
		public virtual AttributeTypeView[] SetDataCarrierActionAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierActionView action, AttributeView attribute)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Receives the whole AttributeView array at once, unlike the single attribute passed to
		/// SetDataCarrierActionAttribute; null by default.
		/// </summary>
		public virtual ValidationView PerformDataCarrierAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierActionView action, AttributeView[] attributes)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Same arguments as PerformDataCarrierAction but answers with product operations instead
		/// of a validation result; null by default.
		/// </summary>
		public virtual ProductOperationView[] GetProductOperationsFromDataCarrierAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierActionView action, AttributeView[] attributes)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}


		/// <summary>
		/// Recycling counterpart of GetReadingMedia, with the same four context arguments and
		/// return type.
		/// </summary>
		public virtual ListAttributeTypeView GetRecyclingMedia(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Works on a whole medium rather than one DataCarrierView, unlike RecycleDataCarrier; null
		/// by default.
		/// </summary>
		public virtual ValidationView RecycleDataCarriers(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeView medium)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Starts a carrier-by-carrier recycle on a medium and returns a carrier.
		/// ContinueRecycleDataCarrier takes no medium, and this class keeps no fields, so any link
		/// between the two calls exists only in an override.
		/// </summary>
		public virtual DataCarrierView StartRecycleDataCarrier(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeView medium)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Has no medium or carrier argument; the default returns null for every context.
		/// </summary>
		public virtual DataCarrierView ContinueRecycleDataCarrier(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Returns RecycleDataCarrierValidationView rather than the plain ValidationView used
		/// elsewhere; null by default.
		/// </summary>
		public virtual RecycleDataCarrierValidationView ValidateRecycleDataCarrier(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Single-carrier recycle with the same arguments as ValidateRecycleDataCarrier; null by
		/// default.
		/// </summary>
		public virtual ValidationView RecycleDataCarrier(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// The only member with no parameters, so an override has no login, shift or transaction to
		/// work from.
		/// </summary>
		public virtual ValidationView EjectDataCarrier()
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}


		/// <summary>
		/// Each application-level member below adds a DataCarrierApplicationView after the carrier;
		/// this one lists applications and returns null by default.
		/// </summary>
		public virtual DataCarrierApplicationView[] GetApplications(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Application-level counterpart of GetDataCarrierReports, with the application added after
		/// the carrier.
		/// </summary>
		public virtual ReportView[] GetApplicationReports(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Application-level counterpart of GetDataCarrierReportDocument; takes the application and
		/// a ReportView and returns no document by default.
		/// </summary>
		public virtual ReportDocument GetApplicationReportDocument(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, ReportView report)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Opens the application-level action sequence, mirroring GetDataCarrierActions; null by
		/// default, not an empty array.
		/// </summary>
		public virtual DataCarrierActionView[] GetApplicationActions(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Mirrors ValidateDataCarrierAction with the application inserted before the action.
		/// </summary>
		public virtual ValidationView ValidateApplicationAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierActionView action)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Mirrors GetDataCarrierActionAttributeTypes for an application action; null by default.
		/// </summary>
		public virtual AttributeTypeView[] GetApplicationActionAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierActionView action)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Single-attribute update for an application action, returning attribute types as an
		/// array; null by default.
		/// </summary>
		public virtual AttributeTypeView[] SetApplicationActionAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierActionView action, AttributeView attribute)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Runs an application action with the full attribute array; the default returns null
		/// whatever the array holds, null or empty included.
		/// </summary>
		public virtual ValidationView PerformApplicationAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierActionView action, AttributeView[] attributes)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Same inputs as PerformApplicationAction, answering with product operations; null by
		/// default.
		/// </summary>
		public virtual ProductOperationView[] GetProductOperationsFromApplicationAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierActionView action, AttributeView[] attributes)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Lists permissions under one application; each permission-level member below adds a
		/// DataCarrierPermissionView after the application.
		/// </summary>
		public virtual DataCarrierPermissionView[] GetPermissions(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Permission-level report list, parallel to the carrier and application versions.
		/// </summary>
		public virtual ReportView[] GetPermissionReports(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Permission-level report document; takes eight arguments ending in the ReportView and
		/// returns no document by default.
		/// </summary>
		public virtual ReportDocument GetPermissionReportDocument(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission, ReportView report)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Starts the permission-level action sequence, the deepest of the three nestings.
		/// </summary>
		public virtual DataCarrierActionView[] GetPermissionActions(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Validation for a permission action, mirroring the carrier and application versions; null
		/// by default.
		/// </summary>
		public virtual ValidationView ValidatePermissionAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission, DataCarrierActionView action)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Attribute types for a permission action; null by default.
		/// </summary>
		public virtual AttributeTypeView[] GetPermissionActionAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission, DataCarrierActionView action)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Takes a single AttributeView as its ninth argument and returns an AttributeTypeView
		/// array; null by default.
		/// </summary>
		public virtual AttributeTypeView[] SetPermissionActionAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission, DataCarrierActionView action, AttributeView attribute)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Runs a permission action with the full attribute array; null by default.
		/// </summary>
		public virtual ValidationView PerformPermissionAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission, DataCarrierActionView action, AttributeView[] attributes)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Product operations for a permission action, with the same arguments as
		/// PerformPermissionAction.
		/// </summary>
		public virtual ProductOperationView[] GetProductOperationsFromPermissionAction(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission, DataCarrierActionView action, AttributeView[] attributes)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Takes the same nine arguments as GetProductOperationsFromPermissionAction but returns a
		/// PropertySheetView; null by default.
		/// </summary>
		public virtual PropertySheetView GetPropertySheetControl(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission, DataCarrierActionView action, AttributeView[] attributes)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}


		/// <summary>
		/// Applies a carrier to the transaction as a whole; returns a ValidationView, null by
		/// default.
		/// </summary>
		public virtual ValidationView UpdateTransactionFromDataCarrier(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Same arguments as UpdateTransactionFromDataCarrier but aimed at the product operation;
		/// null by default.
		/// </summary>
		public virtual ValidationView UpdateProductOperationFromDataCarrier(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Returns product operations directly from the carrier, with no application or action
		/// argument; null by default.
		/// </summary>
		public virtual ProductOperationView[] GetProductOperationsFromDataCarrier(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// The only member returning a value type, so the default is false rather than null.
		/// </summary>
		public virtual bool WarnIfNullProductOperationsOnDataCarrierSelection(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, DataCarrierView dataCarrier)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return false;
		}

		/// <summary>
		/// Takes only login, shift and the HyperLinkClickEventArgs of a clicked link, with no
		/// transaction or carrier; the default returns no ReportDocument.
		/// </summary>
		public virtual ReportDocument GetLinkedReportDocument(LoginView login, ShiftView shift, HyperLinkClickEventArgs e)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		#endregion
	}
}
