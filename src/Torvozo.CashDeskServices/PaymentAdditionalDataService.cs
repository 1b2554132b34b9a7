using Torvozo.Services;
using System.Reflection;
using Torvozo.Helpers;

namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// Default payment-attribute stub in which every member is virtual and returns null; concrete
    /// services override only what they support.
    /// </summary>
    public class PaymentAdditionalDataService : IPaymentAdditionalDataService
    {
        /// <summary>
        /// Gets the payment attribute types.
        /// </summary>
        /// <param name="login">The login of the current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">The transaction to which the payment is added.</param>
        /// <param name="paymentOperation">The payment operation linked to the addition.</param>
        /// <returns>The payment attributes.</returns>
        public virtual AttributeTypeView[] GetPaymentAttributeTypes(LoginView login, ShiftView shift,
            TransactionView transaction, PaymentOperationView paymentOperation)
        {
            // The unimplemented call is traced only when method-call tracking is enabled, and the
            // method returns null either way.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // Returning null tells the caller that this service provides no attribute types.
            return null;
        }

        /// <summary>
        /// Gets the payment attribute type corresponding to the specified identifier.
        /// </summary>
        /// <param name="login">The login of the current user.</param>
        /// <param name="attributeTypeId">The attribute type identifier.</param>
        /// <returns>The attribute type.</returns>
        public virtual AttributeTypeView GetPaymentAttributeType(LoginView login, string attributeTypeId)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // Null means no attribute type is known for the given identifier.
            return null;
        }

        /// <summary>
        /// Validates the payment attribute.
        /// </summary>
        /// <param name="login">The login of the current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">The transaction to which the payment is added.</param>
        /// <param name="paymentOperation">The payment operation linked to the addition.</param>
        /// <param name="attribute">The attribute to validate.</param>
        /// <returns>Validation of adding.</returns>
        public virtual ValidationView ValidatePaymentAttribute(LoginView login, ShiftView shift,
            TransactionView transaction, PaymentOperationView paymentOperation, AttributeView attribute)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // A null validation is returned, so callers have to handle this service giving no
            // verdict.
            return null;
        }

        /// <summary>
        /// Adds the payment attribute.
        /// </summary>
        /// <param name="login">The login of the current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">The transaction to which the payment is added.</param>
        /// <param name="paymentOperation">The payment operation linked to the addition.</param>
        /// <param name="attribute">The attribute to add.</param>
        /// <returns>Validation of adding.</returns>
        public virtual ValidationView AddPaymentAttribute(LoginView login, ShiftView shift,
            TransactionView transaction, PaymentOperationView paymentOperation, AttributeView attribute)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // Nothing is stored; null signals that the service did not handle the addition.
            return null;
        }

        /// <summary>
        /// Removes the payment attribute.
        /// </summary>
        /// <param name="login">The login of the current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">The transaction to which the payment is added.</param>
        /// <param name="paymentOperation">The payment operation linked to the addition.</param>
        /// <param name="attribute">The attribute to remove.</param>
        /// <returns>Validation of removal.</returns>
        public virtual ValidationView RemovePaymentAttribute(LoginView login, ShiftView shift,
            TransactionView transaction, PaymentOperationView paymentOperation, AttributeView attribute)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // Nothing is removed; the null result marks that the call was not handled.
            return null;
        }

        /// <summary>
        /// Gets the payment attributes.
        /// </summary>
        /// <param name="login">The login of the current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">The transaction to which the payment is added.</param>
        /// <param name="paymentOperation">The payment operation linked to the addition.</param>
        /// <returns>The payment attributes.</returns>
        public virtual AttributeView[] GetPaymentAttributes(LoginView login, ShiftView shift,
            TransactionView transaction, PaymentOperationView paymentOperation)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // Null stands for no attributes from this service.
            return null;
        }

        /// <summary>
        /// Gets the payment amount variation type.
        /// </summary>
        /// <param name="login">The login of the current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">The transaction to which the payment is added.</param>
        /// <param name="paymentOperation">The payment operation linked to the addition.</param>
        /// <returns>The numeric attribute type.</returns>
        public virtual NumericAttributeTypeView GetPaymentAmountVariationType(LoginView login, ShiftView shift,
            TransactionView transaction, PaymentOperationView paymentOperation)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // Null means this service does not define an amount variation type.
            return null;
        }

        /// <summary>
        /// Sets the payment amount variation.
        /// </summary>
        /// <param name="login">The login of the current user.</param>
        /// <param name="shift">Current shift.</param>
        /// <param name="transaction">The transaction to which the payment is added.</param>
        /// <param name="paymentOperation">The payment operation linked to the addition.</param>
        /// <param name="amountVariation">The payment amount variation.</param>
        /// <returns>Validation of the amount variation.</returns>
        public virtual ValidationView SetPaymentAmountVariation(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation, AttributeView amountVariation)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
            }
            // The variation is ignored and null is returned unless a subclass overrides this
            // method.
            return null;
        }
    }
}
