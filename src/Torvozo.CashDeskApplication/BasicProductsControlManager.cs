/*
 * Builds and maintains the list of add-on products shown next to a main product operation,
 * together with three formatted totals: the main product's amount, the add-ons' amount, and their
 * sum. The constructor clones each first-level add-on and, when a second level is shown, the
 * second-level products linked to it. It records their original types and values and builds one
 * display row per product. Checkbox toggles, the edit dialog, typed digits and action pad buttons
 * all end in SetFirstLevelProductProperties or SetSecondLevelProductProperties. These adjust the
 * running amounts step by step, rebuild the affected rows, raise a value-changed event and refresh
 * the list and totals. Per-product modification rights are fetched from the services the first
 * time a product needs them and are then cached.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;

using TorvoZo.Drawing;
using TorvoZo.Windows.Forms;

using Torvozo.Application;

using Torvozo.CashDeskPresentationLayer;

using Torvozo.CashDeskServices;

using Torvozo.Helpers;

using Torvozo.Internationalization;

using Torvozo.PresentationLayer;

using Torvozo.Services;

using System.Reflection;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// A subclass must override ShowAdditionalProductWindowManager, because EditAdditionalProduct
    /// reads DialogResult and the chosen values from the object that method returns. All state is
    /// kept in id-keyed dictionaries that share the same product ids.
    /// </summary>
    internal abstract class BasicProductsControlManager : Torvozo.CashDeskPresentationLayer.AdditionalProductsControlManager
    {
        #region enums
        /// <summary>
        /// Records which input dictionary a product came from. Mandatory rows are built as not
        /// modifiable (CreateAdditionalProduct passes !isMandatory). Optional products start at
        /// quantity 0. A first-level mandatory amount goes to _mandatoryAmount, and the other
        /// amounts go to _additionalAmount.
        /// </summary>
        private enum ProductTypeEnum
        {
            Mandatory,
            Recommended,
            Optional,
        }


        /// <summary>
        /// Selects the quantity column that digits and pad keys edit directly and that gets the
        /// highlight colour: First in one-level mode, Second when the second level is displayed.
        /// </summary>
        private enum DirectColumnModificationEnum
        {
            First,
            Second,
        }
        #endregion        
        #region attributes

        /// <summary>
        /// Set from displaySecondLevel in the constructor. In one-level mode the second-level
        /// dictionaries are ignored and direct typing always edits a product's Quantity.
        /// </summary>
        private bool _isOneLevelOnly = true;

        /// <summary>
        /// Captured right after the action pad is computed, and handed out unchanged by
        /// GetActionPadStartPanel.
        /// </summary>
        private System.Windows.Forms.Control _actionPadStartPanel;
        private WindowManager _windowManagerOwner;
        private Context _currentContext;

        /// <summary>
        /// Its Quantity sign sets the allowed direction and the one-level min/max, its CurrencyId
        /// chooses the currency used for the totals, and a Credit Type flips the sign of the
        /// displayed totals.
        /// </summary>
        private ProductOperationView _mainProductOperation;
        /// <summary>
        /// When true, SetFirstLevelProductProperties never asks the service for a catalog unit
        /// price, and UpdateDisplayedDataFromExtendedProductOperations is allowed to replace the
        /// totals.
        /// </summary>
        private bool _useExtendedProductOperationAdding;
        private DirectColumnModificationEnum _directColumn;

        /// <summary>
        /// The set last passed to UpdateMandatoryOptionalProducts. Its rows sit at the top of the
        /// list and their Amount values are counted in _mandatoryAmount.
        /// </summary>
        private BindingList<ProductOperationView> _mandatoryOptionalProducts;

        /// <summary>
        /// Original type per product id, for both levels. Ids are the keys, so a product id that
        /// appears twice keeps the type from its last initialization.
        /// </summary>
        private Dictionary<string, ProductTypeEnum> _initialProductTypes;
        /// <summary>
        /// The uncloned operations exactly as received. CheckAdditionalProduct reads quantities and
        /// prices from here to restore a product when its row is re-checked.
        /// </summary>
        private Dictionary<string, ProductOperationView> _initialProductOperations;

        /// <summary>
        /// Holds only second-level ids, so ContainsKey on this map is how the code tells a
        /// second-level product from a first-level one.
        /// </summary>
        private Dictionary<string, string> _linkedIdToMainId;
        /// <summary>
        /// Holds a key for every first-level product, with an empty list when it has no linked
        /// products. Its keys are therefore the complete set of first-level ids.
        /// </summary>
        private Dictionary<string, List<string>> _mainIdToLinkedIds;

        /// <summary>
        /// Working clones that all edits change in place; the objects passed to the constructor are
        /// never written.
        /// </summary>
        private Dictionary<string, ProductOperationView> _productOperations;
        /// <summary>
        /// Id to the current display row. A change never edits a row; it replaces it with a newly
        /// created AdditionalProduct.
        /// </summary>
        private Dictionary<string, AdditionalProduct> _displayedOperations;
        /// <summary>
        /// The ordered list exposed as AdditionalProducts. Its order is fixed at initialization:
        /// each first-level row is followed by its mandatory, recommended and optional second-level
        /// rows.
        /// </summary>
        private BindingList<AdditionalProduct> _displayedOperationsWithSort;

        /// <summary>
        /// The first modifiable row that CreateAdditionalProduct builds. If none is modifiable, the
        /// constructor falls back to the first row in the list.
        /// </summary>
        private AdditionalProduct _defaultAdditionalProductToSelect;

        /// <summary>
        /// These three flags are filled lazily by InitializeProductRestrictions. A missing key
        /// means the rights for that product have not been fetched yet.
        /// </summary>
        private Dictionary<string, bool> _firstQuantityModificationAllowed;
        private Dictionary<string, bool> _secondQuantityModificationAllowed;
        private Dictionary<string, bool> _unitPriceModificationAllowed;

        /// <summary>
        /// Second quantity bounds per product, clamped to 0..9999 when stored. The value may be
        /// null when the right is denied or the service returns no filter.
        /// </summary>
        private Dictionary<string, NumericAttributeTypeView> _secondQuantityFilters;
        /// <summary>
        /// Unit price variation type per product; null when the right is denied or none exists.
        /// </summary>
        private Dictionary<string, NumericAttributeTypeView> _unitPriceVariations;

        /// <summary>
        /// Cache of currency lookups by currency id, so each currency is fetched at most once; a
        /// null lookup result is cached as well.
        /// </summary>
        private Dictionary<string, CurrencyView> _currencies;

        /// <summary>
        /// _mandatoryAmount holds the first-level mandatory amounts plus the Amount of each row
        /// from UpdateMandatoryOptionalProducts. _additionalAmount holds the first-level
        /// recommended and optional amounts plus every second-level amount.
        /// </summary>
        private decimal _mandatoryAmount;
        private decimal _additionalAmount;

        /// <summary>
        /// _amountWithout mirrors the main product's Amount; _amountWith is the sum of it and both
        /// add-on amounts, set in UpdateAmounts.
        /// </summary>
        private decimal _amountWithout;
        private decimal _amountWith;

        /// <summary>
        /// Passed to HelperClass.HandleCharForNumbers for each typed digit. It is set after a
        /// successful digit update and cleared on selection change, checkbox, edit dialog or any
        /// non-numeric pad action.
        /// </summary>
        private bool _withConcat;

        /// <summary>
        /// Set only by UpdateDisplayedDataFromExtendedProductOperations. The two
        /// Set*ProductProperties methods clear it before raising OnValueChanged and skip their own
        /// refresh if a handler set it again.
        /// </summary>
        private bool _isDisplayedDataUpdatedFromExtendedProductOperations;

        /// <summary>
        /// Colour the highlighted quantity cell had before it turned MelonYellow; it is restored
        /// when the selection moves away.
        /// </summary>
        private Color _previousColor;

        /// <summary>
        /// One font instance shared by every cell of every row; released in Dispose.
        /// </summary>
        private Font _commonFont = new Font("Tahoma", 10F, FontStyle.Bold);


        /// <summary>
        /// The six CustomText fields are created on first access from the base texts. UpdateAmounts
        /// then rewrites Text on the three value texts.
        /// </summary>
        private CustomText _labelAmountWithoutCT;
        private CustomText _valueAmountWithoutCT;

        private CustomText _labelAdditionalProductsAmountCT;
        private CustomText _valueAdditionalProductsAmountCT;

        private CustomText _labelAmountWithCT;
        private CustomText _valueAmountWithCT;

        /// <summary>
        /// Stays null unless the ActionPad application right is granted.
        /// </summary>
        private ActionPad _additionalProductsPad;

        #endregion

        /// <summary>
        /// Stores the context, reads the display rights, picks the one- or two-level mode, builds
        /// all rows and totals, selects a default row and, if allowed, wires up the action pad.
        /// Initialization only happens when mainProductOperation is non-null.
        /// </summary>
        protected BasicProductsControlManager(
            WindowManager windowManagerOwner,
            Context context,
            ProductOperationView mainProductOperation,
            bool useExtendedProductOperationAdding,
            Dictionary<string, ProductOperationView> mandatoryFL,
            Dictionary<string, ProductOperationView> recommendedFL,
            Dictionary<string, ProductOperationView> optionalFL,
            Dictionary<ProductOperationView, ProductOperationView[]> mandatorySL,
            Dictionary<ProductOperationView, ProductOperationView[]> recommendedSL,
            Dictionary<ProductOperationView, ProductOperationView[]> optionalSL,
            bool displaySecondLevel
            )
        {
            _windowManagerOwner = windowManagerOwner;
            _currentContext = context;
            _mainProductOperation = mainProductOperation;
            _useExtendedProductOperationAdding = useExtendedProductOperationAdding;

            // A null product asks for the general first-quantity right, which decides whether the
            // first quantity is shown. A null answer hides it here, whereas the touch screen check
            // below treats null as granted.
            ValidationView validationView = ProductOperationServiceManager.MyInstance.GetProductRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction,
                null, ProductFunctionEnum.FirstQuantity);
            DisplayFirstQuantity = validationView != null && validationView.Value;

            if (!displaySecondLevel)
            {
                _isOneLevelOnly = true;
                _directColumn = DirectColumnModificationEnum.First;
            }
            else
            {
                _isOneLevelOnly = false;
                _directColumn = DirectColumnModificationEnum.Second;
            }

            ValidationView touchScreenView = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            UseTouchScreenExtension = touchScreenView == null || touchScreenView.Value;

            // Only one-level mode lets the action buttons change the first quantity directly. In
            // two-level mode the direct column is the second quantity, so that flag is left out.
            if (_isOneLevelOnly)
            {
                EnabledActions = EnabledActions4AdditionalProductsControlEnum.AllowModifyProductByMandatoryCheckbox
                    | EnabledActions4AdditionalProductsControlEnum.AllowDirectModifyFirstQuantityByActionButtons;
            }
            else
            {
                EnabledActions = EnabledActions4AdditionalProductsControlEnum.AllowModifyProductByMandatoryCheckbox;
            }

            _initialProductTypes = new Dictionary<string, ProductTypeEnum>();
            _initialProductOperations = new Dictionary<string, ProductOperationView>();

            _linkedIdToMainId = new Dictionary<string, string>();
            _mainIdToLinkedIds = new Dictionary<string, List<string>>();

            _productOperations = new Dictionary<string, ProductOperationView>();
            _displayedOperations = new Dictionary<string, AdditionalProduct>();

            _displayedOperations = new Dictionary<string, AdditionalProduct>();
            _displayedOperationsWithSort = new BindingList<AdditionalProduct>();

            _currencies = new Dictionary<string, CurrencyView>();

            _firstQuantityModificationAllowed = new Dictionary<string, bool>();
            _secondQuantityModificationAllowed = new Dictionary<string, bool>();
            _unitPriceModificationAllowed = new Dictionary<string, bool>();

            _secondQuantityFilters = new Dictionary<string, NumericAttributeTypeView>();
            _unitPriceVariations = new Dictionary<string, NumericAttributeTypeView>();

            // Example: UnitPrice 15.00 and Quantity 2 give Amount 30.00, which is also the
            // starting _amountWithout.
            if (_mainProductOperation != null)
            {
                _mainProductOperation.Amount = _mainProductOperation.UnitPrice * _mainProductOperation.Quantity;
                _amountWithout = _mainProductOperation.Amount;
            }

            _additionalAmount = 0;
            _mandatoryAmount = 0;

            if (_mainProductOperation != null)
            {
                // The three calls run in this order, so mandatory rows come first, then
                // recommended rows, then optional rows, each followed by its linked second-level
                // rows.
                InitializeOneFirstLevel(ProductTypeEnum.Mandatory, mandatoryFL, mandatorySL, recommendedSL, optionalSL);
                InitializeOneFirstLevel(ProductTypeEnum.Recommended, recommendedFL, mandatorySL, recommendedSL, optionalSL);
                InitializeOneFirstLevel(ProductTypeEnum.Optional, optionalFL, mandatorySL, recommendedSL, optionalSL);

                // CreateAdditionalProduct only picks a default when a row is modifiable, so with
                // all rows mandatory the first row is used instead.
                if ((_defaultAdditionalProductToSelect == null) && (AdditionalProducts != null) && (AdditionalProducts.Count > 0))
                {
                    _defaultAdditionalProductToSelect = AdditionalProducts[0];
                }
            }

            // Rows and totals are built before the selection is assigned, because the
            // SelectedAdditionalProduct setter looks the row up in _displayedOperations to
            // highlight it.
            UpdateDisplayedData();
            SelectedAdditionalProduct = _defaultAdditionalProductToSelect;

            ValidationView applicationActionPadValidationView 
                = ApplicationServiceManager.MyInstance.GetApplicationRight(ApplicationFunctionEnum.ActionPad);

            if (applicationActionPadValidationView != null && applicationActionPadValidationView.Value)
            {
                _additionalProductsPad = new ActionPad();

                // The pad is computed with the services login when one exists and null otherwise,
                // and it is filled in place in AdditionalProductsPad.
                HelperClass.ComputesActionPad(_currentContext != null && _currentContext.Login != null ? _currentContext.Login.GetServicesLogin() : null,
                                              HelperClass.ActionPadTypeToComputeEnum.SmallSizeActionPadWithNumPad,
                                              null,
                                              0,
                                              AdditionalProductsPad,
                                              false);
                _actionPadStartPanel = AdditionalProductsPad.CurrentPanel;

                AdditionalProductsPad.ButtonClicked += new EventHandler(AdditionalProductsPad_ButtonClicked);
                // Enables or disables the pad buttons for the initial selection; the selection
                // setter repeats this on every later change.
                HelperClass.UpdateActionPadButtonsGeneric(_currentContext.Login, this, AdditionalProductsPad);
            }
        }

        /// <summary>
        /// For each first-level product, records its type and original, creates its empty link
        /// list, stores a clone, adds its amount, creates its row and then, in two-level mode,
        /// initializes its linked products. Null or empty input adds nothing.
        /// </summary>
        private void InitializeOneFirstLevel(ProductTypeEnum firstLevelType,
                                             Dictionary<string, ProductOperationView> firstLevelProducts,
                                             Dictionary<ProductOperationView, ProductOperationView[]> mandatorySL,
                                             Dictionary<ProductOperationView, ProductOperationView[]> recommendedSL,
                                             Dictionary<ProductOperationView, ProductOperationView[]> optionalSL)
        {
            if ((firstLevelProducts != null) && (firstLevelProducts.Count > 0))
            {
                foreach (ProductOperationView productOperation in firstLevelProducts.Values)
                {
                    _initialProductTypes[productOperation.Id] = firstLevelType;
                    _initialProductOperations[productOperation.Id] = productOperation;

                    // This entry is created even when there are no linked products. Without it,
                    // InitializeOneSecondLevel could not append and GetSelectedPossibleProducts
                    // would not see the product.
                    _mainIdToLinkedIds[productOperation.Id] = new List<string>();

                    ProductOperationView productOperationClone = CloneProductOperationView(productOperation);
                    if (firstLevelType == ProductTypeEnum.Optional)
                    {
                        // Optional products start unselected; with quantity 0 their amount and
                        // their row's selected state are zero.
                        productOperationClone.Quantity = 0;
                    }

                    _productOperations[productOperation.Id] = productOperationClone;

                    if (!productOperationClone.NoUnitPrice)
                    {
                        // Example: Quantity 2, QuantityPerMainProduct 3 and UnitPrice 1.50 give
                        // 9.00. An optional product always contributes 0 because its quantity was
                        // just zeroed.
                        decimal amount = productOperationClone.Quantity * productOperationClone.QuantityPerMainProduct * productOperationClone.UnitPrice;

                        if (firstLevelType == ProductTypeEnum.Mandatory)
                        {
                            _mandatoryAmount += amount;
                        }
                        else if (firstLevelType == ProductTypeEnum.Recommended)
                        {
                            _additionalAmount += amount;
                        }
                    }

                    AdditionalProduct additionalProductCreated
                        = CreateAdditionalProduct(productOperationClone, firstLevelType == ProductTypeEnum.Mandatory);

                    if (additionalProductCreated != null)
                    {
                        _displayedOperations[productOperation.Id] = additionalProductCreated;
                        _displayedOperationsWithSort.Add(additionalProductCreated);

                        if (!_isOneLevelOnly)
                        {
                            // The second-level dictionaries are looked up with the original,
                            // uncloned object, not with its id.
                            if ((mandatorySL != null) && (mandatorySL.ContainsKey(productOperation) && (mandatorySL[productOperation] != null) && (mandatorySL[productOperation].Length > 0)))
                            {
                                // The clone's Quantity is passed as the parent's first quantity,
                                // so linked products of an optional parent start with a zero
                                // amount.
                                InitializeOneSecondLevel(ProductTypeEnum.Mandatory, mandatorySL[productOperation], productOperationClone.Id, productOperationClone.Quantity);
                            }

                            if ((recommendedSL != null) && (recommendedSL.ContainsKey(productOperation) && (recommendedSL[productOperation] != null) && (recommendedSL[productOperation].Length > 0)))
                            {
                                InitializeOneSecondLevel(ProductTypeEnum.Recommended, recommendedSL[productOperation], productOperationClone.Id, productOperationClone.Quantity);
                            }

                            if ((optionalSL != null) && (optionalSL.ContainsKey(productOperation) && (optionalSL[productOperation] != null) && (optionalSL[productOperation].Length > 0)))
                            {
                                InitializeOneSecondLevel(ProductTypeEnum.Optional, optionalSL[productOperation], productOperationClone.Id, productOperationClone.Quantity);
                            }

                        }
                    }
                }
            }
        }

        /// <summary>
        /// Links each product to firstLevelId, records its type and original, stores a clone and
        /// adds its amount to _additionalAmount whatever its type. It needs
        /// _mainIdToLinkedIds[firstLevelId] and _productOperations[firstLevelId], which
        /// InitializeOneFirstLevel has already created.
        /// </summary>
        private void InitializeOneSecondLevel(ProductTypeEnum secondLevelType, ProductOperationView[] secondLevelProducts, string firstLevelId, int mainFirstQuantity)
        {
            if ((secondLevelProducts != null) && (secondLevelProducts.Length > 0))
            {
                foreach (ProductOperationView productOperation in secondLevelProducts)
                {
                    _initialProductTypes[productOperation.Id] = secondLevelType;
                    _initialProductOperations[productOperation.Id] = productOperation;
                    
                    _linkedIdToMainId[productOperation.Id] = firstLevelId;
                    _mainIdToLinkedIds[firstLevelId].Add(productOperation.Id);

                    ProductOperationView productOperationClone = CloneProductOperationView(productOperation);
                    if (secondLevelType == ProductTypeEnum.Optional)
                    {
                        productOperationClone.Quantity = 0;
                    }
                    else
                    {
                        // A non-optional linked product starts at the parent's
                        // QuantityPerMainProduct, so it follows how many units the parent has per
                        // main product.
                        productOperationClone.Quantity = _productOperations[firstLevelId].QuantityPerMainProduct;
                    }

                    _productOperations[productOperation.Id] = productOperationClone;

                    if (!productOperationClone.NoUnitPrice)
                    {
                        // Example: parent Quantity 2 and parent QuantityPerMainProduct 3 give the
                        // linked Quantity 3. With QuantityPerMainProduct 1 and UnitPrice 0.50, the
                        // amount is 2 × 3 × 1 × 0.50 = 3.00.
                        decimal amount = mainFirstQuantity * productOperationClone.Quantity * productOperationClone.QuantityPerMainProduct * productOperationClone.UnitPrice;

                        _additionalAmount += amount;
                    }

                    AdditionalProduct additionalProductCreated
                        = CreateAdditionalProduct(productOperationClone, secondLevelType == ProductTypeEnum.Mandatory);

                    if (additionalProductCreated != null)
                    {
                        _displayedOperations[productOperation.Id] = additionalProductCreated;
                        _displayedOperationsWithSort.Add(additionalProductCreated);
                    }
                }
            }
        }

        #region public methods
        /// <summary>
        /// Returns each non-mandatory first-level clone with a non-zero effective quantity, mapped
        /// to its linked clones with non-zero effective quantity. It returns null when nothing is
        /// selected or when a selected product's sign opposes the main product's quantity.
        /// </summary>
        public Dictionary<ProductOperationView, List<ProductOperationView>> GetSelectedPossibleProducts()
        {
            // Stays true unless a sign mismatch is found; false then forces a null result after
            // the loop stops.
            bool errorOnDirections = true;

            Dictionary<ProductOperationView, List<ProductOperationView>> operations = new Dictionary<ProductOperationView,List<ProductOperationView>>();

            foreach (string mainId in _mainIdToLinkedIds.Keys)
            {
                if (_initialProductTypes[mainId] != ProductTypeEnum.Mandatory)
                {
                    ProductOperationView mainProduct = _productOperations[mainId];
                    // Effective quantity is Quantity × QuantityPerMainProduct; a product where
                    // either factor is 0 is left out.
                    if (mainProduct.Quantity * mainProduct.QuantityPerMainProduct != 0)
                    {
                        // Example: main Quantity 2 and product Quantity -1 stop the scan. A main
                        // Quantity of 0 never counts as a mismatch.
                        if ((_mainProductOperation.Quantity > 0 && mainProduct.Quantity < 0) || (_mainProductOperation.Quantity < 0 && mainProduct.Quantity > 0))
                        {
                            errorOnDirections = false;
                            break;
                        }

                        // A product without linked ids maps to null. One whose linked products are
                        // all zero maps to an empty list.
                        operations[mainProduct] = null;

                        if ((_mainIdToLinkedIds[mainId] != null) && (_mainIdToLinkedIds[mainId].Count > 0))
                        {
                            operations[mainProduct] = new List<ProductOperationView>();

                            foreach (string linkedId in _mainIdToLinkedIds[mainId])
                            {
                                ProductOperationView linkedProduct = _productOperations[linkedId];
                                if (linkedProduct.Quantity * linkedProduct.QuantityPerMainProduct != 0)
                                {
                                    operations[mainProduct].Add(linkedProduct);                                    
                                }                                
                            }                                 
                        }                        
                    }
                }
            }

            if (!errorOnDirections || operations.Count == 0)
            {
                operations = null;
            }

            return operations;
        }

        /// <summary>
        /// For callers that changed the main product's price or quantity: only the totals are
        /// recomputed, and the rows are left as they are.
        /// </summary>
        public void UpdateMainProductOperationPrice()
        {
            _mainProductOperation.Amount = _mainProductOperation.UnitPrice * _mainProductOperation.Quantity;
            UpdateAmounts();
        }

        /// <summary>
        /// Replaces the extra, non-modifiable rows shown at the top of the list with a new set. The
        /// old rows are removed along with their amounts, and the new ones are inserted along with
        /// theirs. Calling it again with the same list instance, or with both old and new empty,
        /// does nothing.
        /// </summary>
        public void UpdateMandatoryOptionalProducts(BindingList<ProductOperationView> products)
        {
            if (((products == null || products.Count == 0) && (_mandatoryOptionalProducts == null || _mandatoryOptionalProducts.Count == 0))
                || products == _mandatoryOptionalProducts)
            {
                return;
            }

            // Works on a copy so that AdditionalProducts can still be read by index while the old
            // rows are being removed.
            BindingList<AdditionalProduct> productsClone = new BindingList<AdditionalProduct>();

            if (AdditionalProducts != null && AdditionalProducts.Count > 0)
            {
                foreach (AdditionalProduct operation in AdditionalProducts)
                {
                    productsClone.Add(operation);
                }
            }

            if (_mandatoryOptionalProducts != null && _mandatoryOptionalProducts.Count > 0)
            {
                // Relies on the previous rows being the first entries of AdditionalProducts, which
                // is where the insertion below puts them.
                for (int i = 0; i < _mandatoryOptionalProducts.Count; i++)
                {
                    AdditionalProduct operation = AdditionalProducts[i];
                    if (operation != null)
                    {
                        _displayedOperations.Remove(operation.Identifier);
                        productsClone.Remove(operation);

                        // Subtracts the Amount stored on the previous list's operation; it is not
                        // recomputed from quantity and price.
                        _mandatoryAmount -= _mandatoryOptionalProducts[i].Amount;
                    }
                }
            }

            _mandatoryOptionalProducts = products;
            if (_mandatoryOptionalProducts != null && _mandatoryOptionalProducts.Count > 0)
            {
                foreach (ProductOperationView productOperation in _mandatoryOptionalProducts)
                {
                    // Created with isMandatory true, so these rows are not modifiable. They are
                    // not added to _productOperations or _initialProductTypes.
                    AdditionalProduct createdAdditionalProduct = CreateAdditionalProduct(productOperation, true);

                    if (createdAdditionalProduct != null)
                    {
                        _displayedOperations[createdAdditionalProduct.Identifier] = createdAdditionalProduct;
                        // Each insert goes to index 0, so the new rows end up at the top in the
                        // reverse of the given order.
                        productsClone.Insert(0, createdAdditionalProduct);
                    
                        _mandatoryAmount += productOperation.Amount;
                    }
                }
            }

            _displayedOperationsWithSort = productsClone;
            UpdateDisplayedData();
        }

        /// <summary>
        /// Recomputes all three totals from the given extended operations instead of adjusting them
        /// step by step. It is ignored when the input is empty or when extended adding is off.
        /// Products missing from the input contribute nothing, because the totals are replaced
        /// rather than adjusted.
        /// </summary>
        public void UpdateDisplayedDataFromExtendedProductOperations(ExtendedProductOperationView[] extendedProductOperations)
        {
            if (extendedProductOperations == null || extendedProductOperations.Length == 0 || !_useExtendedProductOperationAdding)
            {
                return;
            }

            decimal mandatoryAmount = 0;
            decimal additionalAmount = 0;
            decimal amountWithout = 0;

            foreach (ExtendedProductOperationView extendedProductOperation in extendedProductOperations)
            {
                if (extendedProductOperation != null && extendedProductOperation.ProductOperation != null
                    && !string.IsNullOrEmpty(extendedProductOperation.ProductOperation.Id))
                {
                    string extendedProductOperationWithoutExtensionId = extendedProductOperation.ProductOperation.Id;

                    // The main product is recognised by reference, not by id, and only supplies
                    // the "without" amount.
                    if (extendedProductOperation.ProductOperation == _mainProductOperation)
                    {
                        amountWithout = _mainProductOperation.Amount;
                        continue;
                    }

                    // Only ids that already have a row are used; operations for unknown ids are
                    // skipped.
                    if (_displayedOperations.ContainsKey(extendedProductOperationWithoutExtensionId))
                    {
                        // The row is rebuilt from the supplied operation, so its quantities and
                        // prices are the ones shown. The working clone in _productOperations is
                        // not updated.
                        AdditionalProduct additionalProductCreated = CreateAdditionalProduct(extendedProductOperation.ProductOperation,
                            _initialProductTypes[extendedProductOperationWithoutExtensionId] == ProductTypeEnum.Mandatory);

                        if (additionalProductCreated != null)
                        {
                            _displayedOperations[additionalProductCreated.Identifier] = additionalProductCreated;

                            if (!extendedProductOperation.ProductOperation.NoUnitPrice)
                            {
                                decimal amount = extendedProductOperation.ProductOperation.Quantity
                                    * extendedProductOperation.ProductOperation.QuantityPerMainProduct
                                    * extendedProductOperation.ProductOperation.UnitPrice;

                                if (_linkedIdToMainId.ContainsKey(extendedProductOperationWithoutExtensionId))
                                {
                                    // For a second-level product the amount is multiplied by the
                                    // parent's current first quantity, as at initialization.
                                    // Example: 3 × 1 × 0.50 with a parent Quantity of 2 gives
                                    // 3.00.
                                    amount *= _productOperations[_linkedIdToMainId[extendedProductOperationWithoutExtensionId]].Quantity;
                                }

                                if (_initialProductTypes[extendedProductOperationWithoutExtensionId] == ProductTypeEnum.Mandatory)
                                {
                                    mandatoryAmount += amount;
                                }
                                else
                                {
                                    additionalAmount += amount;
                                }
                            }  
                        }
                    }
                }
            }

            _mandatoryAmount = mandatoryAmount;
            _additionalAmount = additionalAmount;
            _amountWithout = amountWithout;

            // Tells a Set*ProductProperties method that raised OnValueChanged that the refresh has
            // already been done here.
            _isDisplayedDataUpdatedFromExtendedProductOperations = true;
            UpdateDisplayedData();
        }

        #endregion

        /// <summary>
        /// The ordered, bindable row list; the same instance is returned until the list is rebuilt.
        /// </summary>
        public override BindingList<AdditionalProduct> AdditionalProducts
        {
            get
            {
                return _displayedOperationsWithSort;
            }
        }

        /// <summary>
        /// The getter delegates to the base class. The setter clears the highlight on the old row,
        /// stores the new value, clears _withConcat, highlights the direct-edit cell of the new row
        /// if it may be edited directly, and refreshes the pad buttons.
        /// </summary>
        public override AdditionalProduct SelectedAdditionalProduct
        {
            get
            {
                return base.SelectedAdditionalProduct;
            }

            set
            {
                // The getter still returns the old selection here because
                // base.SelectedAdditionalProduct has not been assigned yet.
                if (SelectedAdditionalProduct != null && SelectedAdditionalProduct.AllowModify)
                {
                    if (_directColumn == DirectColumnModificationEnum.First)
                    {
                        _displayedOperations[SelectedAdditionalProduct.Identifier].FirstQuantity.Color = _previousColor;
                    }
                    else
                    {
                        _displayedOperations[SelectedAdditionalProduct.Identifier].SecondQuantity.Color = _previousColor;
                    }
                }

                base.SelectedAdditionalProduct = value;
                _withConcat = false;

                // May trigger the lazy rights lookup for the newly selected product.
                if (IsSelectedProductAllowsDirectQuantityModification())
                {
                    if (_directColumn == DirectColumnModificationEnum.First)
                    {
                        _previousColor = _displayedOperations[SelectedAdditionalProduct.Identifier].FirstQuantity.Color;
                        // The original colour is saved first so the next selection change can
                        // restore it.
                        _displayedOperations[SelectedAdditionalProduct.Identifier].FirstQuantity.Color = Colors.MelonYellow;
                    }
                    else
                    {
                        _previousColor = _displayedOperations[SelectedAdditionalProduct.Identifier].SecondQuantity.Color;
                        _displayedOperations[SelectedAdditionalProduct.Identifier].SecondQuantity.Color = Colors.MelonYellow;
                    }
                }

                HelperClass.UpdateActionPadButtonsGeneric((_currentContext != null ? _currentContext.Login : null), this, AdditionalProductsPad);
            }
        }

        /// <summary>
        /// Created once from the base text's font, text and colour; later reads return this same
        /// instance.
        /// </summary>
        public override CustomText LabelAmountWithout
        {
            get
            {
                if (_labelAmountWithoutCT == null)
                {
                    _labelAmountWithoutCT = new CustomText(base.LabelAmountWithout.Font, base.LabelAmountWithout.Text, base.LabelAmountWithout.Color);
                }

                return _labelAmountWithoutCT;
            }
        }

        /// <summary>
        /// UpdateAmounts writes the formatted main amount into Text on this instance.
        /// </summary>
        public override CustomText ValueAmountWithout
        {
            get
            {
                if (_valueAmountWithoutCT == null)
                {
                    _valueAmountWithoutCT = new CustomText(base.ValueAmountWithout.Font, base.ValueAmountWithout.Text, base.ValueAmountWithout.Color);
                }

                return _valueAmountWithoutCT;
            }
        }

        public override CustomText LabelAdditionalProductsAmount
        {
            get
            {
                if (_labelAdditionalProductsAmountCT == null)
                {
                    _labelAdditionalProductsAmountCT = new CustomText(base.LabelAdditionalProductsAmount.Font, base.LabelAdditionalProductsAmount.Text, base.LabelAdditionalProductsAmount.Color);
                }

                return _labelAdditionalProductsAmountCT;
            }
        }

        /// <summary>
        /// UpdateAmounts writes the formatted sum of the mandatory and additional amounts into Text
        /// on this instance.
        /// </summary>
        public override CustomText ValueAdditionalProductsAmount
        {
            get
            {
                if (_valueAdditionalProductsAmountCT == null)
                {
                    _valueAdditionalProductsAmountCT = new CustomText(base.ValueAdditionalProductsAmount.Font, base.ValueAdditionalProductsAmount.Text, base.ValueAdditionalProductsAmount.Color);
                }

                return _valueAdditionalProductsAmountCT;
            }
        }

        public override CustomText LabelAmountWith
        {
            get
            {
                if (_labelAmountWithCT == null)
                {
                    _labelAmountWithCT = new CustomText(base.LabelAmountWith.Font, base.LabelAmountWith.Text, base.LabelAmountWith.Color);
                }

                return _labelAmountWithCT;
            }
        }

        /// <summary>
        /// UpdateAmounts writes the formatted grand total into Text on this instance.
        /// </summary>
        public override CustomText ValueAmountWith
        {
            get
            {
                if (_valueAmountWithCT == null)
                {
                    _valueAmountWithCT = new CustomText(base.ValueAmountWith.Font, base.ValueAmountWith.Text, base.ValueAmountWith.Color);
                }

                return _valueAmountWithCT;
            }
        }

        /// <summary>
        /// Null when the ActionPad right was not granted in the constructor.
        /// </summary>
        public override ActionPad AdditionalProductsPad
        {
            get
            {
                return _additionalProductsPad;
            }
        }

        #region methods
        /// <summary>
        /// Toggles a row. A checked row drops to first quantity 0, and an unchecked row gets its
        /// quantity back. The second quantity and unit price are reset to their original values in
        /// both cases. Ids that are empty, unknown or not modifiable are ignored.
        /// </summary>
        public override void CheckAdditionalProduct(string id)
        {
            _withConcat = false;

            if (!IsAdditionalProductUpdatable(id))
            {
                return;
            }
            
            if (!_linkedIdToMainId.ContainsKey(id))
            {
                // Example: original values Quantity 2, QuantityPerMainProduct 1 and UnitPrice 3.00
                // on an unchecked row restore exactly 2, 1 and 3.00.
                int newFirstQuantity = _displayedOperations[id].Checked ? 0 : _initialProductOperations[id].Quantity;
                int newSecondQuantity = _initialProductOperations[id].QuantityPerMainProduct;
                decimal newUnitPrice = _initialProductOperations[id].UnitPrice;

                SetFirstLevelProductProperties(id, newFirstQuantity, newSecondQuantity, newUnitPrice);
                return;
            }

            // An unchecked second-level row gets the parent's current QuantityPerMainProduct, not
            // its own original quantity, so it follows any edits made to the parent.
            int newFirstQuantitySecondLevel = _displayedOperations[id].Checked ? 0 : _productOperations[_linkedIdToMainId[id]].QuantityPerMainProduct;
            int newSecondQuantitySecondLevel = _initialProductOperations[id].QuantityPerMainProduct;
            decimal newUnitPriceSecondLevel = _initialProductOperations[id].UnitPrice;

            SetSecondLevelProductProperties(id, newFirstQuantitySecondLevel, newSecondQuantitySecondLevel, newUnitPriceSecondLevel);
        }

        

        /// <summary>
        /// Builds the allowed ranges and enabled fields for the edit dialog, shows it through
        /// ShowAdditionalProductWindowManager, and applies the result if OK was chosen and
        /// something changed. Any change of unit price has to pass two service checks before any
        /// value is applied.
        /// </summary>
        public override void EditAdditionalProduct(string id)
        {
            _withConcat = false;

            if (!IsAdditionalProductUpdatable(id) || !_productOperations.ContainsKey(id))
            {
                return;
            }

            if (IsProductRestrictionsInitializationNeeded(id))
            {
                InitializeProductRestrictions(id);
            }

            ProductOperationView productOperation = _productOperations[id];
            EnabledActions4AdditionalProductWindowEnum enabledActions = EnabledActions4AdditionalProductWindowEnum.None;

            // By default min, max and default all equal the current value, so a field without the
            // matching right cannot change.
            int minFirstQuantity = productOperation.Quantity;
            int maxFirstQuantity = productOperation.Quantity;
            int defaultFirstQuantity = productOperation.Quantity;
            if (_firstQuantityModificationAllowed[id])
            {
                // For first-level ids the range runs from min(0, main Quantity) to max(0, main
                // Quantity). Example: main Quantity 3 gives 0..3, and main Quantity -2 gives
                // -2..0.
                if (_mainIdToLinkedIds.ContainsKey(id))
                {
                    minFirstQuantity = System.Math.Min(0, _mainProductOperation.Quantity);
                    maxFirstQuantity = System.Math.Max(0, _mainProductOperation.Quantity);
                    enabledActions |= EnabledActions4AdditionalProductWindowEnum.AllowFirstQuantityModification;
                }
                else
                {
                    minFirstQuantity = 0;
                    // Otherwise the range is 0 up to the parent's QuantityPerMainProduct. The
                    // field is only enabled when that maximum is above 0.
                    maxFirstQuantity = _productOperations[_linkedIdToMainId[id]].QuantityPerMainProduct;
                    if (maxFirstQuantity > 0)
                    {
                        enabledActions |= EnabledActions4AdditionalProductWindowEnum.AllowFirstQuantityModification;
                    }
                }
            }

            int minSecondQuantity = productOperation.QuantityPerMainProduct;
            int maxSecondQuantity = productOperation.QuantityPerMainProduct;
            int defaultSecondQuantity = productOperation.QuantityPerMainProduct;
            if (_secondQuantityModificationAllowed[id])
            {
                // The filter's MinValue is used only when it is above 0 and its MaxValue only when
                // it is below 9999, so the range stays within 0..9999. A null filter gives
                // 0..9999.
                minSecondQuantity = _secondQuantityFilters[id] != null && _secondQuantityFilters[id].MinValue > 0 ? (int)_secondQuantityFilters[id].MinValue : 0;
                maxSecondQuantity = _secondQuantityFilters[id] != null && _secondQuantityFilters[id].MaxValue < 9999 ? (int)_secondQuantityFilters[id].MaxValue : 9999;
                enabledActions |= EnabledActions4AdditionalProductWindowEnum.AllowSecondQuantityModification;
            }
            
            decimal minUnitPrice = productOperation.UnitPrice;
            decimal maxUnitPrice = productOperation.UnitPrice;
            decimal defaultUnitPrice = productOperation.UnitPrice;
            // Decimals are allowed unless the variation type is Integer; a missing variation
            // allows them.
            bool unitPriceDecimalAllowed = _unitPriceVariations[id] != null ? (_unitPriceVariations[id].NumericType != NumericAttributeTypeEnum.Integer) : true;
            if (_unitPriceModificationAllowed[id])
            {
                // _unitPriceModificationAllowed is only true when a variation exists, so in this
                // branch the range comes from its MinValue and MaxValue.
                minUnitPrice = _unitPriceVariations[id] != null ? _unitPriceVariations[id].MinValue : 0;
                maxUnitPrice = _unitPriceVariations[id] != null ? _unitPriceVariations[id].MaxValue : 0;
                enabledActions |= EnabledActions4AdditionalProductWindowEnum.AllowUnitPriceModification;
            }

            string additionalProductHeader = productOperation.StringRepresentation != null ? productOperation.StringRepresentation : String.Empty;

            IAdditionalProductWindowManager additionalProductWindowManager
                = ShowAdditionalProductWindowManager(DisplayFirstQuantity,
                                                     minFirstQuantity, maxFirstQuantity, defaultFirstQuantity,
                                                     minSecondQuantity, maxSecondQuantity, defaultSecondQuantity,
                                                     minUnitPrice, maxUnitPrice, defaultUnitPrice, unitPriceDecimalAllowed,
                                                     additionalProductHeader, enabledActions);

            if (additionalProductWindowManager.DialogResult == System.Windows.Forms.DialogResult.OK)
            {
                // Closing the dialog with OK but no changed value does nothing.
                if (productOperation.Quantity != additionalProductWindowManager.Quantity
                    || productOperation.QuantityPerMainProduct != additionalProductWindowManager.AdditionalProductQuantity
                    || productOperation.UnitPrice != additionalProductWindowManager.UnitPrice)
                {
                    bool allowIntermediateChanges = true;

                    if (productOperation.UnitPrice != additionalProductWindowManager.UnitPrice)
                    {
                        // SetProductUnitPrice receives the working clone while it still holds the
                        // old values. Its message is shown, and a null result counts as success.
                        ValidationView validationView
                            = ProductOperationServiceManager.MyInstance.SetProductUnitPrice(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction,
                                                                                            _productOperations[id]);
                        
                        HelperClass.ShowValidationViewMessage(_windowManagerOwner, validationView);

                        if (validationView == null || validationView.Value)
                        {
                            // Records the chosen price as a unit price variation attribute with a
                            // new Guid id. A failure result (non-null with Value false) blocks the
                            // changes.
                            AttributeView setAttribute = new AttributeView(Guid.NewGuid().ToString(), _unitPriceVariations[id].StringRepresentation,
                                _unitPriceVariations[id].Id, additionalProductWindowManager.UnitPrice, 0);
                            validationView
                                = ProductAdditionalDataServiceManager.MyInstance.SetProductUnitPriceVariation(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction,
                                                                                                              _productOperations[id], setAttribute);

                            HelperClass.ShowValidationViewMessage(_windowManagerOwner, validationView);
                            if (validationView != null && !validationView.Value)
                            {
                                allowIntermediateChanges = false;
                            }   
                        }
                        else
                        {
                            allowIntermediateChanges = false;
                        }
                    }

                    // Quantities and price are applied together, through the method for the
                    // product's level.
                    if (allowIntermediateChanges)
                    {
                        if (!_linkedIdToMainId.ContainsKey(id))
                        {
                            SetFirstLevelProductProperties(id, additionalProductWindowManager.Quantity, additionalProductWindowManager.AdditionalProductQuantity, additionalProductWindowManager.UnitPrice);
                        }
                        else
                        {
                            SetSecondLevelProductProperties(id, additionalProductWindowManager.Quantity, additionalProductWindowManager.AdditionalProductQuantity, additionalProductWindowManager.UnitPrice);
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Handles a typed digit for the selected row's direct-edit column; a minus sign is
        /// excluded. An empty result falls back to the minimum. If the new value is out of range,
        /// the key is applied again with _withConcat false before giving up.
        /// </summary>
        public override void ProcessKeyPress(System.Windows.Forms.KeyPressEventArgs e)
        {
            if (HelperClass.IsOKForNumbers(e.KeyChar) && e.KeyChar != '-')
            {
                if (SelectedAdditionalProduct != null && IsSelectedProductAllowsDirectQuantityModification())
                {
                    string id = SelectedAdditionalProduct.Identifier;

                    // For a first-level row in two-level mode this is QuantityPerMainProduct;
                    // otherwise it is Quantity (see GetDirectQuantityValue).
                    int currentDirectQuantity = GetDirectQuantityValue(id);
                    string sCurrentDirectQuantity = HelperClass.HandleCharForNumbers(e.KeyChar, currentDirectQuantity.ToString(), false, _withConcat, 5, 0);

                    if (string.IsNullOrEmpty(sCurrentDirectQuantity))
                    {
                        sCurrentDirectQuantity = GetMinimumDirectQuantityValue(id).ToString();
                        _withConcat = false;
                    }
                    int newDirectQuantity = int.Parse(sCurrentDirectQuantity);

                    // When the value does not change, nothing is updated and e.Handled is left
                    // unset.
                    if (currentDirectQuantity != newDirectQuantity)
                    {
                        // Only this successful path marks the key as handled and sets _withConcat,
                        // so the next digit is processed in that mode.
                        if (UpdateDirectQuantity(id, newDirectQuantity))
                        {
                            _withConcat = true;
                            e.Handled = true;
                        }
                        else
                        {
                            _withConcat = false;

                            // The second attempt uses _withConcat false. Its result is not
                            // checked, and e.Handled stays unset whether it succeeds or not.
                            sCurrentDirectQuantity = HelperClass.HandleCharForNumbers(e.KeyChar, currentDirectQuantity.ToString(), false, _withConcat, 5, 0);

                            _withConcat = true;

                            if (string.IsNullOrEmpty(sCurrentDirectQuantity))
                            {
                                sCurrentDirectQuantity = GetMinimumDirectQuantityValue(id).ToString();
                            }
                            newDirectQuantity = int.Parse(sCurrentDirectQuantity);

                            UpdateDirectQuantity(id, newDirectQuantity);
                        }
                    }
                }
            }
        }
        

        /// <summary>
        /// The base version returns null. An override must show a dialog limited to the given
        /// ranges and enabled actions, and return an object whose DialogResult, Quantity,
        /// AdditionalProductQuantity and UnitPrice EditAdditionalProduct reads.
        /// </summary>
        protected virtual IAdditionalProductWindowManager ShowAdditionalProductWindowManager(bool displayQuantity,
            int minFirstQuantity, int maxFirstQuantity, int defaultFirstQuantity,
            int minSecondQuantity, int maxSecondQuantity, int defaultSecondQuantity,
            decimal minUnitPrice, decimal maxUnitPrice, decimal defaultUnitPrice, bool unitPriceDecimalAllowed,
            string header, EnabledActions4AdditionalProductWindowEnum enabledActions)
        {
            // Must be overrided
            return null;
        }

        /// <summary>
        /// Copies each listed property into a new ProductOperationView so that edits to the working
        /// copy leave the caller's object as it was. A null input returns null.
        /// </summary>
        private ProductOperationView CloneProductOperationView(ProductOperationView initialProductOperation)
        {
            if (initialProductOperation == null)
            {
                return null;
            }

            ProductOperationView productOperation = new ProductOperationView()
            {
                Id = initialProductOperation.Id,
                Amount = initialProductOperation.Amount,
                ApplicationId = initialProductOperation.ApplicationId,
                B2CCustomerId = initialProductOperation.B2CCustomerId,
                CatalogId = initialProductOperation.CatalogId,
                ConsumerCategoryId = initialProductOperation.ConsumerCategoryId,
                CurrencyId = initialProductOperation.CurrencyId,
                DataCarrierId = initialProductOperation.DataCarrierId,
                Deposit = initialProductOperation.Deposit,
                MainProductOperationId = initialProductOperation.MainProductOperationId,
                NoUnitPrice = initialProductOperation.NoUnitPrice,
                NoValidityEndDate = initialProductOperation.NoValidityEndDate,
                PreferredIssuingMediaType = initialProductOperation.PreferredIssuingMediaType,
                ForceManualFeed = initialProductOperation.ForceManualFeed,
                PriceCategoryId = initialProductOperation.PriceCategoryId,
                PrimaryShortStringRepresentation = initialProductOperation.PrimaryShortStringRepresentation,
                ProductCategoryId = initialProductOperation.ProductCategoryId,
                ProductId = initialProductOperation.ProductId,
                OrderVoucher = initialProductOperation.OrderVoucher,
                Quantity = initialProductOperation.Quantity,
                QuantityPerMainProduct = initialProductOperation.QuantityPerMainProduct,
                SecondaryShortStringRepresentation = initialProductOperation.SecondaryShortStringRepresentation,
                SourceId = initialProductOperation.SourceId,
                SourceParameterIds = initialProductOperation.SourceParameterIds,
                StringRepresentation = initialProductOperation.StringRepresentation,
                Type = initialProductOperation.Type,
                UnitPrice = initialProductOperation.UnitPrice,
                ValidityCategoryId = initialProductOperation.ValidityCategoryId,
                ValidityEndDate = initialProductOperation.ValidityEndDate,
                ValidityStartDate = initialProductOperation.ValidityStartDate,
                VariableValue = initialProductOperation.VariableValue
            };

            return productOperation;
        }

        /// <summary>
        /// True only for a non-empty id that has a row whose AllowModify is set. Mandatory rows and
        /// unknown ids fail here, and that stops every edit path.
        /// </summary>
        private bool IsAdditionalProductUpdatable(string id)
        {
            return !String.IsNullOrEmpty(id) && _displayedOperations.ContainsKey(id) && _displayedOperations[id].AllowModify;
        }

        /// <summary>
        /// Chooses the right that matches the direct-edit column: a one-level or second-level row
        /// needs the first-quantity right, and a first-level row in two-level mode needs the
        /// second-quantity right.
        /// </summary>
        private bool IsSelectedProductAllowsDirectQuantityModification()
        {
            if (SelectedAdditionalProduct == null || !IsAdditionalProductUpdatable(SelectedAdditionalProduct.Identifier))
            {
                return false;
            }

            string id = SelectedAdditionalProduct.Identifier;
            if (IsProductRestrictionsInitializationNeeded(id))
            {
                InitializeProductRestrictions(id);
            }

            if (_isOneLevelOnly || _linkedIdToMainId.ContainsKey(id))
            {
                return _firstQuantityModificationAllowed[id];
            }
            else
            {
                return _secondQuantityModificationAllowed[id];
            }
        }

        /// <summary>
        /// Restrictions are needed when none of the five caches has the id.
        /// InitializeProductRestrictions writes all five together, so they are either all present
        /// or all missing.
        /// </summary>
        private bool IsProductRestrictionsInitializationNeeded(string id)
        {
            if (!IsAdditionalProductUpdatable(id))
            {
                return false;
            }

            return !_firstQuantityModificationAllowed.ContainsKey(id)
                && !_secondQuantityModificationAllowed.ContainsKey(id)
                && !_secondQuantityFilters.ContainsKey(id)
                && !_unitPriceModificationAllowed.ContainsKey(id)
                && !_unitPriceVariations.ContainsKey(id);
        }

        /// <summary>
        /// Fetches the three product rights and the related filter and variation, then stores the
        /// results in the caches. A null validation answer counts as granted.
        /// </summary>
        private void InitializeProductRestrictions(string id)
        {
            if (!IsAdditionalProductUpdatable(id))
            {
                return;
            }

            ProductOperationView productOperation = _productOperations[id];
            if (productOperation == null)
            {
                return;
            }
            
            ValidationView firstQuantityValidationView
                = ProductOperationServiceManager.MyInstance.GetProductRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction,
                                                                            productOperation, ProductFunctionEnum.FirstQuantity);
            _firstQuantityModificationAllowed[productOperation.Id] = firstQuantityValidationView == null || firstQuantityValidationView.Value;

            ValidationView secondQuantityValidationView
                = ProductOperationServiceManager.MyInstance.GetProductRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction,
                                                                            productOperation, ProductFunctionEnum.SecondQuantity);
            NumericAttributeTypeView quantityFilter = null;
            if (secondQuantityValidationView == null || secondQuantityValidationView.Value)
            {
                quantityFilter = ProductOperationServiceManager.MyInstance.GetQuantityFilter(_currentContext.Login, _currentContext.Shift,
                    _currentContext.Transaction, productOperation);
            }

            // The service's filter object itself is changed here, clamping MinValue to at least 0
            // and MaxValue to at most 9999.
            if (quantityFilter != null)
            {
                if (quantityFilter.MinValue < 0)
                {
                    quantityFilter.MinValue = 0;
                }

                if (quantityFilter.MaxValue > 9999)
                {
                    quantityFilter.MaxValue = 9999;
                }
            }

            _secondQuantityFilters[productOperation.Id] = quantityFilter;
            // The x != (x | Fixed) test is true when the Fixed flag is not set. Modification
            // therefore needs the right, a non-null filter, no Fixed flag, and MinValue differing
            // from MaxValue.
            _secondQuantityModificationAllowed[productOperation.Id] = (secondQuantityValidationView == null || secondQuantityValidationView.Value)
                && (quantityFilter != null && quantityFilter.AttributeValueRestrictions != (quantityFilter.AttributeValueRestrictions | AttributeValueRestrictionsEnum.Fixed)
                        && quantityFilter.MinValue != quantityFilter.MaxValue);


            ValidationView unitPriceVariationValidationView
                = ProductOperationServiceManager.MyInstance.GetProductRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction,
                                                                            productOperation, ProductFunctionEnum.UnitPriceVariation);
            NumericAttributeTypeView unitPriceVariation = null;
            if (unitPriceVariationValidationView == null || unitPriceVariationValidationView.Value)
            {
                unitPriceVariation = ProductAdditionalDataServiceManager.MyInstance.GetProductUnitPriceVariationType(
                                            _currentContext.Login, _currentContext.Shift, _currentContext.Transaction, productOperation);
            }

            _unitPriceVariations[productOperation.Id] = unitPriceVariation;
            // Same rule as for the second quantity, and in addition the product must have a unit
            // price.
            _unitPriceModificationAllowed[productOperation.Id] = (unitPriceVariationValidationView == null || unitPriceVariationValidationView.Value)
                && (unitPriceVariation != null && unitPriceVariation.AttributeValueRestrictions != (unitPriceVariation.AttributeValueRestrictions | AttributeValueRestrictionsEnum.Fixed)
                        && unitPriceVariation.MinValue != unitPriceVariation.MaxValue
                        && !productOperation.NoUnitPrice);
        }

        /// <summary>
        /// The row list is rebuilt before the totals; both raise PropertyChanged for the views
        /// bound to them.
        /// </summary>
        private void UpdateDisplayedData()
        {
            UpdateProductsToDisplay();
            UpdateAmounts();
        }

        /// <summary>
        /// Keeps the current order and swaps each entry for the current row with its id, dropping
        /// ids that no longer have a row. With an empty list nothing is rebuilt and no event is
        /// raised.
        /// </summary>
        private void UpdateProductsToDisplay()
        {
            if ((AdditionalProducts != null) && (AdditionalProducts.Count > 0))
            {
                BindingList<AdditionalProduct> additionalProducts = new BindingList<AdditionalProduct>();

                for (int i = 0; i < AdditionalProducts.Count; i++)
                {
                    if (_displayedOperations.ContainsKey(AdditionalProducts[i].Identifier))
                    {
                        additionalProducts.Add(_displayedOperations[AdditionalProducts[i].Identifier]);
                    }
                }

                _displayedOperationsWithSort = additionalProducts;
                OnPropertyChanged(new PropertyChangedEventArgs("AdditionalProducts"));
            }
        }

        private void UpdateAmounts()
        {
            // Currency lookups go through the cache; a main product without CurrencyId is
            // formatted with a null CurrencyView.
            if (!String.IsNullOrEmpty(_mainProductOperation.CurrencyId) && !_currencies.ContainsKey(_mainProductOperation.CurrencyId))
            {
                _currencies[_mainProductOperation.CurrencyId] = CurrencyServiceManager.MyInstance.GetCurrency(_currentContext.Login, _mainProductOperation.CurrencyId);
            }

            CurrencyView currencyView = null;
            if (!String.IsNullOrEmpty(_mainProductOperation.CurrencyId) && _currencies.ContainsKey(_mainProductOperation.CurrencyId))
            {
                currencyView = _currencies[_mainProductOperation.CurrencyId];
            }

            _amountWithout = _mainProductOperation.Amount;
            string amountWithoutString = CurrencyServiceManager.MyInstance.Format(_amountWithout, currencyView);
            if (amountWithoutString == null)
            {
                amountWithoutString = String.Empty;
            }

            // For a Credit main product with a non-zero amount, a positive main quantity gets a
            // leading '-', and otherwise the first character of the formatted string is dropped.
            // Example: Quantity 2 and amount 30.00 show '-' before the formatted 30.00.
            if (_mainProductOperation.Type == ProductOperationTypeEnum.Credit && amountWithoutString.Length > 0 && _amountWithout != 0)
            {
                if (_mainProductOperation.Quantity > 0)
                {
                    ValueAmountWithout.Text = '-' + amountWithoutString;
                }
                else
                {
                    ValueAmountWithout.Text = amountWithoutString.Remove(0, 1);
                }
            }
            else
            {
                ValueAmountWithout.Text = amountWithoutString;
            }
            OnPropertyChanged(new PropertyChangedEventArgs("ValueAmountWithout"));


            // Example: mandatory 5.00, additional 9.00 and without 30.00 give 44.00. The middle
            // line then shows 14.00.
            _amountWith = _mandatoryAmount + _additionalAmount + _amountWithout;

            string additionalProductsAmountString = CurrencyServiceManager.MyInstance.Format(_mandatoryAmount + _additionalAmount, currencyView);
            if (additionalProductsAmountString == null)
            {
                additionalProductsAmountString = String.Empty;
            }

            if (_mainProductOperation.Type == ProductOperationTypeEnum.Credit && additionalProductsAmountString.Length > 0 && (_mandatoryAmount + _additionalAmount) != 0)
            {
                if (_mainProductOperation.Quantity > 0)
                {
                    ValueAdditionalProductsAmount.Text = '-' + additionalProductsAmountString;
                }
                else
                {
                    ValueAdditionalProductsAmount.Text = additionalProductsAmountString.Remove(0, 1);
                }
            }
            else
            {
                ValueAdditionalProductsAmount.Text = additionalProductsAmountString;
            }           
            OnPropertyChanged(new PropertyChangedEventArgs("ValueAdditionalProductsAmount"));
            

            string amountWithString = CurrencyServiceManager.MyInstance.Format(_amountWith, currencyView);
            if (amountWithString == null)
            {
                amountWithString = String.Empty;
            }

            if (_mainProductOperation.Type == ProductOperationTypeEnum.Credit && amountWithString.Length > 0 && _amountWith != 0)
            {
                if (_mainProductOperation.Quantity > 0)
                {
                    ValueAmountWith.Text = '-' + amountWithString;
                }
                else
                {
                    ValueAmountWith.Text = amountWithString.Remove(0, 1);
                }
            }
            else
            {
                ValueAmountWith.Text = amountWithString;
            }
            OnPropertyChanged(new PropertyChangedEventArgs("ValueAmountWith"));
        }

        

        /// <summary>
        /// Applies new first quantity, second quantity and unit price to a first-level product. It
        /// adjusts _additionalAmount by subtracting the old amounts and adding the new ones, resets
        /// and rebuilds the linked products, and then notifies listeners. It does nothing for
        /// second-level ids, rows that are not updatable, or when all three values are unchanged.
        /// </summary>
        private void SetFirstLevelProductProperties(string id, int newFirstQuantity, int newSecondQuantity, decimal newUnitPrice)
        {
            if (!IsAdditionalProductUpdatable(id) || _linkedIdToMainId.ContainsKey(id)
                || (_productOperations[id].Quantity == newFirstQuantity && _productOperations[id].QuantityPerMainProduct == newSecondQuantity && _productOperations[id].UnitPrice == newUnitPrice))
            {
                return;
            }

            ProductOperationView productOperation = _productOperations[id];
            if (productOperation == null)
            {
                return;
            }

            // Example: Quantity 2, QuantityPerMainProduct 3 and UnitPrice 1.50 remove 9.00.
            // Setting Quantity to 1 later adds back 4.50.
            _additionalAmount -= productOperation.Quantity * productOperation.QuantityPerMainProduct * productOperation.UnitPrice;

            int beforeMainModificationFirstQuantity = productOperation.Quantity;
            int afterMainModificationFirstQuantity = newFirstQuantity;

            // Captured before the value is overwritten, because the catalog price check below
            // needs to know whether the second quantity changed.
            bool mustModifyUnitPriceFromCatalog = _productOperations[id].QuantityPerMainProduct != newSecondQuantity;

            productOperation.Quantity = newFirstQuantity;
            productOperation.QuantityPerMainProduct = newSecondQuantity;

            // The catalog price service is used only in two-level mode, when the price is not
            // user-adjustable, the product is priced or the main product is not, the second
            // quantity changed, and extended adding is off. Otherwise newUnitPrice is written
            // directly.
            if (!_isOneLevelOnly && !_unitPriceModificationAllowed[id] && (!productOperation.NoUnitPrice || _mainProductOperation.NoUnitPrice) 
                && mustModifyUnitPriceFromCatalog && !_useExtendedProductOperationAdding)
            {
                ProductOperationServiceManager.MyInstance.SetProductUnitPrice(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction,
                                                                              _productOperations[id]);
            }
            else
            {
                productOperation.UnitPrice = newUnitPrice;
            }

            if ((_mainIdToLinkedIds[id] != null) && (_mainIdToLinkedIds[id].Count > 0))
            {
                foreach (string linkedId in _mainIdToLinkedIds[id])
                {
                    ProductOperationView linkedProductOperation = _productOperations[linkedId];
                    // Each linked amount is removed using the parent's old first quantity and
                    // added back using the new one. Example: 3 × 1 × 0.50 with the parent going
                    // from 2 to 1 removes 3.00 and adds 1.50.
                    _additionalAmount -= beforeMainModificationFirstQuantity * linkedProductOperation.Quantity * linkedProductOperation.QuantityPerMainProduct * linkedProductOperation.UnitPrice;

                    if (_initialProductTypes[linkedId] == ProductTypeEnum.Optional)
                    {
                        // Linked products are reset rather than kept, so any earlier edit to a
                        // linked quantity is lost when its parent changes.
                        linkedProductOperation.Quantity = 0;
                    }
                    else
                    {
                        linkedProductOperation.Quantity = productOperation.QuantityPerMainProduct;
                    }
                    _additionalAmount += afterMainModificationFirstQuantity * linkedProductOperation.Quantity * linkedProductOperation.QuantityPerMainProduct * linkedProductOperation.UnitPrice;

                    AdditionalProduct additionalOptionClone
                        = CreateAdditionalProduct(linkedProductOperation, _initialProductTypes[linkedId] == ProductTypeEnum.Mandatory);
                    if (additionalOptionClone != null)
                    {
                        _displayedOperations[additionalOptionClone.Identifier] = additionalOptionClone;
                    }
                }
            }

            _additionalAmount += productOperation.Quantity * productOperation.QuantityPerMainProduct * productOperation.UnitPrice;

            AdditionalProduct additionalProductClone
                = CreateAdditionalProduct(productOperation, _initialProductTypes[id] == ProductTypeEnum.Mandatory);
            if (additionalProductClone != null)
            {
                _displayedOperations[additionalProductClone.Identifier] = additionalProductClone;
            }

            // Cleared before the event, so a handler can signal through it that it already
            // refreshed the display.
            _isDisplayedDataUpdatedFromExtendedProductOperations = false;
            OnValueChanged(ValueChangedEventArgs.Empty);
            if (!_isDisplayedDataUpdatedFromExtendedProductOperations)
            {
                UpdateDisplayedData();
            }
        }

        /// <summary>
        /// Applies new values to a linked product. Its amount is always multiplied by the parent's
        /// current first quantity. It does nothing for first-level ids, rows that are not
        /// updatable, or unchanged values.
        /// </summary>
        private void SetSecondLevelProductProperties(string id, int newFirstQuantity, int newSecondQuantity, decimal newUnitPrice)
        {
            if (!IsAdditionalProductUpdatable(id) || !_linkedIdToMainId.ContainsKey(id)
                || (_productOperations[id].Quantity == newFirstQuantity && _productOperations[id].QuantityPerMainProduct == newSecondQuantity && _productOperations[id].UnitPrice == newUnitPrice))
            {
                return;
            }

            // Example: parent Quantity 2, linked Quantity going from 3 to 0,
            // QuantityPerMainProduct 1 and UnitPrice 0.50 remove 3.00 and add 0.
            _additionalAmount -= _productOperations[_linkedIdToMainId[id]].Quantity * _productOperations[id].Quantity * _productOperations[id].QuantityPerMainProduct * _productOperations[id].UnitPrice;

            _productOperations[id].Quantity = newFirstQuantity;
            _productOperations[id].QuantityPerMainProduct = newSecondQuantity;
            _productOperations[id].UnitPrice = newUnitPrice;

            _additionalAmount += _productOperations[_linkedIdToMainId[id]].Quantity * _productOperations[id].Quantity * _productOperations[id].QuantityPerMainProduct * _productOperations[id].UnitPrice;

            AdditionalProduct additionalOptionClone
                = CreateAdditionalProduct(_productOperations[id], (_initialProductTypes[id] == ProductTypeEnum.Mandatory));
            if (additionalOptionClone != null)
            {
                _displayedOperations[additionalOptionClone.Identifier] = additionalOptionClone;
            }

            _isDisplayedDataUpdatedFromExtendedProductOperations = false;
            OnValueChanged(ValueChangedEventArgs.Empty);
            if (!_isDisplayedDataUpdatedFromExtendedProductOperations)
            {
                UpdateDisplayedData();
            }
        }

        /// <summary>
        /// CreateAdditionalProduct puts a second-level row's Quantity in the same argument slot
        /// where a first-level row gets QuantityPerMainProduct. That is why the two-level direct
        /// column reads a different property depending on the level.
        /// </summary>
        private int GetDirectQuantityValue(string id)
        {
            if (_isOneLevelOnly || _linkedIdToMainId.ContainsKey(id))
            {
                return _productOperations[id].Quantity;
            }

            return _productOperations[id].QuantityPerMainProduct;
        }

        private int GetMinimumDirectQuantityValue(string id)
        {
            int minimumDirectQuantity = 0;

            // Example: main Quantity -3 in one-level mode gives -3, and a positive main quantity
            // gives 0.
            if (_isOneLevelOnly)
            {
                minimumDirectQuantity = System.Math.Min(0, _mainProductOperation.Quantity);
            }
            else if (!_linkedIdToMainId.ContainsKey(id))
            {
                // Two-level first-level rows use the second-quantity filter minimum, or 0 without
                // a filter.
                minimumDirectQuantity = _secondQuantityFilters[id] != null ? (int)_secondQuantityFilters[id].MinValue : 0;
            }
            else
            {
                minimumDirectQuantity = 0;
            }

            // Minimum and maximum are kept within 0..9999, except that one-level mode allows a
            // negative minimum. An out-of-range minimum falls back to 0, and an out-of-range
            // maximum falls back to 9999.
            if ((!_isOneLevelOnly && minimumDirectQuantity < 0) || minimumDirectQuantity > 9999)
            {
                minimumDirectQuantity = 0;
            }

            return minimumDirectQuantity;
        }

        private int GetMaximumDirectQuantityValue(string id)
        {
            int maximumDirectQuantity = 0;

            // Example: main Quantity 4 gives 4, and main Quantity -3 gives 0. One-level rows can
            // never go beyond the main quantity.
            if (_isOneLevelOnly)
            {
                maximumDirectQuantity = System.Math.Max(0, _mainProductOperation.Quantity);
            }
            else if (!_linkedIdToMainId.ContainsKey(id))
            {
                maximumDirectQuantity = _secondQuantityFilters[id] != null ? (int)_secondQuantityFilters[id].MaxValue : 9999;
            }
            else
            {
                // A linked row cannot exceed its parent's QuantityPerMainProduct.
                maximumDirectQuantity = _productOperations[_linkedIdToMainId[id]].QuantityPerMainProduct;
            }

            if (maximumDirectQuantity < 0 || maximumDirectQuantity > 9999)
            {
                maximumDirectQuantity = 9999;
            }

            return maximumDirectQuantity;
        }

        /// <summary>
        /// Checks the typed value against the direct-edit range and passes it to the method for the
        /// product's level. It returns false only when the row is not updatable or the value is
        /// outside the range, and returns true even when nothing changed.
        /// </summary>
        private bool UpdateDirectQuantity(string id, int newValue)
        {
            if (!IsAdditionalProductUpdatable(id))
            {
                return false;
            }

            int minimumDirectQuantity = GetMinimumDirectQuantityValue(id);
            // Digits alone cannot produce a negative value, so a negative minimum (one-level mode
            // with a negative main quantity) turns a typed 2 into -2. With main Quantity -3 that
            // fits the range -3..0.
            if (minimumDirectQuantity < 0 && newValue > 0)
            {
                newValue = -newValue;
            }

            int maximumDirectQuantity = GetMaximumDirectQuantityValue(id);
            if (newValue < minimumDirectQuantity || newValue > maximumDirectQuantity)
            {
                return false;
            }

            int newFirstQuantity = 0;
            int newSecondQuantity = 0;
            decimal newUnitPrice = 0;

            // Only the direct-edit value is replaced; the other two values are carried over from
            // the working clone.
            if (_isOneLevelOnly || _linkedIdToMainId.ContainsKey(id))
            {
                newFirstQuantity = newValue;
                newSecondQuantity = _productOperations[id].QuantityPerMainProduct;
                newUnitPrice = _productOperations[id].UnitPrice;
            }
            else
            {
                newFirstQuantity = _productOperations[id].Quantity;
                newSecondQuantity = newValue;
                newUnitPrice = _productOperations[id].UnitPrice;
            }

            if (!_linkedIdToMainId.ContainsKey(id))
            {
                SetFirstLevelProductProperties(id, newFirstQuantity, newSecondQuantity, newUnitPrice);
            }
            else
            {
                SetSecondLevelProductProperties(id, newFirstQuantity, newSecondQuantity, newUnitPrice);
            }

            return true;
        }

        #region ActionPad region

        /// <summary>
        /// Only clicks from ActionButton senders are forwarded to the generic action handling.
        /// </summary>
        private void AdditionalProductsPad_ButtonClicked(object sender, EventArgs e)
        {
            if (sender is ActionButton)
            {
                ActionButton actionButtonClicked = (ActionButton)sender;
                HelperClass.DoActionGeneric(_currentContext.Login, this, AdditionalProductsPad, actionButtonClicked);
            }
        }

        protected System.Windows.Forms.Control GetActionPadStartPanel()
        {
            return _actionPadStartPanel;
        }

        /// <summary>
        /// Any action other than a numeric operand clears _withConcat. Selection by index, page
        /// changes and numeric operands return false, and every other action returns true.
        /// </summary>
        protected bool DoAction(ActionInfoView actionInfo, bool buttonUsesBlocked)
        {
            if (actionInfo == null)
            {
                return false;
            }
            
            if (actionInfo.Action != ActionPadActionEnum.NumericalOperand)
            {
                _withConcat = false;
            }

            if (actionInfo.Action == ActionPadActionEnum.AdditionalProductsSelectProductByIndex
                || actionInfo.Action == ActionPadActionEnum.PreviousAdditionalProductPage
                || actionInfo.Action == ActionPadActionEnum.NextAdditionalProductPage
                || actionInfo.Action == ActionPadActionEnum.NumericalOperand)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Decides whether a pad action is enabled. Method entry and exit are traced in
        /// try/finally, so the exit trace is also written for each early return.
        /// </summary>
        protected bool GetActionInfoEnabledValue(ActionInfoView actionInfo)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                TraceHelper.TraceMethodEntered(MethodBase.GetCurrentMethod(), new Object[] { actionInfo != null ? actionInfo.Action.ToString() : String.Empty });
            }

            try
            { 
                // A disabled pad disables every action.
                if ((actionInfo == null) || !AdditionalProductsPad.Enabled)
                {
                    return false;
                }

                switch (actionInfo.Action)
                {
                    case ActionPadActionEnum.NumericalOperand:
                        {
                            if (actionInfo == null || actionInfo.ReferenceIds == null || actionInfo.ReferenceIds.Length == 0)
                            {
                                return false;
                            }

                            if (SelectedAdditionalProduct == null)
                            {
                                return false;
                            }

                            char sKeyChar = HelperClass.GetCharFromReferenceId(actionInfo.ReferenceIds[0]);
                            // Only digits are accepted: the minus sign and the decimal separator
                            // are rejected even though IsOKForNumbers accepts them.
                            if (!HelperClass.IsOKForNumbers(sKeyChar) || (sKeyChar == '-' || sKeyChar == HelperClass.CharDecimal))
                            {
                                return false;
                            }

                            return IsSelectedProductAllowsDirectQuantityModification();
                        }

                    case ActionPadActionEnum.AdditionalProductsSelectProductByIndex:
                        {
                            // Selection by index needs a non-empty first reference id; page
                            // changes are always enabled.
                            return actionInfo.ReferenceIds != null && actionInfo.ReferenceIds.Length > 0 && !String.IsNullOrEmpty(actionInfo.ReferenceIds[0]);
                        }

                    case ActionPadActionEnum.PreviousAdditionalProductPage:
                    case ActionPadActionEnum.NextAdditionalProductPage:
                        return true;
                }

                return false;
            }
            finally
            {
                if (TraceHelper.UseMethodCallTracking)
                {
                    TraceHelper.TraceMethodLeft(MethodBase.GetCurrentMethod(), new Object[] { actionInfo != null ? actionInfo.Action.ToString() : String.Empty });
                }
            }
        }

        #endregion

        /// <summary>
        /// Builds the display row for one product, including its label, formatted unit price and
        /// amount, and its modifiable and selected flags. It also records the first modifiable row
        /// as the default selection and applies the shared font and the highlight. A null product
        /// returns null.
        /// </summary>
        private AdditionalProduct CreateAdditionalProduct(ProductOperationView productOperation, bool isMandatory)
        {
            if (productOperation == null)
            {
                return null;
            }

            string mainId = null;
            if (_linkedIdToMainId.ContainsKey(productOperation.Id))
            {
                mainId = _linkedIdToMainId[productOperation.Id];
            }

            int firstQuantity = productOperation.Quantity;
            int secondQuantity = productOperation.QuantityPerMainProduct;
            decimal unitPrice = productOperation.UnitPrice;

            string productString = productOperation.PrimaryShortStringRepresentation;
            if (mainId != null)
            {
                // A second-level label combines its QuantityPerMainProduct with the product name
                // through the localized StringConcatenationCross format.
                productString = String.Format(LocalizedText.StringConcatenationCross,
                    new Object[] { secondQuantity.ToString(), productOperation.PrimaryShortStringRepresentation });
            }

            if (!String.IsNullOrEmpty(productOperation.CurrencyId) && !_currencies.ContainsKey(productOperation.CurrencyId))
            {
                _currencies[productOperation.CurrencyId] = CurrencyServiceManager.MyInstance.GetCurrency(_currentContext.Login, productOperation.CurrencyId);
            }

            CurrencyView currencyView = null;
            if (!String.IsNullOrEmpty(productOperation.CurrencyId) && _currencies.ContainsKey(productOperation.CurrencyId))
            {
                currencyView = _currencies[productOperation.CurrencyId];
            }

            string unitPriceString = null;
            if (!productOperation.NoUnitPrice)
            {
                unitPriceString = CurrencyServiceManager.MyInstance.Format(unitPrice, currencyView);
            }

            if (unitPriceString == null)
            {
                unitPriceString = String.Empty;
            }

            // First-level products use a factor of 1; a linked product takes its parent's current
            // first quantity.
            int mainFirstQuantity = 1;

            if (mainId != null)
            {
                mainFirstQuantity = _productOperations[mainId].Quantity;
            }

            string amountString = null;
            if (!productOperation.NoUnitPrice)
            {
                // Example: parent Quantity 2, Quantity 3, QuantityPerMainProduct 1 and UnitPrice
                // 0.50 give 3.00. Any type other than Debit formats -3.00 instead.
                decimal amount = mainFirstQuantity * firstQuantity * secondQuantity * unitPrice;
                amountString = (productOperation.Type == ProductOperationTypeEnum.Debit
                    ? CurrencyServiceManager.MyInstance.Format(amount, currencyView)
                    : CurrencyServiceManager.MyInstance.Format(-amount, currencyView));
            }


            if (amountString == null)
            {
                amountString = String.Empty;
            }

            string operator1 = "x";

            AdditionalProduct additionalProductClone = null;
            if (mainId == null) // first level
            {
                // The fourth argument is true when the product of the quantities is non-zero. A
                // first-level row passes both quantity strings, while a second-level row leaves
                // the first pair empty and passes mainId as the first argument.
                additionalProductClone = new AdditionalProduct(
                    null, productOperation.Id, !isMandatory, (firstQuantity * secondQuantity == 0 ? false : true),
                    firstQuantity.ToString(), operator1, secondQuantity.ToString(), operator1, productString, unitPriceString, amountString,
                    productOperation);
            }
            else // second level
            {
                additionalProductClone = new AdditionalProduct(mainId, productOperation.Id, !isMandatory, (mainFirstQuantity * firstQuantity * secondQuantity == 0 ? false : true),
                    String.Empty, String.Empty, firstQuantity.ToString(), operator1, productString, unitPriceString, amountString,
                    productOperation);
            }

            // Only the first modifiable row ever built becomes the default selection; rows built
            // later leave it as it is.
            if ((_defaultAdditionalProductToSelect == null) && additionalProductClone.AllowModify)
            {
                _defaultAdditionalProductToSelect = additionalProductClone;
            }
            SetAdditionalProductFontsAndColors(additionalProductClone);

            return additionalProductClone;
        }

        /// <summary>
        /// Sets the shared font on every cell. When the row replaces the selected one, it copies
        /// the highlight colour so a rebuilt row stays highlighted.
        /// </summary>
        private void SetAdditionalProductFontsAndColors(AdditionalProduct additionalProduct)
        {
            if (additionalProduct == null)
            {
                return;
            }

            additionalProduct.FirstQuantity.Font = _commonFont;
            additionalProduct.FirstSeparator.Font = _commonFont;
            additionalProduct.AdditionalProductData.Font = _commonFont;
            additionalProduct.SecondSeparator.Font = _commonFont;
            additionalProduct.Price.Font = _commonFont;
            additionalProduct.SecondQuantity.Font = _commonFont;
            additionalProduct.UnitPrice.Font = _commonFont;

            // The Identifier test matches the rebuilt row to the selected row even though they are
            // different objects.
            if (SelectedAdditionalProduct != null && SelectedAdditionalProduct.Identifier == additionalProduct.Identifier
                && IsAdditionalProductUpdatable(additionalProduct.Identifier))
            {
                if (_directColumn == DirectColumnModificationEnum.First)
                {
                    additionalProduct.FirstQuantity.Color = SelectedAdditionalProduct.FirstQuantity.Color;
                }
                else
                {
                    additionalProduct.SecondQuantity.Color = SelectedAdditionalProduct.SecondQuantity.Color;
                }
            }
        }

        #region Dispose()
        /// <summary>
        /// On disposing, releases the shared font and the action pad. Unsubscribing with a new
        /// delegate works because delegates with the same target and method compare equal.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_commonFont != null)
                {
                    CrystalReportControlsHelper.DisposePropertiesRecursively(_commonFont, true);
                }

                if (_additionalProductsPad != null)
                {
                    _additionalProductsPad.ButtonClicked -= new EventHandler(AdditionalProductsPad_ButtonClicked);
                    _additionalProductsPad.Dispose();
                    // Nulling the field makes AdditionalProductsPad return null after disposal.
                    _additionalProductsPad = null;
                }
            }

            base.Dispose(disposing);
        }
        #endregion
        #endregion
    }
}
