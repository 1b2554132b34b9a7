/*
 * Builds and walks three lists of Attribute entries for an additional-data window: sale
 * attributes, additional manual-cancellation attributes and additional media. Each Initialize
 * method first runs a matching sizing pass, allocates an array of that size, and then fills it
 * from the mandatory products, the selected package products with their nested products, and the
 * selected possible products, in that order. The Find methods scan an array for non-null entries
 * whose ControlMustBeShow is set. Each Set...ToCurrent wrapper stores the hit in _currentLineIndex
 * and passes the entry and its Control to SetNewContext with the matching CurrentControlContext.
 * _currentLineIndex is one field shared by all three lists, so a Next or Previous call is only
 * meaningful for the list that was last made current. SaveAdditionalMedium maps a product back to
 * its medium slot and sends the entered value, plus any mandatory follow-on products, to the
 * service managers.
 */
using System;
using System.Collections.Generic;
using Torvozo.Services;
using Torvozo.CashDeskServices;
using Torvozo.ConfiguratorApplication;
using Torvozo.CRMApplication;
using Torvozo.CashDeskApplication;
using Torvozo.Internationalization;

namespace Torvozo.CashDeskApplication
{
    partial class AdditionalDataWindowManager : Torvozo.PresentationLayer.AdditionalDataWindowManager
    {
        #region Methods
        #region SaleAttributes
        /// <summary>
        /// Finds the lowest index in _saleAttributesArray that holds a non-null entry with
        /// ControlMustBeShow set. Returns false with line left at 0 when the array is null, empty
        /// or has no visible entry, so callers must check the result before using line.
        /// </summary>
        bool FindFirstValidSaleAttribute(out int line)
        {
            line = 0;
            bool found = false;
            // GetLength(0) on a one-dimensional array is its Length; the guard keeps index 0 from
            // being read on an empty array.
            if ((_saleAttributesArray != null) && (_saleAttributesArray.GetLength(0) > 0))
            {
                Attribute attribute = _saleAttributesArray[0];
                if ((attribute != null) && (attribute.ControlMustBeShow))
                {
                    line = 0;
                    found = true;
                }
                else
                {
                    line = 0;
                    found = FindNextValidSaleAttribute(ref line);
                }
            }
            return found;
        }

        /// <summary>
        /// Makes the first visible sale attribute current and builds its control. Returns false and
        /// leaves _currentLineIndex and the current context unchanged when no entry is visible.
        /// </summary>
        bool SetFirstValidSaleAttributeToCurrent()
        {
            int line;
            bool founded = FindFirstValidSaleAttribute(out line);
            if (founded)
            {
                this._currentLineIndex = line;
                // CreateControl runs before SetNewContext because the next call reads the entry's
                // Control property and passes it on.
                this._saleAttributesArray[this._currentLineIndex].CreateControl();
                SetNewContext(this._saleAttributesArray[this._currentLineIndex], this._saleAttributesArray[this._currentLineIndex].Control, CurrentControlContext.SaleAttributes);
            }
            return founded;
        }

        /// <summary>
        /// Scans forward from the index after line and stops at the first non-null entry with
        /// ControlMustBeShow set. line is rewritten only on success, so on a false result the
        /// caller still holds its starting index.
        /// </summary>
        bool FindNextValidSaleAttribute(ref int line)
        {
            bool found = false;
            if ((_saleAttributesArray != null) && (_saleAttributesArray.GetLength(0) > 0))
            {
                // The loop stops at the first match, at the end of the array, or immediately when
                // line + 1 is already past the end.
                for (int i = line + 1; (!found) && (i < _saleAttributesArray.GetLength(0)); i++)
                {
                    Attribute attribute = _saleAttributesArray[i];
                    if ((attribute != null) && (attribute.ControlMustBeShow))
                    {
                        found = true;
                        line = i;
                    }
                }
            }
            return found;
        }

        /// <summary>
        /// Moves the current position forward to the next visible sale attribute, starting from
        /// whatever _currentLineIndex holds now. At the last visible entry it returns false and the
        /// position stays where it was.
        /// </summary>
        bool SetNextValidSaleAttributeToCurrent()
        {
            int line = this._currentLineIndex;
            bool founded = FindNextValidSaleAttribute(ref line);
            if (founded)
            {
                this._currentLineIndex = line;
                // The control is built on every forward move, including a move to an entry that
                // was already visited earlier.
                this._saleAttributesArray[this._currentLineIndex].CreateControl();
                SetNewContext(this._saleAttributesArray[this._currentLineIndex], this._saleAttributesArray[this._currentLineIndex].Control, CurrentControlContext.SaleAttributes);
            }
            return founded;
        }

        /// <summary>
        /// Scans backwards from the index before line and stops at the first visible entry. line is
        /// changed only when a match is found.
        /// </summary>
        bool FindPreviousValidSaleAttribute(ref int line)
        {
            bool found = false;
            if ((_saleAttributesArray != null) && (_saleAttributesArray.GetLength(0) > 0))
            {
                // The upper-bound test ends the loop at once if line - 1 is past the end of the
                // array, so a stale index larger than the array cannot cause an out-of-range read.
                // For example, line = 3 on an array of length 2 gives no match.
                for (int i = line - 1; (!found) && (i >= 0) && (i < _saleAttributesArray.GetLength(0)); i--)
                {
                    Attribute attribute = _saleAttributesArray[i];
                    if ((attribute != null) && (attribute.ControlMustBeShow))
                    {
                        found = true;
                        line = i;
                    }
                }
            }
            return found;
        }

