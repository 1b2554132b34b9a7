/*
 * Default IB2BCustomerService whose thirteen virtual methods share one body. If
 * TraceHelper.UseMethodCallTracking is set, the method reports itself to
 * ServicesHelper.TraceMethodNotImplemented, and each method then returns null regardless of its
 * arguments. The class has no fields and the methods do not touch their arguments, so call order
 * does not matter and no passed-in view, including the transactions, is altered. A derived class
 * overrides only the members it supports, and the others keep returning null.
 */
using System.Reflection;
using Torvozo.Helpers;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    public class B2BCustomerService : IB2BCustomerService
    {
        #region IB2BCustomerService Members

        public virtual ValidationView GetB2BCustomerRight(LoginView login, ShiftView shift, TransactionView transaction, B2BCustomerFunctionEnum function)
        {
            // GetCurrentMethod runs inside this base method, so an override that calls base still
            // reports this class's method rather than its own.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            // The result is a null ValidationView, not a denial object, so callers that read it
            // must handle null.
            return null;
        }

        /// <summary>
        /// Null, not an empty array, comes back when no override lists customers.
        /// </summary>
        public virtual B2BCustomerView[] GetB2BCustomers(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            return null;
        }

        public virtual B2BCustomerView GetPreferredB2BCustomer(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            return null;
        }

        public virtual B2BCustomerView GetB2BCustomer(LoginView login, string b2bCustomerId)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            return null;
        }

        /// <summary>
        /// Validation and SetTransactionB2BCustomer take the same five arguments; both yield null
        /// here.
        /// </summary>
        public virtual ValidationView ValidateB2BCustomer(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            return null;
        }

        public virtual ValidationView SetTransactionB2BCustomer(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            return null;
        }

        public virtual ValidationView GetTransactionPriceCategoryModificationRight(LoginView login, ShiftView shift, TransactionView transaction)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            return null;
        }

        public virtual ValidationView ValidateTransactionB2BCustomerModification(LoginView login, ShiftView shift, TransactionView transaction, B2BCustomerView b2bCustomer)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            return null;
        }

        /// <summary>
        /// This overload adds a price category and a voucher to the four-argument form; the two are
        /// separate virtual members, so overriding one leaves the other returning null.
        /// </summary>
        public virtual ValidationView ValidateTransactionB2BCustomerModification(LoginView login, ShiftView shift, TransactionView transaction, B2BCustomerView b2bCustomer, PriceCategoryView priceCategory, string voucher)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            return null;
        }

        /// <summary>
        /// Returns null, not the transaction passed in, so a caller that stores the result receives
        /// null unless an override supplies a transaction.
        /// </summary>
        public virtual TransactionView ModifyTransactionB2BCustomer(LoginView login, ShiftView shift, TransactionView transaction, B2BCustomerView b2bCustomer)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            return null;
        }

        public virtual TransactionView ModifyTransactionB2BCustomer(LoginView login, ShiftView shift, TransactionView transaction, B2BCustomerView b2bCustomer, PriceCategoryView priceCategory, string voucher)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            return null;
        }

        /// <summary>
        /// Both TransactionView parameters are unused in this default; the attribute-type array
        /// returned is null.
        /// </summary>
        public virtual AttributeTypeView[] GetTransactionB2BCustomerModificationAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, TransactionView transactionToModify)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }

            return null;
        }

        /// <summary>
        /// The result type is an AttributeTypeView array rather than a ValidationView; in this
        /// default it is null.
        /// </summary>
        public virtual AttributeTypeView[] SetTransactionB2BCustomerModificationAttribute(LoginView login, ShiftView shift, TransactionView transaction, TransactionView transactionToModify, AttributeView attribute)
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
