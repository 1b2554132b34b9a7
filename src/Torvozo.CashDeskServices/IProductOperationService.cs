/*
 * Declares the cash-desk operations on one product operation inside a transaction. These cover
 * choosing its catalog, price, product, consumer and validity categories and its product, then
 * pricing it, reading its validity and quantity settings, building its reports and cancelling
 * tickets. Most members take the same login, shift, transaction and product-operation context.
 * Each selectable kind follows one four-member pattern: an array of choices, a preferred choice, a
 * lookup by id string, and a Validate method that takes the chosen view. Checks and setters answer
 * with a Torvozo.Services.ValidationView.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- CashDesk.IProductOperationService --------------------------
	public interface IProductOperationService
	{
		/// <summary>
		/// Asks whether one ProductFunctionEnum function is permitted for this operation; the
		/// answer is a ValidationView, not a bool.
		/// </summary>
		Torvozo.Services.ValidationView GetProductRight(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductFunctionEnum function);
		/// <summary>
		/// Catalog choices for the operation's context; GetPreferredCatalog picks one from the same
		/// context and ValidateCatalog checks whichever one the caller chose.
		/// </summary>
		CatalogView[] GetCatalogs(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		CatalogView GetPreferredCatalog(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		/// <summary>
		/// Takes only the login and an id, unlike the context-based getters around it; the other
		/// Get...(login, id) lookups below share this shape.
		/// </summary>
		CatalogView GetCatalog(LoginView login, string catalogId);
		Torvozo.Services.ValidationView ValidateCatalog(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, CatalogView catalog);
		/// <summary>
		/// Price categories follow the same list, preferred, lookup and validate pattern as
		/// catalogs.
		/// </summary>
		PriceCategoryView[] GetPriceCategories(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		PriceCategoryView GetPreferredPriceCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		PriceCategoryView GetPriceCategory(LoginView login, string priceCategoryId);
		Torvozo.Services.ValidationView ValidatePriceCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, PriceCategoryView priceCategory);
		/// <summary>
		/// Product categories, same four-member pattern.
		/// </summary>
		ProductCategoryView[] GetProductCategories(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		ProductCategoryView GetPreferredProductCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		ProductCategoryView GetProductCategory(LoginView login, string productCategoryId);
		Torvozo.Services.ValidationView ValidateProductCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductCategoryView productCategory);
		/// <summary>
		/// Consumer categories, same four-member pattern.
		/// </summary>
		ConsumerCategoryView[] GetConsumerCategories(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		ConsumerCategoryView GetPreferredConsumerCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		ConsumerCategoryView GetConsumerCategory(LoginView login, string consumerCategoryId);
		Torvozo.Services.ValidationView ValidateConsumerCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ConsumerCategoryView consumerCategory);
		/// <summary>
		/// Validity categories, same four-member pattern.
		/// </summary>
		ValidityCategoryView[] GetValidityCategories(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		ValidityCategoryView GetPreferredValidityCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		ValidityCategoryView GetValidityCategory(LoginView login, string validityCategoryId);
		Torvozo.Services.ValidationView ValidateValidityCategory(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ValidityCategoryView validityCategory);
		ProductView[] GetProducts(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		/// <summary>
		/// typesFilter is a [Flags] ProductTypeFilterEnum, so types combine bitwise: Merchandise |
		/// Ticket is 0x0003, while Any (0) sets no bit at all.
		/// </summary>
		ProductView[] GetProductsFromCategories(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductTypeFilterEnum typesFilter);
		ProductView GetPreferredProduct(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		ProductView GetProduct(LoginView login, string productId);
		Torvozo.Services.ValidationView ValidateProduct(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, ProductView product);
		/// <summary>
		/// Returns a Crystal Reports ReportDocument for the operation.
		/// </summary>
		CrystalDecisions.CrystalReports.Engine.ReportDocument GetProductReport(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		/// <summary>
		/// Built from the arguments of a hyperlink click, with no transaction or operation;
		/// ITicketService and ITransactionService declare the same signature.
		/// </summary>
		CrystalDecisions.CrystalReports.Engine.ReportDocument GetLinkedReportDocument(LoginView login, ShiftView shift, TorvoZo.Windows.Forms.HyperLinkClickEventArgs e);
		/// <summary>
		/// Sets the validity end date on the operation and reports the outcome as a ValidationView;
		/// FormatProductValidityPeriod below returns that period as text.
		/// </summary>
		Torvozo.Services.ValidationView SetProductValidityEndDate(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		string FormatProductValidityPeriod(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		Torvozo.Services.ValidationView ValidateDeposit(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		/// <summary>
		/// Prices one operation; SetProductUnitPrices does the same for an array of
		/// ExtendedProductOperationView in one call.
		/// </summary>
		Torvozo.Services.ValidationView SetProductUnitPrice(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		Torvozo.Services.ValidationView SetProductUnitPrices(LoginView login, ShiftView shift, TransactionView transaction, ExtendedProductOperationView[] extendedProductOperations);
		Torvozo.Services.ValidationView SetProductOperationStringRepresentations(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		ValidityStartDatePreferenceView GetValidityStartDatePreference(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		ProductOperationView GetProductOperation(LoginView login, string productOperationId);
		Torvozo.Services.DateAttributeTypeView GetValidityStartDateFilter(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		Torvozo.Services.DateAttributeTypeView GetValidityStartTimeFilter(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		/// <summary>
		/// Quantity is described twice: as a numeric attribute type here, and as a plain int
		/// threshold by GetQuantityThreshold.
		/// </summary>
		Torvozo.Services.NumericAttributeTypeView GetQuantityFilter(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		int GetQuantityThreshold(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		/// <summary>
		/// The return is nullable, so a caller has to handle null as well as every
		/// IssuingMediaTypeEnum value.
		/// </summary>
		IssuingMediaTypeEnum? GetPreferredIssuingMediaType(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		/// <summary>
		/// Unlike the getter above, this takes a non-nullable media type.
		/// </summary>
		Torvozo.Services.ValidationView ValidatePreferredIssuingMediaType(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, IssuingMediaTypeEnum issuingMediaType);
		/// <summary>
		/// Paired with CancelTicket, which answers with the resulting product operations instead of
		/// a ValidationView.
		/// </summary>
		Torvozo.Services.ValidationView ValidateCancelTicket(LoginView login, ShiftView shift, TransactionView transaction, TicketView ticket);
		ProductOperationView[] CancelTicket(LoginView login, ShiftView shift, TransactionView transaction, TicketView ticket);
		TicketView[] GetTicketItems(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		/// <summary>
		/// The actions available for this product operation, in the same TransactionActionView form
		/// as the ticket and transaction actions.
		/// </summary>
		TransactionActionView[] GetProductOperationActions(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
	}
}
