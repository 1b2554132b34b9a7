/*
 * Lays out the attributes to be entered in the additional-data window as a grid of Attribute
 * objects, with one row per unit of the main product (or a single row otherwise) and one column
 * per attribute slot, then decides which cells get a control of their own.
 * GetMaximumSizeOfAttributesArray sizes the grid from the same service queries and fields that
 * InitializeAttributesArray walks, so the two must keep the same column order: main product,
 * mandatory products, selected package products, then selected possible products. Each slot starts
 * from a clone of its attribute type whose default is seeded with any value already stored for
 * that operation, payment, B2B customer or transaction. A final pass marks the cells to show, and
 * it flags a type with ApplyToAll when all its remaining copies hold the same value. The Find
 * methods then walk the grid in row-major order from a caller-held position to the next cell whose
 * control must be shown.
 */
#region Using directives

using GCashDeskService;
using Torvozo.CashDeskServices;
using Torvozo.Services;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using AttributeValueRestrictions = Torvozo.Services.AttributeValueRestrictionsEnum;

#endregion

namespace Torvozo.CashDeskApplication
{
    #region AdditionalDataWindowManager

    internal partial class AdditionalDataWindowManager : Torvozo.PresentationLayer.AdditionalDataWindowManager
    {
        #region Methods

        /// <summary>
        /// Rebuilds _attributesArray from whichever source is set, checked in this order:
        /// _productOperation, _paymentOperation, _b2bCustomer, then (only when
        /// _productOperationArray is null) _attributeTypeViews or transaction attribute
        /// modification. Every cell starts with ControlMustBeShow false. The closing pass then
        /// switches on the cells to present and sets ApplyToAll on shared values. When either grid
        /// dimension is zero, the field ends up null instead of an empty array, and
        /// FindFirstValidAttribute and FindNextValidAttribute treat that as "nothing to show".
        /// </summary>
        private void InitializeAttributesArray()
        {
            int maxSizeI = 0;
            int maxSizeJ = 0;
            // j is the next free column. The product sections share it, so each section writes its
            // block to the right of the blocks written before it.
            int j;

            // The size has to cover every column the fill below writes. Otherwise an assignment
            // such as _attributesArray[k, m] would throw IndexOutOfRangeException, so both methods
            // must follow the same sources and formulas.
            GetMaximumSizeOfAttributesArray(out maxSizeI, out maxSizeJ);

            if (maxSizeI > 0 && maxSizeJ > 0)
            {
                _attributesArray = new Attribute[maxSizeI, maxSizeJ];

                // Cells that no section fills stay null, and every later scan in this file tests
                // for null before touching a cell.
                for (int i = 0; i < maxSizeI; i++)
                {
                    for (int k = 0; k < maxSizeJ; k++)
                    {
                        _attributesArray[i, k] = null;
                    }
                }

                j = 0;

                // Product mode packs all related products into one row per main-product unit. For
                // example, a main product with 2 types followed by a mandatory product with
                // QuantityPerMainProduct 3 and 1 type gives columns 0-1 for the main product and
                // 2-4 for the mandatory product.
                if (_productOperation != null)
                {
                    #region Product

                    // These are the same attribute types GetMaximumSizeOfAttributesArray counted
                    // for the main product. The column count written here only matches that count
                    // if the service returns the same list both times.
                    AttributeTypeView[] attributeTypeViews = ProductAdditionalDataServiceManager.MyInstance.GetProductAttributeTypes(_context.Login, _context.Shift, _context.Transaction, _productOperation);

                    if (attributeTypeViews != null && attributeTypeViews.Length > 0)
                    {
                        // Each unit gets its own row k. Math.Abs makes a negative quantity fill as
                        // many rows as a positive one, so -2 fills rows 0 and 1, matching the row
                        // count set during sizing.
                        for (int k = 0; k < Math.Abs(_productOperation.Quantity); k++)
                        {
                            // Fresh clones are made for every unit so that the stored value seeded
                            // into one unit's defaults does not leak into another unit's row.
                            BindingList<AttributeTypeView> tmpAttributeTypeViews = new BindingList<AttributeTypeView>();
                            AttributeView[] productAttributes;
                            bool[] productAttributesValueSkipped = null;
                            int count;
                            int column;

                            #region Attribute

                            foreach (AttributeTypeView attributeTypeView in attributeTypeViews)
                            {
                                // A clone that comes back null is dropped, so the list can be
                                // shorter than attributeTypeViews and the row then has fewer
                                // filled columns.
                                AttributeTypeView tmpAttributeTypeView = CloneAttributeTypeView(attributeTypeView);
                                if (tmpAttributeTypeView != null)
                                {
                                    tmpAttributeTypeViews.Add(tmpAttributeTypeView);
                                }
                            }

                            // The unit index passed to the service is 1-based, so row k holds the
                            // values stored for unit k + 1.
                            productAttributes = ProductAdditionalDataServiceManager.MyInstance.GetProductAttributes(_context.Login, _context.Shift, _context.Transaction, _productOperation, (k + 1));

                            // Skip flags exist only when stored values came back. When they
                            // didn't, the array stays null and the Attributes built below keep
                            // whatever ValueSkipped the constructor gives them.
                            if (productAttributes != null && productAttributes.Length > 0)
                            {
                                productAttributesValueSkipped = new bool[tmpAttributeTypeViews.Count];
                                count = 0;

                                // Each stored value goes to the first clone whose type Id matches
                                // it. A stored value whose type is not among the clones is
                                // ignored.
                                foreach (AttributeView productAttribute in productAttributes)
                                {
                                    if (tmpAttributeTypeViews != null && tmpAttributeTypeViews.Count > 0)
                                    {
                                        foreach (AttributeTypeView tmpAttributeTypeView in tmpAttributeTypeViews)
                                        {
                                            if (tmpAttributeTypeView.Id == productAttribute.AttributeTypeId)
                                            {
                                                // The stored value becomes the clone's default. For
                                                // a list type that accepts free entries, it is also
                                                // set on the ValueOutsideList view, so the value is
                                                // present whichever of the two views the control
                                                // reads.
                                                tmpAttributeTypeView.DefaultValue = productAttribute.Value;
                                                if (tmpAttributeTypeView is ListAttributeTypeView && ((ListAttributeTypeView) tmpAttributeTypeView).ValueOutsideListAuthorized)
                                                {
                                                    ((AttributeTypeView) ((ListAttributeTypeView) tmpAttributeTypeView).ValueOutsideList).DefaultValue = productAttribute.Value;
                                                }
                                                // A flag is set only for stored values that matched
                                                // an attribute type, at the position of that type's
                                                // clone. The flags therefore follow the order of the
                                                // clones they are read back against below, and
                                                // clones with no stored value stay false.
                                                // A value counts as skipped only when old
                                                // values may be invalidated and the stored value is
                                                // null or prints as empty.
                                                productAttributesValueSkipped[tmpAttributeTypeViews.IndexOf(tmpAttributeTypeView)] = _allowToInvalidateOldAttributes && (productAttribute.Value == null || string.IsNullOrEmpty(productAttribute.Value.ToString()));
                                                break;
                                            }
                                        }
                                    }
                                }
                            }

                            // column restarts at 0 for every unit, so every row of the main
                            // product uses the same column layout.
                            column = 0;
                            count = 0;

                            if (tmpAttributeTypeViews != null && tmpAttributeTypeViews.Count > 0)
                            {
                                foreach (AttributeTypeView tmpAttributeTypeView in tmpAttributeTypeViews)
                                {
                                    // The main product passes the total unit count and its own
                                    // unit index k. The last two arguments are 1 and 0 because it
                                    // has one copy per unit, unlike the related products below,
                                    // which pass QuantityPerMainProduct and the copy index l.
                                    _attributesArray[k, column] = new Attribute(_context, this, _productOperation, tmpAttributeTypeView, Math.Abs(_productOperation.Quantity), k, 1, 0);
                                    // Every cell starts hidden. Only the final pass at the end of
                                    // this method decides which controls are shown.
                                    _attributesArray[k, column].ControlMustBeShow = false;
                                    if (productAttributesValueSkipped != null)
                                    {
                                        // count moves in step with the clone order, which is the
                                        // order the flags were written in through IndexOf.
                                        _attributesArray[k, column].ValueSkipped = productAttributesValueSkipped[count];
                                    }
                                    count++;
                                    column++;
                                }
                            }
                            // After the loop, j equals the main product's filled column count, and
                            // later sections start there. If the quantity is 0 or no types exist,
                            // j stays 0.
                            j = column;

                            #endregion Attribute
                        }
                    }

                    // Each mandatory product takes a block of abs(QuantityPerMainProduct) ×
                    // type-count columns, one group of types per copy belonging to a single
                    // main-product unit.
                    if (_mandatoryProductsList != null && _mandatoryProductsList.Count > 0)
                    {
                        foreach (ProductOperationView mandatoryProduct in _mandatoryProductsList)
                        {
                            attributeTypeViews = ProductAdditionalDataServiceManager.MyInstance.GetProductAttributeTypes(_context.Login, _context.Shift, _context.Transaction, mandatoryProduct);

                            if (attributeTypeViews != null && attributeTypeViews.Length > 0)
                            {
                                // Row k again stands for main-product unit k, so the copies tied
                                // to that unit sit on the same row as the main product's own
                                // attributes.
                                for (int k = 0; k < Math.Abs(mandatoryProduct.Quantity); k++)
                                {
                                    for (int l = 0; l < Math.Abs(mandatoryProduct.QuantityPerMainProduct); l++)
                                    {
                                        BindingList<AttributeTypeView> tmpAttributeTypeViews = new BindingList<AttributeTypeView>();
                                        // The service is asked for a 1-based running copy number
                                        // across units. With QuantityPerMainProduct 2, unit k = 1
                                        // and copy l = 0 give 2 × 1 + 0 + 1 = 3, the first copy of
                                        // the second unit.
                                        int quantityIndex = ((Math.Abs(mandatoryProduct.QuantityPerMainProduct) * k) + l + 1);
                                        AttributeView[] productAttributes;
                                        bool[] productAttributesValueSkipped = null;
                                        int count;
                                        int m;

                                        #region Attribute

                                        foreach (AttributeTypeView attributeTypeView in attributeTypeViews)
                                        {
                                            AttributeTypeView tmpAttributeTypeView = CloneAttributeTypeView(attributeTypeView);
                                            if (tmpAttributeTypeView != null)
                                            {
                                                tmpAttributeTypeViews.Add(tmpAttributeTypeView);
                                            }
                                        }

                                        // Stored values are fetched per copy, so different copies
                                        // of the same mandatory product can come back with
                                        // different values.
                                        productAttributes = ProductAdditionalDataServiceManager.MyInstance.GetProductAttributes(_context.Login, _context.Shift, _context.Transaction, mandatoryProduct, quantityIndex);

                                        if (productAttributes != null && productAttributes.Length > 0)
                                        {
                                            productAttributesValueSkipped = new bool[tmpAttributeTypeViews.Count];
                                            count = 0;

                                            foreach (AttributeView productAttribute in productAttributes)
                                            {
                                                if (tmpAttributeTypeViews != null && tmpAttributeTypeViews.Count > 0)
                                                {
                                                    foreach (AttributeTypeView tmpAttributeTypeView in tmpAttributeTypeViews)
                                                    {
                                                        if (tmpAttributeTypeView.Id == productAttribute.AttributeTypeId)
                                                        {
                                                            tmpAttributeTypeView.DefaultValue = productAttribute.Value;
                                                            if (tmpAttributeTypeView is ListAttributeTypeView && ((ListAttributeTypeView) tmpAttributeTypeView).ValueOutsideListAuthorized)
                                                            {
                                                                ((AttributeTypeView) ((ListAttributeTypeView) tmpAttributeTypeView).ValueOutsideList).DefaultValue = productAttribute.Value;
                                                            }
                                                            productAttributesValueSkipped[tmpAttributeTypeViews.IndexOf(tmpAttributeTypeView)] = _allowToInvalidateOldAttributes && (productAttribute.Value == null || string.IsNullOrEmpty(productAttribute.Value.ToString()));
                                                            break;
                                                        }
                                                    }
                                                }
                                            }
                                        }

                                        // Copy l starts l whole type groups into this product's
                                        // block. With j = 3, 2 types and l = 1, m = 3 + 1 × 2 = 5,
                                        // so the copy fills columns 5 and 6. The offset uses
                                        // attributeTypeViews.Length rather than the clone count,
                                        // so a dropped clone leaves a null cell at the end of the
                                        // group.
                                        m = j + l * attributeTypeViews.Length;
                                        count = 0;

                                        if (tmpAttributeTypeViews != null && tmpAttributeTypeViews.Count > 0)
                                        {
                                            foreach (AttributeTypeView tmpAttributeTypeView in tmpAttributeTypeViews)
                                            {
                                                // Besides its own totals, each Attribute gets its
                                                // unit index k and copy index l, which tie it back
                                                // to the quantity index that was used to fetch its
                                                // stored values.
                                                _attributesArray[k, m] = new Attribute(_context, this, mandatoryProduct, tmpAttributeTypeView, Math.Abs(mandatoryProduct.Quantity), k, Math.Abs(mandatoryProduct.QuantityPerMainProduct), l);
                                                _attributesArray[k, m].ControlMustBeShow = false;
                                                if (productAttributesValueSkipped != null)
                                                {
                                                    _attributesArray[k, m].ValueSkipped = productAttributesValueSkipped[count];
                                                }
                                                count++;
                                                m++;
                                            }
                                        }

                                        #endregion Attribute
                                    }
                                }
                            }
                            // j advances by the full block width, matching the term added for this
                            // product during sizing. An empty type array adds 0, and a null one is
                            // skipped.
                            if (attributeTypeViews != null)
                            {
                                j += Math.Abs(mandatoryProduct.QuantityPerMainProduct) * attributeTypeViews.Length;
                            }
                        }
                    }

                    // This section also needs _controlPackageProducts, which sizing does not
                    // check. When that field is null, the columns reserved for package products
                    // stay null and are skipped by every scan.
                    if (_controlPackageProducts != null && _selectedPossiblePackageProducts != null && _selectedPossiblePackageProducts.Count > 0)
                    {
                        // Package products come from the dictionary keys. Sizing enumerates the
                        // same keys, so the two orders agree only while the dictionary is not
                        // changed between the two calls.
                        foreach (ProductOperationView selectedPossiblePackageProductOperation in _selectedPossiblePackageProducts.Keys)
                        {
                            attributeTypeViews = ProductAdditionalDataServiceManager.MyInstance.GetProductAttributeTypes(_context.Login, _context.Shift, _context.Transaction, selectedPossiblePackageProductOperation);

                            if (attributeTypeViews != null && attributeTypeViews.Length > 0)
                            {
                                // The block for each package product is filled the same way as a
                                // mandatory product's block: row k for the unit, group l for the
                                // copy, starting at column j.
                                for (int k = 0; k < Math.Abs(selectedPossiblePackageProductOperation.Quantity); k++)
                                {
                                    for (int l = 0; l < Math.Abs(selectedPossiblePackageProductOperation.QuantityPerMainProduct); l++)
                                    {
                                        BindingList<AttributeTypeView> tmpAttributeTypeViews = new BindingList<AttributeTypeView>();
                                        int quantityIndex = ((Math.Abs(selectedPossiblePackageProductOperation.QuantityPerMainProduct) * k) + l + 1);
                                        AttributeView[] productAttributes;
                                        bool[] productAttributesValueSkipped = null;
                                        int count;
                                        int m;

                                        #region Attribute

                                        foreach (AttributeTypeView attributeTypeView in attributeTypeViews)
                                        {
                                            AttributeTypeView tmpAttributeTypeView = CloneAttributeTypeView(attributeTypeView);
                                            if (tmpAttributeTypeView != null)
                                            {
                                                tmpAttributeTypeViews.Add(tmpAttributeTypeView);
                                            }
                                        }

                                        productAttributes = ProductAdditionalDataServiceManager.MyInstance.GetProductAttributes(_context.Login, _context.Shift, _context.Transaction, selectedPossiblePackageProductOperation, quantityIndex);

                                        if (productAttributes != null && productAttributes.Length > 0)
                                        {
                                            productAttributesValueSkipped = new bool[tmpAttributeTypeViews.Count];
                                            count = 0;

                                            foreach (AttributeView productAttribute in productAttributes)
                                            {
                                                if (tmpAttributeTypeViews != null && tmpAttributeTypeViews.Count > 0)
                                                {
                                                    foreach (AttributeTypeView tmpAttributeTypeView in tmpAttributeTypeViews)
                                                    {
                                                        if (tmpAttributeTypeView.Id == productAttribute.AttributeTypeId)
                                                        {
                                                            tmpAttributeTypeView.DefaultValue = productAttribute.Value;
                                                            if (tmpAttributeTypeView is ListAttributeTypeView && ((ListAttributeTypeView) tmpAttributeTypeView).ValueOutsideListAuthorized)
                                                            {
                                                                ((AttributeTypeView) ((ListAttributeTypeView) tmpAttributeTypeView).ValueOutsideList).DefaultValue = productAttribute.Value;
                                                            }
                                                            productAttributesValueSkipped[tmpAttributeTypeViews.IndexOf(tmpAttributeTypeView)] = _allowToInvalidateOldAttributes && (productAttribute.Value == null || string.IsNullOrEmpty(productAttribute.Value.ToString()));
                                                            break;
                                                        }
                                                    }
                                                }
                                            }
                                        }

                                        // The offset follows the same j + l × type-count formula
                                        // as the mandatory products, so each copy's group sits
                                        // directly after the previous copy's group.
                                        m = j + l * attributeTypeViews.Length;
                                        count = 0;

                                        if (tmpAttributeTypeViews != null && tmpAttributeTypeViews.Count > 0)
                                        {
                                            foreach (AttributeTypeView tmpAttributeTypeView in tmpAttributeTypeViews)
                                            {
                                                _attributesArray[k, m] = new Attribute(_context, this, selectedPossiblePackageProductOperation, tmpAttributeTypeView, Math.Abs(selectedPossiblePackageProductOperation.Quantity), k, Math.Abs(selectedPossiblePackageProductOperation.QuantityPerMainProduct), l);
                                                _attributesArray[k, m].ControlMustBeShow = false;
                                                if (productAttributesValueSkipped != null)
                                                {
                                                    _attributesArray[k, m].ValueSkipped = productAttributesValueSkipped[count];
                                                }
                                                count++;
                                                m++;
                                            }
                                        }

                                        #endregion Attribute
                                    }
                                }
                            }
                            if (attributeTypeViews != null)
                            {
                                // Advancing j here keeps the selected possible products, the next
                                // section, to the right of every package product block.
                                j += Math.Abs(selectedPossiblePackageProductOperation.QuantityPerMainProduct) * attributeTypeViews.Length;
                            }
                        }
                    }

                    // This section also depends on _additionalProductsControlManager being set,
                    // which sizing ignores. Without it, the columns counted for possible products
                    // stay null.
                    if (_additionalProductsControlManager != null && _selectedPossibleProducts != null && _selectedPossibleProducts.Count > 0)
                    {
                        foreach (ProductOperationView selectedPossibleProductOperation in _selectedPossibleProducts)
                        {
                            attributeTypeViews = ProductAdditionalDataServiceManager.MyInstance.GetProductAttributeTypes(_context.Login, _context.Shift, _context.Transaction, selectedPossibleProductOperation);

                            if (attributeTypeViews != null && attributeTypeViews.Length > 0)
                            {
                                // The unit and copy loops, quantity index and column offset follow
                                // the mandatory-product pattern, so the three related-product
                                // sections lay out their blocks identically.
                                for (int k = 0; k < Math.Abs(selectedPossibleProductOperation.Quantity); k++)
                                {
                                    for (int l = 0; l < Math.Abs(selectedPossibleProductOperation.QuantityPerMainProduct); l++)
                                    {
                                        BindingList<AttributeTypeView> tmpAttributeTypeViews = new BindingList<AttributeTypeView>();
                                        int quantityIndex = ((Math.Abs(selectedPossibleProductOperation.QuantityPerMainProduct) * k) + l + 1);
                                        AttributeView[] productAttributes;
                                        bool[] productAttributesValueSkipped = null;
                                        int count;
                                        int m;

                                        #region Attribute

                                        foreach (AttributeTypeView attributeTypeView in attributeTypeViews)
                                        {
                                            AttributeTypeView tmpAttributeTypeView = CloneAttributeTypeView(attributeTypeView);
                                            if (tmpAttributeTypeView != null)
                                            {
                                                tmpAttributeTypeViews.Add(tmpAttributeTypeView);
                                            }
                                        }

                                        productAttributes = ProductAdditionalDataServiceManager.MyInstance.GetProductAttributes(_context.Login, _context.Shift, _context.Transaction, selectedPossibleProductOperation, quantityIndex);

                                        if (productAttributes != null && productAttributes.Length > 0)
                                        {
                                            productAttributesValueSkipped = new bool[tmpAttributeTypeViews.Count];
                                            count = 0;

                                            foreach (AttributeView productAttribute in productAttributes)
                                            {
                                                if (tmpAttributeTypeViews != null && tmpAttributeTypeViews.Count > 0)
                                                {
                                                    foreach (AttributeTypeView tmpAttributeTypeView in tmpAttributeTypeViews)
                                                    {
                                                        if (tmpAttributeTypeView.Id == productAttribute.AttributeTypeId)
                                                        {
                                                            tmpAttributeTypeView.DefaultValue = productAttribute.Value;
                                                            if (tmpAttributeTypeView is ListAttributeTypeView && ((ListAttributeTypeView) tmpAttributeTypeView).ValueOutsideListAuthorized)
                                                            {
                                                                ((AttributeTypeView) ((ListAttributeTypeView) tmpAttributeTypeView).ValueOutsideList).DefaultValue = productAttribute.Value;
                                                            }
                                                            productAttributesValueSkipped[tmpAttributeTypeViews.IndexOf(tmpAttributeTypeView)] = _allowToInvalidateOldAttributes && (productAttribute.Value == null || string.IsNullOrEmpty(productAttribute.Value.ToString()));
                                                            break;
                                                        }
                                                    }
                                                }
                                            }
                                        }

                                        m = j + l * attributeTypeViews.Length;
                                        count = 0;

                                        if (tmpAttributeTypeViews != null && tmpAttributeTypeViews.Count > 0)
                                        {
                                            foreach (AttributeTypeView tmpAttributeTypeView in tmpAttributeTypeViews)
                                            {
                                                _attributesArray[k, m] = new Attribute(_context, this, selectedPossibleProductOperation, tmpAttributeTypeView, Math.Abs(selectedPossibleProductOperation.Quantity), k, Math.Abs(selectedPossibleProductOperation.QuantityPerMainProduct), l);
                                                _attributesArray[k, m].ControlMustBeShow = false;
                                                if (productAttributesValueSkipped != null)
                                                {
                                                    _attributesArray[k, m].ValueSkipped = productAttributesValueSkipped[count];
                                                }
                                                count++;
                                                m++;
                                            }
                                        }

                                        #endregion Attribute
                                    }
                                }
                            }
                            if (attributeTypeViews != null)
                            {
                                // After the last possible product, j equals the total number of
                                // columns the product mode reserved, as long as every section
                                // above was actually filled.
                                j += Math.Abs(selectedPossibleProductOperation.QuantityPerMainProduct) * attributeTypeViews.Length;
                            }
                        }
                    }

                    #endregion Product
                }
                else if (_paymentOperation != null)
                {
                    #region Payment

                    // Payment mode uses a single row. Its attribute types come from
                    // _paymentAttributes rather than from a service call, and the stored values
                    // come from the payment operation.
                    if (_paymentAttributes != null && _paymentAttributes.Count > 0)
                    {
                        BindingList<AttributeTypeView> tmpAttributeTypeViews = new BindingList<AttributeTypeView>();
                        AttributeView[] paymentAttributes;
                        bool[] paymentAttributesValueSkipped = null;
                        int count;

                        #region Attribute

                        if (_paymentAttributes != null && _paymentAttributes.Count > 0)
                        {
                            foreach (AttributeTypeView attributeTypeView in _paymentAttributes)
                            {
                                AttributeTypeView tmpAttributeTypeView = CloneAttributeTypeView(attributeTypeView);
                                if (tmpAttributeTypeView != null)
                                {
                                    tmpAttributeTypeViews.Add(tmpAttributeTypeView);
                                }
                            }
                        }

                        // The payment has no unit or copy index, so one set of stored values
                        // covers the whole row.
                        paymentAttributes = PaymentAdditionalDataServiceManager.MyInstance.GetPaymentAttributes(_context.Login, _context.Shift, _context.Transaction, _paymentOperation);

                        if (paymentAttributes != null && paymentAttributes.Length > 0)
                        {
                            paymentAttributesValueSkipped = new bool[tmpAttributeTypeViews.Count];
                            count = 0;

                            foreach (AttributeView paymentAttribute in paymentAttributes)
                            {
                                if (tmpAttributeTypeViews != null && tmpAttributeTypeViews.Count > 0)
                                {
                                    foreach (AttributeTypeView tmpAttributeTypeView in tmpAttributeTypeViews)
                                    {
                                        if (tmpAttributeTypeView.Id == paymentAttribute.AttributeTypeId)
                                        {
                                            tmpAttributeTypeView.DefaultValue = paymentAttribute.Value;
                                            if (tmpAttributeTypeView is ListAttributeTypeView && ((ListAttributeTypeView) tmpAttributeTypeView).ValueOutsideListAuthorized)
                                            {
                                                ((AttributeTypeView) ((ListAttributeTypeView) tmpAttributeTypeView).ValueOutsideList).DefaultValue = paymentAttribute.Value;
                                            }
                                            paymentAttributesValueSkipped[tmpAttributeTypeViews.IndexOf(tmpAttributeTypeView)] = _allowToInvalidateOldAttributes && (paymentAttribute.Value == null || string.IsNullOrEmpty(paymentAttribute.Value.ToString()));
                                            break;
                                        }
                                    }
                                }
                            }
                        }

                        count = 0;

                        if (tmpAttributeTypeViews != null && tmpAttributeTypeViews.Count > 0)
                        {
                            foreach (AttributeTypeView tmpAttributeTypeView in tmpAttributeTypeViews)
                            {
                                // This constructor overload takes the payment operation and no
                                // quantity or index arguments, matching the single-row layout
                                // where j simply counts up from 0.
                                _attributesArray[0, j] = new Attribute(_context, this, _paymentOperation, tmpAttributeTypeView);
                                _attributesArray[0, j].ControlMustBeShow = false;
                                if (paymentAttributesValueSkipped != null)
                                {
                                    _attributesArray[0, j].ValueSkipped = paymentAttributesValueSkipped[count];
                                }
                                count++;
                                j++;
                            }
                        }

                        #endregion Attribute
                    }

                    #endregion Payment
                }
                else if (_b2bCustomer != null)
                {
                    #region B2B Customer

                    // B2B customer mode mirrors payment mode: one row, types from _b2bAttributes,
                    // and stored values read for the customer.
                    if (_b2bAttributes != null && _b2bAttributes.Count > 0)
                    {
                        BindingList<AttributeTypeView> tmpAttributeTypeViews = new BindingList<AttributeTypeView>();
                        AttributeView[] b2bCustomerAttributes;
                        bool[] b2bCustomerAttributesValueSkipped = null;
                        int count;

                        #region Attribute

                        if (_b2bAttributes != null && _b2bAttributes.Count > 0)
                        {
                            foreach (AttributeTypeView attributeTypeView in _b2bAttributes)
                            {
                                AttributeTypeView tmpAttributeTypeView = CloneAttributeTypeView(attributeTypeView);
                                if (tmpAttributeTypeView != null)
                                {
                                    tmpAttributeTypeViews.Add(tmpAttributeTypeView);
                                }
                            }
                        }

                        // The query passes the context's current product operation together with
                        // the customer, so the values returned depend on both.
                        b2bCustomerAttributes = B2BCustomerAdditionalDataServiceManager.MyInstance.GetB2BCustomerAttributes(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _b2bCustomer);

                        if (b2bCustomerAttributes != null && b2bCustomerAttributes.Length > 0)
                        {
                            b2bCustomerAttributesValueSkipped = new bool[tmpAttributeTypeViews.Count];
                            count = 0;

                            foreach (AttributeView paymentAttribute in b2bCustomerAttributes)
                            {
                                if (tmpAttributeTypeViews != null && tmpAttributeTypeViews.Count > 0)
                                {
                                    foreach (AttributeTypeView tmpAttributeTypeView in tmpAttributeTypeViews)
                                    {
                                        if (tmpAttributeTypeView.Id == paymentAttribute.AttributeTypeId)
                                        {
                                            tmpAttributeTypeView.DefaultValue = paymentAttribute.Value;
                                            if (tmpAttributeTypeView is ListAttributeTypeView && ((ListAttributeTypeView) tmpAttributeTypeView).ValueOutsideListAuthorized)
                                            {
                                                ((AttributeTypeView) ((ListAttributeTypeView) tmpAttributeTypeView).ValueOutsideList).DefaultValue = paymentAttribute.Value;
                                            }
                                            b2bCustomerAttributesValueSkipped[tmpAttributeTypeViews.IndexOf(tmpAttributeTypeView)] = _allowToInvalidateOldAttributes && (paymentAttribute.Value == null || string.IsNullOrEmpty(paymentAttribute.Value.ToString()));
                                            break;
                                        }
                                    }
                                }
                            }
                        }

                        count = 0;

                        if (tmpAttributeTypeViews != null && tmpAttributeTypeViews.Count > 0)
                        {
                            foreach (AttributeTypeView tmpAttributeTypeView in tmpAttributeTypeViews)
                            {
                                // Cells are filled left to right in clone order. Clones that were
                                // dropped leave the last reserved columns null.
                                _attributesArray[0, j] = new Attribute(_context, this, _b2bCustomer, tmpAttributeTypeView);
                                _attributesArray[0, j].ControlMustBeShow = false;
                                if (b2bCustomerAttributesValueSkipped != null)
                                {
                                    _attributesArray[0, j].ValueSkipped = b2bCustomerAttributesValueSkipped[count];
                                }
                                count++;
                                j++;
                            }
                        }

                        #endregion Attribute
                    }

                    #endregion B2B Customer
                }
                else if (_productOperationArray == null)
                {
                    // When explicit _attributeTypeViews are given, they take precedence over
                    // transaction modification. No stored values are read and no skip flags are
                    // set, so each cell starts from the view's own default.
                    if (_attributeTypeViews != null)
                    {
                        #region AttributeTypeViews

                        foreach (AttributeTypeView attrType in _attributeTypeViews)
                        {
                            // The view is passed as is, without a clone, which differs from the
                            // other modes.
                            _attributesArray[0, j] = new Attribute(_context, this, attrType);
                            _attributesArray[0, j].ControlMustBeShow = false;
                            j++;
                        }

                        #endregion AttributeTypeViews
                    }
                    else if (_transactionAttributesModification)
                    {
                        #region Transaction Attributes

                        // Transaction modification mode reads the values already stored on the
                        // transaction and seeds the clones of _transactionAttributes with them, in
                        // the same way as the payment and B2B modes.
                        if (_transactionAttributes != null && _transactionAttributes.Count > 0)
                        {
                            BindingList<AttributeTypeView> tmpTransactionAttributes = new BindingList<AttributeTypeView>();
                            AttributeView[] transactionAttributes;
                            bool[] transactionAttributesValueSkipped = null;
                            int count;

                            if (_transactionAttributes != null && _transactionAttributes.Count > 0)
                            {
                                foreach (AttributeTypeView attributeTypeView in _transactionAttributes)
                                {
                                    AttributeTypeView tmpAttributeTypeView = CloneAttributeTypeView(attributeTypeView);
                                    if (tmpAttributeTypeView != null)
                                    {
                                        tmpTransactionAttributes.Add(tmpAttributeTypeView);
                                    }
                                }
                            }

                            // There is no operation argument here, so one set of stored values
                            // applies to the whole transaction.
                            transactionAttributes = TransactionAdditionalDataServiceManager.MyInstance.GetTransactionAttributes(_context.Login, _context.Shift, _context.Transaction);

                            if (transactionAttributes != null && transactionAttributes.Length > 0)
                            {
                                transactionAttributesValueSkipped = new bool[tmpTransactionAttributes.Count];
                                count = 0;

                                foreach (AttributeView transactionAttribute in transactionAttributes)
                                {
                                    if (tmpTransactionAttributes != null && tmpTransactionAttributes.Count > 0)
                                    {
                                        foreach (AttributeTypeView tmpAttributeTypeView in tmpTransactionAttributes)
                                        {
                                            if (tmpAttributeTypeView.Id == transactionAttribute.AttributeTypeId)
                                            {
                                                tmpAttributeTypeView.DefaultValue = transactionAttribute.Value;
                                                if (tmpAttributeTypeView is ListAttributeTypeView && ((ListAttributeTypeView) tmpAttributeTypeView).ValueOutsideListAuthorized)
                                                {
                                                    ((AttributeTypeView) ((ListAttributeTypeView) tmpAttributeTypeView).ValueOutsideList).DefaultValue = transactionAttribute.Value;
                                                }
                                                transactionAttributesValueSkipped[tmpTransactionAttributes.IndexOf(tmpAttributeTypeView)] = _allowToInvalidateOldAttributes && (transactionAttribute.Value == null || string.IsNullOrEmpty(transactionAttribute.Value.ToString()));
                                                break;
                                            }
                                        }
                                    }
                                }
                            }

                            count = 0;

                            if (tmpTransactionAttributes != null && tmpTransactionAttributes.Count > 0)
                            {
                                foreach (AttributeTypeView tmpAttributeTypeView in tmpTransactionAttributes)
                                {
                                    // This constructor overload takes only the type view, the same
                                    // overload the explicit _attributeTypeViews mode uses.
                                    _attributesArray[0, j] = new Attribute(_context, this, tmpAttributeTypeView);
                                    _attributesArray[0, j].ControlMustBeShow = false;
                                    if (transactionAttributesValueSkipped != null)
                                    {
                                        _attributesArray[0, j].ValueSkipped = transactionAttributesValueSkipped[count];
                                    }
                                    count++;
                                    j++;
                                }
                            }
                        }

                        #endregion Transaction Attributes
                    }
                }

                // Maps a type Id to the value settled for all its copies. Once an Id is in here,
                // any later cell of that type matches none of the branches below and keeps
                // ControlMustBeShow false.
                Dictionary<string, object> attributeTypeValues = new Dictionary<string, object>();

                // The decision pass walks the grid in row-major order, the same order the Find
                // methods use, so the first shown copy of a type is also the first one the window
                // reaches.
                for (int idxI = 0; idxI < _attributesArray.GetLength(0); idxI++)
                {
                    for (int idxJ = 0; idxJ < _attributesArray.GetLength(1); idxJ++)
                    {
                        Attribute attribute = _attributesArray[idxI, idxJ];

                        // Null cells and cells without a type Id stay hidden.
                        if (attribute != null && attribute.AttributeTypeView != null && !string.IsNullOrEmpty(attribute.AttributeTypeView.Id))
                        {
                            // Types filled by parsing a line barcode are always shown on every
                            // copy and never merged into a shared value.
                            if ((attribute.AttributeTypeView.AttributeValueRestrictions & AttributeValueRestrictions.ParsingOfLineBarCode) == AttributeValueRestrictions.ParsingOfLineBarCode)
                            {
                                attribute.ControlMustBeShow = true;
                            }
                            else if (_attributeTypeViews != null || _transactionAttributesModification)
                            {
                                // With explicit type views or transaction attributes there is only
                                // one row, so every cell is shown and nothing is merged.
                                attribute.ControlMustBeShow = true;
                            }
                            else if (!attributeTypeValues.ContainsKey(attribute.AttributeTypeView.Id))
                            {
                                // This is the first copy of its type that hasn't been settled, so
                                // it gets a control. The scan below checks whether all later
                                // copies agree with it.
                                attribute.ControlMustBeShow = true;

                                bool stillSame = true;

                                // The scan starts just after the current cell, continues with the
                                // later rows from column 0, and covers every column. A type shared
                                // by the main product and a related product is therefore compared
                                // across both blocks.
                                for (int i = idxI; stillSame && i < _attributesArray.GetLength(0); i++)
                                {
                                    int start = 0;

                                    if (i == idxI)
                                    {
                                        start = idxJ + 1;
                                    }
                                    else
                                    {
                                        start = 0;
                                    }

                                    for (int k = start; stillSame && k < _attributesArray.GetLength(1); k++)
                                    {
                                        // Only cells with the same type Id take part in the
                                        // comparison. Cells of other types are passed over.
                                        if (_attributesArray[i, k] != null && _attributesArray[i, k].AttributeTypeView != null && attribute.AttributeTypeView != null && !string.IsNullOrEmpty(_attributesArray[i, k].AttributeTypeView.Id) && _attributesArray[i, k].AttributeTypeView.Id == attribute.AttributeTypeView.Id)
                                        {
                                            string attributeValue = null;
                                            string attributesArrayValue = null;

                                            // Values are compared as strings. Null becomes the
                                            // empty string, a ListItemView is compared by its Id,
                                            // and anything else by ToString(), so a list item and
                                            // a plain value that print alike can still compare
                                            // equal.
                                            if (attribute.Value == null)
                                            {
                                                attributeValue = string.Empty;
                                            }
                                            else if (attribute.Value is ListItemView)
                                            {
                                                attributeValue = ((ListItemView) attribute.Value).Id;
                                            }
                                            else
                                            {
                                                attributeValue = attribute.Value.ToString();
                                            }

                                            if (_attributesArray[i, k].Value == null)
                                            {
                                                attributesArrayValue = string.Empty;
                                            }
                                            else if (_attributesArray[i, k].Value is ListItemView)
                                            {
                                                attributesArrayValue = ((ListItemView) _attributesArray[i, k].Value).Id;
                                            }
                                            else
                                            {
                                                attributesArrayValue = _attributesArray[i, k].Value.ToString();
                                            }

                                            // The comparison is an exact string match. The first
                                            // difference clears stillSame, and the loop conditions
                                            // then stop both loops.
                                            if (!attributeValue.Equals(attributesArrayValue))
                                            {
                                                stillSame = false;
                                                continue;
                                            }
                                        }
                                    }
                                }

                                // Worked case: a type on three units holding x, y, x. Row 0 sees y
                                // and is not settled. Row 1 sees x and is not settled. Row 2 has
                                // no later copy, so it is settled alone. All three rows are shown.
                                // With x, x, x, only row 0 is shown and the other two stay hidden.
                                if (stillSame)
                                {
                                    bool isEditable = true;

                                    // A value is locked when old values may not be invalidated,
                                    // the type uses its default value, and it is neither mandatory
                                    // nor displayed-only. The barcode case cannot reach this point
                                    // because of the first branch.
                                    if (!_allowToInvalidateOldAttributes && (attribute.AttributeTypeView.AttributeValueRestrictions & AttributeValueRestrictions.UseDefaultValue) == AttributeValueRestrictions.UseDefaultValue && (attribute.AttributeTypeView.AttributeValueRestrictions & AttributeValueRestrictions.Mandatory) != AttributeValueRestrictions.Mandatory && (attribute.AttributeTypeView.AttributeValueRestrictions & AttributeValueRestrictions.ParsingOfLineBarCode) != AttributeValueRestrictions.ParsingOfLineBarCode && (attribute.AttributeTypeView.AttributeValueRestrictions & AttributeValueRestrictions.DisplayedOnly) != AttributeValueRestrictions.DisplayedOnly)
                                    {
                                        isEditable = false;
                                    }

                                    // A locked type is never added to the dictionary. Each of its
                                    // later copies therefore reaches this branch again and gets
                                    // its own control, instead of being hidden behind a shared
                                    // one.
                                    if (isEditable)
                                    {
                                        // Adding the Id hides all later copies of this type.
                                        // ApplyToAll marks this shown copy as the one whose value
                                        // stands for them.
                                        attributeTypeValues.Add(attribute.AttributeTypeView.Id, attribute.Value);
                                        attribute.ApplyToAll = true;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // No rows or no columns means there is nothing to enter, and the null grid makes
                // every search below return false.
                _attributesArray = null;
            }
        }

        /// <summary>
        /// Computes the grid dimensions with the same branch order as InitializeAttributesArray.
        /// Both values stay 0 when _productOperationArray is set and none of the single-object
        /// modes apply, which leads to a null grid.
        /// </summary>
        private void GetMaximumSizeOfAttributesArray(out int maxSizeI, out int maxSizeJ)
        {
            maxSizeI = 0;
            maxSizeJ = 0;

            if (_productOperation != null)
            {
                #region Product

                // One row per main-product unit, ignoring the sign. The related products reuse
                // these rows, so the row count does not depend on their quantities.
                maxSizeI = Math.Abs(_productOperation.Quantity);
                AttributeTypeView[] attributeTypeViews = ProductAdditionalDataServiceManager.MyInstance.GetProductAttributeTypes(_context.Login, _context.Shift, _context.Transaction, _productOperation);

                if (attributeTypeViews != null && attributeTypeViews.Length > 0)
                {
                    // For a one-dimensional array, GetLength(0) equals Length, so this counts the
                    // main product's types once per row.
                    maxSizeJ += (attributeTypeViews.GetLength(0));
                }

                if (_mandatoryProductsList != null && _mandatoryProductsList.Count > 0)
                {
                    foreach (ProductOperationView mandatoryProduct in _mandatoryProductsList)
                    {
                        attributeTypeViews = ProductAdditionalDataServiceManager.MyInstance.GetProductAttributeTypes(_context.Login, _context.Shift, _context.Transaction, mandatoryProduct);

                        if (attributeTypeViews != null && attributeTypeViews.Length > 0)
                        {
                            // Each mandatory product adds abs(QuantityPerMainProduct) × its type
                            // count. For example, 3 copies of a product with 2 types add 6
                            // columns, which matches how far j advances during the fill.
                            maxSizeJ += (Math.Abs(mandatoryProduct.QuantityPerMainProduct) * attributeTypeViews.Length);
                        }
                    }
                }

                // Columns are reserved for package products whether or not _controlPackageProducts
                // is set, and the fill only writes them when it is.
                if (_selectedPossiblePackageProducts != null && _selectedPossiblePackageProducts.Count > 0)
                {
                    foreach (ProductOperationView selectedPossiblePackageProduct in _selectedPossiblePackageProducts.Keys)
                    {
                        attributeTypeViews = ProductAdditionalDataServiceManager.MyInstance.GetProductAttributeTypes(_context.Login, _context.Shift, _context.Transaction, selectedPossiblePackageProduct);

                        if (attributeTypeViews != null && attributeTypeViews.Length > 0)
                        {
                            maxSizeJ += (Math.Abs(selectedPossiblePackageProduct.QuantityPerMainProduct) * attributeTypeViews.Length);
                        }
                    }
                }

                // Possible products are counted without checking
                // _additionalProductsControlManager, which the fill does check.
                if (_selectedPossibleProducts != null && _selectedPossibleProducts.Count > 0)
                {
                    foreach (ProductOperationView selectedPossibleProduct in _selectedPossibleProducts)
                    {
                        attributeTypeViews = ProductAdditionalDataServiceManager.MyInstance.GetProductAttributeTypes(_context.Login, _context.Shift, _context.Transaction, selectedPossibleProduct);

                        if (attributeTypeViews != null && attributeTypeViews.Length > 0)
                        {
                            maxSizeJ += (Math.Abs(selectedPossibleProduct.QuantityPerMainProduct) * attributeTypeViews.Length);
                        }
                    }
                }

                #endregion Product
            }
            else if (_paymentOperation != null)
            {
                #region Payment

                // A payment always gets one row. Its width is the number of configured payment
                // attribute types, including any whose clone is later dropped.
                maxSizeI = 1;
                maxSizeJ = _paymentAttributes != null ? _paymentAttributes.Count : 0;

                #endregion Payment
            }
            else if (_b2bCustomer != null)
            {
                #region B2B Customer

                // A B2B customer gets one row, one column per configured B2B attribute type.
                maxSizeI = 1;
                maxSizeJ = _b2bAttributes != null ? _b2bAttributes.Count : 0;

                #endregion B2B Customer
            }
            else if (_productOperationArray == null)
            {
                // Explicit type views set the width from their own length. Otherwise transaction
                // modification uses the transaction attribute count. If neither applies, both
                // sizes stay 0.
                if (_attributeTypeViews != null)
                {
                    #region AttributeTypeViews

                    maxSizeI = 1;
                    maxSizeJ = _attributeTypeViews.Length;

                    #endregion AttributeTypeViews
                }
                else if (_transactionAttributesModification)
                {
                    #region Transaction Attributes

                    maxSizeI = 1;
                    maxSizeJ = _transactionAttributes != null ? _transactionAttributes.Count : 0;

                    #endregion Transaction Attributes
                }
            }
        }

        /// <summary>
        /// Reports whether any cell currently has ControlMustBeShow set, throwing away the position
        /// found.
        /// </summary>
        private bool ExistValidAttribute()
        {
            int validCurrentLineIndex = 0;
            int validCurrentColumnIndex = 0;
            return FindFirstValidAttribute(out validCurrentLineIndex, out validCurrentColumnIndex);
        }

        /// <summary>
        /// Looks after the current position (_currentLineIndex, _currentColumnIndex), in row-major
        /// order, for another cell with the same type Id as _currentAttribute. Only the type Id is
        /// compared; ControlMustBeShow is not tested. With no current attribute or type, the Id
        /// used is string.Empty, which only matches cells whose type Id is exactly empty.
        /// </summary>
        private bool ExistSameAttributeToShowInArray()
        {
            string currentAttributeTypeId = _currentAttribute != null && _currentAttribute.AttributeTypeView != null && _currentAttribute.AttributeTypeView.Id != null ? _currentAttribute.AttributeTypeView.Id : string.Empty;
            int indexLine = _currentLineIndex;
            int indexColumn = _currentColumnIndex;
            bool exist = false;

            if (_attributesArray != null && _attributesArray.GetLength(0) > 0 && _attributesArray.GetLength(1) > 0)
            {
                // The first row starts one column past the current cell, and later rows start at
                // column 0, so the current cell itself is never counted.
                for (int i = indexLine; !exist && i < _attributesArray.GetLength(0); i++)
                {
                    int start = 0;

                    if (i == indexLine)
                    {
                        start = indexColumn + 1;
                    }
                    else
                    {
                        start = 0;
                    }

                    for (int k = start; !exist && k < _attributesArray.GetLength(1); k++)
                    {
                        Attribute attribute = _attributesArray[i, k];

                        if (attribute != null && attribute.AttributeTypeView != null && attribute.AttributeTypeView.Id == currentAttributeTypeId)
                        {
                            exist = true;
                            indexLine = i;
                            indexColumn = k;
                        }
                    }
                }
            }

            return exist;
        }

        /// <summary>
        /// Returns the row-major first cell with ControlMustBeShow set. When none exists, it
        /// returns false with both outputs left at 0.
        /// </summary>
        private bool FindFirstValidAttribute(out int line, out int column)
        {
            line = 0;
            column = 0;
            bool exist = false;

            if (_attributesArray != null && _attributesArray.GetLength(0) > 0 && _attributesArray.GetLength(1) > 0)
            {
                // Cell [0, 0] is checked on its own because FindNextValidAttribute always begins
                // one column past the position it is given and would never look at [0, 0].
                Attribute firstValidAttribute = _attributesArray[0, 0];

                if (firstValidAttribute != null && firstValidAttribute.ControlMustBeShow)
                {
                    line = 0;
                    column = 0;
                    exist = true;
                }
                else
                {
                    line = 0;
                    column = 0;
                    // Searching from (0, 0) covers every cell after the origin. Together with the
                    // check above, that is the whole grid.
                    exist = FindNextValidAttribute(ref line, ref column);
                }
            }

            return exist;
        }

        /// <summary>
        /// Moves line and column to the next cell after them, in row-major order, whose
        /// ControlMustBeShow is set. The references change only on a hit, so after a false result
        /// they still point at the starting cell.
        /// </summary>
        private bool FindNextValidAttribute(ref int line, ref int column)
        {
            bool exist = false;

            if (_attributesArray != null && _attributesArray.GetLength(0) > 0 && _attributesArray.GetLength(1) > 0)
            {
                // A line past the last row skips the loop and returns false. The rows are walked
                // top to bottom from the given line.
                for (int i = line; !exist && i < _attributesArray.GetLength(0); i++)
                {
                    int start = 0;

                    if (i == line)
                    {
                        // In a grid with 3 columns, starting from (0, 2) gives start 3 on row 0,
                        // which is past the end, so the search continues at (1, 0). Only the first
                        // row is offset.
                        start = column + 1;
                    }
                    else
                    {
                        start = 0;
                    }

                    for (int k = start; !exist && k < _attributesArray.GetLength(1); k++)
                    {
                        Attribute attribute = _attributesArray[i, k];

                        // Hidden cells, including the copies merged into an ApplyToAll cell, are
                        // passed over, so navigation lands only on cells that have a control.
                        if (attribute != null && attribute.ControlMustBeShow)
                        {
                            exist = true;
                            line = i;
                            column = k;
                        }
                    }
                }
            }

            // true means line and column now hold the found cell. false means there are no more
            // shown cells after the starting point.
            return exist;
        }

        #endregion Methods
    }

    #endregion AdditionalDataWindowManager
}
