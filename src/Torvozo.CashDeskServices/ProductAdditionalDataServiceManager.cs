/*
 * Acts as a single entry point for product additional data operations by forwarding every call to
 * a list of registered service implementations. Each interface method packs its parameters into an
 * object array in declaration order. It hands that array, the list and its own method metadata to
 * one of three ServicesHelper routines: CallMethod, CallMethodWithUnion or
 * CallMethodWithIntersection. The helper's object result is then cast back to the declared return
 * type. Services have to be added to RegisteredServices before these methods are used, because
 * that list is the only state the forwarding reads.
 */
using System.Collections.Generic;
using System.Reflection;

using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	/// <summary>
	/// Sealed with a private constructor, so MyInstance is the only way to obtain an instance. It
	/// implements the same interface as the services it forwards to, so callers can use it in their
	/// place.
	/// </summary>
	public sealed class ProductAdditionalDataServiceManager : IProductAdditionalDataService
	{
		#region singleton

		/// <summary>
		/// Private so that code outside the class cannot create a second manager.
		/// </summary>
		private ProductAdditionalDataServiceManager()
		{}

		private static ProductAdditionalDataServiceManager _myInstance;

		public static ProductAdditionalDataServiceManager MyInstance
		{
			get
			{
				// The instance is created on the first read of MyInstance, and the same object is
				// returned on every later read.
				if (_myInstance == null)
				{
					_myInstance = new ProductAdditionalDataServiceManager();
				}

				return _myInstance;
			}
		}
		
		#endregion

		/// <summary>
		/// Backing list for RegisteredServices; it stays null until the property is first read.
		/// </summary>
		private List<IProductAdditionalDataService> _registeredServices;

		public List<IProductAdditionalDataService> RegisteredServices
		{
			get
			{
				// Creating the list on demand gives callers an empty, modifiable list instead of
				// null. The list object itself is returned, so adding to it registers a service
				// for all later forwarded calls.
				if (this._registeredServices == null) 
				{
					this._registeredServices = new List<IProductAdditionalDataService>();
				}
				return this._registeredServices;
			}
			
		}

		
		/// <summary>
		/// Method which gets all product operations which represents package product items.
		/// If productOperation is not a package product, null is returned
		/// </summary>
		/// <param name="login">Identity of a login</param>
		/// <param name="shift">Identity of a shift</param>
		/// <param name="transaction">Identity of a transaction</param>
		/// <param name="productOperation">Product for which package items are to retrieve</param>
		/// <param name="withPricesInitialization">Should prices be initialized in return container</param>
		/// <returns></returns>
		public ProductOperationView[] GetPackageProducts(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, bool withPricesInitialization)
		{
			// The array order must match this method's parameter order, because the array travels
			// together with the method metadata below. The bool argument is boxed into the array.
			object[] args = new object[] { login, shift, transaction, productOperation, withPricesInitialization };
			// MethodInfo.GetCurrentMethod returns the metadata of this manager method, which is
			// how the shared helper learns which operation is being forwarded without a separate
			// name argument.
			return (ProductOperationView[]) ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		/// <summary>
		/// Same forwarding pattern with a ValidationView cast: a null result passes through, while
		/// an object of another type would raise an InvalidCastException.
		/// </summary>
		public ValidationView ValidatePackageProducts(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductOperationView[] packageProductOperations)
		{
			object[] args = new object[] { login, shift, transaction, productOperation, packageProductOperations};
			return (ValidationView)ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		/// <summary>
		/// Mandatory, recommended and optional additional products are forwarded identically
		/// through CallMethodWithUnion and differ only in the method metadata sent along.
		/// </summary>
		public ProductOperationView[] GetMandatoryAdditionalProducts(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, bool withPricesInitialization)
		{
			object[] args = new object[] { login, shift, transaction, productOperation, withPricesInitialization };
			return (ProductOperationView[]) ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		public ProductOperationView[] GetRecommendedAdditionalProducts(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, bool withPricesInitialization)
		{
			object[] args = new object[] { login, shift, transaction, productOperation, withPricesInitialization };
			return (ProductOperationView[]) ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		public ProductOperationView[] GetOptionalAdditionalProducts(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, bool withPricesInitialization)
		{
			object[] args = new object[] { login, shift, transaction, productOperation, withPricesInitialization };
			return (ProductOperationView[]) ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		public ValidationView ValidateAdditionalProducts(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductOperationView[] additionalProductOperations)
		{
			object[] args = new object[] { login, shift, transaction, productOperation, additionalProductOperations};
			return (ValidationView)ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		public AttributeTypeView[] GetProductAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
		{
			object[] args = new object[] { login, shift, transaction, productOperation };
			return (AttributeTypeView[]) ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		/// <summary>
		/// Unlike the other lookups, this one takes no shift, transaction or product, only the
		/// login and an attribute type id. It uses plain CallMethod rather than
		/// CallMethodWithUnion.
		/// </summary>
		public AttributeTypeView GetProductAttributeType(LoginView login, string attributeTypeId)
		{
			object[] args = new object[] { login, attributeTypeId };
			return (AttributeTypeView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		/// <summary>
		/// Validate, add and remove of a product attribute share one argument list, including
		/// productIndex, which is boxed as an int. All three use CallMethod.
		/// </summary>
		public ValidationView ValidateProductAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, int productIndex, AttributeView attribute)
		{
			object[] args = new object[] { login, shift, transaction, productOperation, productIndex, attribute };
			return (ValidationView) ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		public ValidationView AddProductAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, int productIndex, AttributeView attribute)
		{
			object[] args = new object[] { login, shift, transaction, productOperation, productIndex, attribute };
			return (ValidationView) ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		public ValidationView RemoveProductAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, int productIndex, AttributeView attribute)
		{
			object[] args = new object[] { login, shift, transaction, productOperation, productIndex, attribute };
			return (ValidationView) ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		public AttributeView[] GetProductAttributes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, int productIndex)
		{
			object[] args = new object[] { login, shift, transaction, productOperation, productIndex };
			// Attribute lists for one product index go through CallMethodWithUnion, like every
			// other array-returning method here except
			// GetProductMediumMandatoryAdditionalProducts.
			return (AttributeView[]) ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		/// <summary>
		/// Getting the unit price variation type, setting the variation and reading it back all go
		/// through CallMethod. The type result is cast to NumericAttributeTypeView rather than the
		/// general AttributeTypeView.
		/// </summary>
		public NumericAttributeTypeView GetProductUnitPriceVariationType(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
		{
			object[] args = new object[] { login, shift, transaction, productOperation };
			return (NumericAttributeTypeView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		public ValidationView SetProductUnitPriceVariation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeView unitPriceVariation)
		{
			object[] args = new object[] { login, shift, transaction, productOperation, unitPriceVariation };
			return (ValidationView) ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		public AttributeView GetProductUnitPriceVariation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
		{
			object[] args = new object[] { login, shift, transaction, productOperation };
			return (AttributeView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		/// <summary>
		/// Returns a single ListAttributeTypeView rather than an array, and so uses CallMethod like
		/// the other single-object getters.
		/// </summary>
		public ListAttributeTypeView GetProductMedia(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
		{
			object[] args = new object[] { login, shift, transaction, productOperation };
			return (ListAttributeTypeView) ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		public ProductOperationView[] GetProductMediumMandatoryAdditionalProducts(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeView medium)
		{
			object[] args = new object[] { login, shift, transaction, productOperation, medium };
			// The only method in this class that uses CallMethodWithIntersection. The selected
			// medium is passed as the last argument alongside the product operation.
			return (ProductOperationView[]) ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		public ValidationView SetProductMedium(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeView medium)
		{
			object[] args = new object[] { login, shift, transaction, productOperation, medium };
			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		public AttributeView GetProductMedium(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
		{
			object[] args = new object[] { login, shift, transaction, productOperation };
			return (AttributeView) ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		public AttributeTypeView[] GetProductOperationTypeAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
		{
			object[] args = new object[] { login, shift, transaction, productOperation };
			return (AttributeTypeView[]) ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		public ValidationView AddProductOperationTypeAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeView attribute)
		{
			object[] args = new object[] { login, shift, transaction, productOperation, attribute };
			return (ValidationView) ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		/// <summary>
		/// Starting and stopping attribute edition return ValidationView yet use
		/// CallMethodWithUnion. Among the ValidationView methods, only these and the package and
		/// additional product validations do so. The mode enum value is boxed into the array.
		/// </summary>
		public ValidationView StartProductAttributesEdition(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeEditionModeEnum mode)
		{
			object[] args = new object[] { login, shift, transaction, productOperation, mode };
			return (ValidationView)ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		public ValidationView StopProductAttributesEdition(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeEditionModeEnum mode)
		{
			object[] args = new object[] { login, shift, transaction, productOperation, mode };
			return (ValidationView)ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		/// <summary>
		/// Sale-level methods take an array of product operations instead of a single one. The
		/// whole array becomes one element of args and is not spread into separate arguments.
		/// </summary>
		public AttributeTypeView[] GetSaleAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView[] productOperations)
		{
			object[] args = new object[] { login, shift, transaction, productOperations };
			return (AttributeTypeView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		/// <summary>
		/// Set and reset of a sale attribute share the same argument list and both use CallMethod,
		/// differing only in the forwarded method metadata.
		/// </summary>
		public ValidationView SetSaleAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView[] productOperations, AttributeView attribute)
		{
			object[] args = new object[] { login, shift, transaction, productOperations, attribute };
			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}

		public ValidationView ResetSaleAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView[] productOperations, AttributeView attribute)
		{
			object[] args = new object[] { login, shift, transaction, productOperations, attribute };
			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), args);
		}
	}


}
