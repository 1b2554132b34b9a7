/*
 * Keeps one process-wide manager holding IElectronicPaymentService implementations and forwards
 * payment calls to them through ServicesHelper.CallMethod, casting each object result. The class
 * does not declare the interface itself, though its four API methods match the ones
 * ElectronicPaymentService implements. InitPaymentTerminal alone checks the list first; the other
 * methods always go through the helper.
 */
using System.Collections.Generic;
using System.Reflection;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// Manager for IElectronicPaymentService services
    /// </summary>
    public sealed class ElectronicPaymentServiceManager
    {
        #region MyInstance

        /// <summary>
        /// Null until MyInstance is first read; then the same instance is handed out each time.
        /// </summary>
        private static ElectronicPaymentServiceManager _myInstance;

        // hide the constructor
        private ElectronicPaymentServiceManager()
        {
        }

        /// <summary>
        /// Static instance method for Singleton
        /// </summary>
        public static ElectronicPaymentServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                    _myInstance = new ElectronicPaymentServiceManager();

                return _myInstance;
            }
        }

        #endregion MyInstance

        #region RegisteredServices

        /// <summary>
        /// Read directly by InitPaymentTerminal, so it can still be null there if nothing has
        /// touched RegisteredServices.
        /// </summary>
        private List<IElectronicPaymentService> _registeredServices;

        /// <summary>
        /// Registerd Payment Services
        /// </summary>
        public List<IElectronicPaymentService> RegisteredServices
        {
            get
            {
                if (_registeredServices == null)
                    _registeredServices = new List<IElectronicPaymentService>();

                return _registeredServices;
            }
        }

        #endregion RegisteredServices

        #region API

        /// <summary>
        /// Reads the field rather than the property, so no list is created just to find it empty,
        /// and with no services it returns null without calling the helper. Example: one service
        /// registered leads to its InitPaymentTerminal being called directly; two or more go
        /// through CallMethod.
        /// </summary>
        public ValidationView InitPaymentTerminal(LoginView login)
        {
            if (_registeredServices == null || _registeredServices.Count == 0)
                return null;

            if (_registeredServices.Count == 1)
                return _registeredServices[0].InitPaymentTerminal(login);

            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login);
        }

        /// <summary>
        /// Uses RegisteredServices, so when nothing was registered an empty list is created and
        /// passed to the helper.
        /// </summary>
        public ElectronicPaymentView StartPayment(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation)
        {
            return (ElectronicPaymentView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, paymentOperation);
        }

        public ElectronicPaymentView CheckPayment(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation, ElectronicPaymentView electronicPayment)
        {
            return (ElectronicPaymentView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, paymentOperation, electronicPayment);
        }

        public ValidationView CancelPayment(LoginView login, ShiftView shift, TransactionView transaction, ElectronicPaymentView electronicPayment)
        {
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login, shift, transaction, electronicPayment);
        }

        #endregion
    }
}
