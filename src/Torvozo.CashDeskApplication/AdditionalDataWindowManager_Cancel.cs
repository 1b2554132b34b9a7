/*
 * Cancels the additional-data window's step-by-step capture of attributes. The window moves
 * through its stages in a fixed order: transaction attributes, main manual cancellation, numeric
 * variation, main medium, package or additional products, sale attributes, additional manual
 * cancellation, additional medium, and finally the grid of attributes. CancelProcess invalidates
 * everything entered in the stages before the current one and, within the current stage, only the
 * entries before the current attribute. It then restores any price or payment amount changed by
 * the numeric variation step, calls ValidAllOldAttributes and lets every attribute finish its
 * processing. The switch, the reset helper and the closing helper all work on the manager's shared
 * stage arrays and single attributes.
 */
using System.Windows.Forms;

using TorvoZo.Windows.Forms;

using Torvozo.Services;
using Torvozo.CashDeskServices;
using Torvozo.CashDeskPresentationLayer;

namespace Torvozo.CashDeskApplication
{
    // Methods that overload related to the CANCELLATION of the Window Manager
    internal partial class AdditionalDataWindowManager
    {
        #region Public Methods

        /// <summary>
        /// Works from _currentControlContext. Each case repeats the invalidation of every earlier
        /// stage, so the amount undone grows with how far the user got. Loops over the current
        /// stage stop at _currentAttribute and leave it and all later entries untouched; if the
        /// current attribute is not in that array, every entry of it is invalidated. A null array
        /// is skipped by the loop condition. A context not listed in the switch invalidates nothing
        /// but still reaches the closing steps after it.
        /// </summary>
        public override void CancelProcess()
        {
            // The wait cursor covers the service calls made while resetting and finishing
            // attributes. It is set back to Default only at the very end of the method.
            this.Cursor = Cursors.WaitCursor;

            // Stage order matters: a case undoes all stages listed before it in full and its own
            // stage only in part.
            switch (_currentControlContext)
            {
                // Only the transaction step was reached, so only transaction attributes shown
                // before the current one are invalidated. Example: with [A, B, C] and B current, A
                // is invalidated and B and C are kept.
                case AdditionalDataWindowManager.CurrentControlContext.TransactionAttribute:
                    for (int i = 0; ((_transactionArray != null) && (i < _transactionArray.GetLength(0))); i++)
                    {
                        if (_currentAttribute == _transactionArray[i])
                        {
                            break;
                        }

                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.TransactionAttribute, _transactionArray[i]);
                    }
                    break;
                // Transaction attributes are all invalidated, then main manual cancellation
                // entries up to, but not including, the current one.
                case AdditionalDataWindowManager.CurrentControlContext.MainManualCancellation:
                    for (int i = 0; ((_transactionArray != null) && (i < _transactionArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.TransactionAttribute, _transactionArray[i]);
                    }
                    for (int i = 0; ((_mainManualCancellationArray != null) && (i < _mainManualCancellationArray.GetLength(0))); i++)
                    {
                        if (_currentAttribute == _mainManualCancellationArray[i])
                        {
                            break;
                        }

                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.MainManualCancellation, _mainManualCancellationArray[i]);
                    }
                    break;
                // In this case the numeric variation attribute itself is not passed to
                // InvalidateAttribute; only the price or payment amount it changed is restored.
                case AdditionalDataWindowManager.CurrentControlContext.VariableNumeric:
                    for (int i = 0; ((_transactionArray != null) && (i < _transactionArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.TransactionAttribute, _transactionArray[i]);
                    }
                    for (int i = 0; ((_mainManualCancellationArray != null) && (i < _mainManualCancellationArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.MainManualCancellation, _mainManualCancellationArray[i]);
                    }
                    ResetNumericAttributeVariation();
                    break;
                // From the main medium stage on, the numeric variation attribute is invalidated
                // before its effect is reset. The main medium is not invalidated here because it
                // is the current step.
                case AdditionalDataWindowManager.CurrentControlContext.MainMedium:
                    for (int i = 0; ((_transactionArray != null) && (i < _transactionArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.TransactionAttribute, _transactionArray[i]);
                    }
                    for (int i = 0; ((_mainManualCancellationArray != null) && (i < _mainManualCancellationArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.MainManualCancellation, _mainManualCancellationArray[i]);
                    }
                    InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.VariableNumeric, _attributeNumericVariation);
                    ResetNumericAttributeVariation();
                    break;
                // Both product stages are handled alike. Every earlier stage, including the main
                // medium, is invalidated, and no product attribute is invalidated here.
                case AdditionalDataWindowManager.CurrentControlContext.PackageProducts:
                case AdditionalDataWindowManager.CurrentControlContext.AdditionalProducts:
                    for (int i = 0; ((_transactionArray != null) && (i < _transactionArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.TransactionAttribute, _transactionArray[i]);
                    }
                    for (int i = 0; ((_mainManualCancellationArray != null) && (i < _mainManualCancellationArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.MainManualCancellation, _mainManualCancellationArray[i]);
                    }
                    InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.VariableNumeric, _attributeNumericVariation);
                    ResetNumericAttributeVariation();
                    InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.MainMedium, _mainMedium);
                    break;
                // Everything up to and including the main medium is undone, then the sale
                // attributes that come before the current one.
                case AdditionalDataWindowManager.CurrentControlContext.SaleAttributes:
                    for (int i = 0; ((_transactionArray != null) && (i < _transactionArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.TransactionAttribute, _transactionArray[i]);
                    }
                    for (int i = 0; ((_mainManualCancellationArray != null) && (i < _mainManualCancellationArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.MainManualCancellation, _mainManualCancellationArray[i]);
                    }
                    InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.VariableNumeric, _attributeNumericVariation);
                    ResetNumericAttributeVariation();
                    InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.MainMedium, _mainMedium);
                    for (int i = 0; ((_saleAttributesArray != null) && (i < _saleAttributesArray.GetLength(0))); i++)
                    {
                        if (_currentAttribute == _saleAttributesArray[i])
                        {
                            break;
                        }

                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.SaleAttributes, _saleAttributesArray[i]);
                    }
                    break;
                // Sale attributes are now invalidated in full, and the additional manual
                // cancellation entries only up to the current one.
                case AdditionalDataWindowManager.CurrentControlContext.AdditionalManualCancellation:
                    for (int i = 0; ((_transactionArray != null) && (i < _transactionArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.TransactionAttribute, _transactionArray[i]);
                    }
                    for (int i = 0; ((_mainManualCancellationArray != null) && (i < _mainManualCancellationArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.MainManualCancellation, _mainManualCancellationArray[i]);
                    }
                    InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.VariableNumeric, _attributeNumericVariation);
                    ResetNumericAttributeVariation();
                    InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.MainMedium, _mainMedium);
                    for (int i = 0; ((_saleAttributesArray != null) && (i < _saleAttributesArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.SaleAttributes, _saleAttributesArray[i]);
                    }
                    for (int i = 0; ((_additionalManualCancellationArray != null) && (i < _additionalManualCancellationArray.GetLength(0))); i++)
                    {
                        if (_currentAttribute == _additionalManualCancellationArray[i])
                        {
                            break;
                        }

                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.AdditionalManualCancellation, _additionalManualCancellationArray[i]);
                    }
                    break;
                // All stages through additional manual cancellation are undone in full, then
                // additional medium entries up to the current one.
                case AdditionalDataWindowManager.CurrentControlContext.AdditionalMedium:
                    for (int i = 0; ((_transactionArray != null) && (i < _transactionArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.TransactionAttribute, _transactionArray[i]);
                    }
                    for (int i = 0; ((_mainManualCancellationArray != null) && (i < _mainManualCancellationArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.MainManualCancellation, _mainManualCancellationArray[i]);
                    }
                    InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.VariableNumeric, _attributeNumericVariation);
                    ResetNumericAttributeVariation();
                    InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.MainMedium, _mainMedium);
                    for (int i = 0; ((_saleAttributesArray != null) && (i < _saleAttributesArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.SaleAttributes, _saleAttributesArray[i]);
                    }
                    for (int i = 0; ((_additionalManualCancellationArray != null) && (i < _additionalManualCancellationArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.AdditionalManualCancellation, _additionalManualCancellationArray[i]);
                    }
                    for (int i = 0; ((_additionalMediumArray != null) && (i < _additionalMediumArray.GetLength(0))); i++)
                    {
                        if (_currentAttribute == _additionalMediumArray[i])
                        {
                            break;
                        }

                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.AdditionalMedium, _additionalMediumArray[i]);
                    }
                    break;
                // Last stage: all earlier stages are invalidated in full, and then the
                // two-dimensional attribute grid is walked row by row.
                case AdditionalDataWindowManager.CurrentControlContext.Attributes:
                    for (int i = 0; ((_transactionArray != null) && (i < _transactionArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.TransactionAttribute, _transactionArray[i]);
                    }
                    for (int i = 0; ((_mainManualCancellationArray != null) && (i < _mainManualCancellationArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.MainManualCancellation, _mainManualCancellationArray[i]);
                    }
                    InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.VariableNumeric, _attributeNumericVariation);
                    ResetNumericAttributeVariation();
                    InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.MainMedium, _mainMedium);
                    for (int i = 0; ((_saleAttributesArray != null) && (i < _saleAttributesArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.SaleAttributes, _saleAttributesArray[i]);
                    }
                    for (int i = 0; ((_additionalManualCancellationArray != null) && (i < _additionalManualCancellationArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.AdditionalManualCancellation, _additionalManualCancellationArray[i]);
                    }
                    for (int i = 0; ((_additionalMediumArray != null) && (i < _additionalMediumArray.GetLength(0))); i++)
                    {
                        InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.AdditionalMedium, _additionalMediumArray[i]);
                    }
                    // ok stops both loops once the current attribute is found. Example: in a 2×3
                    // grid with the current attribute at [1,0], cells [0,0], [0,1] and [0,2] are
                    // invalidated and the walk stops.
                    bool ok = false;
                    for (int j = 0; ((_attributesArray != null) && (j < _attributesArray.GetLength(0)) && (!ok)); j++)
                    {
                        for (int k = 0; ((k < _attributesArray.GetLength(1)) && (!ok)); k++)
                        {
                            if (_currentAttribute != _attributesArray[j, k])
                            {
                                InvalidateAttribute(AdditionalDataWindowManager.CurrentControlContext.Attributes, _attributesArray[j, k]);
                            }
                            else
                            {
                                ok = true;
                            }
                        }
                    }
                    break;
            }

            // These calls run for every context after the switch, so restoring earlier values and
            // finishing every attribute happen even when nothing was invalidated.
            ValidAllOldAttributes();
            EndProcessOnClosing();

            this.Cursor = Cursors.Default;
        }

        #endregion

        #region Non Public Methods

        /// <summary>
        /// Does nothing unless a numeric variation attribute was created. A product operation takes
        /// precedence, and its unit price is recomputed by the product service. Otherwise a payment
        /// operation gets back the amounts saved before the variation and has its rounding rules
        /// applied again.
        /// </summary>
        private void ResetNumericAttributeVariation()
        {
            if (_attributeNumericVariation != null)
            {
                if (_productOperation != null)
                {
                    ProductOperationServiceManager.MyInstance.SetProductUnitPrice(_context.Login, _context.Shift, _context.Transaction, _productOperation);
                }
                else
                {
                    if (_paymentOperation != null)
                    {
                        // The rounding base is the initial main-currency amount plus the initial
                        // difference. Example: 10.00 and 0.03 give a base of 10.03.
                        decimal amountBase = _initialPaymentAmountInMainCurrency + _initialPaymentDifferenceInMainCurrency;

                        _paymentOperation.Amount = _initialPaymentAmount;
                        _paymentOperation.AmountInMainCurrency = _initialPaymentAmountInMainCurrency;
                        _paymentOperation.AmountDifferenceInMainCurrency = _initialPaymentDifferenceInMainCurrency;

                        PaymentOperationServiceManager.MyInstance.ApplyPaymentOperationRoundingRules(_context.Login, _context.Shift, _context.Transaction, _paymentOperation, amountBase);
                    }
                }
            }
        }

        /// <summary>
        /// Calls FinishProcess on the current attribute and then on every non-null attribute of
        /// every stage, whatever the current context. Attributes in stages the user never reached
        /// are therefore finished too. Null arrays and null slots are skipped.
        /// </summary>
        private void EndProcessOnClosing()
        {
            if (_currentAttribute != null)
            {
                _currentAttribute.FinishProcess();
            }
            // Each stage is visited in the same order the window presents them.
            for (int i = 0; ((_transactionArray != null) && (i < _transactionArray.GetLength(0))); i++)
            {
                if (_transactionArray[i] != null)
                {
                    _transactionArray[i].FinishProcess();
                }
            }
            for (int i = 0; ((_mainManualCancellationArray != null) && (i < _mainManualCancellationArray.GetLength(0))); i++)
            {
                if (_mainManualCancellationArray[i] != null)
                {
                    _mainManualCancellationArray[i].FinishProcess();
                }
            }
            if (_attributeNumericVariation != null)
            {
                _attributeNumericVariation.FinishProcess();
            }
            if (_mainMedium != null)
            {
                _mainMedium.FinishProcess();
            }
            for (int i = 0; ((_saleAttributesArray != null) && (i < _saleAttributesArray.GetLength(0))); i++)
            {
                if (_saleAttributesArray[i] != null)
                {
                    _saleAttributesArray[i].FinishProcess();
                }
            }
            for (int i = 0; ((_additionalManualCancellationArray != null) && (i < _additionalManualCancellationArray.GetLength(0))); i++)
            {
                if (_additionalManualCancellationArray[i] != null)
                {
                    _additionalManualCancellationArray[i].FinishProcess();
                }
            }
            for (int i = 0; ((_additionalMediumArray != null) && (i < _additionalMediumArray.GetLength(0))); i++)
            {
                if (_additionalMediumArray[i] != null)
                {
                    _additionalMediumArray[i].FinishProcess();
                }
            }
            // The grid is walked in full here, unlike the cancel walk, which stops at the current
            // attribute.
            if (_attributesArray != null)
            {
                for (int i = 0; i < _attributesArray.GetLength(0); i++)
                {
                    for (int j = 0; j < _attributesArray.GetLength(1); j++)
                    {
                        if (_attributesArray[i, j] != null)
                        {
                            _attributesArray[i, j].FinishProcess();
                        }
                    }
                }
            }
        }

        #endregion
    }
}
