/*
 * Works out the unit price and amount for the context's current product operation, together with
 * its package products and mandatory additional products. The constructor reads the
 * extended-adding transaction right and loads the related products once into dictionaries.
 * ValidateProducts checks those collections through the service layer and caches each result.
 * UpdateUnitPrice calls ValidateProducts first, then has the services set prices and sums the
 * priced lines into its out values. The Get* methods hand the loaded dictionaries to callers, or
 * null when they are empty.
 */
using System;
using System.Collections.Generic;
using Torvozo.CashDeskServices;
using Torvozo.Services;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// An instance holds a snapshot of the related products taken at construction, so products
    /// added to the transaction later are not seen unless a new calculator is built.
    /// </summary>
    internal class CurrentProductOperationPriceCalculator
    {
        /// <summary>
        /// Supplies the Login, Shift and Transaction passed to every service call, and the
        /// ProductOperation being priced; the non-extended path of UpdateUnitPrice writes Amount
        /// back into that operation.
        /// </summary>
        private Context _context;
        /// <summary>
        /// True only when a right object came back and its Value is true. It selects the pricing
        /// branch in UpdateUnitPrice, and its negation is passed to both product-loading calls.
        /// </summary>
        private bool _useExtendedProductOperationAdding;
        /// <summary>
        /// Keyed by product operation Id; entries with a null Id are skipped, and with a repeated
        /// Id the first view kept wins.
        /// </summary>
        private Dictionary<String, ProductOperationView> _packageProducts;
        /// <summary>
        /// Keyed by the same view instances stored in _packageProducts, so lookups must use those
        /// exact objects; a value may be null or empty exactly as the service returned it.
        /// </summary>
        private Dictionary<ProductOperationView, ProductOperationView[]> _packageMandatory;
        /// <summary>
        /// Set from the raw service array rather than the dictionary, so it can be true while
        /// _packageProducts is empty because every entry had a null Id.
        /// </summary>
        private bool _existAtLeastOnePackageProduct;
        /// <summary>
        /// Mandatory additional products of the main operation, keyed by Id with the same null-Id
        /// and duplicate skipping as the package dictionary.
        /// </summary>
        private Dictionary<String, ProductOperationView> _mandatoryProducts;
        private bool _existAtLeastOneMandatoryProduct;
        /// <summary>
        /// Cached ValidateProducts results: null means not yet computed; once set they are reused
        /// for the life of the instance.
        /// </summary>
        private ValidationView _mandatoryProductsValidation;
        private ValidationView _packageProductsValidation;

        #region Constructors

        public CurrentProductOperationPriceCalculator(Context context)
        {
            this._context = context;

            // Checked before any service call dereferences Login, Shift or Transaction.
            if (_context == null) throw new NullReferenceException();

            ValidationView transactionRight = TransactionServiceManager.MyInstance.GetTransactionRight(_context.Login, _context.Shift, _context.Transaction,
                                                                                                       TransactionFunctionEnum.UseExtendedProductOperationAdding);
            // A missing right is treated as not granted.
            this._useExtendedProductOperationAdding = (transactionRight != null && transactionRight.Value);

            // Without a current product operation the three dictionaries stay null, and
            // ValidateProducts then treats them as empty.
            if (_context.ProductOperation != null)
            {
                _packageProducts = new Dictionary<string, ProductOperationView>();
                _packageMandatory = new Dictionary<ProductOperationView, ProductOperationView[]>();
                _mandatoryProducts = new Dictionary<string, ProductOperationView>();

                ProductOperationView[] packageProducts =
                    ProductAdditionalDataServiceManager.MyInstance.GetPackageProducts(this._context.Login, this._context.Shift, this._context.Transaction,
                                                                                     this._context.ProductOperation, !this._useExtendedProductOperationAdding);

                if (packageProducts != null && packageProducts.Length != 0)
                {
                    foreach (ProductOperationView packageProduct in packageProducts)
                    {
                        // Mandatory products are fetched only for kept package products, so a
                        // duplicate or null-Id entry never triggers a lookup and never appears in
                        // _packageMandatory.
                        if (packageProduct.Id != null && !_packageProducts.ContainsKey(packageProduct.Id))
                        {
                            _packageProducts.Add(packageProduct.Id, packageProduct);
                            _packageMandatory[packageProduct] = ProductAdditionalDataServiceManager.MyInstance.GetMandatoryAdditionalProducts(this._context.Login, this._context.Shift,
                                                                                                                                              this._context.Transaction,
                                                                                                                                              packageProduct, !this._useExtendedProductOperationAdding);
                        }
                    }
                }
                // The field starts false, so this simply records whether the service returned any
                // package products.
                _existAtLeastOnePackageProduct |= (packageProducts != null && packageProducts.Length != 0);

                ProductOperationView[] mandatoryProducts =
                    ProductAdditionalDataServiceManager.MyInstance.GetMandatoryAdditionalProducts(this._context.Login, this._context.Shift, this._context.Transaction,
                                                                                                  this._context.ProductOperation, !this._useExtendedProductOperationAdding);

                if (mandatoryProducts != null && mandatoryProducts.Length != 0)
                {
                    foreach (ProductOperationView mandatoryProduct in mandatoryProducts)
                    {
                        if (mandatoryProduct.Id != null && !_mandatoryProducts.ContainsKey(mandatoryProduct.Id))
                        {
                            _mandatoryProducts.Add(mandatoryProduct.Id, mandatoryProduct);
                        }
                    }
                }
                _existAtLeastOneMandatoryProduct |= (mandatoryProducts != null && mandatoryProducts.Length != 0);
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Validates package content first and mandatory products second, and returns the first
        /// failing result. Each check runs at most once per instance, so repeated calls cost no
        /// service round-trips and do not reflect later changes. Empty collections and null service
        /// results count as success.
        /// </summary>
        public ValidationView ValidateProducts()
        {
            if (_packageProductsValidation == null)
            {
                if (_packageProducts != null && _packageProducts.Count > 0)
                {
                    // The list starts with every package product, then appends each one's
                    // mandatory products. For example, two packages with one mandatory product
                    // each are validated as four views in one call.
                    List<ProductOperationView> packageProductsAndMandatory = new List<ProductOperationView>(_packageProducts.Values);
                    foreach (ProductOperationView packageProduct in _packageProducts.Values)
                    {
                        if (_packageMandatory[packageProduct] != null && _packageMandatory[packageProduct].Length != 0)
                        {
                            packageProductsAndMandatory.AddRange(_packageMandatory[packageProduct]);
                        }
                    }

                    _packageProductsValidation =
                        ProductAdditionalDataServiceManager.MyInstance.ValidatePackageProducts(this._context.Login, this._context.Shift,
                                                                                               this._context.Transaction, this._context.ProductOperation,
                                                                                               packageProductsAndMandatory.ToArray());
                }

                if (_packageProductsValidation == null)
                {
                    // Storing a success object here, rather than leaving null, marks the check as
                    // done so it is not repeated.
                    _packageProductsValidation = new ValidationView(true);
                }
            }

            if (_packageProductsValidation != null && !_packageProductsValidation.Value)
            {
                return _packageProductsValidation;
            }

            if (_mandatoryProductsValidation == null)
            {
                if (_mandatoryProducts != null && _mandatoryProducts.Count > 0)
                {
                    _mandatoryProductsValidation =
                        ProductAdditionalDataServiceManager.MyInstance.ValidateAdditionalProducts(this._context.Login, this._context.Shift, this._context.Transaction,
                                                                                                   this._context.ProductOperation,
                                                                                                   new List<ProductOperationView>(_mandatoryProducts.Values).ToArray());
                }

                if (_mandatoryProductsValidation == null)
                {
                    _mandatoryProductsValidation = new ValidationView(true);
                }
            }

            if (_mandatoryProductsValidation != null && !_mandatoryProductsValidation.Value)
            {
                return _mandatoryProductsValidation;
            }

            // A fresh success object is returned rather than either cached one.
            return new ValidationView(true);
        }

        /// <summary>
        /// None remains when UpdateUnitPrice returns early on a failed validation, or in the
        /// non-extended path when the main operation has no unit price and there are no mandatory
        /// products.
        /// </summary>
        public enum PriceCalculationModeEnum
        {
            None,
            MainOnly,
            MainAndMandatoryProducts,
            ExtendedProductOperations
        }

        /// <summary>
        /// Validates first, then prices either the main operation alone through SetProductUnitPrice
        /// or the whole set of main, package and mandatory lines through SetProductUnitPrices.
        /// unitPrice is the price of one main unit including its dependent lines, and amount is the
        /// signed total. A non-success ValidationView is returned unchanged, with the outs left at
        /// None and zero.
        /// </summary>
        public ValidationView UpdateUnitPrice(out CurrentProductOperationPriceCalculator.PriceCalculationModeEnum priceCalculationMode, out decimal unitPrice, out decimal amount)
        {
            // Reset up front so every early return leaves defined out values.
            priceCalculationMode = PriceCalculationModeEnum.None;
            unitPrice = 0;
            amount = 0;

            ValidationView validateAdditionalProduct = ValidateProducts();
            if (validateAdditionalProduct != null && !validateAdditionalProduct.Value)
            {
                return validateAdditionalProduct;
            }

            if (!this._useExtendedProductOperationAdding)
            {
                validateAdditionalProduct = ProductOperationServiceManager.MyInstance.SetProductUnitPrice(this._context.Login, this._context.Shift,
                                                                                                           this._context.Transaction, this._context.ProductOperation);
                if (validateAdditionalProduct != null && !validateAdditionalProduct.Value)
                {
                    return validateAdditionalProduct;
                }

                // If the main operation has no unit price, its Amount is not recalculated and its
                // price contributes nothing to the outs.
                if (!this._context.ProductOperation.NoUnitPrice)
                {
                    // Amount is written into the context's operation, so the caller sees the new
                    // total there as well as in the out value.
                    this._context.ProductOperation.Amount = this._context.ProductOperation.Quantity * this._context.ProductOperation.UnitPrice;
                    priceCalculationMode = PriceCalculationModeEnum.MainOnly;
                    unitPrice = this._context.ProductOperation.UnitPrice;
                    amount = this._context.ProductOperation.Amount;
                }

                // Mandatory products are not repriced in this branch; their UnitPrice and Amount
                // are read as held in the views loaded at construction.
                decimal unitPriceOfMandatory = 0;
                decimal amountOfMandatory = 0;
                if (this._mandatoryProducts != null && this._mandatoryProducts.Count > 0)
                {
                    foreach (ProductOperationView mandatoryProduct in this._mandatoryProducts.Values)
                    {
                        if (!mandatoryProduct.NoUnitPrice)
                        {
                            // Example: main price 10 and quantity 2 give amount 20; one mandatory
                            // line with QuantityPerMainProduct 3, price 1.5 and Amount 9 gives
                            // unitPrice 10 + 4.5 = 14.5 and amount 20 + 9 = 29.
                            unitPriceOfMandatory += ((decimal) mandatoryProduct.QuantityPerMainProduct)*mandatoryProduct.UnitPrice;
                            amountOfMandatory += mandatoryProduct.Amount;
                        }
                    }
                    // Set whenever mandatory products exist, even if none of them has a unit
                    // price.
                    priceCalculationMode = PriceCalculationModeEnum.MainAndMandatoryProducts;

                    unitPrice += unitPriceOfMandatory;
                    amount += amountOfMandatory;
                }
            }
            else
            {
                // Order sent to the service: the main operation first, then each package product
                // followed directly by its own mandatory products, then the main operation's
                // mandatory products.
                List<ExtendedProductOperationView> extendedProductOperations = new List<ExtendedProductOperationView>();
                extendedProductOperations.Add(this.GetExtendedProductOperation(this._context.ProductOperation));
                if (this._existAtLeastOnePackageProduct)
                {
                    foreach (ProductOperationView packageProduct in this._packageProducts.Values)
                    {
                        extendedProductOperations.Add(this.GetExtendedProductOperation(packageProduct));
                        if (this._packageMandatory[packageProduct] != null && this._packageMandatory[packageProduct].Length != 0)
                        {
                            foreach (ProductOperationView packageMandatoryProduct in this._packageMandatory[packageProduct])
                            {
                                extendedProductOperations.Add(this.GetExtendedProductOperation(packageMandatoryProduct));
                            }
                        }
                    }
                }

                if (this._existAtLeastOneMandatoryProduct)
                {
                    if (this._mandatoryProducts != null && this._mandatoryProducts.Count > 0)
                    {
                        foreach (ProductOperationView mandatoryProduct in this._mandatoryProducts.Values)
                        {
                            extendedProductOperations.Add(this.GetExtendedProductOperation(mandatoryProduct));
                        }
                    }
                }

                ExtendedProductOperationView[] extendedProductOperationsArray = (extendedProductOperations.Count > 0) ? extendedProductOperations.ToArray() : null;
                validateAdditionalProduct = ProductOperationServiceManager.MyInstance.SetProductUnitPrices(this._context.Login, this._context.Shift, this._context.Transaction,
                                                                                                            extendedProductOperationsArray);
                if (validateAdditionalProduct != null && !validateAdditionalProduct.Value)
                {
                    return validateAdditionalProduct;
                }

                // Any package product gives ExtendedProductOperations; otherwise mandatory
                // products give MainAndMandatoryProducts, and with neither it is MainOnly.
                if (!this._existAtLeastOnePackageProduct && !this._existAtLeastOneMandatoryProduct)
                {
                    priceCalculationMode = PriceCalculationModeEnum.MainOnly;
                }
                else if (!this._existAtLeastOnePackageProduct && this._existAtLeastOneMandatoryProduct)
                {
                    priceCalculationMode = PriceCalculationModeEnum.MainAndMandatoryProducts;
                }
                else
                {
                    priceCalculationMode = PriceCalculationModeEnum.ExtendedProductOperations;
                }

                // Totals are rebuilt from the priced lines only after SetProductUnitPrices has
                // run, so they use the prices it set.
                unitPrice = 0;
                amount = 0;
                if (extendedProductOperationsArray != null && extendedProductOperationsArray.Length != 0)
                {
                    foreach (ExtendedProductOperationView extendedProductOperation in extendedProductOperationsArray)
                    {
                        if (!extendedProductOperation.ProductOperation.NoUnitPrice)
                        {
                            // Lines without a main operation Id add their UnitPrice once.
                            // Dependent lines add UnitPrice scaled by QuantityPerMainProduct, for
                            // example 2 × 3.00 = 6.00 per main unit. Amounts are added as they are
                            // in both cases.
                            if (String.IsNullOrEmpty(extendedProductOperation.ProductOperation.MainProductOperationId))
                            {
                                unitPrice += extendedProductOperation.ProductOperation.UnitPrice;
                                amount += extendedProductOperation.ProductOperation.Amount;
                            }
                            else
                            {
                                unitPrice += ((decimal) extendedProductOperation.ProductOperation.QuantityPerMainProduct)*extendedProductOperation.ProductOperation.UnitPrice;
                                amount += extendedProductOperation.ProductOperation.Amount;
                            }
                        }
                    }
                }
            }

            // For a Return the total becomes negative, for example 29 becomes -29, while unitPrice
            // stays positive.
            amount = ((_context.ProductOperation.Type == ProductOperationTypeEnum.Return) ? -1 : 1)*amount;

            return new ValidationView(true);
        }

        /// <summary>
        /// Returns null both when no product operation existed at construction and when nothing was
        /// loaded. A non-null result is the internal dictionary itself, so changes made by the
        /// caller affect later pricing.
        /// </summary>
        public Dictionary<string, ProductOperationView> GetPackageProducts()
        {
            if (_packageProducts == null || _packageProducts.Count <= 0)
            {
                return null;
            }
            return _packageProducts;
        }

        public Dictionary<ProductOperationView, ProductOperationView[]> GetPackageMandatoryProducts()
        {
            if (_packageMandatory == null || _packageMandatory.Count <= 0)
            {
                return null;
            }
            return _packageMandatory;
        }

        public Dictionary<string, ProductOperationView> GetMandatoryProducts()
        {
            if (_mandatoryProducts == null || _mandatoryProducts.Count <= 0)
            {
                return null;
            }
            return _mandatoryProducts;
        }

        #endregion

        #region private functions

        /// <summary>
        /// Wraps a view for SetProductUnitPrices with no attribute views; a null input gives null.
        /// </summary>
        private ExtendedProductOperationView GetExtendedProductOperation(ProductOperationView productOperation)
        {
            ExtendedProductOperationView extendedProductOperation = null;

            if (productOperation != null)
            {
                extendedProductOperation = new ExtendedProductOperationView();
                extendedProductOperation.ProductOperation = productOperation;
                extendedProductOperation.AttributeViews = null;
            }

            return extendedProductOperation;
        }

        #endregion
    }
}
