/*
 * Forwards IB2CCustomerService calls from one shared instance to the implementations registered in
 * RegisteredServices. Each method wraps its arguments in an object array in parameter order and
 * passes the list, its own MethodBase and that array to ServicesHelper. GetB2CCustomers uses
 * CallMethodWithIntersection, and the rest use CallMethod. The untyped result is cast to the
 * declared type, including a Crystal Reports ReportDocument for the customer report. Services must
 * be added to the list before calls are made, because the manager has no other source of
 * implementations.
 */
using System;
using System.Collections.Generic;
using Torvozo.Services;
using CrystalDecisions.CrystalReports.Engine;

namespace Torvozo.CashDeskServices
{
    public sealed class B2CCustomerServiceManager : IB2CCustomerService
    {
        #region Private members

        private static B2CCustomerServiceManager _myInstance;

        #endregion

        #region Constructors

        /// <summary>
        /// With the constructor private, MyInstance is the only way to reach this manager.
        /// </summary>
        private B2CCustomerServiceManager()
        {
        }

        #endregion

        #region Singleton

        public static B2CCustomerServiceManager MyInstance
        {
            get
            {
                // The getter builds the instance only while the static field is null, so every
                // later read shares its registrations.
                if (_myInstance == null)
                {
                    _myInstance = new B2CCustomerServiceManager();
                }
                return _myInstance;
            }
        }

        #endregion

        #region Public and private properties

        private List<IB2CCustomerService> _registeredServices = null;

        public List<IB2CCustomerService> RegisteredServices
        {
            get
            {
                // With nothing registered, the helper receives this empty list rather than null.
                if (_registeredServices == null)
                {
                    _registeredServices = new List<IB2CCustomerService>();
                }
                return _registeredServices;
            }
        }

        #endregion

        #region IB2CCustomerService Members

        public B2CCustomerView GetB2CCustomer(LoginView login, string b2CCustomerId)
        {
            Object[] parArr = new Object[] { login, b2CCustomerId
            };

            return (B2CCustomerView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        /// <summary>
        /// The full view and short view lookups send the same two arguments and differ only in
        /// MethodBase and cast target.
        /// </summary>
        public Torvozo.Services.ShortView GetB2CCustomerShortView(LoginView login, string b2CCustomerId)
        {
            Object[] parArr = new Object[] { login, b2CCustomerId
            };

            return (ShortView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public B2CCustomerView[] GetB2CCustomers(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            // The trailing comma after productOperation is allowed in a C# array initializer and
            // adds no element, so the array has four entries.
            Object[] parArr = new Object[] { login, shift, transaction, productOperation,
            };
            // This list query is the only member in this class routed through the intersection
            // helper; a null result stays null after the cast.
            return (B2CCustomerView[])ServicesHelper.CallMethodWithIntersection(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArr);
        }

        public B2CCustomerView GetPreferredB2CCustomer(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            // var infers Object[] here, the same type the methods above declare explicitly.
            var parArray = new Object[] { login, shift, transaction, productOperation };
            return (B2CCustomerView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArray);
        }

        public Torvozo.Services.ListAttributeTypeView GetTransactionB2CCustomers(LoginView login, ShiftView shift, TransactionView transaction)
        {
            var parArray = new Object[] { login, shift, transaction };
            // The result is cast to ListAttributeTypeView, not to a customer array, so a non-null
            // object of another type from the helper makes this cast throw.
            return (ListAttributeTypeView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArray);
        }

        public Torvozo.Services.ValidationView ValidateB2CCustomer(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2CCustomerView b2cCustomer)
        {
            var parArray = new Object[] { login, shift, transaction, productOperation, b2cCustomer };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArray);
        }

        public CrystalDecisions.CrystalReports.Engine.ReportDocument GetB2CCustomerReport(LoginView login, string b2cCustomerId)
        {
            var parArray = new Object[] { login, b2cCustomerId };
            // ReportDocument resolves through the CrystalDecisions using directive, so the fully
            // qualified return type and this short cast name denote the same class.
            return (ReportDocument)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArray);
        }

        public FamilyView GetPreferredFamily(LoginView login, B2CCustomerView b2cCustomer)
        {
            var parArray = new Object[] { login, b2cCustomer };
            return (FamilyView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArray);
        }

        public ValidationView SetPreferredFamily(LoginView login, B2CCustomerView b2cCustomer, string familyId)
        {
            // The customer is sent as a full view and the family as a string id, in that order
            // after login.
            var parArray = new Object[] { login, b2cCustomer, familyId };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArray);
        }

        public EMailView GetB2CMail(LoginView login, string b2cCustomerId)
        {
            var parArray = new Object[] { login, b2cCustomerId };
            return (EMailView)ServicesHelper.CallMethod(RegisteredServices, System.Reflection.MethodBase.GetCurrentMethod(), parArray);
        }
        #endregion
    }
}
