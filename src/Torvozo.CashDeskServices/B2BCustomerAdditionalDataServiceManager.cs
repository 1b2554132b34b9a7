/*
 * Dispatches IB2BCustomerAdditionalDataService calls from one shared instance to the
 * implementations in RegisteredServices. Callers take MyInstance, add implementations to the list,
 * and then call the interface methods. Each method packs its arguments into an object array and
 * hands the list, its own MethodBase and the array to ServicesHelper. The two array-returning
 * methods use CallMethodWithUnion and the four single-result methods use CallMethod. The untyped
 * result is cast back to the declared return type.
 */
using System;
using System.Collections.Generic;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    public sealed class B2BCustomerAdditionalDataServiceManager : IB2BCustomerAdditionalDataService
    {
        #region Private members

        private static B2BCustomerAdditionalDataServiceManager _myInstance;

        #endregion

        #region Constructors

        /// <summary>
        /// The private constructor leaves MyInstance as the only way to obtain an instance.
        /// </summary>
        private B2BCustomerAdditionalDataServiceManager()
        {
        }

        #endregion

        #region Singleton

        public static B2BCustomerAdditionalDataServiceManager MyInstance
        {
            get
            {
                // The instance is built only while the static field is still null, so later reads
                // return the same object and see the same registrations.
                if (_myInstance == null)
                {
                    _myInstance = new B2BCustomerAdditionalDataServiceManager();
                }
                return _myInstance;
            }
        }

        #endregion

        #region Public and private properties

        private List<IB2BCustomerAdditionalDataService> _registeredServices = null;

        public List<IB2BCustomerAdditionalDataService> RegisteredServices
        {
            get
            {
                // An empty list is created on first access, so with nothing registered the helper
                // receives an empty list, not null.
                if (_registeredServices == null)
                {
                    _registeredServices = new List<IB2BCustomerAdditionalDataService>();
                }
                return _registeredServices;
            }
        }

        #endregion

        #region IB2BCustomerAdditionalDataService Members

        public AttributeTypeView[] GetB2BCustomerAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer)
        {
            // The elements follow this signature's parameter order, matching the MethodBase passed
            // with them; reordering them would misalign the arguments with that method's
            // parameters.
            Object[] parArr = new Object[] { login, shift, transaction, productOperation, b2bCustomer };
            // A null result casts to null; a non-null object of another type would make the cast
            // throw InvalidCastException.
            return (AttributeTypeView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public AttributeTypeView GetB2BCustomerAttributeType(LoginView login, string attributeTypeId)
        {
            Object[] parArr = new Object[] { login, attributeTypeId };
            // This lookup takes no shift or transaction context, so the array holds two elements,
            // and the single result goes through CallMethod rather than the union helper.
            return (AttributeTypeView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public ValidationView ValidateB2BCustomerAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer, AttributeView attribute)
        {
            Object[] parArr = new Object[] { login, shift, transaction, productOperation, b2bCustomer, attribute };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public ValidationView AddB2BCustomerAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer, AttributeView attribute)
        {
            Object[] parArr = new Object[] { login, shift, transaction, productOperation, b2bCustomer, attribute };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public ValidationView RemoveB2BCustomerAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer, AttributeView attribute)
        {
            Object[] parArr = new Object[] { login, shift, transaction, productOperation, b2bCustomer, attribute };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public AttributeView[] GetB2BCustomerAttributes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer)
        {
            Object[] parArr = new Object[] { login, shift, transaction, productOperation, b2bCustomer };
            // This list query and GetB2BCustomerAttributeTypes are the only members here routed
            // through CallMethodWithUnion.
            return (AttributeView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        #endregion
    }
}
