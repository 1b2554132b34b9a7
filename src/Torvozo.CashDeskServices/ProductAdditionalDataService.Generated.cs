/*
 * Provides the cash desk's operations for data attached to a product operation: package contents,
 * mandatory, recommended and optional add-on products, product and sale attributes, unit price
 * variation, media, and attribute edition mode, all through IProductAdditionalDataService. Each
 * method does the same two steps. If TraceHelper.UseMethodCallTracking is set, it passes its own
 * MethodInfo to ServicesHelper.TraceMethodNotImplemented, and then it returns null whatever
 * arguments it was given. No state is kept between calls and no call order is required. Every
 * method is virtual, so a subclass can replace any single operation while the others keep this
 * behaviour.
 */
using Torvozo.Services;

namespace Torvozo.CashDeskServices {
    #region ProductAdditionalDataService
    /// <summary>
    /// Declares no fields and no constructor, so the only thing its members read is the static
    /// tracking flag; instances behave differently only through overrides in derived classes.
    /// </summary>
    public class ProductAdditionalDataService : IProductAdditionalDataService {
        // Methods
        #region GetPackageProducts
        public virtual ProductOperationView[] GetPackageProducts(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, bool withPricesInitialization) {
            // Reads the static flag first so that the reflection lookup in GetCurrentMethod runs
            // only when tracking is switched on.
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                // GetCurrentMethod yields this method's own MethodInfo, so the trace names
                // GetPackageProducts on this class; an override that calls base still reports the
                // base method.
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            // Returns null rather than an empty array, so a caller looping over package products
            // must test for null before reading Length or enumerating.
            return null;
        }
        #endregion
        #region ValidatePackageProducts
        /// <summary>
        /// The ValidationView result is a reference, and null gives callers nothing to inspect;
        /// reading any member of it without a null check throws NullReferenceException.
        /// </summary>
        public virtual ValidationView ValidatePackageProducts(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductOperationView[] packageProductOperations) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetMandatoryAdditionalProducts
        /// <summary>
        /// Mandatory add-on lookup: the array result is null for either value of
        /// withPricesInitialization, and the trace check runs before the return in both cases.
        /// </summary>
        public virtual ProductOperationView[] GetMandatoryAdditionalProducts(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, bool withPricesInitialization) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetRecommendedAdditionalProducts
        /// <summary>
        /// Recommended add-on lookup follows the same check-then-return sequence, so code that
        /// merges the mandatory, recommended and optional lists must treat each of the three as
        /// possibly null.
        /// </summary>
        public virtual ProductOperationView[] GetRecommendedAdditionalProducts(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, bool withPricesInitialization) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetOptionalAdditionalProducts
        /// <summary>
        /// Optional add-on lookup; like its two siblings it yields a null ProductOperationView
        /// array, not a zero-length one.
        /// </summary>
        public virtual ProductOperationView[] GetOptionalAdditionalProducts(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, bool withPricesInitialization) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region ValidateAdditionalProducts
        /// <summary>
        /// The validation result for additionalProductOperations is null even when that array is
        /// itself null or empty, because no argument is read before the return.
        /// </summary>
        public virtual ValidationView ValidateAdditionalProducts(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductOperationView[] additionalProductOperations) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetProductAttributeTypes
        /// <summary>
        /// Attribute types for a product operation come back as a null AttributeTypeView array.
        /// </summary>
        public virtual AttributeTypeView[] GetProductAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetProductAttributeType
        /// <summary>
        /// Looks up a single attribute type by attributeTypeId using only the login, with no shift
        /// or transaction; any id, including null or empty, leads to a null result.
        /// </summary>
        public virtual AttributeTypeView GetProductAttributeType(LoginView login, string attributeTypeId) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region ValidateProductAttribute
        /// <summary>
        /// productIndex selects one product inside the operation, but no range check is made:
        /// negative or too-large indexes reach the same null return as valid ones.
        /// </summary>
        public virtual ValidationView ValidateProductAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, int productIndex, AttributeView attribute) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region AddProductAttribute
        /// <summary>
        /// Adding an attribute returns a null ValidationView and leaves productOperation and
        /// attribute as they were passed in.
        /// </summary>
        public virtual ValidationView AddProductAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, int productIndex, AttributeView attribute) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region RemoveProductAttribute
        /// <summary>
        /// Removal mirrors AddProductAttribute: same parameters and same null ValidationView, with
        /// productOperation left as passed.
        /// </summary>
        public virtual ValidationView RemoveProductAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, int productIndex, AttributeView attribute) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetProductAttributes
        /// <summary>
        /// The attribute list for the product at productIndex is a null AttributeView array,
        /// whatever index is given.
        /// </summary>
        public virtual AttributeView[] GetProductAttributes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, int productIndex) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetProductUnitPriceVariationType
        /// <summary>
        /// The result type is NumericAttributeTypeView, a single object and not an array; null here
        /// means a caller has no type to consult.
        /// </summary>
        public virtual NumericAttributeTypeView GetProductUnitPriceVariationType(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region SetProductUnitPriceVariation
        /// <summary>
        /// Setting unitPriceVariation yields a null ValidationView; the operation passed in keeps
        /// whatever variation it already had.
        /// </summary>
        public virtual ValidationView SetProductUnitPriceVariation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeView unitPriceVariation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetProductUnitPriceVariation
        /// <summary>
        /// Reading the unit price variation back gives a null AttributeView even right after
        /// SetProductUnitPriceVariation has been called, since nothing is stored between calls.
        /// </summary>
        public virtual AttributeView GetProductUnitPriceVariation(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetProductMedia
        /// <summary>
        /// Despite the plural name this returns one ListAttributeTypeView reference, which is null
        /// here.
        /// </summary>
        public virtual ListAttributeTypeView GetProductMedia(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetProductMediumMandatoryAdditionalProducts
        /// <summary>
        /// Add-ons required by a given medium come back as a null ProductOperationView array, for
        /// any medium including null.
        /// </summary>
        public virtual ProductOperationView[] GetProductMediumMandatoryAdditionalProducts(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeView medium) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region SetProductMedium
        /// <summary>
        /// Setting medium returns a null ValidationView and does not record the medium anywhere for
        /// a later GetProductMedium call.
        /// </summary>
        public virtual ValidationView SetProductMedium(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeView medium) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetProductMedium
        /// <summary>
        /// The current medium of the operation is reported as a null AttributeView.
        /// </summary>
        public virtual AttributeView GetProductMedium(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetProductOperationTypeAttributeTypes
        /// <summary>
        /// Attribute types attached to the operation type, as distinct from the product, are
        /// returned as a null AttributeTypeView array.
        /// </summary>
        public virtual AttributeTypeView[] GetProductOperationTypeAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region AddProductOperationTypeAttribute
        /// <summary>
        /// Adding an operation-type attribute yields a null ValidationView, leaving
        /// productOperation unchanged.
        /// </summary>
        public virtual ValidationView AddProductOperationTypeAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeView attribute) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region StartProductAttributesEdition
        /// <summary>
        /// Entering edition for the given AttributeEditionModeEnum returns a null ValidationView;
        /// no edition state is kept, so no Stop call is needed afterwards.
        /// </summary>
        public virtual ValidationView StartProductAttributesEdition(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeEditionModeEnum mode) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region StopProductAttributesEdition
        /// <summary>
        /// Leaving edition mode gives a null ValidationView; because Start records nothing, Stop
        /// can be called in any order or on its own.
        /// </summary>
        public virtual ValidationView StopProductAttributesEdition(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, AttributeEditionModeEnum mode) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetSaleAttributeTypes
        /// <summary>
        /// Sale-level attribute types are computed over a whole productOperations array, not one
        /// operation, and the result is a null AttributeTypeView array.
        /// </summary>
        public virtual AttributeTypeView[] GetSaleAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView[] productOperations) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region SetSaleAttribute
        /// <summary>
        /// Applying attribute to all of productOperations returns a null ValidationView and changes
        /// none of the array's elements.
        /// </summary>
        public virtual ValidationView SetSaleAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView[] productOperations, AttributeView attribute) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region ResetSaleAttribute
        /// <summary>
        /// Resetting a sale attribute has the same signature as SetSaleAttribute and also returns a
        /// null ValidationView.
        /// </summary>
        public virtual ValidationView ResetSaleAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView[] productOperations, AttributeView attribute) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
    }
    #endregion
}
