/*
 * Presents a set of pluggable product-operation services as a single IProductOperationService.
 * Callers get the one shared manager through MyInstance, add plug-ins to RegisteredServices, and
 * then call interface members on the manager as if it were one service. Each member follows the
 * same path: it boxes its arguments into an object array in parameter order and takes its own
 * reflection info from MethodBase.GetCurrentMethod. It hands both, with the registered list, to
 * one of three ServicesHelper calls: CallMethod, CallMethodWithIntersection or
 * CallMethodWithUnion. The untyped result is then cast or unboxed to the member's return type. The
 * list is the only state the members share, so a call sees exactly the plug-ins present in it at
 * that moment.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using Torvozo.Helpers;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;

namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// Singleton facade that implements the same interface as its plug-ins, so callers use it like
    /// one service while each call is handed to every registered service and the answers are merged
    /// by ServicesHelper.
    /// </summary>
    public sealed class ProductOperationServiceManager : IProductOperationService
    {
        /// <summary>
        /// Created lazily on first access to MyInstance; the check-then-create has no lock, so the
        /// single instance holds only while first access happens on one thread.
        /// </summary>
        private static ProductOperationServiceManager _myInstance;
        /// <summary>
        /// Backing field for RegisteredServices. It stays null until the property is first read,
        /// and is then kept for the life of the singleton, so plug-ins added once stay registered
        /// for every later call.
        /// </summary>
        private List<IProductOperationService> _registeredServices;

        /// <summary>
        /// Private so MyInstance is the only way to obtain the manager.
        /// </summary>
        private ProductOperationServiceManager()
        {
        }

        /// <summary>
        /// Every access returns the same stored manager, so plug-ins should be added to the
        /// RegisteredServices of this instance, because that is the list every interface member
        /// below reads.
        /// </summary>
        public static ProductOperationServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    // Stored in the static field, so this object and its list live for the rest of
                    // the process.
                    _myInstance = new ProductOperationServiceManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Plug-ins are added to this list by callers; it is created on first read, so it is never
        /// null, but it may be empty.
        /// </summary>
        public List<IProductOperationService> RegisteredServices
        {
            get
            {
                // Reading the property is enough to create the list, so callers can Add to it
                // directly without a null check, and the helpers always receive a list object,
                // even when no plug-in was added.
                if (_registeredServices == null)
                {
                    _registeredServices = new List<IProductOperationService>();
                }
                return _registeredServices;
            }
        }

        #region IProductOperationService Members

        /// <summary>
        /// Each method packs its arguments in declaration order, because the helper finds the
        /// matching member on each plug-in from the current method's reflection info and passes
        /// this array as its arguments; reordering or dropping an element breaks that match.
        /// </summary>
        public ValidationView GetProductRight(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductFunctionEnum function)
        {
            // MethodBase.GetCurrentMethod, evaluated here, yields the MethodBase of
            // ProductOperationServiceManager.GetProductRight itself, and it travels with this
            // five-element array; the enum argument is boxed into the array like any other value.
            object[] parameterVariation = { login, shift, transaction, productOperation, function };
            // A single-result call: the helper decides which plug-in's answer is returned, and the
            // cast fails if that answer is not a ValidationView.
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// List queries that restrict choices, such as catalogs, categories and products, are
        /// combined with CallMethodWithIntersection, so an item appears only when the helper's
        /// intersection of the plug-ins' answers keeps it.
        /// </summary>
        public CatalogView[] GetCatalogs(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            // The cast assumes the helper returns a CatalogView array or null; any other type
            // throws InvalidCastException here.
            return (CatalogView[])ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// The preferred catalog goes through CallMethod, unlike GetCatalogs, so the answer is one
        /// CatalogView and not a merged array.
        /// </summary>
        public CatalogView GetPreferredCatalog(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (CatalogView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Lookup by id carries only the login and the id, so the array has two elements, and
        /// plug-ins are matched on this two-parameter signature and not on the four-argument
        /// context used elsewhere.
        /// </summary>
        public CatalogView GetCatalog(LoginView login, string catalogId)
        {
            object[] parameterVariation = { login, catalogId };
            return (CatalogView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// The chosen catalog rides as the fifth element after the four context arguments, the same
        /// layout every Validate member for a chosen item uses.
        /// </summary>
        public ValidationView ValidateCatalog(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, CatalogView catalog)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation, catalog };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Price categories repeat the catalog pattern: the list goes through the intersection
        /// call, while the preferred, by-id and validate members that follow go through CallMethod.
        /// </summary>
        public PriceCategoryView[] GetPriceCategories(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (PriceCategoryView[])ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        public PriceCategoryView GetPreferredPriceCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (PriceCategoryView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// A two-element array, as in GetCatalog, so the id string is passed unchanged to each
        /// plug-in.
        /// </summary>
        public PriceCategoryView GetPriceCategory(LoginView login, string priceCategoryId)
        {
            object[] parameterVariation = { login, priceCategoryId };
            return (PriceCategoryView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        public ValidationView ValidatePriceCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, PriceCategoryView priceCategory)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation, priceCategory };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Product categories are the third list merged by the intersection call; the cast assumes
        /// that call returns a ProductCategoryView array or null.
        /// </summary>
        public ProductCategoryView[] GetProductCategories(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (ProductCategoryView[])ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        public ProductCategoryView GetPreferredProductCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (ProductCategoryView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Same id-lookup shape as the other Get-by-id members: login first, id second, in that
        /// order.
        /// </summary>
        public ProductCategoryView GetProductCategory(LoginView login, string productCategoryId)
        {
            object[] parameterVariation = { login, productCategoryId };
            return (ProductCategoryView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        public ValidationView ValidateProductCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductCategoryView productCategory)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation, productCategory };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Consumer categories keep the same four context arguments and intersection merge as the
        /// other category lists.
        /// </summary>
        public ConsumerCategoryView[] GetConsumerCategories(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (ConsumerCategoryView[])ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        public ConsumerCategoryView GetPreferredConsumerCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (ConsumerCategoryView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        public ConsumerCategoryView GetConsumerCategory(LoginView login, string consumerCategoryId)
        {
            object[] parameterVariation = { login, consumerCategoryId };
            return (ConsumerCategoryView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// The consumer category under test is the fifth element, after login, shift, transaction
        /// and product operation.
        /// </summary>
        public ValidationView ValidateConsumerCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ConsumerCategoryView consumerCategory)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation, consumerCategory };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Validity categories are the last of the category lists and use the intersection call
        /// with the same four context arguments.
        /// </summary>
        public ValidityCategoryView[] GetValidityCategories(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (ValidityCategoryView[])ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        public ValidityCategoryView GetPreferredValidityCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (ValidityCategoryView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        public ValidityCategoryView GetValidityCategory(LoginView login, string validityCategoryId)
        {
            object[] parameterVariation = { login, validityCategoryId };
            return (ValidityCategoryView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Follows the Validate layout, with the chosen validity category appended after the
        /// context.
        /// </summary>
        public ValidationView ValidateValidityCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ValidityCategoryView validityCategory)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation, validityCategory };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Shares its four context arguments with GetProductsFromCategories, apart from the type
        /// filter. Because each method passes its own MethodBase, the helper treats them as
        /// distinct members even though both return ProductView arrays.
        /// </summary>
        public ProductView[] GetProducts(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (ProductView[])ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// The type filter is passed through unchanged as the fifth argument, so every plug-in sees
        /// the same filter.
        /// </summary>
        public ProductView[] GetProductsFromCategories(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductTypeFilterEnum typesFilter)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation, typesFilter };
            return (ProductView[])ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        public ProductView GetPreferredProduct(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (ProductView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Product lookup by id; as with the other id lookups, only the login accompanies the id.
        /// </summary>
        public ProductView GetProduct(LoginView login, string productId)
        {
            object[] parameterVariation = { login, productId };
            return (ProductView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        public ValidationView ValidateProduct(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductView product)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation, product };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Report queries are single-result calls, so the merged answer is one ReportDocument and
        /// not a combination of several.
        /// </summary>
        public ReportDocument GetProductReport(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (ReportDocument)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Passes the hyperlink click arguments through so a plug-in can build the drill-down
        /// report for the clicked link.
        /// </summary>
        public ReportDocument GetLinkedReportDocument(LoginView login, ShiftView shift, HyperLinkClickEventArgs e)
        {
            // Only three elements are passed: neither a transaction nor a product operation is
            // part of this call, so a plug-in works from the login, the shift and the click
            // arguments alone.
            object[] parameterVariation = { login, shift, e };
            return (ReportDocument)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Despite the setter name, the manager changes nothing itself. It only forwards the
        /// product operation through CallMethod and returns the ValidationView it gets back.
        /// </summary>
        public ValidationView SetProductValidityEndDate(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// The string cast accepts null, so when the helper returns null the caller receives null
        /// and not an empty string.
        /// </summary>
        public string FormatProductValidityPeriod(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (string)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Takes only the four context arguments, with no item appended, so plug-ins are matched on
        /// a four-parameter ValidateDeposit.
        /// </summary>
        public ValidationView ValidateDeposit(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Single-operation form. SetProductUnitPrices below is a separate member with its own
        /// MethodBase and a different fourth argument, so the helper keeps the two calls apart.
        /// </summary>
        public ValidationView SetProductUnitPrice(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Takes the whole array of extended operations in one call, which lets a plug-in price
        /// several operations together instead of one at a time.
        /// </summary>
        public ValidationView SetProductUnitPrices(LoginView login, ShiftView shift, TransactionView transaction, ExtendedProductOperationView[] extendedProductOperations)
        {
            object[] parameterVariation = { login, shift, transaction, extendedProductOperations };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Another setter-named member that, like SetProductValidityEndDate, only forwards the
        /// product operation and returns a ValidationView.
        /// </summary>
        public ValidationView SetProductOperationStringRepresentations(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        public ValidityStartDatePreferenceView GetValidityStartDatePreference(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (ValidityStartDatePreferenceView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Looks up a product operation by id with a two-element array, like the other Get-by-id
        /// members.
        /// </summary>
        public ProductOperationView GetProductOperation(LoginView login, string productOperationId)
        {
            object[] parameterVariation = { login, productOperationId };
            return (ProductOperationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// The start date filter and the start time filter below have identical parameters and the
        /// same return type; their separate MethodBase values are what keep their answers apart.
        /// </summary>
        public DateAttributeTypeView GetValidityStartDateFilter(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (DateAttributeTypeView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        public DateAttributeTypeView GetValidityStartTimeFilter(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (DateAttributeTypeView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Returns the quantity filter as a typed view, while GetQuantityThreshold below returns a
        /// plain int that needs a type test before it can be used.
        /// </summary>
        public NumericAttributeTypeView GetQuantityFilter(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            return (NumericAttributeTypeView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// A value type cannot be cast straight from a null result, so the raw object is checked
        /// before it is unboxed.
        /// </summary>
        public int GetQuantityThreshold(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            object thresholdObject = ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
            // When no plug-in gives an int, including a null result, the threshold is
            // Int32.MaxValue, which in practice means there is no limit; for example, a null
            // answer gives 2147483647.
            if (!(thresholdObject is Int32))
            {
                return Int32.MaxValue;
            }
            // Reached only when the boxed value is exactly an Int32, so this unbox cannot throw.
            // An answer of 5 gives 5, while a boxed long 5L fails the test above and gives
            // Int32.MaxValue instead.
            return (Int32)thresholdObject;
        }

        /// <summary>
        /// The nullable return type is null here when the answer is missing or is not an enum
        /// value.
        /// </summary>
        public IssuingMediaTypeEnum? GetPreferredIssuingMediaType(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            object issuingMediaTypeObject = ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
            // The is test and the nullable cast are applied to the same object. For example, a
            // boxed IssuingMediaTypeEnum member comes back as that member, while a null answer or
            // a string comes back as null.
            return issuingMediaTypeObject is IssuingMediaTypeEnum ? (IssuingMediaTypeEnum?)issuingMediaTypeObject : null;
        }

        public ValidationView ValidatePreferredIssuingMediaType(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, IssuingMediaTypeEnum issuingMediaType)
        {
            // Here the media type is a non-nullable enum, so the array always holds a boxed enum
            // value and never null, unlike the nullable result of GetPreferredIssuingMediaType.
            object[] parameterVariation = { login, shift, transaction, productOperation, issuingMediaType };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        public ValidationView ValidateCancelTicket(LoginView login, ShiftView shift, TransactionView transaction, TicketView ticket)
        {
            // Uses a TicketView where other members take a product operation, the same
            // four-element layout CancelTicket uses below.
            object[] parameterVariation = { login, shift, transaction, ticket };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Cancelling gathers the operations from every plug-in with CallMethodWithUnion instead of
        /// intersecting them, so each service can contribute the operations it produced for the
        /// ticket.
        /// </summary>
        public ProductOperationView[] CancelTicket(LoginView login, ShiftView shift, TransactionView transaction, TicketView ticket)
        {
            object[] parameterVariation = { login, shift, transaction, ticket };
            // The cast requires the union call to return a ProductOperationView array or null;
            // through array covariance, an array of a ProductOperationView subtype also passes.
            return (ProductOperationView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        /// <summary>
        /// Ticket items and actions are also unions, combining what each plug-in adds.
        /// </summary>
        public TicketView[] GetTicketItems(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            // Ticket items are derived from one product operation and merged with the union call,
            // like the operations returned by CancelTicket.
            return (TicketView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        public TransactionActionView[] GetProductOperationActions(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation)
        {
            object[] parameterVariation = { login, shift, transaction, productOperation };
            // Action lists go through the same union call as ticket items, and the result is cast
            // to TransactionActionView[] under the same rules as the other array casts.
            return (TransactionActionView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), parameterVariation);
        }

        #endregion
    }
}
