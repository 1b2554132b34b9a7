/*
 * Provides the cash desk's product operation queries and updates through IProductOperationService.
 * These cover access rights, catalogs, price, product, consumer and validity categories, products,
 * reports, validity dates, prices, quantity filters, issuing media and ticket cancellation.
 * Catalogs and the four category kinds each follow one pattern: list for an operation, preferred
 * choice for an operation, lookup by id from the login alone, and validation of a chosen value.
 * Every method checks TraceHelper.UseMethodCallTracking, passes its own MethodInfo to
 * ServicesHelper.TraceMethodNotImplemented when the flag is set, and then returns a default value:
 * null for references and nullable enums, and int.MinValue for the one int result. No state is
 * shared between calls, and all members are virtual so that subclasses can replace them one by
 * one.
 */
using Torvozo.Services;
using Torvozo.Helpers;
using TorvoZo.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;

namespace Torvozo.CashDeskServices {
    #region ProductOperationService
    /// <summary>
    /// Declares no fields, so calls on one instance cannot affect each other; any state has to come
    /// from the view objects passed in or from overriding subclasses.
    /// </summary>
    public class ProductOperationService : IProductOperationService {
        // Methods
        #region GetProductRight
        public virtual ValidationView GetProductRight(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductFunctionEnum function) {
            // The right for a ProductFunctionEnum is reported as a ValidationView; a null result
            // gives callers no grant or refusal to read, so they must null-check before inspecting
            // it.
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            // The same null return applies to every ProductFunctionEnum value passed as function.
            return null;
        }
        #endregion
        #region GetCatalogs
        /// <summary>
        /// First of the catalog quartet: the list of catalogs for the operation, returned as a null
        /// CatalogView array.
        /// </summary>
        public virtual CatalogView[] GetCatalogs(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetPreferredCatalog
        /// <summary>
        /// The preferred catalog is a null CatalogView, so code that falls back to the first
        /// element of GetCatalogs also faces a null array.
        /// </summary>
        public virtual CatalogView GetPreferredCatalog(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetCatalog
        /// <summary>
        /// Id lookup takes only login and catalogId, with no shift, transaction or operation, and
        /// returns null for every id.
        /// </summary>
        public virtual CatalogView GetCatalog(LoginView login, string catalogId) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region ValidateCatalog
        /// <summary>
        /// Validating a chosen catalog returns a null ValidationView even when catalog itself is
        /// null.
        /// </summary>
        public virtual ValidationView ValidateCatalog(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, CatalogView catalog) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetPriceCategories
        /// <summary>
        /// Price categories for the operation come back as a null PriceCategoryView array.
        /// </summary>
        public virtual PriceCategoryView[] GetPriceCategories(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetPreferredPriceCategory
        /// <summary>
        /// Preferred price category is null, matching the null list from GetPriceCategories.
        /// </summary>
        public virtual PriceCategoryView GetPreferredPriceCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetPriceCategory
        /// <summary>
        /// Lookup by priceCategoryId yields a null PriceCategoryView for any string, including null
        /// or empty.
        /// </summary>
        public virtual PriceCategoryView GetPriceCategory(LoginView login, string priceCategoryId) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region ValidatePriceCategory
        /// <summary>
        /// Validating priceCategory gives a null ValidationView.
        /// </summary>
        public virtual ValidationView ValidatePriceCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, PriceCategoryView priceCategory) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetProductCategories
        /// <summary>
        /// Product categories follow the same quartet as catalogs; this list getter returns a null
        /// ProductCategoryView array.
        /// </summary>
        public virtual ProductCategoryView[] GetProductCategories(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetPreferredProductCategory
        /// <summary>
        /// Preferred product category is a null ProductCategoryView.
        /// </summary>
        public virtual ProductCategoryView GetPreferredProductCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetProductCategory
        /// <summary>
        /// Lookup by productCategoryId returns null, so a ProductView's ProductCategoryId cannot be
        /// resolved to a category through this class.
        /// </summary>
        public virtual ProductCategoryView GetProductCategory(LoginView login, string productCategoryId) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region ValidateProductCategory
        /// <summary>
        /// Validating productCategory returns a null ValidationView.
        /// </summary>
        public virtual ValidationView ValidateProductCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductCategoryView productCategory) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetConsumerCategories
        /// <summary>
        /// Consumer categories for the operation are a null ConsumerCategoryView array.
        /// </summary>
        public virtual ConsumerCategoryView[] GetConsumerCategories(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetPreferredConsumerCategory
        /// <summary>
        /// The preferred consumer category comes back null.
        /// </summary>
        public virtual ConsumerCategoryView GetPreferredConsumerCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetConsumerCategory
        /// <summary>
        /// A ConsumerCategoryId taken from a ProductView leads to a null ConsumerCategoryView here.
        /// </summary>
        public virtual ConsumerCategoryView GetConsumerCategory(LoginView login, string consumerCategoryId) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region ValidateConsumerCategory
        /// <summary>
        /// Validating consumerCategory yields a null ValidationView.
        /// </summary>
        public virtual ValidationView ValidateConsumerCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ConsumerCategoryView consumerCategory) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetValidityCategories
        /// <summary>
        /// Validity categories form the last quartet; this list is a null ValidityCategoryView
        /// array, so sorting by SortOrder must guard against null first.
        /// </summary>
        public virtual ValidityCategoryView[] GetValidityCategories(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetPreferredValidityCategory
        /// <summary>
        /// The preferred validity category is null.
        /// </summary>
        public virtual ValidityCategoryView GetPreferredValidityCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetValidityCategory
        /// <summary>
        /// Lookup by validityCategoryId returns a null ValidityCategoryView for any id.
        /// </summary>
        public virtual ValidityCategoryView GetValidityCategory(LoginView login, string validityCategoryId) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region ValidateValidityCategory
        /// <summary>
        /// Validating validityCategory returns a null ValidationView.
        /// </summary>
        public virtual ValidationView ValidateValidityCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ValidityCategoryView validityCategory) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetProducts
        /// <summary>
        /// Products available to the operation come back as a null ProductView array.
        /// </summary>
        public virtual ProductView[] GetProducts(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetProductsFromCategories
        /// <summary>
        /// Filtered product list: every ProductTypeFilterEnum value gives the same null ProductView
        /// array as GetProducts.
        /// </summary>
        public virtual ProductView[] GetProductsFromCategories(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductTypeFilterEnum typesFilter) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetPreferredProduct
        /// <summary>
        /// The preferred product is a null ProductView.
        /// </summary>
        public virtual ProductView GetPreferredProduct(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetProduct
        /// <summary>
        /// Lookup by productId uses only the login and returns null.
        /// </summary>
        public virtual ProductView GetProduct(LoginView login, string productId) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region ValidateProduct
        /// <summary>
        /// Validating product returns a null ValidationView.
        /// </summary>
        public virtual ValidationView ValidateProduct(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductView product) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetProductReport
        /// <summary>
        /// The result is a Crystal Reports ReportDocument; here it is null, so a caller must check
        /// before loading it into a viewer or calling Dispose on it.
        /// </summary>
        public virtual ReportDocument GetProductReport(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetLinkedReportDocument
        /// <summary>
        /// Takes the hyperlink click arguments in place of a transaction and operation, and returns
        /// a null ReportDocument for any link.
        /// </summary>
        public virtual ReportDocument GetLinkedReportDocument(LoginView login, ShiftView shift, HyperLinkClickEventArgs e) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region SetProductValidityEndDate
        /// <summary>
        /// No end date is passed in, and the method returns a null ValidationView without changing
        /// productOperation.
        /// </summary>
        public virtual ValidationView SetProductValidityEndDate(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region FormatProductValidityPeriod
        /// <summary>
        /// Returns a null string, not string.Empty, so concatenating the result is harmless but
        /// calling Length or Trim on it throws.
        /// </summary>
        public virtual string FormatProductValidityPeriod(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region ValidateDeposit
        /// <summary>
        /// Deposit validation for the operation returns a null ValidationView.
        /// </summary>
        public virtual ValidationView ValidateDeposit(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region SetProductUnitPrice
        /// <summary>
        /// Setting the unit price of one operation returns a null ValidationView and leaves its
        /// price fields as passed.
        /// </summary>
        public virtual ValidationView SetProductUnitPrice(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region SetProductUnitPrices
        /// <summary>
        /// Batch form of SetProductUnitPrice over an ExtendedProductOperationView array; an empty,
        /// null or populated array all produce a null ValidationView.
        /// </summary>
        public virtual ValidationView SetProductUnitPrices(LoginView login, ShiftView shift, TransactionView transaction, ExtendedProductOperationView[] extendedProductOperations) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region SetProductOperationStringRepresentations
        /// <summary>
        /// Returns a null ValidationView, and the string representations of productOperation stay
        /// as they were.
        /// </summary>
        public virtual ValidationView SetProductOperationStringRepresentations(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetValidityStartDatePreference
        /// <summary>
        /// The validity start date preference is a null ValidityStartDatePreferenceView.
        /// </summary>
        public virtual ValidityStartDatePreferenceView GetValidityStartDatePreference(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetProductOperation
        /// <summary>
        /// Retrieval of a stored operation by productOperationId from the login alone; returns null
        /// for every id.
        /// </summary>
        public virtual ProductOperationView GetProductOperation(LoginView login, string productOperationId) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetValidityStartDateFilter
        /// <summary>
        /// Filter for the validity start date is typed as DateAttributeTypeView and returned as
        /// null.
        /// </summary>
        public virtual DateAttributeTypeView GetValidityStartDateFilter(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetValidityStartTimeFilter
        /// <summary>
        /// The start time filter shares the DateAttributeTypeView type with the date filter and is
        /// also null.
        /// </summary>
        public virtual DateAttributeTypeView GetValidityStartTimeFilter(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetQuantityFilter
        /// <summary>
        /// The quantity filter is a null NumericAttributeTypeView.
        /// </summary>
        public virtual NumericAttributeTypeView GetQuantityFilter(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetQuantityThreshold
        /// <summary>
        /// int cannot be null, so this is the only method in the class that returns a non-null
        /// default value.
        /// </summary>
        public virtual int GetQuantityThreshold(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            // int.MinValue is -2147483648, so a comparison such as quantity >= threshold holds for
            // every int quantity, for example 0 >= -2147483648.
            return int.MinValue;
        }
        #endregion
        #region GetPreferredIssuingMediaType
        /// <summary>
        /// Returns IssuingMediaTypeEnum?, a nullable enum, so callers test HasValue before reading
        /// Value.
        /// </summary>
        public virtual IssuingMediaTypeEnum? GetPreferredIssuingMediaType(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            // The null here gives an IssuingMediaTypeEnum? with HasValue false, and reading .Value
            // on it throws InvalidOperationException.
            return null;
        }
        #endregion
        #region ValidatePreferredIssuingMediaType
        /// <summary>
        /// Unlike the getter, this takes a non-nullable IssuingMediaTypeEnum, so a missing
        /// preference cannot be passed in; the result is a null ValidationView.
        /// </summary>
        public virtual ValidationView ValidatePreferredIssuingMediaType(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, IssuingMediaTypeEnum issuingMediaType) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region ValidateCancelTicket
        /// <summary>
        /// Works on a TicketView rather than a product operation, and returns a null ValidationView
        /// for any ticket.
        /// </summary>
        public virtual ValidationView ValidateCancelTicket(LoginView login, ShiftView shift, TransactionView transaction, TicketView ticket) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region CancelTicket
        /// <summary>
        /// Cancelling a ticket returns the resulting operations as a null ProductOperationView
        /// array, and ticket is left as passed.
        /// </summary>
        public virtual ProductOperationView[] CancelTicket(LoginView login, ShiftView shift, TransactionView transaction, TicketView ticket) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetTicketItems
        /// <summary>
        /// The tickets belonging to the operation come back as a null TicketView array.
        /// </summary>
        public virtual TicketView[] GetTicketItems(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
        #region GetProductOperationActions
        /// <summary>
        /// The actions available for the operation are a null TransactionActionView array.
        /// </summary>
        public virtual TransactionActionView[] GetProductOperationActions(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation) {
            if (Helpers.TraceHelper.UseMethodCallTracking) {
                ServicesHelper.TraceMethodNotImplemented(System.Reflection.MethodInfo.GetCurrentMethod());
            }
            return null;
        }
        #endregion
    }
    #endregion
}
