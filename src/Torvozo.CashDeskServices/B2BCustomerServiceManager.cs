/*
 * Routes IB2BCustomerService calls from one shared instance to the implementations held in
 * RegisteredServices. Callers take MyInstance, register services in the list, then call the
 * interface methods. Each method builds an object array of its arguments in signature order and
 * passes it, with the list and its own MethodBase, to a ServicesHelper call. GetB2BCustomerRight
 * and GetB2BCustomers go through CallMethodWithIntersection, and the other eleven go through
 * CallMethod. Every result is cast back to the declared return type, and the manager keeps no
 * state beyond the singleton and its list.
 */
using System;
using System.Collections.Generic;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    public sealed class B2BCustomerServiceManager : IB2BCustomerService
    {
        #region Private members

        private static B2BCustomerServiceManager _myInstance;

        #endregion

        #region Constructors

        /// <summary>
        /// The private constructor means MyInstance is the only source of an instance.
        /// </summary>
        private B2BCustomerServiceManager()
        {
        }

        #endregion

        #region Singleton

        public static B2BCustomerServiceManager MyInstance
        {
            get
            {
                // The instance is created on the first read; later reads return the same object,
                // so registrations made by one caller are seen by all.
                if (_myInstance == null)
                {
                    _myInstance = new B2BCustomerServiceManager();
                }
                return _myInstance;
            }
        }

        #endregion

        #region Public and private properties

        private List<IB2BCustomerService> _registeredServices = null;

        public List<IB2BCustomerService> RegisteredServices
        {
            get
            {
                if (_registeredServices == null)
                {
                    // The list is created empty on first read; until something is added, each
                    // dispatch is handed this empty list.
                    _registeredServices = new List<IB2BCustomerService>();
                }
                return _registeredServices;
            }
        }

        #endregion

        #region IB2BCustomerService Members

        public Torvozo.Services.ValidationView GetB2BCustomerRight(LoginView login, ShiftView shift, TransactionView transaction, B2BCustomerFunctionEnum function)
        {
            // The enum argument is boxed when it is stored in the object array; elements keep the
            // parameter order of the signature.
            Object[] parArr = new Object[] { login, shift, transaction, function
            };
            // Unlike the single-value calls below, this rights check goes through
            // CallMethodWithIntersection even though it returns a single ValidationView.
            return (Torvozo.Services.ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public B2BCustomerView[] GetB2BCustomers(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            Object[] parArr = new Object[] { login, shift, transaction, productOperation
            };
            // The customer list also uses the intersection helper, and the cast expects a
            // B2BCustomerView array; a null result stays null.
            return (B2BCustomerView[])ServicesHelper.CallMethodWithIntersection(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public B2BCustomerView GetPreferredB2BCustomer(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            Object[] parArr = new Object[] { login, shift, transaction, productOperation
            };
            return (B2BCustomerView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public B2BCustomerView GetB2BCustomer(LoginView login, string b2bCustomerId)
        {
            // The lookup by id takes only the login as context, so no shift, transaction or
            // operation is sent.
            Object[] parArr = new Object[] { login, b2bCustomerId
            };
            return (B2BCustomerView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public Torvozo.Services.ValidationView ValidateB2BCustomer(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer)
        {
            Object[] parArr = new Object[] { login, shift, transaction, productOperation, b2bCustomer
            };
            return (Torvozo.Services.ValidationView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public Torvozo.Services.ValidationView SetTransactionB2BCustomer(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer)
        {
            Object[] parArr = new Object[] { login, shift, transaction, productOperation, b2bCustomer
            };
            return (Torvozo.Services.ValidationView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public Torvozo.Services.ValidationView GetTransactionPriceCategoryModificationRight(LoginView login, ShiftView shift, TransactionView transaction)
        {
            Object[] parArr = new Object[] { login, shift, transaction
            };
            return (Torvozo.Services.ValidationView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public Torvozo.Services.ValidationView ValidateTransactionB2BCustomerModification(LoginView login, ShiftView shift, TransactionView transaction, B2BCustomerView b2bCustomer)
        {
            Object[] parArr = new Object[] { login, shift, transaction, b2bCustomer
            };
            return (Torvozo.Services.ValidationView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public Torvozo.Services.ValidationView ValidateTransactionB2BCustomerModification(LoginView login, ShiftView shift, TransactionView transaction, B2BCustomerView b2bCustomer, PriceCategoryView priceCategory, string voucher)
        {
            // The six-element array carries priceCategory and voucher; GetCurrentMethod returns
            // this exact overload, so the helper receives the six-parameter MethodBase rather than
            // the four-parameter one above.
            Object[] parArr = new Object[] { login, shift, transaction, b2bCustomer, priceCategory, voucher
            };
            return (Torvozo.Services.ValidationView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public TransactionView ModifyTransactionB2BCustomer(LoginView login, ShiftView shift, TransactionView transaction, B2BCustomerView b2bCustomer)
        {
            Object[] parArr = new Object[] { login, shift, transaction, b2bCustomer
            };
            // A null result casts to null; any non-null object that is not a TransactionView makes
            // the cast throw InvalidCastException.
            return (TransactionView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public TransactionView ModifyTransactionB2BCustomer(LoginView login, ShiftView shift, TransactionView transaction, B2BCustomerView b2bCustomer, PriceCategoryView priceCategory, string voucher)
        {
            // This overload sends six elements, in the same order as its six-argument validation
            // counterpart above.
            Object[] parArr = new Object[] { login, shift, transaction, b2bCustomer, priceCategory, voucher
            };
            return (TransactionView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public Services.AttributeTypeView[] GetTransactionB2BCustomerModificationAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, TransactionView transactionToModify)
        {
            Object[] parArr = new Object[] { login, shift, transaction, transactionToModify
            };
            return (Services.AttributeTypeView[])ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public Services.AttributeTypeView[] SetTransactionB2BCustomerModificationAttribute(LoginView login, ShiftView shift, TransactionView transaction, TransactionView transactionToModify, AttributeView attribute)
        {
            // transaction and transactionToModify are both TransactionView, so swapping their
            // positions in the array would still compile but pass the wrong objects.
            Object[] parArr = new Object[] { login, shift, transaction, transactionToModify, attribute
            };
            return (Services.AttributeTypeView[])ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        #endregion
    }
}
