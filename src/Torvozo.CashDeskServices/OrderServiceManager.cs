/*
 * Dispatches IOrderService calls from one shared instance to the services held in
 * RegisteredServices. Callers get MyInstance, add implementations to the list, then invoke the
 * interface. Each method puts its arguments in an object array in parameter order and hands that
 * array, the list and its own MethodBase to ServicesHelper. The four lookups and
 * IsQuoteAndMailable use CallMethod, while the three Update methods use
 * CallMethodWithIntersection. Results are cast back to the declared view types.
 */
using System;
using System.Collections.Generic;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    public sealed class OrderServiceManager : IOrderService
    {
        #region Private members

        private static OrderServiceManager _myInstance;

        #endregion

        #region Constructors

        /// <summary>
        /// The private constructor keeps MyInstance the single entry point.
        /// </summary>
        private OrderServiceManager()
        {

        }

        #endregion

        #region Singleton

        public static OrderServiceManager MyInstance
        {
            get
            {
                // First access creates the instance; afterwards the same object, and with it the
                // same registration list, is returned.
                if (_myInstance == null)
                {
                    _myInstance = new OrderServiceManager();
                }
                return _myInstance;
            }
        }

        #endregion

        #region Public and private properties

        private List<IOrderService> _registeredServices = null;

        public List<IOrderService> RegisteredServices
        {
            get
            {
                if (_registeredServices == null)
                {
                    // The list is created empty on first read, so this property never hands the
                    // helper a null list.
                    _registeredServices = new List<IOrderService>();
                }
                return _registeredServices;
            }
        }

        #endregion

        #region IOrderService Members

        public OrderView GetOrder(LoginView login, string orderId)
        {
            // Orders and order payments are looked up by string id with only the login as context;
            // each of the four lookups sends a two-element array.
            Object[] parArr = new Object[] { login, orderId
            };
            return (OrderView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public ShortView GetOrderShortView(LoginView login, string orderId)
        {
            Object[] parArr = new Object[] { login, orderId
            };
            return (ShortView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public OrderPaymentView GetOrderPayment(LoginView login, string orderPaymentId)
        {
            Object[] parArr = new Object[] { login, orderPaymentId
            };
            return (OrderPaymentView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public ShortView GetOrderPaymentShortView(LoginView login, string orderPaymentId)
        {
            Object[] parArr = new Object[] { login, orderPaymentId
            };
            return (ShortView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public ValidationView UpdateOrderFromShift(LoginView login, ShiftView shift, TransactionView transaction, OrderView order)
        {
            // The shift and transaction sit between login and the order, matching the signature;
            // UpdateOrderFromShift and UpdateShiftFromOrder share the same four parameter types,
            // so only their MethodBase tells them apart.
            Object[] parArr = new Object[] { login, shift, transaction, order
            };
            return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public ValidationView UpdateShiftFromOrder(LoginView login, ShiftView shift, TransactionView transaction, OrderView order)
        {
            Object[] parArr = new Object[] { login, shift, transaction, order
            };
            return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public ValidationView UpdateShiftFromOrderPayment(LoginView login, ShiftView shift, TransactionView transaction, OrderPaymentView orderPayment)
        {
            Object[] parArr = new Object[] { login, shift, transaction , orderPayment
            };
            // The fourth element here is an OrderPaymentView rather than an OrderView.
            return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public ValidationView IsQuoteAndMailable(LoginView login, OrderView order)
        {
            Object[] parArr = new Object[] { login, order
            };
            // Only login and order are sent; the answer comes back as a ValidationView, or as null
            // if the helper returns null.
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        #endregion
    }
}
