/*
 * Supplies a default implementation of IB2BCustomerAdditionalDataService in which every method
 * runs the same body. When TraceHelper.UseMethodCallTracking is on, the method passes its own
 * MethodInfo to ServicesHelper.TraceMethodNotImplemented. Every method then returns null, whatever
 * its arguments. All six members are virtual, so a derived class can replace any one of them and
 * keep this behavior for the rest. No fields are held, so calls can come in any order.
 */
using System.Reflection;
using Torvozo.Helpers;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    public class B2BCustomerAdditionalDataService : IB2BCustomerAdditionalDataService
    {
        #region IB2BCustomerAdditionalDataService Members

        public virtual Services.AttributeTypeView[] GetB2BCustomerAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer)
        {
            // The flag is checked first, so the reflective MethodInfo.GetCurrentMethod call only
            // runs when tracing is enabled.
            if (TraceHelper.UseMethodCallTracking)
            {
                // GetCurrentMethod runs inside this base method, so a derived override that calls
                // base reports this class's method, not the override.
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            // Callers get null here, not an empty array, when no override supplies attribute
            // types.
            return null;
        }

        public virtual AttributeTypeView GetB2BCustomerAttributeType(LoginView login, string attributeTypeId)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            return null;
        }

        /// <summary>
        /// Validate, Add and Remove take the same six arguments and all return a null
        /// ValidationView here, so code reading the result has to handle null.
        /// </summary>
        public virtual ValidationView ValidateB2BCustomerAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer, AttributeView attribute)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            return null;
        }

        public virtual ValidationView AddB2BCustomerAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer, AttributeView attribute)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            return null;
        }

        public virtual ValidationView RemoveB2BCustomerAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer, AttributeView attribute)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            return null;
        }

        /// <summary>
        /// Like GetB2BCustomerAttributeTypes, this yields null rather than an empty AttributeView
        /// array.
        /// </summary>
        public virtual AttributeView[] GetB2BCustomerAttributes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            return null;
        }

        #endregion
    }
}
