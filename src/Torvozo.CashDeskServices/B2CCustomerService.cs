/*
 * Gives IB2CCustomerService a default implementation in which every member is virtual and does the
 * same two things. When TraceHelper.UseMethodCallTracking is true, the member passes its own
 * MethodBase to ServicesHelper.TraceMethodNotImplemented, and then it returns null. The class
 * holds no fields, so its methods share no state and can be called in any order. A subclass
 * replaces only the members it needs and inherits this null-returning behaviour for the rest.
 */
using System.Data.SqlClient;
using System.Reflection;
using CrystalDecisions.CrystalReports.Engine;
using Torvozo.Helpers;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskServices
{
	public class B2CCustomerService : IB2CCustomerService
	{
		#region IB2CCustomerService Members

		/// <summary>
		/// Looks a customer up by string id alone, with no shift or transaction context; the
		/// default returns null for any id, null or empty included.
		/// </summary>
		public virtual B2CCustomerView GetB2CCustomer(LoginView login, string b2CCustomerId)
		{
			// The tracking flag only decides whether the call is reported; the null below is
			// returned in both cases, and every member in this class repeats the pattern.
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

        /// <summary>
        /// Same id-only lookup as GetB2CCustomer but typed to ShortView; the two defaults are
        /// separate virtuals, so overriding one leaves the other returning null.
        /// </summary>
        public virtual ShortView GetB2CCustomerShortView(LoginView login, string b2CCustomerId)
        {
            if (TraceHelper.UseMethodCallTracking)
                Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

            // this should be overridden
            return null;
        }

        /// <summary>
        /// The default gives null rather than an empty array, so a caller looping over the result
        /// needs a null check.
        /// </summary>
        public virtual B2CCustomerView[] GetB2CCustomers(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

        /// <summary>
        /// Same four context arguments as GetB2CCustomers but a single customer back; the default
        /// yields null for every context.
        /// </summary>
        public virtual B2CCustomerView GetPreferredB2CCustomer(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            if (TraceHelper.UseMethodCallTracking)
                Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

            // this should be overridden
            return null;
        }

        /// <summary>
        /// Takes shift and transaction but no product operation, and answers with a
        /// ListAttributeTypeView; null by default.
        /// </summary>
        public virtual ListAttributeTypeView GetTransactionB2CCustomers(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

		/// <summary>
		/// Returns null instead of a ValidationView, so until overridden there is no validation
		/// object to read an outcome from.
		/// </summary>
		public virtual ValidationView ValidateB2CCustomer(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2CCustomerView b2cCustomer)
		{
			if (TraceHelper.UseMethodCallTracking)
				Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			// this should be overridden
			return null;
		}

        /// <summary>
        /// The default creates no Crystal ReportDocument for the id and returns null.
        /// </summary>
        public virtual ReportDocument GetB2CCustomerReport(LoginView login, string b2cCustomerId)
        {
            if (TraceHelper.UseMethodCallTracking)
                Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

            // this should be overridden
            return null;
        }

        public virtual FamilyView GetPreferredFamily(LoginView login, B2CCustomerView b2cCustomer)
        {
            if (TraceHelper.UseMethodCallTracking)
                Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

            // this should be overridden
            return null;
        }

        /// <summary>
        /// Get and set of the preferred family are separate virtuals; overriding SetPreferredFamily
        /// alone does not make GetPreferredFamily return what was set.
        /// </summary>
        public virtual ValidationView SetPreferredFamily(LoginView login, B2CCustomerView b2cCustomer, string familyId)
        {
            if (TraceHelper.UseMethodCallTracking)
                Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

            // this should be overridden
            return null;
        }

        public virtual EMailView GetB2CMail(LoginView login, string b2cCustomerId)
        {
            if (TraceHelper.UseMethodCallTracking)
                Services.ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

            // this should be overridden
            return null;
        }

		#endregion
	}
}
