/*
 * Prepares attribute and control state for the additional-data window, snapshots and re-sends
 * attribute values, and decides which step the window opens on.
 * CommonProductOperationInitialization builds the attribute arrays and controls, then snapshots
 * current values through InvalidateAllOldAttributes. It then tries each step in a fixed order
 * until one becomes current, and ends with FinalizeInitialization, which counts shown and
 * skippable captures to set the single-capture and skip flags. InvalidateAttribute turns one
 * attribute into an AttributeView; for sale attributes it passes that view, with the product set
 * from GetProductOperations, to ResetSaleAttribute. ValidAllOldAttributes later sends the snapshot
 * values to the service that matches the window's owner, so _attributesArray must stay at least as
 * large as the _oldAttributesValues grid taken from it. CloneAttributeTypeView makes separate
 * copies of attribute type descriptions.
 */
using System;
using System.Collections.Generic;

using Torvozo.CashDeskServices;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using AttributeValueRestrictions = Torvozo.Services.AttributeValueRestrictionsEnum;

namespace Torvozo.CashDeskApplication
{
    internal partial class AdditionalDataWindowManager : PresentationLayer.AdditionalDataWindowManager
    {
        /// <summary>
        /// Identifies which step of the window is active, and InvalidateAttribute switches on it.
        /// Values 1 to 10 follow the order in which CommonProductOperationInitialization tries to
        /// make each step current.
        /// </summary>
        private enum CurrentControlContext : int
        {
            /// <summary>
            /// Zero is the default when no step applies.
            /// </summary>
            None = 0,
            TransactionAttribute = 1,
            MainManualCancellation = 2,
            VariableNumeric = 3,
            MainMedium = 4,
            PackageProducts = 5,
            AdditionalProducts = 6,
            SaleAttributes = 7,
            AdditionalManualCancellation = 8,
            AdditionalMedium = 9,
            Attributes = 10,
        }