        /// <summary>
        /// Moves to the previous visible sale attribute. Unlike the first and next moves, this one
        /// does not call CreateControl; it passes the entry's Control exactly as it already is.
        /// </summary>
        bool SetPreviousValidSaleAttributeToCurrent()
        {
            int line = this._currentLineIndex;
            bool founded = FindPreviousValidSaleAttribute(ref line);
            if (founded)
            {
                this._currentLineIndex = line;
                SetNewContext(this._saleAttributesArray[this._currentLineIndex], this._saleAttributesArray[this._currentLineIndex].Control, CurrentControlContext.SaleAttributes);
            }
            return founded;
        }

        /// <summary>
        /// Scans from the end of the array towards index 0 and returns the highest index that holds
        /// a visible entry. line stays 0 when nothing is found.
        /// </summary>
        bool FindLastValidSaleAttribute(out int line)
        {
            bool found = false;
            line = 0;
            if ((_saleAttributesArray != null) && (_saleAttributesArray.GetLength(0) > 0))
            {
                for (int i = _saleAttributesArray.GetLength(0) - 1; (!found) && (i >= 0); i--)
                {
                    Attribute attribute = _saleAttributesArray[i];
                    if ((attribute != null) && (attribute.ControlMustBeShow))
                    {
                        found = true;
                        line = i;
                    }
                }
            }
            return found;
        }

        /// <summary>
        /// Makes the last visible sale attribute current without building its control, then
        /// switches the context to it. Returns false and changes nothing when no entry qualifies.
        /// </summary>
        bool SetLastValidSaleAttributeToCurrent()
        {
            int line;
            bool founded = FindLastValidSaleAttribute(out line);
            if (founded)
            {
                this._currentLineIndex = line;
                SetNewContext(this._saleAttributesArray[this._currentLineIndex], this._saleAttributesArray[this._currentLineIndex].Control, CurrentControlContext.SaleAttributes);
            }
            return founded;
        }
        #endregion

