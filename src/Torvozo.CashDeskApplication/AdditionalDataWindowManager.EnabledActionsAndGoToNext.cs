/*
 * Works out which actions the cash-desk additional-data window allows, moves forward through its
 * capture stages, propagates an "apply to all" choice across the attribute grid, and releases the
 * window's controls and images. The stages run in a fixed order: transaction attributes, main
 * manual cancellations, numeric variation, main medium, package products, additional products,
 * sale attributes, additional manual cancellations, additional media and the attribute grid.
 * GoToNext tries each later stage in that order and stops at the first that can take focus.
 * EnabledActions mirrors that order, so it swaps GoToNext for FinalOk once no later stage has
 * anything left to capture. Both rely on the shared position held in _currentControlContext,
 * _currentLineIndex, _currentColumnIndex and _currentAttribute, which the Set…ToCurrent calls
 * move.
 */
using Torvozo.PresentationLayer;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.Services;
using Torvozo.CashDeskServices;
using Torvozo.Application;
using Torvozo.Internationalization;
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// Administrador de la ventana encargada de visualizar 
    /// los datos adicionales asociados al cajero y a la transacci贸n en curso
    /// </summary>
    internal partial class AdditionalDataWindowManager : Torvozo.PresentationLayer.AdditionalDataWindowManager
    {
        #region properties
        /// <summary>
        /// Calcula que acciones puede realizarse en la ventana actual
        /// </summary>
        public override EnabledActions4AdditionalDataWindowEnum EnabledActions
        {
            // Starts from every standard action and strips the ones the current state rules out,
            // so each rule only removes a flag, except FinalOk and ShowOnlyCashDesk, which are
            // added. The general checks come first and the per-stage switch comes after. The
            // Mandatory check at the end runs last and overrides anything the switch left for
            // ResetTransactionAttribute.
            get
            {
                // FinalOk and ShowOnlyCashDesk are deliberately left out of the starting set; they
                // only appear when a later branch adds them.
                EnabledActions4AdditionalDataWindowEnum enabledActions =
                    EnabledActions4AdditionalDataWindowEnum.GoToNext |
                    EnabledActions4AdditionalDataWindowEnum.GoToPrevious |
                    EnabledActions4AdditionalDataWindowEnum.Cancel |
                    EnabledActions4AdditionalDataWindowEnum.ResetTransactionAttribute |
                    EnabledActions4AdditionalDataWindowEnum.Ok |
                    EnabledActions4AdditionalDataWindowEnum.ResetFormatAttribute |
                    EnabledActions4AdditionalDataWindowEnum.Skip |
                    EnabledActions4AdditionalDataWindowEnum.SelectAll;

                //SelectAll only with multiple attributes
                if (this._singleCapture)
                {
                    // A single capture has nothing to select across, so SelectAll is dropped.
                    enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.SelectAll;
                }

                //Skip...
                if (!this._existSkipableCapture)
                {
                    // Skip is offered only when at least one capture in the window can be skipped,
                    // as recorded in _existSkipableCapture.
                    enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.Skip;
                }

                //Cancel...
                if (!this.CancelEnabled)
                {
                    // Cancel follows the CancelEnabled property.
                    enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.Cancel;
                }

                // With no current attribute, Ok stays enabled. It is only withheld when an
                // attribute is present and its value fails ValueIsValid.
                if ((_currentAttribute != null) && (!_currentAttribute.ValueIsValid()))
                {
                    enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.Ok;
                }

                // ResetFormatAttribute is removed when there is no current attribute or its type
                // is flagged Readonly. If an attribute exists but has no AttributeTypeView, the
                // action is kept.
                if ((_currentAttribute == null) || (_currentAttribute.AttributeTypeView != null &&
                        ((_currentAttribute.AttributeTypeView.AttributeValueRestrictions & Torvozo.Services.AttributeValueRestrictionsEnum.Readonly) ==
                            Torvozo.Services.AttributeValueRestrictionsEnum.Readonly)))
                {
                    enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.ResetFormatAttribute;
                }

                // The Find…Valid… searches take the position by ref. Each search is therefore
                // given a fresh copy of the current line and column, and the stored position is
                // never moved by merely checking availability.
                int lineIndex = 0;
                int columnIndex = 0;
                switch (this._currentControlContext)
                {
                    // Transaction attributes are the first stage, so only the attributes of this
                    // same stage can lie behind the current one.
                    case CurrentControlContext.TransactionAttribute:
                        // ResetTransactionAttribute is removed in every stage except the attribute
                        // grid, where its availability depends on _attributeTypeViews and
                        // ExistSameAttributeToShowInArray.
                        enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.ResetTransactionAttribute;

                        lineIndex = _currentLineIndex;
                        // GoToPrevious is lost only when no earlier valid transaction attribute
                        // exists.
                        if (!FindPreviousValidTransactionAttribute(ref lineIndex))
                        {
                            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToPrevious;
                        }

                        lineIndex = _currentLineIndex;
                        // When this was the last transaction attribute, FinalOk replaces GoToNext
                        // only if every later stage that GoToNext would try is empty. Those stages
                        // are manual cancellations, a shown numeric variation or main medium, a
                        // single possible package or product, sale attributes, additional
                        // cancellations, additional media and grid attributes.
                        if (!FindNextValidTransactionAttribute(ref lineIndex))
                        {
                            // A numeric variation or main medium counts as pending only when it is
                            // non-null and its ControlMustBeShow is true. A null one is treated as
                            // absent.
                            if ((!ExistValidMainManualCancellation()) && (this._attributeNumericVariation == null || !this._attributeNumericVariation.ControlMustBeShow) &&
                                (this._mainMedium == null || !this._mainMedium.ControlMustBeShow) &&
                                (!this._existOnePossiblePackageProduct && !this._existOnePossibleProduct && !ExistValidSaleAttribute()) &&
                                (!ExistValidAdditionalManualCancellation()) && (!ExistValidAdditionalMedium()) && (!ExistValidAttribute()))
                            {
                                enabledActions |= EnabledActions4AdditionalDataWindowEnum.FinalOk;
                                enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToNext;
                            }
                        }
                        break;
                    // Going back from the first main manual cancellation is still possible while
                    // any transaction attribute exists, since that stage comes before this one.
                    case CurrentControlContext.MainManualCancellation:
                        enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.ResetTransactionAttribute;

                        lineIndex = _currentLineIndex;
                        if (!FindPreviousValidMainManualCancellation(ref lineIndex) && !ExistValidTransactionAttribute())
                        {
                            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToPrevious;
                        }

                        lineIndex = _currentLineIndex;
                        // The FinalOk test here is the transaction-attribute test without the
                        // main-manual-cancellation term, because that stage is the current one.
                        if (!FindNextValidMainManualCancellation(ref lineIndex))
                        {
                            if ((this._attributeNumericVariation == null || !this._attributeNumericVariation.ControlMustBeShow) && (this._mainMedium == null || !this._mainMedium.ControlMustBeShow) &&
                                (!this._existOnePossiblePackageProduct && !this._existOnePossibleProduct && !ExistValidSaleAttribute()) &&
                                (!ExistValidAdditionalManualCancellation()) && (!ExistValidAdditionalMedium()) && (!ExistValidAttribute()))
                            {
                                enabledActions |= EnabledActions4AdditionalDataWindowEnum.FinalOk;
                                enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToNext;
                            }
                        }
                        break;
                    // The numeric variation is a single control with no line index. Its previous
                    // and next checks therefore only look at whole earlier and later stages.
                    case CurrentControlContext.VariableNumeric:
                        enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.ResetTransactionAttribute;

                        if (!ExistValidMainManualCancellation() && !ExistValidTransactionAttribute())
                        {
                            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToPrevious;
                        }

                        if ((this._mainMedium == null || !this._mainMedium.ControlMustBeShow) && (!this._existOnePossiblePackageProduct && !this._existOnePossibleProduct && !ExistValidSaleAttribute()) &&
                            (!ExistValidAdditionalManualCancellation()) && (!ExistValidAdditionalMedium()) && (!ExistValidAttribute()))
                        {
                            enabledActions |= EnabledActions4AdditionalDataWindowEnum.FinalOk;
                            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToNext;
                        }
                        break;
                    // Going back from the main medium is possible if a numeric variation is shown
                    // or any manual cancellation or transaction attribute exists. Going forward
                    // needs a package product, a product, a sale attribute, an additional
                    // cancellation or medium, or a grid attribute.
                    case CurrentControlContext.MainMedium:
                        enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.ResetTransactionAttribute;

                        if ((this._attributeNumericVariation == null || !this._attributeNumericVariation.ControlMustBeShow) && !ExistValidMainManualCancellation() && !ExistValidTransactionAttribute())
                        {
                            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToPrevious;
                        }

                        if (!this._existOnePossiblePackageProduct && !this._existOnePossibleProduct &&
                            !ExistValidSaleAttribute() && !ExistValidAdditionalManualCancellation() && !ExistValidAdditionalMedium() && !ExistValidAttribute())
                        {
                            enabledActions |= EnabledActions4AdditionalDataWindowEnum.FinalOk;
                            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToNext;
                        }
                        break;
                    // Package products have only three earlier stages to check: medium, numeric
                    // variation, and manual cancellation with transaction attributes. The only
                    // later stages are a single possible product, sale attributes, additional
                    // cancellations, additional media and grid attributes.
                    case CurrentControlContext.PackageProducts:
                        enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.ResetTransactionAttribute;

                        if ((this._mainMedium == null || !this._mainMedium.ControlMustBeShow) &&
                            (this._attributeNumericVariation == null || !this._attributeNumericVariation.ControlMustBeShow) &&
                            (!ExistValidMainManualCancellation() && !ExistValidTransactionAttribute()))
                        {
                            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToPrevious;
                        }

                        if (!this._existOnePossibleProduct && !ExistValidSaleAttribute() &&
                            !ExistValidAdditionalManualCancellation() && !ExistValidAdditionalMedium() && !ExistValidAttribute())
                        {
                            enabledActions |= EnabledActions4AdditionalDataWindowEnum.FinalOk;
                            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToNext;
                        }
                        break;
                    // For additional products, GoToPrevious is removed only when no package
                    // product, main medium or numeric variation is pending and no main
                    // cancellation or transaction attribute exists.
                    case CurrentControlContext.AdditionalProducts:
                        enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.ResetTransactionAttribute;

                        if (!this._existOnePossiblePackageProduct &&
                            (this._mainMedium == null || !this._mainMedium.ControlMustBeShow) &&
                            (this._attributeNumericVariation == null || !this._attributeNumericVariation.ControlMustBeShow))
                        {
                            if (!ExistValidMainManualCancellation() && !ExistValidTransactionAttribute())
                            {
                                enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToPrevious;
                            }
                        }

                        // From additional products, the remaining forward stages are sale
                        // attributes, additional manual cancellations, additional media and grid
                        // attributes. With all four empty, FinalOk replaces GoToNext.
                        if (!ExistValidSaleAttribute() && !ExistValidAdditionalManualCancellation() && !ExistValidAdditionalMedium() && !ExistValidAttribute())
                        {
                            enabledActions |= EnabledActions4AdditionalDataWindowEnum.FinalOk;
                            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToNext;
                        }
                        break;
                    // Sale attributes can be stepped through within the stage. Earlier stages are
                    // only consulted when the current sale attribute is the first valid one.
                    case CurrentControlContext.SaleAttributes:
                        enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.ResetTransactionAttribute;

                        lineIndex = _currentLineIndex;
                        if (!FindPreviousValidSaleAttribute(ref lineIndex))
                        {
                            if (!this._existOnePossibleProduct && !this._existOnePossiblePackageProduct &&
                                (this._mainMedium == null || !this._mainMedium.ControlMustBeShow) &&
                                (this._attributeNumericVariation == null || !this._attributeNumericVariation.ControlMustBeShow) &&
                                (!ExistValidMainManualCancellation() && !ExistValidTransactionAttribute()))
                            {
                                enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToPrevious;
                            }
                        }

                        lineIndex = _currentLineIndex;
                        // FinalOk requires no next sale attribute and nothing in the three stages
                        // after it.
                        if (!FindNextValidSaleAttribute(ref lineIndex) && !ExistValidAdditionalManualCancellation() && !ExistValidAdditionalMedium() && !ExistValidAttribute())
                        {
                            enabledActions |= EnabledActions4AdditionalDataWindowEnum.FinalOk;
                            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToNext;
                        }
                        break;
                    // Example: on the last additional manual cancellation with no additional media
                    // and no grid attributes, FinalOk is added and GoToNext removed.
                    case CurrentControlContext.AdditionalManualCancellation:
                        enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.ResetTransactionAttribute;

                        lineIndex = _currentLineIndex;
                        if (!FindPreviousValidAdditionalManualCancellation(ref lineIndex))
                        {
                            if (!ExistValidSaleAttribute() && !this._existOnePossibleProduct && !this._existOnePossiblePackageProduct &&
                                (this._mainMedium == null || !this._mainMedium.ControlMustBeShow) &&
                                (this._attributeNumericVariation == null || !this._attributeNumericVariation.ControlMustBeShow) &&
                                (!ExistValidMainManualCancellation() && !ExistValidTransactionAttribute()))
                            {
                                enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToPrevious;
                            }
                        }
                        lineIndex = _currentLineIndex;
                        if (!FindNextValidAdditionalManualCancellation(ref lineIndex) && !ExistValidAdditionalMedium() && !ExistValidAttribute())
                        {
                            enabledActions |= EnabledActions4AdditionalDataWindowEnum.FinalOk;
                            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToNext;
                        }
                        break;
                    // From an additional medium, GoToPrevious survives if an earlier medium exists
                    // or any of the earlier stages holds something.
                    case CurrentControlContext.AdditionalMedium:
                        enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.ResetTransactionAttribute;

                        lineIndex = _currentLineIndex;
                        if (!FindPreviousValidAdditionalMedium(ref lineIndex))
                        {
                            if (!ExistValidAdditionalManualCancellation() && !ExistValidSaleAttribute() &&
                                !this._existOnePossibleProduct && !this._existOnePossiblePackageProduct &&
                                (this._mainMedium == null || !this._mainMedium.ControlMustBeShow) &&
                                (this._attributeNumericVariation == null || !this._attributeNumericVariation.ControlMustBeShow) &&
                                (!ExistValidMainManualCancellation() && !ExistValidTransactionAttribute()))
                            {
                                enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToPrevious;
                            }
                        }

                        lineIndex = _currentLineIndex;
                        // The grid is the only stage after additional media, so FinalOk needs both
                        // no later medium and no valid grid attribute.
                        if (!FindNextValidAdditionalMedium(ref lineIndex) && !ExistValidAttribute())
                        {
                            enabledActions |= EnabledActions4AdditionalDataWindowEnum.FinalOk;
                            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToNext;
                        }
                        break;
                    // The grid is the last stage. Its GoToNext depends only on
                    // FindNextValidAttribute, and its GoToPrevious falls back to every earlier
                    // stage once the grid has no earlier valid cell.
                    case CurrentControlContext.Attributes:
                        // With _attributeTypeViews set, both reset actions are withheld for grid
                        // attributes.
                        if (this._attributeTypeViews != null)
                        {
                            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.ResetTransactionAttribute;

                            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.ResetFormatAttribute;
                        }

                        lineIndex = _currentLineIndex;
                        columnIndex = _currentColumnIndex;
                        if (!FindPreviousValidAttribute(ref lineIndex, ref columnIndex) &&
                            !ExistValidAdditionalMedium() && !ExistValidAdditionalManualCancellation() && !ExistValidSaleAttribute() &&
                            !this._existOnePossibleProduct && !this._existOnePossiblePackageProduct &&
                            (this._mainMedium == null || !this._mainMedium.ControlMustBeShow) &&
                            (this._attributeNumericVariation == null || !this._attributeNumericVariation.ControlMustBeShow) &&
                            (!ExistValidMainManualCancellation() && !ExistValidTransactionAttribute()))
                        {
                            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToPrevious;
                        }

                        lineIndex = _currentLineIndex;
                        columnIndex = _currentColumnIndex;
                        // Searches row-major from the current cell; with no later valid cell, this
                        // is the final step.
                        if (!FindNextValidAttribute(ref lineIndex, ref columnIndex))
                        {
                            enabledActions |= EnabledActions4AdditionalDataWindowEnum.FinalOk;
                            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToNext;
                        }

                        // With no _attributeTypeViews, ResetTransactionAttribute survives only
                        // when ExistSameAttributeToShowInArray reports a matching attribute in the
                        // grid.
                        if (this._attributeTypeViews == null && !ExistSameAttributeToShowInArray())
                        {
                            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.ResetTransactionAttribute;
                        }

                        // ShowOnlyCashDesk is the one action that is added purely from the
                        // attribute's restrictions. It appears only in the grid context, when the
                        // OnlyAttributesOfCashDesk flag is set.
                        if ((_currentAttribute.AttributeTypeView.AttributeValueRestrictions & Torvozo.Services.AttributeValueRestrictionsEnum.OnlyAttributesOfCashDesk) ==
                                Torvozo.Services.AttributeValueRestrictionsEnum.OnlyAttributesOfCashDesk)
                        {
                            enabledActions |= EnabledActions4AdditionalDataWindowEnum.ShowOnlyCashDesk;
                        }
                        break;
                }

                // A mandatory attribute can never offer ResetTransactionAttribute, whatever the
                // stage switch decided above.
                if ((_currentAttribute != null) && (_currentAttribute.AttributeTypeView != null &&
                        ((_currentAttribute.AttributeTypeView.AttributeValueRestrictions & Torvozo.Services.AttributeValueRestrictionsEnum.Mandatory) ==
                            Torvozo.Services.AttributeValueRestrictionsEnum.Mandatory)))
                {
                    enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.ResetTransactionAttribute;
                }

                return enabledActions;
            }
        }


        /// <summary>
        /// Devuelve o establece el valor que indica si se aplica a todos el valor introducido o no
        /// </summary>
        public override bool ApplyToAll
        {
            // Reports the flag only while the focused control is the current attribute's own
            // control. For example, while a product control has focus it returns false even if the
            // attribute's ApplyToAll is true.
            get
            {
                bool result = false;
                if ((this._currentControl != null) && (this._currentAttribute != null) && (this._currentControl == this._currentAttribute.Control))
                {
                    result = this._currentAttribute.ApplyToAll;
                }
                return result;
            }
            // Stores the choice on the current attribute. Only in the grid context does it also
            // change which later cells are shown; in other stages, only the flag changes.
            set
            {
                this._currentAttribute.ApplyToAll = value;

                switch (_currentControlContext)
                {
                    // Walks the grid in row-major order from the cell just after the current one
                    // to the end. Example: a 3x2 grid with the current cell at (1,0) visits (1,1),
                    // (2,0) and (2,1). Cells whose AttributeTypeView.Id matches the current
                    // attribute's are hidden when value is true and shown again when it is false.
                    // Earlier cells are never touched.
                    case CurrentControlContext.Attributes:
                        //Actualiza las lineas posteriores si hay que aplicar a todos
                        for (int lineIndex = _currentLineIndex; _attributesArray != null && lineIndex < _attributesArray.GetLength(0); lineIndex++)
                        {
                            int columnIndex = 0;
                            if (lineIndex == _currentLineIndex)
                            {
                                // On the current row, the scan starts one column to the right so
                                // the current cell itself keeps its visibility; later rows start
                                // at column zero.
                                columnIndex = _currentColumnIndex + 1;
                            }

                            for (; columnIndex < _attributesArray.GetLength(1); columnIndex++)
                            {
                                if ((_attributesArray[lineIndex, columnIndex] != null) && (_attributesArray[lineIndex, columnIndex].AttributeTypeView != null) &&
                                    (_attributesArray[lineIndex, columnIndex].AttributeTypeView.Id == _currentAttribute.AttributeTypeView.Id))
                                {
                                    if (value)
                                    {
                                        _attributesArray[lineIndex, columnIndex].ControlMustBeShow = false;
                                    }
                                    else
                                    {
                                        _attributesArray[lineIndex, columnIndex].ControlMustBeShow = true;
                                    }
                                }
                            }
                        }
                        break;
                }

                // EnabledActions is announced along with ApplyToAll because the grid visibility
                // has just changed, and bound buttons should recompute their state.
                this.OnPropertyChanged(new PropertyChangedEventArgs("ApplyToAll"));
                this.OnPropertyChanged(new PropertyChangedEventArgs("EnabledActions"));
            }
        }
        #endregion

        #region Methods

        #region protected methods...
        /// <summary>
        /// Libera los recursos utilizados
        /// </summary>
        /// <param name="disposing">Determina si se libera o no el recurso administrado</param>
        protected override void Dispose(bool disposing)
        {
            // Managed teardown happens only when disposing is true. base.Dispose always runs
            // afterwards, whatever the value of disposing.
            if (disposing)
            {
                // Handlers are detached before the current control is disposed. Removing with a
                // new delegate works because delegates compare equal by target and method.
                if (this._currentControl != null)
                {
                    // Product controls report changes through their control manager's ValueChanged
                    // event. Any other control uses Click and KeyPress, so the matching
                    // subscription is removed for each kind.
                    if (this._currentControl is ControlAdditionalProducts)
                    {
                        if (this._currentControl == this._controlPackageProducts)
                        {
                            this._packageProductsControlManager.ValueChanged -= new ValueChangedEventHandler(UpdateHaveToInitialize);
                        }
                        else if (this._currentControl == this._controlAdditionalProducts)
                        {
                            this._additionalProductsControlManager.ValueChanged -= new ValueChangedEventHandler(UpdateHaveToInitialize);
                        }
                    }
                    else
                    {
                        this._currentControl.Click -= new EventHandler(UpdateHaveToInitialize);
                        this._currentControl.KeyPress -= new KeyPressEventHandler(UpdateHaveToInitialize);
                    }
                    this._currentControl.Dispose();
                }

                if (this._currentAttribute != null)
                {
                    this._currentAttribute.Dispose();
                }

                // Every array slot is checked for null before Dispose, because arrays may be
                // partly filled; a null array skips its loop entirely.
                for (int i = 0; (this._transactionArray != null) && (i < this._transactionArray.GetLength(0)); i++)
                {
                    if (_transactionArray[i] != null)
                    {
                        this._transactionArray[i].Dispose();
                    }
                }

                for (int i = 0; (this._mainManualCancellationArray != null) && (i < this._mainManualCancellationArray.GetLength(0)); i++)
                {
                    if (_mainManualCancellationArray[i] != null)
                    {
                        this._mainManualCancellationArray[i].Dispose();
                    }
                }

                if (this._attributeNumericVariation != null)
                {
                    this._attributeNumericVariation.Dispose();
                }
                if (_mainMedium != null)
                {
                    this._mainMedium.Dispose();
                }
                if (_controlPackageProducts != null)
                {
                    this._controlPackageProducts.Dispose();
                }
                if (_packageProductsControlManager != null)
                {
                    this._packageProductsControlManager.Dispose();
                }
                if (_controlAdditionalProducts != null)
                {
                    this._controlAdditionalProducts.Dispose();
                }
                if (_additionalProductsControlManager != null)
                {
                    this._additionalProductsControlManager.Dispose();
                }

                for (int i = 0; (this._saleAttributesArray != null) && (i < this._saleAttributesArray.GetLength(0)); i++)
                {
                    if (this._saleAttributesArray[i] != null)
                    {
                        this._saleAttributesArray[i].Dispose();
                    }
                }

                for (int i = 0; (this._additionalManualCancellationArray != null) && (i < this._additionalManualCancellationArray.GetLength(0)); i++)
                {
                    if (this._additionalManualCancellationArray[i] != null)
                    {
                        this._additionalManualCancellationArray[i].Dispose();
                    }
                }

                for (int i = 0; (this._additionalMediumArray != null) && (i < this._additionalMediumArray.GetLength(0)); i++)
                {
                    if (this._additionalMediumArray[i] != null)
                    {
                        this._additionalMediumArray[i].Dispose();
                    }
                }

                // The attribute grid is two-dimensional, so each line is scanned across all of its
                // columns.
                for (int lineIndex = 0; (_attributesArray != null) && (lineIndex < _attributesArray.GetLength(0)); lineIndex++)
                {
                    for (int columnIndex = 0; columnIndex < _attributesArray.GetLength(1); columnIndex++)
                    {
                        if (_attributesArray[lineIndex, columnIndex] != null)
                        {
                            _attributesArray[lineIndex, columnIndex].Dispose();
                        }
                    }
                }

                // The cached icons and images are disposed, and then the dictionary references are
                // cleared. An empty dictionary is left as is.
                if ((_titleIcons != null) && (_titleIcons.Count > 0))
                {
                    foreach (Icon icon in _titleIcons.Values)
                    {
                        if (icon != null)
                        {
                            icon.Dispose();
                        }
                    }
                    _titleIcons = null;
                }

                if ((_definitionImages != null) && (_definitionImages.Count > 0))
                {
                    foreach (Image image in _definitionImages.Values)
                    {
                        if (image != null)
                        {
                            image.Dispose();
                        }
                    }
                    _definitionImages = null;
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Avanza a la siguiente captura de datos adicionales
        /// </summary>
        /// <param name="withSkip">Determina si debe validar o no la captura de dato</param>
        public override void GoToNext(bool withSkip)
        {
            // The wait cursor is restored at the end on both paths, whether or not validation lets
            // the move happen.
            this.Cursor = Cursors.WaitCursor;
            // Validation gates the whole move. When it fails, the position stays put, but
            // UpdateContext still runs. withSkip is passed through so that ValidAttribute can
            // treat a skipped capture differently.
            if (this.ValidAttribute(withSkip))
            {
                bool result = false;
                Attribute attribute;
                switch (_currentControlContext)
                {
                    case CurrentControlContext.TransactionAttribute:
                        // The outgoing attribute is saved before any Set…ToCurrent call, because a
                        // successful call replaces _currentAttribute.
                        attribute = _currentAttribute;
                        // Each Set…ToCurrent returns true once it has made something current. The
                        // chain therefore lands on the first stage, in window order, that has a
                        // valid item. If every call fails, the position does not change.
                        result = SetNextValidTransactionAttributeToCurrent();
                        if (!result)
                        {
                            result = SetFirstValidMainManualCancellationToCurrent();
                        }
                        if (!result)
                        {
                            result = SetControlNumericVariationToCurrent();
                        }
                        if (!result)
                        {
                            result = SetControlMainMediumToCurrent();
                        }
                        if (!result)
                        {
                            result = SetControlPackageProductToCurrent();
                        }
                        if (!result)
                        {
                            result = SetControlAdditionalProductToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidSaleAttributeToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAdditionalManualCancellationToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAdditionalMediumToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAttributeToCurrent();
                        }
                        // Only when focus actually moved is the attribute that was left marked
                        // unmodified and no longer on first presentation. If the chain found
                        // nothing, the attribute keeps those flags.
                        if (result)
                        {
                            attribute.Modified = false;
                            attribute.FirstPresentation = false;
                        }
                        break;
                    case CurrentControlContext.MainManualCancellation:
                        attribute = _currentAttribute;
                        // Same chain as for transaction attributes, starting with the next main
                        // manual cancellation and skipping the transaction stage.
                        result = SetNextValidMainManualCancellationToCurrent();
                        if (!result)
                        {
                            result = SetControlNumericVariationToCurrent();
                        }
                        if (!result)
                        {
                            result = SetControlMainMediumToCurrent();
                        }
                        if (!result)
                        {
                            result = SetControlPackageProductToCurrent();
                        }
                        if (!result)
                        {
                            result = SetControlAdditionalProductToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidSaleAttributeToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAdditionalManualCancellationToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAdditionalMediumToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAttributeToCurrent();
                        }
                        if (result)
                        {
                            attribute.Modified = false;
                            attribute.FirstPresentation = false;
                        }
                        break;
                    // The numeric variation is a single control, so the chain starts straight at
                    // the main medium.
                    case CurrentControlContext.VariableNumeric:
                        attribute = _currentAttribute;
                        result = SetControlMainMediumToCurrent();
                        if (!result)
                        {
                            result = SetControlPackageProductToCurrent();
                        }
                        if (!result)
                        {
                            result = SetControlAdditionalProductToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidSaleAttributeToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAdditionalManualCancellationToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAdditionalMediumToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAttributeToCurrent();
                        }
                        if (result)
                        {
                            attribute.Modified = false;
                            attribute.FirstPresentation = false;
                        }
                        break;
                    // From the main medium, the chain starts at the package product control.
                    case CurrentControlContext.MainMedium:
                        attribute = _currentAttribute;
                        result = SetControlPackageProductToCurrent();
                        if (!result)
                        {
                            result = SetControlAdditionalProductToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidSaleAttributeToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAdditionalManualCancellationToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAdditionalMediumToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAttributeToCurrent();
                        }
                        if (result)
                        {
                            attribute.Modified = false;
                            attribute.FirstPresentation = false;
                        }
                        break;
                    case CurrentControlContext.PackageProducts:
                        // The additional-cancellation, additional-media and attribute arrays are
                        // built lazily when leaving either product control, and only if the flag
                        // is set. Clearing the flag prevents rebuilding them on every later
                        // forward move. They must exist before the Set…ToCurrent calls below
                        // search them.
                        if (this._haveToInitializeAttributesArrays)
                        {
                            InitializeAdditionalManualCancellationArray();
                            InitializeAdditionalMediumArray();
                            InitializeAttributesArray();
                            _haveToInitializeAttributesArrays = false;
                        }

                        // Leaving a product control does not reset Modified or FirstPresentation,
                        // unlike the other stages.
                        result = SetControlAdditionalProductToCurrent();
                        if (!result)
                        {
                            result = SetFirstValidSaleAttributeToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAdditionalManualCancellationToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAdditionalMediumToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAttributeToCurrent();
                        }
                        break;
                    case CurrentControlContext.AdditionalProducts:
                        if (this._haveToInitializeAttributesArrays)
                        {
                            InitializeAdditionalManualCancellationArray();
                            InitializeAdditionalMediumArray();
                            InitializeAttributesArray();
                            _haveToInitializeAttributesArrays = false;
                        }

                        result = SetFirstValidSaleAttributeToCurrent();
                        if (!result)
                        {
                            result = SetFirstValidAdditionalManualCancellationToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAdditionalMediumToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAttributeToCurrent();
                        }
                        break;
                    case CurrentControlContext.SaleAttributes:
                        // Sends the current sale attribute to the service as a new view. The view
                        // uses a fresh GUID string as its id, the type's text and id, and the
                        // entered value.
                        AttributeView attributeView = new AttributeView(
                            Guid.NewGuid().ToString(),
                            _currentAttribute.AttributeTypeView.StringRepresentation, _currentAttribute.AttributeTypeView.Id,
                            _currentAttribute.Value,
                            0);

                        // A skipped sale attribute is sent with a null value instead of whatever
                        // the control holds.
                        if (_currentAttribute.ValueSkipped)
                        {
                            attributeView.Value = null;
                        }

                        CashDeskServices.ProductOperationView[] productOperationViewArray = GetProductOperations();

                        // The server check uses the current login, shift and transaction together
                        // with the products returned by GetProductOperations.
                        ValidationView validationView = ProductAdditionalDataServiceManager.MyInstance.SetSaleAttribute(
                            this._context.Login, this._context.Shift, this._context.Transaction,
                            productOperationViewArray, attributeView);

                        // Any validation message is shown before deciding whether the move can
                        // proceed.
                        HelperClass.ShowValidationViewMessage(this, validationView);

                        // A null result counts as acceptance. A result whose Value is false keeps
                        // focus on this sale attribute and stops the move.
                        if ((validationView == null) || (validationView.Value))
                        {
                            // The attribute grid is rebuilt after a sale attribute is accepted, if
                            // that attribute was edited or shown for the first time. The rebuild
                            // runs before the search for the next stage, so that search sees the
                            // new grid.
                            if ((_currentAttribute.Modified) || (_currentAttribute.FirstPresentation))
                            {
                                InitializeAttributesArray();
                            }

                            attribute = _currentAttribute;
                            result = SetNextValidSaleAttributeToCurrent();
                            if (!result)
                            {
                                result = SetFirstValidAdditionalManualCancellationToCurrent();
                            }
                            if (!result)
                            {
                                result = SetFirstValidAdditionalMediumToCurrent();
                            }
                            if (!result)
                            {
                                result = SetFirstValidAttributeToCurrent();
                            }
                            if (result)
                            {
                                attribute.Modified = false;
                                attribute.FirstPresentation = false;
                            }
                        }
                        break;
                    case CurrentControlContext.AdditionalManualCancellation:
                        attribute = _currentAttribute;
                        // Later stages are tried in order: the next additional manual
                        // cancellation, then the first additional medium, then the first grid
                        // attribute.
                        result = SetNextValidAdditionalManualCancellationToCurrent();
                        if (!result)
                        {
                            result = SetFirstValidAdditionalMediumToCurrent();
                        }
                        if (!result)
                        {
                            result = SetFirstValidAttributeToCurrent();
                        }
                        if (result)
                        {
                            attribute.Modified = false;
                            attribute.FirstPresentation = false;
                        }
                        break;
                    case CurrentControlContext.AdditionalMedium:
                        attribute = _currentAttribute;
                        // Only the grid follows additional media.
                        result = SetNextValidAdditionalMediumToCurrent();
                        if (!result)
                        {
                            result = SetFirstValidAttributeToCurrent();
                        }
                        if (result)
                        {
                            attribute.Modified = false;
                            attribute.FirstPresentation = false;
                        }
                        break;
                    case CurrentControlContext.Attributes:
                        attribute = _currentAttribute;
                        // The grid is the last stage, so there is no fallback. At its last valid
                        // cell, the position stays unchanged.
                        result = this.SetNextValidAttributeToCurrent();
                        if (result)
                        {
                            attribute.Modified = false;
                            attribute.FirstPresentation = false;
                        }
                        break;
                }

                // A default is filled in only for a newly reached attribute that meets all of
                // these conditions: first presentation, no default of its own, not mandatory, no
                // _attributeTypeViews set, and _allowToInvalidateOldAttributes false. When nothing
                // moved, _currentAttribute is still the previous attribute, so the check applies
                // to that one.
                if ((_currentAttribute != null) && (_currentAttribute.FirstPresentation) && (!_currentAttribute.ExistDefaultValue) &&
                    ((_currentAttribute.AttributeTypeView.AttributeValueRestrictions & Torvozo.Services.AttributeValueRestrictionsEnum.Mandatory) !=
                        Torvozo.Services.AttributeValueRestrictionsEnum.Mandatory) &&
                    (_attributeTypeViews == null) && (!_allowToInvalidateOldAttributes))
                {
                    // A null default leaves the attribute's current value untouched.
                    object defaultValue = GetDefaultValueOfAttribute(_currentAttribute.AttributeTypeView);
                    if (defaultValue != null)
                    {
                        _currentAttribute.Value = defaultValue;
                    }
                }
            }
            // Runs on every path so the window reflects the current stage even when validation
            // blocked the move.
            UpdateContext();
            this.Cursor = Cursors.Default;
        }
        #endregion

        #endregion
    }
}