        /// <summary>
        /// Builds an AttributeView from the attribute and handles it according to the active step.
        /// Returns true unless a ValidationView was produced and its Value is false. Only the
        /// SaleAttributes step calls a service here. In the Attributes step, with ApplyToAll set
        /// while going back, it also walks forward through the grid over same-type attributes of
        /// other product operations.
        /// </summary>
        private bool InvalidateAttribute(CurrentControlContext context, Attribute attribute)
        {
            ValidationView validationView = null;
            bool retValue = false;

            // ValueIsValid is checked first; an attribute that fails it reaches the final check
            // with no view, so the method returns true.
            if (attribute != null && attribute.ValueIsValid())
            {
                // Stays zero unless the step is Attributes and there is a product operation.
                // Otherwise it is |AdditionalProductQuantity| * IndexQuantity +
                // IndexAdditionalProductQuantity + 1. Example: -3, 2 and 1 give 3 * 2 + 1 + 1 = 8,
                // and all-zero indexes give 1.
                int productId = 0;
                if (context == CurrentControlContext.Attributes & _productOperation != null)
                {
                    productId = (Math.Abs(attribute.AdditionalProductQuantity) * attribute.IndexQuantity) + attribute.IndexAdditionalProductQuantity + 1;
                }

                // A fresh GUID string identifies each view, so two views built for the same
                // attribute get different ids.
                AttributeView attributeView = new AttributeView(Guid.NewGuid().ToString(), attribute.AttributeTypeView.StringRepresentation, attribute.AttributeTypeView.Id, attribute.Value, productId);
                // A skipped attribute is sent with a null value, whatever Value still holds.
                if (attribute.ValueSkipped) { attributeView.Value = null; }


                // Steps other than SaleAttributes and Attributes only record a positive
                // ValidationView, and no service is called for them.
                switch (context)
                {
                    case CurrentControlContext.VariableNumeric:
                    case CurrentControlContext.MainMedium:
                    case CurrentControlContext.PackageProducts:
                    case CurrentControlContext.AdditionalProducts:
                        validationView = new ValidationView(true);
                        break;
                    // Sends the current attribute and every product operation of the sale to
                    // ResetSaleAttribute, then shows the returned message. validationView stays
                    // null here, so this step counts as passed whatever the service answers.
                    case CurrentControlContext.SaleAttributes:
                        ProductOperationView[] paramArray = GetProductOperations();
                        ValidationView retVal = ProductAdditionalDataServiceManager.MyInstance.ResetSaleAttribute(_context.Login, _context.Shift, _context.Transaction, paramArray, attributeView);

                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, retVal);
                        break;
                    // The window's owner decides the branch, checked in this order: product
                    // operation, payment operation, B2B customer, then attribute type list. With
                    // none of these, validationView stays null and the result is true.
                    case CurrentControlContext.Attributes:
                        if (_productOperation != null)
                        {
                            validationView = new ValidationView(true);

                            // The forward walk runs only while going back with ApplyToAll set;
                            // validationView was just assigned, so in effect only its Value is
                            // checked.
                            if (_goToBackMethodRunning && this.ApplyToAll && (validationView == null || validationView.Value))
                            {
                                // Keyed by product operation id and seeded with the current
                                // attribute's product. Each product operation is therefore handled
                                // at most once, and the current one is never revisited.
                                Dictionary<string, ProductOperationView> productList = new Dictionary<string, ProductOperationView>();
                                productList.Add(_currentAttribute.ProductOperationView.Id, _currentAttribute.ProductOperationView);

                                // Scans forward from the current cell: the rest of the current
                                // row, then the next row up to the column before the current one.
                                // Example with 3 columns and current cell (2,1): cells (2,2) and
                                // (3,0) are scanned, and reaching (3,1) ends the walk. On the last
                                // row, the walk ends at the grid's edge.
                                for (int l = _currentLineIndex; _attributesArray != null && l < _attributesArray.GetLength(0); l++)
                                {
                                    bool retInvalidate = true;
                                    int cSearch = 0;

                                    if (l == _currentLineIndex)
                                    {
                                        cSearch = _currentColumnIndex + 1;
                                    }

                                    for (; cSearch < _attributesArray.GetLength(1); cSearch++)
                                    {
                                        // Reaching the current column on the next row clears
                                        // retInvalidate, which ends the row loop as well.
                                        if (l == _currentLineIndex + 1 && cSearch == _currentColumnIndex)
                                        {
                                            retInvalidate = false;
                                            break;
                                        }

                                        // Only cells that have a type, share the current
                                        // attribute's type id and belong to a product operation
                                        // not yet gathered are taken.
                                        if (_attributesArray[l, cSearch] != null && _attributesArray[l, cSearch].AttributeTypeView != null && 
                                            !productList.ContainsKey(_attributesArray[l, cSearch].ProductOperationView.Id) &&
                                            _attributesArray[l, cSearch].AttributeTypeView.Id == _currentAttribute.AttributeTypeView.Id)
                                        {
                                            productList.Add(_attributesArray[l, cSearch].ProductOperationView.Id, _attributesArray[l, cSearch].ProductOperationView);

                                            // Same index formula as for the attribute passed in,
                                            // applied here to the scanned cell.
                                            int index = (Math.Abs(_attributesArray[l, cSearch].AdditionalProductQuantity) * _attributesArray[l, cSearch].IndexQuantity) + _attributesArray[l, cSearch].IndexAdditionalProductQuantity + 1;
                                            AttributeView prop = new AttributeView(Guid.NewGuid().ToString(), _attributesArray[l, cSearch].AttributeTypeView.StringRepresentation, _attributesArray[l, cSearch].AttributeTypeView.Id, _attributesArray[l, cSearch].Value, index);
                                            if (_attributesArray[l, cSearch].ValueSkipped) { prop.Value = null; }

                                            // A ValidationView whose Value is false would clear
                                            // retInvalidate and stop the walk at this cell.
                                            validationView = new ValidationView(true);
                                            if (validationView != null && !validationView.Value)
                                            {
                                                retInvalidate = false;
                                                break;
                                            }
                                        }
                                    }

                                    if (!retInvalidate)
                                    {
                                        break;
                                    }
                                }
                            }
                        }
                        else if (_paymentOperation != null)
                        {
                            validationView = new ValidationView(true);
                        }
                        else if (_b2bCustomer != null)
                        {
                            validationView = new ValidationView(true);
                        }
                        else if (_attributeTypeViews != null)
                        {
                            // For an attribute type list the step leaves validationView null,
                            // which still counts as passed below.
                            validationView = null;
                        }
                        break;
                    case CurrentControlContext.TransactionAttribute:
                    case CurrentControlContext.MainManualCancellation:
                        validationView = new ValidationView(true);
                        break;
                    case CurrentControlContext.AdditionalManualCancellation:
                    case CurrentControlContext.AdditionalMedium:
                        validationView = new ValidationView(true);
                        break;
                }
            }

            // Having no view at all counts as success, just like a view whose Value is true.
            if (validationView == null || validationView.Value)
            {
                retValue = true;
            }

            return retValue;
        }