        #region AdditionalManualCancellation
        /// <summary>
        /// Builds _additionalManualCancellationArray with one visible Attribute per attribute type
        /// of each relevant product, in the same order that the sizing pass counted them. The array
        /// ends up null when there is no _productOperation or when the counted total is zero.
        /// </summary>
        void InitializeAdditionalManualCancellationArray()
        {
            int maxSize;
            // The size comes from a separate pass that calls the same service for every product.
            // The fill below writes positions 0 to size - 1 in the same order, so both passes must
            // get the same attribute-type counts for each product, or the index will not match the
            // allocated length.
            GetMaximumSizeOfAdditionalManualCancellationArray(out maxSize);
            // A result of -1 (no _productOperation) or 0 (no attribute types at all) both end in a
            // null array, and the manual-cancellation Find methods then report nothing found.
            if (maxSize > 0)
            {
                if (this._productOperation != null)
                {
                    int index = 0;
                    // The explicit null fill marks every slot as empty before any filling, and the
                    // Find methods skip null slots.
                    this._additionalManualCancellationArray = new Attribute[maxSize];
                    for (int i = 0; i < maxSize; i++)
                    {
                        this._additionalManualCancellationArray[i] = null;
                    }
                    // Mandatory products come first. For example, if product A has two attribute
                    // types and product B returns none, A fills slots 0 and 1 and B uses no slot.
                    if (this._mandatoryProductsList != null)
                    {
                        if (this._mandatoryProductsList.Count > 0)
                        {
                            foreach (ProductOperationView productOperation in this._mandatoryProductsList)
                            {
                                AttributeTypeView[] attributeTypeViewArray = ProductAdditionalDataServiceManager.MyInstance.GetProductOperationTypeAttributeTypes(this._context.Login, this._context.Shift, this._context.Transaction, productOperation);
                                if ((attributeTypeViewArray != null) && (attributeTypeViewArray.Length > 0))
                                {
                                    foreach (AttributeTypeView attributeType in attributeTypeViewArray)
                                    {
                                        // Every manual-cancellation entry is created with the
                                        // fixed arguments 1, 0, 1, 0 and is marked visible at
                                        // once, so each attribute type of each product becomes one
                                        // step in the window.
                                        this._additionalManualCancellationArray[index] = new Attribute(this._context, this, productOperation, attributeType, 1, 0, 1, 0);
                                        this._additionalManualCancellationArray[index].ControlMustBeShow = true;
                                        index++;
                                    }
                                }
                            }
                        }
                    }
                    // Package products are included only when _packageProductsControlManager
                    // exists; the sizing pass applies the same condition. Each package key is
                    // added first, then the nested products listed under that key.
                    if (this._packageProductsControlManager != null)
                    {
                        if (this._selectedPossiblePackageProducts != null)
                        {
                            if (this._selectedPossiblePackageProducts.Count > 0)
                            {
                                foreach (ProductOperationView productOperation in this._selectedPossiblePackageProducts.Keys)
                                {
                                    AttributeTypeView[] attributeTypeViewArray = ProductAdditionalDataServiceManager.MyInstance.GetProductOperationTypeAttributeTypes(this._context.Login, this._context.Shift, this._context.Transaction, productOperation);
                                    if ((attributeTypeViewArray != null) && (attributeTypeViewArray.Length > 0))
                                    {
                                        foreach (AttributeTypeView attributeType in attributeTypeViewArray)
                                        {
                                            this._additionalManualCancellationArray[index] = new Attribute(this._context, this, productOperation, attributeType, 1, 0, 1, 0);
                                            this._additionalManualCancellationArray[index].ControlMustBeShow = true;
                                            index++;
                                        }
                                    }
                                    // The value stored for a key is a collection of nested
                                    // products; a null or empty collection adds nothing after the
                                    // key's own attribute types.
                                    if (this._selectedPossiblePackageProducts[productOperation] != null)
                                    {
                                        if (this._selectedPossiblePackageProducts[productOperation].Count > 0)
                                        {
                                            foreach (ProductOperationView selectedPossiblePackageProduct in this._selectedPossiblePackageProducts[productOperation])
                                            {
                                                attributeTypeViewArray = ProductAdditionalDataServiceManager.MyInstance.GetProductOperationTypeAttributeTypes(this._context.Login, this._context.Shift, this._context.Transaction, selectedPossiblePackageProduct);
                                                if ((attributeTypeViewArray != null) && (attributeTypeViewArray.Length > 0))
                                                {
                                                    foreach (AttributeTypeView attributeType in attributeTypeViewArray)
                                                    {
                                                        this._additionalManualCancellationArray[index] = new Attribute(this._context, this, selectedPossiblePackageProduct, attributeType, 1, 0, 1, 0);
                                                        this._additionalManualCancellationArray[index].ControlMustBeShow = true;
                                                        index++;
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                    // Selected possible products come last and are included only when
                    // _additionalProductsControlManager exists, which matches the sizing pass.
                    if (this._additionalProductsControlManager != null)
                    {
                        if (this._selectedPossibleProducts != null)
                        {
                            if (this._selectedPossibleProducts.Count > 0)
                            {
                                foreach (ProductOperationView productOperation in this._selectedPossibleProducts)
                                {
                                    AttributeTypeView[] attributeTypeViewArray = ProductAdditionalDataServiceManager.MyInstance.GetProductOperationTypeAttributeTypes(this._context.Login, this._context.Shift, this._context.Transaction, productOperation);
                                    if ((attributeTypeViewArray != null) && (attributeTypeViewArray.Length > 0))
                                    {
                                        foreach (AttributeTypeView attributeType in attributeTypeViewArray)
                                        {
                                            this._additionalManualCancellationArray[index] = new Attribute(this._context, this, productOperation, attributeType, 1, 0, 1, 0);
                                            this._additionalManualCancellationArray[index].ControlMustBeShow = true;
                                            index++;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                else
                {
                    this._additionalManualCancellationArray = null;
                }
            }
            else
            {
                this._additionalManualCancellationArray = null;
            }
        }

        /// <summary>
        /// Counts how many manual-cancellation slots InitializeAdditionalManualCancellationArray
        /// will need: the sum of attribute-type counts over mandatory products, package keys with
        /// their nested products, and selected possible products. For example, mandatory A with 2
        /// types, package key P with 1 type and its nested Q with 3 types give 6. The result is -1
        /// when _productOperation is null.
        /// </summary>
        void GetMaximumSizeOfAdditionalManualCancellationArray(out int maxSizeI)
        {
            maxSizeI = 0;
            if (this._productOperation != null)
            {
                maxSizeI = 0;
                if (this._mandatoryProductsList != null)
                {
                    if (this._mandatoryProductsList.Count > 0)
                    {
                        foreach (ProductOperationView productOperation in this._mandatoryProductsList)
                        {
                            AttributeTypeView[] attributeTypeViewArray = ProductAdditionalDataServiceManager.MyInstance.GetProductOperationTypeAttributeTypes(this._context.Login, this._context.Shift, this._context.Transaction, productOperation);
                            if ((attributeTypeViewArray != null) && (attributeTypeViewArray.Length > 0))
                            {
                                // A null or empty attribute-type array adds nothing, so a product
                                // without types takes no slot.
                                maxSizeI = maxSizeI + attributeTypeViewArray.Length;
                            }
                            else { }
                        }
                    }
                    else { }
                }
                else { }
                // The package group is counted only when _packageProductsControlManager is
                // non-null, which keeps this total in step with the fill pass.
                if (this._packageProductsControlManager != null)
                {
                    if (this._selectedPossiblePackageProducts != null)
                    {
                        if (this._selectedPossiblePackageProducts.Count > 0)
                        {
                            foreach (ProductOperationView productOperation in this._selectedPossiblePackageProducts.Keys)
                            {
                                AttributeTypeView[] attributeTypeViewArray = ProductAdditionalDataServiceManager.MyInstance.GetProductOperationTypeAttributeTypes(this._context.Login, this._context.Shift, this._context.Transaction, productOperation);
                                if ((attributeTypeViewArray != null) && (attributeTypeViewArray.Length > 0))
                                {
                                    maxSizeI = maxSizeI + attributeTypeViewArray.Length;
                                }
                                else { }
                                // Nested products under a package key are counted after the key's
                                // own types, in the same order in which the fill pass writes them.
                                if (this._selectedPossiblePackageProducts[productOperation] != null)
                                {
                                    if (this._selectedPossiblePackageProducts[productOperation].Count > 0)
                                    {
                                        foreach (ProductOperationView selectedPossiblePackageProduct in this._selectedPossiblePackageProducts[productOperation])
                                        {
                                            attributeTypeViewArray = ProductAdditionalDataServiceManager.MyInstance.GetProductOperationTypeAttributeTypes(this._context.Login, this._context.Shift, this._context.Transaction, selectedPossiblePackageProduct);
                                            if ((attributeTypeViewArray != null) && (attributeTypeViewArray.Length > 0))
                                            {
                                                maxSizeI = maxSizeI + attributeTypeViewArray.Length;
                                            }
                                            else { }
                                        }
                                    }
                                    else { }
                                }
                                else { }
                            }
                        }
                        else { }
                    }
                    else { }
                }
                else { }
                // Selected possible products are counted only when
                // _additionalProductsControlManager is non-null, which again matches the fill
                // pass.
                if (this._additionalProductsControlManager != null)
                {
                    if (this._selectedPossibleProducts != null)
                    {
                        if (this._selectedPossibleProducts.Count > 0)
                        {
                            foreach (ProductOperationView productOperation in this._selectedPossibleProducts)
                            {
                                AttributeTypeView[] attributeTypeViewArray = ProductAdditionalDataServiceManager.MyInstance.GetProductOperationTypeAttributeTypes(this._context.Login, this._context.Shift, this._context.Transaction, productOperation);
                                if ((attributeTypeViewArray != null) && (attributeTypeViewArray.Length > 0))
                                {
                                    maxSizeI = maxSizeI + attributeTypeViewArray.Length;
                                }
                                else { }
                            }
                        }
                        else { }
                    }
                    else { }
                }
                else { }
            }
            else
            {
                // -1 separates the case with no _productOperation from a genuine total of zero;
                // the caller treats both as no array.
                maxSizeI = -1;
            }
        }

        /// <summary>
        /// True when at least one manual-cancellation entry is visible. The found index is
        /// discarded.
        /// </summary>
        bool ExistValidAdditionalManualCancellation()
        {
            int line;
            return FindFirstValidAdditionalManualCancellation(out line);
        }

        /// <summary>
        /// Same forward search as for sale attributes, but it also returns false whenever
        /// _productOperation is null, even if the array still holds entries.
        /// </summary>
        bool FindFirstValidAdditionalManualCancellation(out int line)
        {
            line = 0;
            bool found = false;
            if (this._productOperation != null)
            {
                if ((_additionalManualCancellationArray != null) && (_additionalManualCancellationArray.GetLength(0) > 0))
                {
                    Attribute attribute = _additionalManualCancellationArray[0];
                    if ((attribute != null) && (attribute.ControlMustBeShow))
                    {
                        line = 0;
                        found = true;
                    }
                    else
                    {
                        line = 0;
                        found = FindNextValidAdditionalManualCancellation(ref line);
                    }
                }
            }

            return found;
        }

        /// <summary>
        /// Makes the first visible manual-cancellation entry current, builds its control and
        /// switches the context to AdditionalManualCancellation. Returns false with no state
        /// changed when nothing qualifies.
        /// </summary>
        bool SetFirstValidAdditionalManualCancellationToCurrent()
        {
            int line;
            bool founded = FindFirstValidAdditionalManualCancellation(out line);
            if (founded)
            {
                this._currentLineIndex = line;
                this._additionalManualCancellationArray[this._currentLineIndex].CreateControl();
                SetNewContext(this._additionalManualCancellationArray[this._currentLineIndex], this._additionalManualCancellationArray[this._currentLineIndex].Control, CurrentControlContext.AdditionalManualCancellation);
            }
            return founded;
        }

        /// <summary>
        /// Forward scan from line + 1 over _additionalManualCancellationArray. It finds nothing
        /// while _productOperation is null, and line is changed only on success.
        /// </summary>
        bool FindNextValidAdditionalManualCancellation(ref int line)
        {
            bool found = false;
            if (this._productOperation != null)
            {
                if ((_additionalManualCancellationArray != null) && (_additionalManualCancellationArray.GetLength(0) > 0))
                {
                    // The loop ends at the first visible entry, so line receives the nearest match
                    // after the starting index and not a later one.
                    for (int i = line + 1; (!found) && (i < _additionalManualCancellationArray.GetLength(0)); i++)
                    {
                        Attribute attribute = _additionalManualCancellationArray[i];
                        if ((attribute != null) && (attribute.ControlMustBeShow))
                        {
                            found = true;
                            line = i;
                        }
                    }
                }
            }

            return found;
        }

        /// <summary>
        /// Steps forward from _currentLineIndex to the next visible manual-cancellation entry and
        /// builds its control. Returns false at the end of the list and leaves the position
        /// unchanged.
        /// </summary>
        bool SetNextValidAdditionalManualCancellationToCurrent()
        {
            int line = this._currentLineIndex;
            bool founded = FindNextValidAdditionalManualCancellation(ref line);
            if (founded)
            {
                this._currentLineIndex = line;
                this._additionalManualCancellationArray[this._currentLineIndex].CreateControl();
                SetNewContext(this._additionalManualCancellationArray[this._currentLineIndex], this._additionalManualCancellationArray[this._currentLineIndex].Control, CurrentControlContext.AdditionalManualCancellation);
            }
            return founded;
        }

        /// <summary>
        /// Backward scan from line - 1. The upper-bound test in the loop means an index beyond the
        /// array gives no match and no exception.
        /// </summary>
        bool FindPreviousValidAdditionalManualCancellation(ref int line)
        {
            bool found = false;
            if (this._productOperation != null)
            {
                if ((_additionalManualCancellationArray != null) && (_additionalManualCancellationArray.GetLength(0) > 0))
                {
                    for (int i = line - 1; (!found) && (i >= 0) && (i < _additionalManualCancellationArray.GetLength(0)); i--)
                    {
                        Attribute attribute = _additionalManualCancellationArray[i];
                        if ((attribute != null) && (attribute.ControlMustBeShow))
                        {
                            found = true;
                            line = i;
                        }
                    }
                }
            }

            return found;
        }

        /// <summary>
        /// Steps back to the previous visible manual-cancellation entry and reuses its existing
        /// Control; no CreateControl call is made on this path.
        /// </summary>
        bool SetPreviousValidAdditionalManualCancellationToCurrent()
        {
            int line = this._currentLineIndex;
            bool founded = FindPreviousValidAdditionalManualCancellation(ref line);
            if (founded)
            {
                this._currentLineIndex = line;
                SetNewContext(this._additionalManualCancellationArray[this._currentLineIndex], this._additionalManualCancellationArray[this._currentLineIndex].Control, CurrentControlContext.AdditionalManualCancellation);
            }
            return founded;
        }

        bool FindLastValidAdditionalManualCancellation(out int line)
        {
            bool found = false;
            line = 0;
            if (this._productOperation != null)
            {
                if ((_additionalManualCancellationArray != null) && (_additionalManualCancellationArray.GetLength(0) > 0))
                {
                    for (int i = _additionalManualCancellationArray.GetLength(0) - 1; (!found) && (i >= 0); i--)
                    {
                        Attribute attribute = _additionalManualCancellationArray[i];
                        if ((attribute != null) && (attribute.ControlMustBeShow))
                        {
                            found = true;
                            line = i;
                        }
                    }
                }
            }

            return found;
        }

        /// <summary>
        /// Jumps to the last visible manual-cancellation entry and switches the context without
        /// building its control.
        /// </summary>
        bool SetLastValidAdditionalManualCancellationToCurrent()
        {
            int line;
            bool founded = FindLastValidAdditionalManualCancellation(out line);
            if (founded)
            {
                this._currentLineIndex = line;
                SetNewContext(this._additionalManualCancellationArray[this._currentLineIndex], this._additionalManualCancellationArray[this._currentLineIndex].Control, CurrentControlContext.AdditionalManualCancellation);
            }
            return founded;
        }
        #endregion

        #region AdditionalMedium
        /// <summary>
        /// Builds _additionalMediumArray with one slot per product instead of one per attribute
        /// type. With a _productOperation it walks the mandatory, package and selected possible
        /// products. Without one it uses _productOperationArray, where slot i matches element i. A
        /// final pass then decides which slots are shown and which carry ApplyToAll.
        /// </summary>
        void InitializeAdditionalMediumArray()
        {
            int maxSize;
            // The sizing pass returns -1 when there is neither a _productOperation nor a non-empty
            // _productOperationArray, and 0 when every list is empty. Either value leaves the
            // array null.
            GetMaximumSizeOfAdditionalMediumArray(out maxSize);
            if (maxSize > 0)
            {
                int index;
                this._additionalMediumArray = new Attribute[maxSize];
                for (int i = 0; i < maxSize; i++)
                {
                    // Slots start null; a product for which GetProductMedia returns null keeps its
                    // null slot, and the Find methods skip it.
                    this._additionalMediumArray[i] = null;
                }
                index = 0;
                if (this._productOperation != null)
                {
                    if (this._mandatoryProductsList != null)
                    {
                        if (this._mandatoryProductsList.Count > 0)
                        {
                            // index advances for every mandatory product, including one without
                            // media, so slot numbers keep the product order. For example, products
                            // A, B and C where only B has media give null, B and null in slots 0
                            // to 2.
                            foreach (ProductOperationView productOperation in this._mandatoryProductsList)
                            {
                                ListAttributeTypeView listAttributeType = ProductAdditionalDataServiceManager.MyInstance.GetProductMedia(this._context.Login, this._context.Shift, this._context.Transaction, productOperation);
                                if (listAttributeType != null)
                                {
                                    // Quantities are passed as absolute values, so a negative
                                    // Quantity or QuantityPerMainProduct on the product operation
                                    // reaches the Attribute as a positive number.
                                    this._additionalMediumArray[index] = new Attribute(this._context, this, productOperation, listAttributeType, Math.Abs(productOperation.Quantity), 0, Math.Abs(productOperation.QuantityPerMainProduct), 0);
                                    this._additionalMediumArray[index].ControlMustBeShow = true;
                                }
                                else { }
                                index++;
                            }
                        }
                        else { }
                    }
                    else { }
                    // The sizing pass counts package slots without checking
                    // _packageProductsControlManager. When that manager is null, those slots are
                    // reserved but never filled here and stay null.
                    if (this._packageProductsControlManager != null)
                    {
                        if (this._selectedPossiblePackageProducts != null)
                        {
                            if (this._selectedPossiblePackageProducts.Count > 0)
                            {
                                // This counter runs across package keys and their nested products
                                // together and is passed as the Attribute's last argument. For
                                // example, key K with nested N1 and N2 gets 0, N1 gets 1 and N2
                                // gets 2, and a second key continues at 3.
                                int selectedPossiblePackageProductIndex = 0;
                                foreach (ProductOperationView productOperation in this._selectedPossiblePackageProducts.Keys)
                                {
                                    ListAttributeTypeView listAttributeType = ProductAdditionalDataServiceManager.MyInstance.GetProductMedia(this._context.Login, this._context.Shift, this._context.Transaction, productOperation);
                                    if (listAttributeType != null)
                                    {
                                        this._additionalMediumArray[index] = new Attribute(this._context, this, productOperation, listAttributeType, Math.Abs(productOperation.Quantity), 0, Math.Abs(productOperation.QuantityPerMainProduct), selectedPossiblePackageProductIndex);
                                        this._additionalMediumArray[index].ControlMustBeShow = true;
                                    }
                                    else { }
                                    selectedPossiblePackageProductIndex++;
                                    // The key uses one slot even without media, so the nested
                                    // products that follow start at the next slot, just as the
                                    // sizing pass counted them.
                                    index++;
                                    if (this._selectedPossiblePackageProducts[productOperation] != null)
                                    {
                                        if (this._selectedPossiblePackageProducts[productOperation].Count > 0)
                                        {
                                            foreach (ProductOperationView selectedPossiblePackageProduct in this._selectedPossiblePackageProducts[productOperation])
                                            {
                                                listAttributeType = ProductAdditionalDataServiceManager.MyInstance.GetProductMedia(this._context.Login, this._context.Shift, this._context.Transaction, selectedPossiblePackageProduct);
                                                if (listAttributeType != null)
                                                {
                                                    this._additionalMediumArray[index] = new Attribute(this._context, this, selectedPossiblePackageProduct, listAttributeType, Math.Abs(selectedPossiblePackageProduct.Quantity), 0, Math.Abs(selectedPossiblePackageProduct.QuantityPerMainProduct), selectedPossiblePackageProductIndex);
                                                    this._additionalMediumArray[index].ControlMustBeShow = true;
                                                }
                                                else { }
                                                selectedPossiblePackageProductIndex++;
                                                index++;
                                            }
                                        }
                                        else { }
                                    }
                                    else { }
                                }
                            }
                            else { }
                        }
                        else { }
                    }
                    else { }
                    if (this._additionalProductsControlManager != null)
                    {
                        if (this._selectedPossibleProducts != null)
                        {
                            if (this._selectedPossibleProducts.Count > 0)
                            {
                                // selectedPossibleProductIndex advances together with the foreach,
                                // so indexing _selectedPossibleProducts by it fetches the same
                                // item as productOperation. That index is also passed as the
                                // Attribute's last argument.
                                int selectedPossibleProductIndex = 0;
                                foreach (ProductOperationView productOperation in this._selectedPossibleProducts)
                                {
                                    ListAttributeTypeView listAttributeType = ProductAdditionalDataServiceManager.MyInstance.GetProductMedia(this._context.Login, this._context.Shift, this._context.Transaction, this._selectedPossibleProducts[selectedPossibleProductIndex]);
                                    if (listAttributeType != null)
                                    {
                                        this._additionalMediumArray[index] = new Attribute(this._context, this, productOperation, listAttributeType, Math.Abs(productOperation.Quantity), 0, Math.Abs(productOperation.QuantityPerMainProduct), selectedPossibleProductIndex);
                                        this._additionalMediumArray[index].ControlMustBeShow = true;
                                    }
                                    else { }
                                    selectedPossibleProductIndex++;
                                    index++;
                                }
                            }
                            else { }
                        }
                    }
                    else { }
                }
                else if (this._productOperationArray != null)
                {
                    // In this mode the array was sized to _productOperationArray.Length, so slot i
                    // stays aligned with element i of that array.
                    if (this._productOperationArray.Length > 0)
                    {
                        for (int i = 0; i < this._productOperationArray.Length; i++)
                        {
                            ListAttributeTypeView listAttributeType = ProductAdditionalDataServiceManager.MyInstance.GetProductMedia(this._context.Login, this._context.Shift, this._context.Transaction, this._productOperationArray[i]);
                            if (listAttributeType != null)
                            {
                                // These entries are built with QuantityPerMainProduct fixed at 1
                                // and a last argument of 0. ControlMustBeShow is not set here; the
                                // pass below sets it.
                                this._additionalMediumArray[i] = new Attribute(this._context, this, this._productOperationArray[i], listAttributeType, Math.Abs(this._productOperationArray[i].Quantity), 0, 1, 0);
                            }
                            else { }
                        }
                    }
                    else { }
                }
                else { }

                // Decides visibility after all slots are filled. An entry whose attribute type has
                // the NotApplicableValue restriction flag is always shown. Otherwise only the
                // first entry seen for each product Id is shown and given ApplyToAll. Later
                // entries with the same Id, or without an Id, are left as they are.
                Dictionary<string, object> productsAlreadyProcessed = new Dictionary<string, object>();
                for (int i = 0; i < this._additionalMediumArray.GetLength(0); i++)
                {
                    Attribute attribute = this._additionalMediumArray[i];
                    if (attribute != null)
                    {
                        if ((attribute.AttributeTypeView != null) && ((attribute.AttributeTypeView.AttributeValueRestrictions & Torvozo.Services.AttributeValueRestrictionsEnum.NotApplicableValue) == Torvozo.Services.AttributeValueRestrictionsEnum.NotApplicableValue))
                        {
                            attribute.ControlMustBeShow = true;
                        }
                        else if ((attribute.ProductOperationView != null) && (!string.IsNullOrEmpty(((BaseView)attribute.ProductOperationView).Id)) && (!productsAlreadyProcessed.ContainsKey(((BaseView)attribute.ProductOperationView).Id)))
                        {
                            // For example, slots holding products X, X and Y mark slot 0 and slot
                            // 2 as shown with ApplyToAll, while slot 1 is not changed by this
                            // pass. The dictionary is keyed by product Id, which makes the repeat
                            // test a key lookup.
                            productsAlreadyProcessed.Add(((BaseView)attribute.ProductOperationView).Id, attribute.Value);
                            attribute.ControlMustBeShow = true;
                            attribute.ApplyToAll = true;
                        }
                        else
                        {
                        }
                    }
                }
            }
            else
            {
                // A size of 0 or -1 leaves no medium array, so ExistValidAdditionalMedium returns
                // false.
                this._additionalMediumArray = null;
            }
        }
        /// <summary>
        /// Counts one medium slot per product: mandatory products, each package key plus its nested
        /// products, and selected possible products. Without a _productOperation it uses the length
        /// of _productOperationArray, or -1 when that array is null or empty. For example, 2
        /// mandatory products, one key with 3 nested products and 1 possible product give 2 + 1 + 3
        /// + 1 = 7.
        /// </summary>
        void GetMaximumSizeOfAdditionalMediumArray(out int maxSizeI)
        {
            maxSizeI = 0;
            if (this._productOperation != null)
            {
                maxSizeI = 0;
                if (this._mandatoryProductsList != null)
                {
                    if (this._mandatoryProductsList.Count > 0)
                    {
                        maxSizeI = maxSizeI + this._mandatoryProductsList.Count;
                    }
                    else { }
                }
                else { }
                // Package and possible products are counted here whatever the control managers
                // are, while the fill pass requires the managers; any difference only leaves extra
                // null slots.
                if (this._selectedPossiblePackageProducts != null)
                {
                    if (this._selectedPossiblePackageProducts.Count > 0)
                    {
                        foreach (ProductOperationView productOperation in this._selectedPossiblePackageProducts.Keys)
                        {
                            maxSizeI = maxSizeI + 1;
                            if (this._selectedPossiblePackageProducts[productOperation] != null)
                            {
                                if (this._selectedPossiblePackageProducts[productOperation].Count > 0)
                                {
                                    maxSizeI = maxSizeI + this._selectedPossiblePackageProducts[productOperation].Count;
                                }
                                else { }
                            }
                            else { }
                        }
                    }
                    else { }
                }
                else { }
                if (this._selectedPossibleProducts != null)
                {
                    if (this._selectedPossibleProducts.Count > 0)
                    {
                        maxSizeI = maxSizeI + this._selectedPossibleProducts.Count;
                    }
                    else { }
                }
                else { }
            }
            else 
            {
                // This branch covers the mode in which media come only from
                // _productOperationArray. The result is its length, for example 4 elements give 4
                // slots.
                if ((this._productOperationArray != null) && (this._productOperationArray.Length > 0))
                {
                    maxSizeI = maxSizeI + this._productOperationArray.Length;
                }
                else
                {
                    maxSizeI = -1;
                }
            }
        }

        /// <summary>
        /// True when at least one medium slot is visible after initialisation. The index of that
        /// slot is discarded.
        /// </summary>
        bool ExistValidAdditionalMedium()
        {
            int line;
            return FindFirstValidAdditionalMedium(out line);
        }

        /// <summary>
        /// Forward search for the first visible medium entry. Unlike the manual-cancellation search
        /// it does not require _productOperation, because the medium array can also be built from
        /// _productOperationArray.
        /// </summary>
        bool FindFirstValidAdditionalMedium(out int line)
        {
            line = 0;
            bool found = false;
            if (_additionalMediumArray != null)
            {
                if (_additionalMediumArray.GetLength(0) > 0)
                {
                    Attribute attribute = _additionalMediumArray[0];
                    if ((attribute != null) && (attribute.ControlMustBeShow))
                    {
                        line = 0;
                        found = true;
                    }
                    else
                    {
                        line = 0;
                        found = FindNextValidAdditionalMedium(ref line);
                    }
                }
            }

            return found;
        }

        /// <summary>
        /// Makes the first visible medium entry current, builds its control and switches the
        /// context to AdditionalMedium. Returns false with no state change when none is visible.
        /// </summary>
        bool SetFirstValidAdditionalMediumToCurrent()
        {
            int line;
            bool founded = FindFirstValidAdditionalMedium(out line);
            if (founded)
            {
                _currentLineIndex = line;
                this._additionalMediumArray[this._currentLineIndex].CreateControl();
                SetNewContext(this._additionalMediumArray[this._currentLineIndex], this._additionalMediumArray[this._currentLineIndex].Control, CurrentControlContext.AdditionalMedium);
            }
            return founded;
        }

        /// <summary>
        /// Scans forward from line + 1 and returns the nearest visible medium entry. line changes
        /// only when a match is found.
        /// </summary>
        bool FindNextValidAdditionalMedium(ref int line)
        {
            bool found = false;
            if (_additionalMediumArray != null)
            {
                if (_additionalMediumArray.GetLength(0) > 0)
                {
                    for (int i = line + 1; (!found) && (i < _additionalMediumArray.GetLength(0)); i++)
                    {
                        Attribute attribute = _additionalMediumArray[i];
                        if ((attribute != null) && (attribute.ControlMustBeShow))
                        {
                            found = true;
                            line = i;
                        }
                    }
                }
            }

            return found;
        }

        /// <summary>
        /// Moves forward from _currentLineIndex to the next visible medium entry and builds its
        /// control. Returns false past the last one.
        /// </summary>
        bool SetNextValidAdditionalMediumToCurrent()
        {
            int line = this._currentLineIndex;
            bool founded = FindNextValidAdditionalMedium(ref line);
            if (founded)
            {
                this._currentLineIndex = line;
                this._additionalMediumArray[this._currentLineIndex].CreateControl();
                SetNewContext(this._additionalMediumArray[this._currentLineIndex], this._additionalMediumArray[this._currentLineIndex].Control, CurrentControlContext.AdditionalMedium);
            }
            return founded;
        }

        /// <summary>
        /// Scans backwards from line - 1. The upper-bound test makes an index beyond the array
        /// yield no match.
        /// </summary>
        bool FindPreviousValidAdditionalMedium(ref int line)
        {
            bool found = false;
            if (_additionalMediumArray != null)
            {
                if (_additionalMediumArray.GetLength(0) > 0)
                {
                    for (int i = line - 1; (!found) && (i >= 0) && (i < _additionalMediumArray.GetLength(0)); i--)
                    {
                        Attribute attribute = _additionalMediumArray[i];
                        if ((attribute != null) && (attribute.ControlMustBeShow))
                        {
                            found = true;
                            line = i;
                        }
                    }
                }
            }

            return found;
        }

        /// <summary>
        /// Moves back to the previous visible medium entry and reuses its existing Control without
        /// calling CreateControl.
        /// </summary>
        bool SetPreviousValidAdditionalMediumToCurrent()
        {
            int line = this._currentLineIndex;
            bool founded = FindPreviousValidAdditionalMedium(ref line);
            if (founded)
            {
                _currentLineIndex = line;
                SetNewContext(this._additionalMediumArray[this._currentLineIndex], this._additionalMediumArray[this._currentLineIndex].Control, CurrentControlContext.AdditionalMedium);
            }
            return founded;
        }

        bool FindLastValidAdditionalMedium(out int line)
        {
            bool found = false;
            line = 0;
            if (_additionalMediumArray != null)
            {
                if (_additionalMediumArray.GetLength(0) > 0)
                {
                    for (int i = _additionalMediumArray.GetLength(0) - 1; (!found) && (i >= 0); i--)
                    {
                        Attribute attribute = _additionalMediumArray[i];
                        if ((attribute != null) && (attribute.ControlMustBeShow))
                        {
                            found = true;
                            line = i;
                        }
                    }
                }
            }

            return found;
        }

        /// <summary>
        /// Jumps to the last visible medium entry and switches the context without building its
        /// control.
        /// </summary>
        bool SetLastValidAdditionalMediumToCurrent()
        {
            int line;
            bool founded = FindLastValidAdditionalMedium(out line);
            if (founded)
            {
                _currentLineIndex = line;
                SetNewContext(this._additionalMediumArray[this._currentLineIndex], this._additionalMediumArray[this._currentLineIndex].Control, CurrentControlContext.AdditionalMedium);
            }
            return founded;
        }
        
        /// <summary>
        /// Maps a product operation to its slot in _additionalMediumArray by comparing product Ids.
        /// It returns the lowest matching index, so with repeated Ids the first slot wins. It
        /// returns false with numColumn 0 when the product is null, has an empty Id, or has no
        /// matching slot.
        /// </summary>
        bool GetNumColumn(ProductOperationView productOperation, out int numColumn)
        {
            bool found = false;
            numColumn = 0;
            if ((productOperation != null) && (!string.IsNullOrEmpty(((BaseView)productOperation).Id)))
            {
                if (this._additionalMediumArray != null)
                {
                    if (this._additionalMediumArray.GetLength(0) > 0)
                    {
                        for (int i = 0; i < this._additionalMediumArray.GetLength(0); i++)
                        {
                            // The match is made on the Id string and not on object identity, so a
                            // different ProductOperationView instance with the same Id finds the
                            // slot.
                            if ((this._additionalMediumArray[i] != null) && (this._additionalMediumArray[i].ProductOperationView != null) && (((BaseView)this._additionalMediumArray[i].ProductOperationView).Id == ((BaseView)productOperation).Id))
                            {
                                numColumn = i;
                                found = true;
                                break;
                            }
                        }
                    }
                }
            }
            return found;
        }

        /// <summary>
        /// Stores the medium value entered for productOp, then optionally adds the mandatory
        /// products that depend on that medium. The method returns the first failing validation at
        /// once. Otherwise it returns the last validation received, or null when there is no
        /// matching slot, the slot is null, or the slot has no attribute type.
        /// </summary>
        ValidationView SaveAdditionalMedium(ProductOperationView productOp, bool addMediumMandatory)
        {
            ValidationView newValidation = null;
            int numColumn;
            // A false result here skips all service calls and the method returns null.
            if (GetNumColumn(productOp, out numColumn))
            {
                if (this._additionalMediumArray[numColumn] != null)
                {
                    Attribute attribute = this._additionalMediumArray[numColumn];
                    if (attribute.AttributeTypeView != null)
                    {
                        // Each save builds a new AttributeView with a fresh GUID string as its
                        // identifier. It takes the attribute type's StringRepresentation and Id
                        // and the value currently held by the Attribute.
                        AttributeView additionalMediumAttribute = new AttributeView(Guid.NewGuid().ToString(), ((BaseView)attribute.AttributeTypeView).StringRepresentation, ((BaseView)attribute.AttributeTypeView).Id, attribute.Value, 0);
                        // A skipped value is sent as null instead of whatever the Attribute still
                        // holds.
                        if (attribute.ValueSkipped)
                        {
                            additionalMediumAttribute.Value = null;
                        }
                        // The medium is stored against productOp. The mandatory-product lookup
                        // below uses the slot's own ProductOperationView, which shares the same Id
                        // but may be a different object.
                        newValidation = ProductAdditionalDataServiceManager.MyInstance.SetProductMedium(this._context.Login, this._context.Shift, this._context.Transaction, productOp, additionalMediumAttribute);
                        // A null validation is treated as success; only a non-null result whose
                        // Value is false stops the save.
                        if ((newValidation != null) && (!newValidation.Value))
                        {
                            return newValidation;
                        }
                        else { }
                        // When addMediumMandatory is false, the method ends after storing the
                        // medium and returns that call's validation.
                        if (addMediumMandatory)
                        {
                            // The service is asked which additional products the chosen medium
                            // requires for this product; a null or empty answer adds nothing.
                            ProductOperationView[] mandatoryProductOperationViewArray = ProductAdditionalDataServiceManager.MyInstance.GetProductMediumMandatoryAdditionalProducts(this._context.Login, this._context.Shift, this._context.Transaction, attribute.ProductOperationView, additionalMediumAttribute);
                            if ((mandatoryProductOperationViewArray != null) && (mandatoryProductOperationViewArray.Length > 0))
                            {
                                foreach (ProductOperationView mandatoryProductOperationView in mandatoryProductOperationViewArray)
                                {
                                    // Each required product is priced as one unit per main
                                    // product. For example, AdditionalProductQuantity 2 and
                                    // Quantity 3 give Quantity 6, and with UnitPrice 1.5 the
                                    // Amount is 6 × 1 × 1.5 = 9.
                                    mandatoryProductOperationView.QuantityPerMainProduct = 1;
                                    mandatoryProductOperationView.Quantity = attribute.AdditionalProductQuantity * attribute.Quantity;
                                    mandatoryProductOperationView.Amount = mandatoryProductOperationView.Quantity * mandatoryProductOperationView.QuantityPerMainProduct * mandatoryProductOperationView.UnitPrice;
                                    // Products are added one at a time, and the first failure
                                    // returns at once. Products added before it stay added,
                                    // because nothing here removes them.
                                    newValidation = TransactionServiceManager.MyInstance.AddProductOperation(this._context.Login, this._context.Shift, this._context.Transaction, mandatoryProductOperationView);
                                    if ((newValidation != null) && (!newValidation.Value))
                                    {
                                        return newValidation;
                                    }
                                    else { }
                                }
                            }
                            else { }
                        }
                        else { }
                    }
                    else { }
                }
                else { }
            }
            else { } 
            // After a full run this holds the validation from the last AddProductOperation call,
            // or from SetProductMedium when no mandatory products were added.
            return newValidation;
        }        
        #endregion
        #endregion
    }
}
