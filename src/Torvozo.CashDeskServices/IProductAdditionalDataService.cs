/*
 * Declares the extra data attached to a product operation: package contents, mandatory,
 * recommended and optional additional products, per-product attributes, a unit price variation,
 * the medium, operation type attributes, and sale attributes shared by several operations. Most
 * groups pair a getter that lists choices or types with Validate, Set, Add or Remove calls that
 * take the caller's choice and return a ValidationView. StartProductAttributesEdition and
 * StopProductAttributesEdition take the same arguments, including an AttributeEditionModeEnum.
 */
namespace Torvozo.CashDeskServices {
    using Torvozo.Services;

    /// <summary>
    /// Members after the package pair are indented with tabs rather than spaces.
    /// </summary>
    public interface IProductAdditionalDataService {

        /// <summary>
        /// GetPackageProducts, GetMandatoryAdditionalProducts, GetRecommendedAdditionalProducts and
        /// GetOptionalAdditionalProducts share one parameter list ending in the
        /// withPricesInitialization flag, and each returns a ProductOperationView array.
        /// </summary>
        Torvozo.CashDeskServices.ProductOperationView[] GetPackageProducts(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, bool withPricesInitialization);
        /// <summary>
        /// Takes the caller's chosen package operations as an array, checked against the parent
        /// product operation.
        /// </summary>
        Torvozo.Services.ValidationView ValidatePackageProducts(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.ProductOperationView[] packageProductOperations);

		/// <summary>
		/// The mandatory, recommended and optional lists come from three separate calls, but
		/// ValidateAdditionalProducts below checks the chosen ones in a single call.
		/// </summary>
		Torvozo.CashDeskServices.ProductOperationView[] GetMandatoryAdditionalProducts(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, bool withPricesInitialization);
		Torvozo.CashDeskServices.ProductOperationView[] GetRecommendedAdditionalProducts(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, bool withPricesInitialization);
		Torvozo.CashDeskServices.ProductOperationView[] GetOptionalAdditionalProducts(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, bool withPricesInitialization);
		/// <summary>
		/// One validator covers all three kinds of additional product, taking the caller's combined
		/// selection as an array.
		/// </summary>
		Torvozo.Services.ValidationView ValidateAdditionalProducts(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.ProductOperationView[] additionalProductOperations);
        
		/// <summary>
		/// Types are listed once per product operation with no productIndex, while the value
		/// members below take a productIndex to select one product within the operation.
		/// </summary>
		Torvozo.Services.AttributeTypeView[] GetProductAttributeTypes(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation);
		Torvozo.Services.AttributeTypeView GetProductAttributeType(Torvozo.CashDeskServices.LoginView login, string attributeTypeId);
		/// <summary>
		/// ValidateProductAttribute and AddProductAttribute take the same arguments, including
		/// productIndex, so a value can be checked before it is added.
		/// </summary>
		Torvozo.Services.ValidationView ValidateProductAttribute(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, int productIndex, Torvozo.Services.AttributeView attribute);
		Torvozo.Services.ValidationView AddProductAttribute(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, int productIndex, Torvozo.Services.AttributeView attribute);
		Torvozo.Services.ValidationView RemoveProductAttribute(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, int productIndex, Torvozo.Services.AttributeView attribute);
		/// <summary>
		/// Returns the values currently held for the product at productIndex. The signature sets no
		/// range for the index.
		/// </summary>
		Torvozo.Services.AttributeView[] GetProductAttributes(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, int productIndex);

		/// <summary>
		/// The variation is described by a NumericAttributeTypeView and is then set and read back
		/// as an ordinary AttributeView.
		/// </summary>
		Torvozo.Services.NumericAttributeTypeView GetProductUnitPriceVariationType(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation);
		Torvozo.Services.ValidationView SetProductUnitPriceVariation(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.Services.AttributeView unitPriceVariation);
		Torvozo.Services.AttributeView GetProductUnitPriceVariation(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation);
        
        /// <summary>
        /// Returns the media choices as a ListAttributeTypeView, the same return type as
        /// GetReadingMedia.
        /// </summary>
        Torvozo.Services.ListAttributeTypeView GetProductMedia(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation);

        /// <summary>
        /// Takes a medium as an argument, so the mandatory additional products for a medium can be
        /// requested without calling SetProductMedium first. Unlike the other product getters, it
        /// takes no withPricesInitialization flag.
        /// </summary>
        Torvozo.CashDeskServices.ProductOperationView[] GetProductMediumMandatoryAdditionalProducts(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.Services.AttributeView medium);
        Torvozo.Services.ValidationView SetProductMedium(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.Services.AttributeView medium);
        /// <summary>
        /// Reads back the medium as an AttributeView, the same type SetProductMedium takes.
        /// </summary>
        Torvozo.Services.AttributeView GetProductMedium(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation);

		/// <summary>
		/// Operation type attributes have only a type lister and an Add call, with no Validate,
		/// Remove or value getter.
		/// </summary>
		Torvozo.Services.AttributeTypeView[] GetProductOperationTypeAttributeTypes(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation);
		Torvozo.Services.ValidationView AddProductOperationTypeAttribute(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.Services.AttributeView attribute);

		/// <summary>
		/// Start and Stop take the same arguments, so the mode passed to Stop can be the one the
		/// edit started with.
		/// </summary>
		Torvozo.Services.ValidationView StartProductAttributesEdition(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.AttributeEditionModeEnum mode);
		Torvozo.Services.ValidationView StopProductAttributesEdition(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView productOperation, Torvozo.CashDeskServices.AttributeEditionModeEnum mode);
		/// <summary>
		/// Sale attributes work on an array of product operations at once, so one attribute applies
		/// across all of them.
		/// </summary>
		Torvozo.Services.AttributeTypeView[] GetSaleAttributeTypes(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView[] productOperations);
		Torvozo.Services.ValidationView SetSaleAttribute(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView[] productOperations, Torvozo.Services.AttributeView attribute);
		/// <summary>
		/// Takes the same arguments as SetSaleAttribute. Only the name distinguishes setting from
		/// resetting.
		/// </summary>
		Torvozo.Services.ValidationView ResetSaleAttribute(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ProductOperationView[] productOperations, Torvozo.Services.AttributeView attribute);
    }
}