        /// <summary>
        /// Replays the values saved by InvalidateAllOldAttributes. For each non-empty cell, it
        /// sends the saved value, not the current one, to the validation service for the window's
        /// owner, checked in the order product, payment, B2B customer, then transaction. Nothing
        /// happens unless a snapshot exists and _allowToInvalidateOldAttributes is set.
        /// </summary>
        private void ValidAllOldAttributes()
        {
            if (_oldAttributesValues != null & _allowToInvalidateOldAttributes)
            {
                // Loop bounds come from the snapshot but cells are read from _attributesArray, so
                // the attribute grid must still be at least as large as when the snapshot was
                // taken.
                for (int i = 0; i < _oldAttributesValues.GetLength(0); i++)
                {
                    for (int j = 0; j < _oldAttributesValues.GetLength(1); j++)
                    {
                        if (_attributesArray[i, j] != null && _attributesArray[i, j].AttributeTypeView != null)
                        {
                            int productId = 0;
                            // The product index is only computed for product operations; the other
                            // owners send 0.
                            if (_productOperation != null)
                            {
                                productId = (Math.Abs(_attributesArray[i, j].AdditionalProductQuantity) * _attributesArray[i, j].IndexQuantity) + _attributesArray[i, j].IndexAdditionalProductQuantity + 1;
                            }

                            // Built with the current cell's type but with the value saved in the
                            // snapshot.
                            AttributeView attributeView = new AttributeView(Guid.NewGuid().ToString(), _attributesArray[i, j].AttributeTypeView.StringRepresentation, _attributesArray[i, j].AttributeTypeView.Id, _oldAttributesValues[i, j], productId);
                            // A skipped value is again sent as null.
                            if (_attributesArray[i, j].ValueSkipped) { attributeView.Value = null; }


                            if (_productOperation != null)
                            {
                                ProductAdditionalDataServiceManager.MyInstance.ValidateProductAttribute(_context.Login, _context.Shift, _context.Transaction, _attributesArray[i, j].ProductOperationView, productId, attributeView);
                            }
                            else if (_paymentOperation != null)
                            {
                                PaymentAdditionalDataServiceManager.MyInstance.ValidatePaymentAttribute(_context.Login, _context.Shift, _context.Transaction, _attributesArray[i, j].PaymentOperationView, attributeView);
                            }
                            else if (_b2bCustomer != null)
                            {
                                B2BCustomerAdditionalDataServiceManager.MyInstance.ValidateB2BCustomerAttribute(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _b2bCustomer, attributeView);
                            }
                            else if (_attributeTypeViews == null & _transactionAttributesModification)
                            {
                                // Transaction attributes are only validated when there is no
                                // attribute type list and transaction attribute modification is
                                // enabled; otherwise the cell is passed over.
                                TransactionAdditionalDataServiceManager.MyInstance.ValidateTransactionAttribute(_context.Login, _context.Shift, _context.Transaction, attributeView);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Saves a copy of every attribute value into a new _oldAttributesValues grid with the same
        /// dimensions as _attributesArray. It then runs each non-empty cell through
        /// InvalidateAttribute in the Attributes step. ValidAllOldAttributes later reads this
        /// snapshot with the same indices.
        /// </summary>
        private void InvalidateAllOldAttributes()
        {
            // Runs only when there is an attribute grid and invalidating old attributes is
            // allowed; otherwise _oldAttributesValues keeps whatever it held before.
            if (_attributesArray != null & _allowToInvalidateOldAttributes)
            {
                // A new grid is made on each call, so values from an earlier snapshot are dropped.
                _oldAttributesValues = new object[_attributesArray.GetLength(0), _attributesArray.GetLength(1)];

                for (int i = 0; i < _oldAttributesValues.GetLength(0); i++)
                {
                    for (int j = 0; j < _oldAttributesValues.GetLength(1); j++)
                    {
                        // Each cell's value is saved before InvalidateAttribute is called on that
                        // cell.
                        if (_attributesArray[i, j] != null)
                        {
                            if (_attributesArray[i, j].Value == null)
                            {
                                _oldAttributesValues[i, j] = null;
                            }
                            else if (_attributesArray[i, j].Value is string)
                            {
                                // Values that are neither null, string, ListItemView nor a value
                                // type are not copied, and their saved slot stays null.
                                _oldAttributesValues[i, j] = ((string)_attributesArray[i, j].Value).Clone();
                            }
                            else if (_attributesArray[i, j].Value is ListItemView)
                            {
                                // A new ListItemView built from the id and text, so later changes
                                // to the live item's properties do not reach the saved one.
                                _oldAttributesValues[i, j] = new ListItemView((string)((ListItemView)_attributesArray[i, j].Value).Id.Clone(), (string)((ListItemView)_attributesArray[i, j].Value).StringRepresentation.Clone());
                            }
                            else if (_attributesArray[i, j].Value is ValueType)
                            {
                                // Boxed numeric, date and boolean values cannot be changed in
                                // place, so the reference itself is a safe saved copy.
                                _oldAttributesValues[i, j] = _attributesArray[i, j].Value;
                            }

                            // Runs the Attributes-step handling for this cell once its value has
                            // been saved.
                            this.InvalidateAttribute(CurrentControlContext.Attributes, _attributesArray[i, j]);
                        }
                        else
                        {
                            // Empty cells keep a null slot, so the snapshot stays aligned with the
                            // grid.
                            _oldAttributesValues[i, j] = null;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns a new instance of the same attribute type subclass, copying Id,
        /// StringRepresentation, restrictions and the subclass's own settings, so the copy can
        /// change without touching the original. Null input and unmatched subclasses both give
        /// null. Each branch copies DefaultValue only for the kinds it accepts, and any other
        /// default is left as the new instance has it.
        /// </summary>
        private AttributeTypeView CloneAttributeTypeView(AttributeTypeView attributeTypeView)
        {
            if (attributeTypeView == null)
            {
                return null;
            }

            // An is test also matches subclasses, so a type must be tested before any type it
            // derives from; reordering the branches can change which subclass the copy gets.
            if (attributeTypeView is ListAttributeTypeView)
            {
                ListAttributeTypeView clonedAttributeTypeView = new ListAttributeTypeView();
                clonedAttributeTypeView.Id = attributeTypeView.Id;
                clonedAttributeTypeView.StringRepresentation = attributeTypeView.StringRepresentation;
                clonedAttributeTypeView.AttributeValueRestrictions = attributeTypeView.AttributeValueRestrictions;

                // String defaults are copied by reference, which is enough because strings cannot
                // be changed in place.
                if (attributeTypeView.DefaultValue is string)
                {
                    clonedAttributeTypeView.DefaultValue = attributeTypeView.DefaultValue;
                }
                else if (attributeTypeView.DefaultValue is ListItemView)
                {
                    // List items are rebuilt from id and text, so the copy's default and list
                    // share no item objects with the original.
                    clonedAttributeTypeView.DefaultValue = new ListItemView(((ListItemView)attributeTypeView.DefaultValue).Id, ((ListItemView)attributeTypeView.DefaultValue).StringRepresentation);
                }

                ListAttributeTypeView atv = attributeTypeView as ListAttributeTypeView;
                // A null list stays null on the copy rather than becoming an empty array.
                if (atv.List != null)
                {
                    clonedAttributeTypeView.List = new ListItemView[atv.List.Length];

                    for (int i = 0; i < atv.List.Length; i++)
                    {
                        clonedAttributeTypeView.List[i] = new ListItemView(atv.List[i].Id, atv.List[i].StringRepresentation);
                    }
                }

                if (atv.ValueOutsideList != null)
                {
                    // Cloned through this same method; if that clone is not a
                    // StringAttributeTypeView, the as cast leaves the copy's ValueOutsideList
                    // null.
                    clonedAttributeTypeView.ValueOutsideList = this.CloneAttributeTypeView(atv.ValueOutsideList) as StringAttributeTypeView;
                }
                else
                {
                    clonedAttributeTypeView.ValueOutsideList = null;
                }

                // ValueOutsideListAuthorized is copied whether or not ValueOutsideList exists.
                clonedAttributeTypeView.ValueOutsideListAuthorized = atv.ValueOutsideListAuthorized;

                return clonedAttributeTypeView;
            }
            else if (attributeTypeView is PictureAttributeTypeView)
            {
                PictureAttributeTypeView clonedAttributeTypeView = new PictureAttributeTypeView();
                clonedAttributeTypeView.Id = attributeTypeView.Id;
                clonedAttributeTypeView.StringRepresentation = attributeTypeView.StringRepresentation;
                clonedAttributeTypeView.AttributeValueRestrictions = attributeTypeView.AttributeValueRestrictions;

                if (attributeTypeView.DefaultValue is string)
                {
                    clonedAttributeTypeView.DefaultValue = attributeTypeView.DefaultValue;
                }

                PictureAttributeTypeView pacv = attributeTypeView as PictureAttributeTypeView;
                // PicturePath is the only picture-specific setting carried over.
                clonedAttributeTypeView.PicturePath = pacv.PicturePath;

                return clonedAttributeTypeView;
            }
            else if (attributeTypeView is FormatedStringAttributeTypeView)
            {
                FormatedStringAttributeTypeView clonedAttributeTypeView = new FormatedStringAttributeTypeView();
                clonedAttributeTypeView.Id = attributeTypeView.Id;
                clonedAttributeTypeView.StringRepresentation = attributeTypeView.StringRepresentation;
                clonedAttributeTypeView.AttributeValueRestrictions = attributeTypeView.AttributeValueRestrictions;

                if (attributeTypeView.DefaultValue is string)
                {
                    clonedAttributeTypeView.DefaultValue = attributeTypeView.DefaultValue;
                }

                FormatedStringAttributeTypeView fsatv = attributeTypeView as FormatedStringAttributeTypeView;
                clonedAttributeTypeView.Format = fsatv.Format;
                clonedAttributeTypeView.MinLength = fsatv.MinLength;
                clonedAttributeTypeView.MaxLength = fsatv.MaxLength;

                return clonedAttributeTypeView;
            }
            else if (attributeTypeView is RegularStringAttributeTypeView)
            {
                RegularStringAttributeTypeView clonedAttributeTypeView = new RegularStringAttributeTypeView();
                clonedAttributeTypeView.Id = attributeTypeView.Id;
                clonedAttributeTypeView.StringRepresentation = attributeTypeView.StringRepresentation;
                clonedAttributeTypeView.AttributeValueRestrictions = attributeTypeView.AttributeValueRestrictions;

                if (attributeTypeView.DefaultValue is string)
                {
                    clonedAttributeTypeView.DefaultValue = attributeTypeView.DefaultValue;
                }

                RegularStringAttributeTypeView rsatv = attributeTypeView as RegularStringAttributeTypeView;
                clonedAttributeTypeView.Expression = rsatv.Expression;
                clonedAttributeTypeView.MinLength = rsatv.MinLength;
                clonedAttributeTypeView.MaxLength = rsatv.MaxLength;

                return clonedAttributeTypeView;
            }
            else if (attributeTypeView is MultilineStringAttributeTypeView)
            {
                MultilineStringAttributeTypeView clonedAttributeTypeView = new MultilineStringAttributeTypeView();
                clonedAttributeTypeView.Id = attributeTypeView.Id;
                clonedAttributeTypeView.StringRepresentation = attributeTypeView.StringRepresentation;
                clonedAttributeTypeView.AttributeValueRestrictions = attributeTypeView.AttributeValueRestrictions;

                if (attributeTypeView.DefaultValue is string)
                {
                    clonedAttributeTypeView.DefaultValue = attributeTypeView.DefaultValue;
                }

                MultilineStringAttributeTypeView msatv = attributeTypeView as MultilineStringAttributeTypeView;
                clonedAttributeTypeView.MinLength = msatv.MinLength;
                clonedAttributeTypeView.MaxLength = msatv.MaxLength;

                return clonedAttributeTypeView;
            }
            else if (attributeTypeView is StringAttributeTypeView)
            {
                // Plain string types, and any string subclass not matched above, land here and
                // become a plain StringAttributeTypeView.
                StringAttributeTypeView clonedAttributeTypeView = new StringAttributeTypeView();
                clonedAttributeTypeView.Id = attributeTypeView.Id;
                clonedAttributeTypeView.StringRepresentation = attributeTypeView.StringRepresentation;
                clonedAttributeTypeView.AttributeValueRestrictions = attributeTypeView.AttributeValueRestrictions;

                if (attributeTypeView.DefaultValue is string)
                {
                    clonedAttributeTypeView.DefaultValue = attributeTypeView.DefaultValue;
                }

                StringAttributeTypeView satv = attributeTypeView as StringAttributeTypeView;
                clonedAttributeTypeView.MinLength = satv.MinLength;
                clonedAttributeTypeView.MaxLength = satv.MaxLength;

                return clonedAttributeTypeView;
            }
            else if (attributeTypeView is NumericAttributeTypeView)
            {
                NumericAttributeTypeView clonedAttributeTypeView = new NumericAttributeTypeView();
                clonedAttributeTypeView.Id = attributeTypeView.Id;
                clonedAttributeTypeView.StringRepresentation = attributeTypeView.StringRepresentation;
                clonedAttributeTypeView.AttributeValueRestrictions = attributeTypeView.AttributeValueRestrictions;

                if (attributeTypeView.DefaultValue is string)
                {
                    clonedAttributeTypeView.DefaultValue = attributeTypeView.DefaultValue;
                }
                else if (attributeTypeView.DefaultValue is decimal || attributeTypeView.DefaultValue is Int32 ||
                    attributeTypeView.DefaultValue is Int64 || attributeTypeView.DefaultValue is UInt64)
                {
                    // Numeric defaults are kept only when boxed as decimal, int, long or ulong; a
                    // default of another numeric type, such as double, is not copied.
                    clonedAttributeTypeView.DefaultValue = attributeTypeView.DefaultValue;
                }

                NumericAttributeTypeView natv = attributeTypeView as NumericAttributeTypeView;
                clonedAttributeTypeView.NumericType = natv.NumericType;
                clonedAttributeTypeView.MinValue = natv.MinValue;
                clonedAttributeTypeView.MaxValue = natv.MaxValue;

                return clonedAttributeTypeView;
            }
            else if (attributeTypeView is PerformanceAttributeTypeView)
            {
                PerformanceAttributeTypeView clonedAttributeTypeView = new PerformanceAttributeTypeView();
                clonedAttributeTypeView.Id = attributeTypeView.Id;
                clonedAttributeTypeView.StringRepresentation = attributeTypeView.StringRepresentation;
                clonedAttributeTypeView.AttributeValueRestrictions = attributeTypeView.AttributeValueRestrictions;

                if (attributeTypeView.DefaultValue is string)
                {
                    clonedAttributeTypeView.DefaultValue = attributeTypeView.DefaultValue;
                }
                else if (attributeTypeView.DefaultValue is ListItemView)
                {
                    clonedAttributeTypeView.DefaultValue = new ListItemView(((ListItemView)attributeTypeView.DefaultValue).Id, ((ListItemView)attributeTypeView.DefaultValue).StringRepresentation);
                }

                PerformanceAttributeTypeView patv =  attributeTypeView as PerformanceAttributeTypeView;
                // Performance types copy their item list the same way list types do, but have no
                // outside-list settings.
                if (patv.List != null)
                {
                    clonedAttributeTypeView.List = new ListItemView[patv.List.Length];

                    for (int i = 0; i < patv.List.Length; i++)
                    {
                        clonedAttributeTypeView.List[i] = new ListItemView(patv.List[i].Id, patv.List[i].StringRepresentation);
                    }
                }

                return clonedAttributeTypeView;
            }
            else if (attributeTypeView is ObjectPadAttributeTypeView)
            {
                ObjectPadAttributeTypeView clonedAttributeTypeView = new ObjectPadAttributeTypeView();
                clonedAttributeTypeView.Id = attributeTypeView.Id;
                clonedAttributeTypeView.StringRepresentation = attributeTypeView.StringRepresentation;
                clonedAttributeTypeView.AttributeValueRestrictions = attributeTypeView.AttributeValueRestrictions;

                // Object pad types keep a default only when it is a ListItemView; a string default
                // is not carried over.
                if (attributeTypeView.DefaultValue is ListItemView)
                {
                    clonedAttributeTypeView.DefaultValue = new ListItemView(((ListItemView)attributeTypeView.DefaultValue).Id, ((ListItemView)attributeTypeView.DefaultValue).StringRepresentation);
                }

                ObjectPadAttributeTypeView opatv = attributeTypeView as ObjectPadAttributeTypeView;
                clonedAttributeTypeView.ObjectPadType = opatv.ObjectPadType;

                return clonedAttributeTypeView;
            }
            else if (attributeTypeView is DateAttributeTypeView)
            {
                DateAttributeTypeView clonedAttributeTypeView = new DateAttributeTypeView();
                clonedAttributeTypeView.Id = attributeTypeView.Id;
                clonedAttributeTypeView.StringRepresentation = attributeTypeView.StringRepresentation;
                clonedAttributeTypeView.AttributeValueRestrictions = attributeTypeView.AttributeValueRestrictions;

                if (attributeTypeView.DefaultValue is string)
                {
                    clonedAttributeTypeView.DefaultValue = attributeTypeView.DefaultValue;
                }
                else if (attributeTypeView.DefaultValue is DateTime)
                {
                    clonedAttributeTypeView.DefaultValue = attributeTypeView.DefaultValue;
                }

                DateAttributeTypeView datv = attributeTypeView as DateAttributeTypeView;
                clonedAttributeTypeView.MinValue = datv.MinValue;
                clonedAttributeTypeView.MaxValue = datv.MaxValue;
                clonedAttributeTypeView.DateType = datv.DateType;

                return clonedAttributeTypeView;
            }
            else if (attributeTypeView is BooleanAttributeTypeView)
            {
                // Boolean types have no settings besides the default, which is kept when it is a
                // string or a bool.
                BooleanAttributeTypeView clonedAttributeTypeView = new BooleanAttributeTypeView();
                clonedAttributeTypeView.Id = attributeTypeView.Id;
                clonedAttributeTypeView.StringRepresentation = attributeTypeView.StringRepresentation;
                clonedAttributeTypeView.AttributeValueRestrictions = attributeTypeView.AttributeValueRestrictions;

                if (attributeTypeView.DefaultValue is string)
                {
                    clonedAttributeTypeView.DefaultValue = attributeTypeView.DefaultValue;
                }
                else if (attributeTypeView.DefaultValue is Boolean)
                {
                    clonedAttributeTypeView.DefaultValue = attributeTypeView.DefaultValue;
                }

                return clonedAttributeTypeView;
            }

            // Any subclass not matched above gives null rather than a partial copy.
            return null;
        }

        /// <summary>
        /// Collects the sale's product operations: the main one first, then mandatory products,
        /// selected package products and selected additional products, in that order. Returns null
        /// when there is no main product operation. Duplicates across the lists are not removed.
        /// </summary>
        private ProductOperationView[] GetProductOperations()
        {
            if (_productOperation != null)
            {
                List<ProductOperationView> retVal = new List<ProductOperationView>();
                retVal.Add(_productOperation);

                if (_mandatoryProductsList != null && _mandatoryProductsList.Count > 0)
                {
                    foreach (ProductOperationView pov in _mandatoryProductsList)
                    {
                        retVal.Add(pov);
                    }
                }

                // Package selections count only while the package products control exists, and the
                // selected products are the dictionary's keys.
                if (_packageProductsControlManager != null && _selectedPossiblePackageProducts != null && _selectedPossiblePackageProducts.Count > 0)
                {
                    foreach (ProductOperationView pov in _selectedPossiblePackageProducts.Keys)
                    {
                        retVal.Add(pov);
                    }
                }

                // Likewise, additional selections count only while the additional products control
                // exists.
                if (_additionalProductsControlManager != null && _selectedPossibleProducts != null && _selectedPossibleProducts.Count > 0)
                {
                    foreach (ProductOperationView pov in _selectedPossibleProducts)
                    {
                        retVal.Add(pov);
                    }
                }

                return retVal.ToArray();
            }

            return null;
        }

        /// <summary>
        /// Builds the window's content for a product operation and picks the step it opens on. The
        /// sale, additional cancellation, additional medium and attribute arrays are built twice.
        /// The first build sets _existOneAttributeToShowAfterAdditionalProducts; the second comes
        /// after the controls and product lists are initialized. The old-attribute snapshot is
        /// taken from the second build, and FinalizeInitialization runs last.
        /// </summary>
        private void CommonProductOperationInitialization(bool isUpdateExtendedProductOperationsNeeded)
        {
            InitializeSaleAttributesArray();
            InitializeAdditionalManualCancellationArray();
            InitializeAdditionalMediumArray();
            InitializeAttributesArray();

            // The flag is true when any of the four searches finds an attribute: the first search
            // assigns it and the next three OR into it.
            int RankSaleAttribute = 0;
            bool existOneAttributeToShowAfterAdditionalProducts = FindFirstValidSaleAttribute(out RankSaleAttribute);
            _existOneAttributeToShowAfterAdditionalProducts = existOneAttributeToShowAfterAdditionalProducts;

            int RankAdditionalManualCancellation = 0;
            existOneAttributeToShowAfterAdditionalProducts = FindFirstValidAdditionalManualCancellation(out RankAdditionalManualCancellation);
            _existOneAttributeToShowAfterAdditionalProducts |= existOneAttributeToShowAfterAdditionalProducts;

            int RankAdditionalMedium = 0;
            existOneAttributeToShowAfterAdditionalProducts = FindFirstValidAdditionalMedium(out RankAdditionalMedium);
            _existOneAttributeToShowAfterAdditionalProducts |= existOneAttributeToShowAfterAdditionalProducts;

            int rightRank = 0;
            int RankAttribute = 0;
            existOneAttributeToShowAfterAdditionalProducts = FindFirstValidAttribute(out rightRank, out RankAttribute);
            _existOneAttributeToShowAfterAdditionalProducts |= existOneAttributeToShowAfterAdditionalProducts;

            // Transaction and main cancellation arrays are built once, after the flag is known.
            InitializeTransactionArray();
            InitializeMainManualCancellationArray();

            InitializeControlNumericVariation();
            InitializeControlMainMedium();
            InitializeControlPackageProduct();
            UpdateControlPackageProductsLists(false);
            InitializeControlAdditionalProduct();
            UpdateControlAdditionalProductsLists(false);

            UpdateMandatoryMainMediumList();

            // Rebuilt after the product controls and their lists have been set up.
            InitializeSaleAttributesArray();
            InitializeAdditionalManualCancellationArray();
            InitializeAdditionalMediumArray();
            InitializeAttributesArray();

            // Must follow the second build, because ValidAllOldAttributes reads _attributesArray
            // with the snapshot's dimensions.
            InvalidateAllOldAttributes();

            // Set only when extended adding is enabled and the caller asked for the update.
            if (_useExtendedProductOperationAdding & isUpdateExtendedProductOperationsNeeded)
            {
                _firstUpdateExtendedProductOperationsNeeded = true;
            }
            else
            {
                _firstUpdateExtendedProductOperationsNeeded = false;
            }

            // Tries each step in turn, and the first that becomes current stops the chain, so this
            // order decides which step the window opens on. If none succeeds, _showTheWindow stays
            // false.
            _showTheWindow = SetFirstValidTransactionAttributeToCurrent();
            if (!_showTheWindow)
            {
                _showTheWindow = SetFirstValidMainManualCancellationToCurrent();
            }
            if (!_showTheWindow)
            {
                _showTheWindow = SetControlNumericVariationToCurrent();
            }
            if (!_showTheWindow)
            {
                _showTheWindow = SetControlMainMediumToCurrent();
            }
            if (!_showTheWindow)
            {
                _showTheWindow = SetControlPackageProductToCurrent();
            }

            if (!_showTheWindow)
            {
                _showTheWindow = SetControlAdditionalProductToCurrent();
            }
            if (!_showTheWindow)
            {
                _showTheWindow = SetFirstValidSaleAttributeToCurrent();
            }
            if (!_showTheWindow)
            {
                _showTheWindow = SetFirstValidAdditionalManualCancellationToCurrent();
            }
            if (!_showTheWindow)
            {
                _showTheWindow = SetFirstValidAdditionalMediumToCurrent();
            }
            if (!_showTheWindow)
            {
                _showTheWindow = SetFirstValidAttributeToCurrent();
            }

            // Runs whether or not a step was made current.
            FinalizeInitialization();
        }

        /// <summary>
        /// Sets _singleCapture and _existSkipableCapture by counting shown captures and optional
        /// ones. It also applies a default value to the current attribute in one narrow case, then
        /// calls UpdateContext. Both flags stay false when the window is not shown.
        /// </summary>
        private void FinalizeInitialization()
        {
            // Both flags are reset first, so a hidden window never keeps values from an earlier
            // initialization.
            _singleCapture = false;
            _existSkipableCapture = false;

            if (_showTheWindow)
            {
                int capturedQuantity = 0;
                int skippableQuantity = 0;
                // Any possible package or additional product makes the window count as several
                // captures with a skippable one from the start, which also ends every later
                // counting loop at once.
                if (_existOnePossiblePackageProduct || _existOnePossibleProduct)
                {
                    capturedQuantity = 2;
                    skippableQuantity = 1;
                }

                if (_saleAttributesArray != null && _saleAttributesArray.Length > 0)
                {
                    int oldCaptured = capturedQuantity;
                    int oldSkippable = skippableQuantity;

                    // Counting stops once there are at least two captures and one skippable
                    // capture, since neither flag can change after that.
                    for (int i = 0; i < _saleAttributesArray.Length && (capturedQuantity <= 1 || skippableQuantity == 0); i++)
                    {
                        GetQuantitiesFromAttributeProperties(_saleAttributesArray[i], ref capturedQuantity, ref skippableQuantity);

                        // Any sale attribute that adds to either count pushes both counts to those
                        // stopping values, so one such attribute is enough to mark several
                        // captures and a skip.
                        if (oldCaptured != capturedQuantity || oldSkippable != skippableQuantity)
                        {
                            capturedQuantity = 2;
                            skippableQuantity = 1;
                            break;
                        }
                    }
                }

                if (_transactionArray != null && _transactionArray.Length > 0)
                {
                    for (int i = 0; i < _transactionArray.Length && (capturedQuantity <= 1 || skippableQuantity == 0); i++)
                    {
                        GetQuantitiesFromAttributeProperties(_transactionArray[i], ref capturedQuantity, ref skippableQuantity);
                    }
                }

                if (_mainManualCancellationArray != null && _mainManualCancellationArray.Length > 0)
                {
                    for (int i = 0; i < _mainManualCancellationArray.Length && (capturedQuantity <= 1 || skippableQuantity == 0); i++)
                    {
                        GetQuantitiesFromAttributeProperties(_mainManualCancellationArray[i], ref capturedQuantity, ref skippableQuantity);
                    }
                }

                // Single controls are counted under the same guard;
                // GetQuantitiesFromAttributeProperties ignores a null attribute.
                if (capturedQuantity <= 1 || skippableQuantity == 0)
                {
                    GetQuantitiesFromAttributeProperties(_attributeNumericVariation, ref capturedQuantity, ref skippableQuantity);
                }

                if (capturedQuantity <= 1 || skippableQuantity == 0)
                {
                    GetQuantitiesFromAttributeProperties(_mainMedium, ref capturedQuantity, ref skippableQuantity);
                }

                if (_additionalManualCancellationArray != null && _additionalManualCancellationArray.Length > 0)
                {
                    for (int i = 0; i < _additionalManualCancellationArray.Length && (capturedQuantity <= 1 || skippableQuantity == 0); i++)
                    {
                        GetQuantitiesFromAttributeProperties(_additionalManualCancellationArray[i], ref capturedQuantity, ref skippableQuantity);
                    }
                }

                if (_additionalMediumArray != null && _additionalMediumArray.Length > 0)
                {
                    for (int i = 0; i < _additionalMediumArray.Length && (capturedQuantity <= 1 || skippableQuantity == 0); i++)
                    {
                        GetQuantitiesFromAttributeProperties(_additionalMediumArray[i], ref capturedQuantity, ref skippableQuantity);
                    }
                }

                if (_attributesArray != null && _attributesArray.GetLength(0) > 0 && _attributesArray.GetLength(1) > 0)
                {
                    // Saved so that, with an attribute type list, the attribute grid counts toward
                    // captures but not toward skippable ones.
                    int savedSkippableQuantity = skippableQuantity;

                    for (int i = 0; i < _attributesArray.GetLength(0) && (capturedQuantity <= 1 || skippableQuantity == 0); i++)
                    {
                        for (int j = 0; j < _attributesArray.GetLength(1) && (capturedQuantity <= 1 || skippableQuantity == 0); j++)
                        {
                            GetQuantitiesFromAttributeProperties(_attributesArray[i, j], ref capturedQuantity, ref skippableQuantity);
                        }
                    }

                    if (_attributeTypeViews != null)
                    {
                        skippableQuantity = savedSkippableQuantity;
                    }
                }


                // Example: a single shown numeric variation with Quantity 1,
                // AdditionalProductQuantity 1 and a non-optional type gives counts 1 and 0.
                // _singleCapture is then true and _existSkipableCapture false.
                _singleCapture = (capturedQuantity <= 1);
                _existSkipableCapture = (skippableQuantity > 0);
            }

            // The current attribute gets its type's default only when all of these hold: it is on
            // its first presentation, it has no default yet, the restriction bit with value 2 is
            // not set, there is no attribute type list, and old attributes are not being
            // invalidated. A null default leaves Value unchanged.
            if (_currentAttribute != null && _currentAttribute.FirstPresentation && !_currentAttribute.ExistDefaultValue && _currentAttribute.AttributeTypeView.AttributeValueRestrictions != (_currentAttribute.AttributeTypeView.AttributeValueRestrictions | (AttributeValueRestrictions)2) && _attributeTypeViews == null && !_allowToInvalidateOldAttributes)
            {
                object defaultValue = this.GetDefaultValueOfAttribute(_currentAttribute.AttributeTypeView);
                if (defaultValue != null)
                {
                    _currentAttribute.Value = defaultValue;
                }
            }

            // Runs in every case, including when no step was made current.
            UpdateContext();
        }

        /// <summary>
        /// Adds to the two counters for one attribute, and a null attribute changes nothing. A
        /// shown control counts once, or twice when Quantity and AdditionalProductQuantity are both
        /// non-zero and their product's absolute value is not 1. Example: Quantity 2 and
        /// AdditionalProductQuantity -1 give |2 * -1| = 2, so captureQty rises by 2; Quantity 1 and
        /// AdditionalProductQuantity 1 raise it by 1.
        /// </summary>
        private void GetQuantitiesFromAttributeProperties(Attribute attribute, ref int captureQty, ref int skipableQty)
        {
            if (attribute != null)
            {
                if (attribute.ControlMustBeShow)
                {
                    if (attribute.Quantity != 0 && attribute.AdditionalProductQuantity != 0 && Math.Abs(attribute.Quantity * attribute.AdditionalProductQuantity) != 1)
                    {
                        captureQty++;
                    }

                    // Every shown control counts at least once.
                    captureQty++;
                }

                // Skippable counting does not depend on ControlMustBeShow: any attribute whose
                // type lacks the NonOptional flag adds one.
                if (attribute.AttributeTypeView != null && (attribute.AttributeTypeView.AttributeValueRestrictions & AttributeValueRestrictions.NonOptional) == 0)
                {
                    skipableQty++;
                }
            }
        }
    }
}
