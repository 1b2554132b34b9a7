/*
 * Hands each ITransactionAdditionalDataService call to ServicesHelper along with the services in
 * its own RegisteredServices list. Each method puts its arguments in an object array in parameter
 * order and passes it with its own MethodBase. The two array queries, GetTransactionAttributeTypes
 * and GetTransactionAttributes, use CallMethodWithUnion, and the other four use CallMethod. The
 * result is cast back to the declared type. MyInstance creates the single instance on first read,
 * and the private constructor keeps other code from making more.
 */
using System;
using System.Collections.Generic;
using System.Reflection;

using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	/// <summary>
	/// Unlike ShiftServiceManager it has no manager base class, so it declares the service list
	/// itself.
	/// </summary>
	public sealed class TransactionAdditionalDataServiceManager : ITransactionAdditionalDataService
	{
		#region Construction and Destruction

		private static TransactionAdditionalDataServiceManager _myInstance = null;

		private TransactionAdditionalDataServiceManager()
		{ }

		public static TransactionAdditionalDataServiceManager MyInstance
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get
			{
				if (_myInstance == null)
					_myInstance = new TransactionAdditionalDataServiceManager();

				return _myInstance;
			}
		}

		#endregion
		#region ITransactionAdditionalDataService Members

		/// <summary>
		/// Created on the first read of RegisteredServices. The getter hands out this list itself,
		/// so services are registered by adding to it and stay registered while the instance lives.
		/// </summary>
		private List<ITransactionAdditionalDataService> _registeredServices = null;

		public List<ITransactionAdditionalDataService> RegisteredServices
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get
			{
				if (_registeredServices == null)
					_registeredServices = new List<ITransactionAdditionalDataService>();

				return _registeredServices;
			}
		}

		public AttributeTypeView[] GetTransactionAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction)
		{
			Object[] functionParams = new Object[] { login, shift, transaction };

			// A null from CallMethodWithUnion passes through the cast as null; no empty array is
			// substituted.
			return (AttributeTypeView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public AttributeTypeView GetTransactionAttributeType(LoginView login, String attributeTypeId)
		{
			Object[] functionParams = new Object[] { login, attributeTypeId };

			return (AttributeTypeView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public ValidationView ValidateTransactionAttribute(LoginView login, ShiftView shift, TransactionView transaction, AttributeView attribute)
		{
			Object[] functionParams = new Object[] { login, shift, transaction, attribute };

			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public ValidationView AddTransactionAttribute(LoginView login, ShiftView shift, TransactionView transaction, AttributeView attribute)
		{
			Object[] functionParams = new Object[] { login, shift, transaction, attribute };

			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public ValidationView RemoveTransactionAttribute(LoginView login, ShiftView shift, TransactionView transaction, AttributeView attribute)
		{
			Object[] functionParams = new Object[] { login, shift, transaction, attribute };

			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public AttributeView[] GetTransactionAttributes(LoginView login, ShiftView shift, TransactionView transaction)
		{
			Object[] functionParams = new Object[] { login, shift, transaction };

			return (AttributeView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		#endregion
	}
}
