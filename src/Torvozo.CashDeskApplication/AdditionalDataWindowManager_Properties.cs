/*
 * Holds the public settings of the additional-data window manager and the per-stage helpers that
 * build each stage's attributes and move the current position within a stage. For the list stages
 * (transaction attributes, main manual cancellation and sale attributes), an Initialize method
 * sizes an array through a GetMaximumSizeOf method and fills it with Attribute objects marked to
 * be shown. Find and Set methods for first, next, previous and last then navigate that array,
 * skipping null or hidden entries. The Set...ToCurrent methods write the shared _currentLineIndex,
 * create the control where needed and hand the attribute and its control to SetNewContext with the
 * stage's context value. The single-attribute stages (numeric variation and main medium) and the
 * two product stages each build one attribute or one control manager and show it through the same
 * SetNewContext call.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using TorvoZo.Windows.Forms;

using Torvozo.Services;
using Torvozo.CashDeskServices;
using Torvozo.CashDeskPresentationLayer;

namespace Torvozo.CashDeskApplication
{   
    internal partial class AdditionalDataWindowManager
    {
        #region Properties
        #region New
        /// <summary>
        /// The setter raises PropertyChanged under the name EnabledActions rather than
        /// CancelEnabled, so listeners bound to that name re-read which actions are enabled.
        /// </summary>
        public bool CancelEnabled
        {
            get
            {
                return (_cancelEnabled);
            }
            set
            {
                _cancelEnabled = value;
                OnPropertyChanged(new PropertyChangedEventArgs("EnabledActions"));
            }
        }

        public bool ForceIssuing
        {
            get
            {
                return (_forceIssuing);
            }
            set
            {
                _forceIssuing = value;
            }
        }

        /// <summary>
        /// Returns null if either the attribute type views or the results are missing. Otherwise it
        /// returns a new array sized to the number of type views, with the results copied in from
        /// index 0, so callers can replace entries without changing the manager's own collection.
        /// Example: 3 type views and 2 results leave the last slot empty.
        /// </summary>
        public AttributeView[] AttributeViewResult
        {
            get
            {
                if ((_attributeTypeViews == null) || (_attributeViewResult == null))
                {
                    return (null);
                }
               
                AttributeView[] result = new AttributeView[_attributeTypeViews.Length];
                _attributeViewResult.CopyTo(result, 0);
                return (result);
            }
        }
        #endregion
        #endregion

        #region Public Methods

        /// <summary>
        /// Returns the stored _showTheWindow flag and does no other work.
        /// </summary>
        public bool ShowTheWindow()
        {
            return (_showTheWindow);
        }

        /// <summary>
        /// A null argument is ignored; otherwise the request is passed on through
        /// OnStandardMessageBoxRequired.
        /// </summary>
        internal void ShowStandardMessageBox(StandardMessageBoxEventArgs e)
        {
            if (e != null)
            {
                OnStandardMessageBoxRequired(e);
            }
        }

        #endregion

        #region Non Public Methods

        // TRANSACTION ATTRIBUTE
        #region Non Public Methods.TransactionAttribute
        private void InitializeTransactionArray()
        {
            // Builds _transactionArray. A size of -1 means there is neither a product nor a
            // payment operation, and 0 means there are no transaction attributes. In both cases
            // the array is set to null, so the navigation methods below find nothing.
            int maximumSizeOfArray = 0;

            // Determines the maximum number of items that will have the array
            GetMaximumSizeOfTransactionArray(out maximumSizeOfArray);

            if (maximumSizeOfArray > 0)
            {
                // The array is sized to _transactionAttributes.Count, so the foreach fills every
                // slot in list order, and each attribute is marked to be shown.
                if ((_productOperation != null) || (_paymentOperation != null)) 
                {
                    // Creamos la variable
                    _transactionArray = new Attribute[maximumSizeOfArray];

                    // Inicializamos todos los valores
                    for (int i = 0; i < maximumSizeOfArray; ++i)
                    {
                        _transactionArray[i] = null;
                    }

                    int indArray = 0;
                    // Preparamos los Atributos.
                    if ((_transactionAttributes != null) && (_transactionAttributes.Count > 0))
                    {
                        foreach (AttributeTypeView attTypeAux in _transactionAttributes)
                        {
                            _transactionArray[indArray] = new Attribute(_context, this, attTypeAux);
                            _transactionArray[indArray].ControlMustBeShow = true;
                            indArray++;
                        }
                    }
                }
                else
                {
                    _transactionArray = null;
                }
            }
            else
            {
                _transactionArray = null;
            }
        }

        /// <summary>
        /// Returns -1 when there is neither a product nor a payment operation. Otherwise it returns
        /// the number of transaction attributes, or 0 if that list is null or empty.
        /// </summary>
        private void GetMaximumSizeOfTransactionArray(out int maxSizeI)
        {
            maxSizeI = 0;
            if ((_productOperation != null) || (_paymentOperation != null))
            {
                // Control de cualquier Atributos de Transaccion
                maxSizeI = 0;
                if ((_transactionAttributes != null) && (_transactionAttributes.Count > 0))
                {
                    maxSizeI = _transactionAttributes.Count;
                }
            }
            else
            {
                maxSizeI = -1;
            }
        }

        /// <summary>
        /// Reports only whether a shown transaction attribute exists; the index found is discarded.
        /// </summary>
        private bool ExistValidTransactionAttribute()
        {
            int auxLine = 0;
            return (FindFirstValidTransactionAttribute(out auxLine));
        }

        private bool FindFirstValidTransactionAttribute(out int line)
        {
            line = 0;
            bool exist = false;
            if ((_transactionArray != null) && (_transactionArray.GetLength(0) > 0))
            {
                Attribute aux = _transactionArray[0];

                if ((aux != null) && (aux.ControlMustBeShow))
                {
                    line = 0;
                    exist = true;
                }
                else
                {
                    line = 0;
                    exist = FindNextValidTransactionAttribute(ref line);
                }
            }
            return (exist);
        }

        /// <summary>
        /// On success, makes the first shown transaction attribute current: its index goes into
        /// _currentLineIndex, its control is created, and both are passed to SetNewContext with the
        /// TransactionAttribute context.
        /// </summary>
        private bool SetFirstValidTransactionAttributeToCurrent()
        {
            int line = 0;
            bool exist = FindFirstValidTransactionAttribute(out line);
            if (exist)
            {
                _currentLineIndex = line;
                _transactionArray[_currentLineIndex].CreateControl();
                SetNewContext(_transactionArray[_currentLineIndex], _transactionArray[_currentLineIndex].Control, AdditionalDataWindowManager.CurrentControlContext.TransactionAttribute);
            }
            return (exist);
        }

        private bool FindNextValidTransactionAttribute(ref int line)
        {
            bool exist = false;
            if ((_transactionArray != null) && (_transactionArray.GetLength(0) > 0))
            {
                for (int i = (line + 1); ((exist == false) && (i < _transactionArray.GetLength(0))); i++)
                {
                    Attribute aux = _transactionArray[i];

                    if ((aux != null) && (aux.ControlMustBeShow))
                    {
                        exist = true;
                        line = i;
                    }
                }
            }
            return (exist);
        }

        /// <summary>
        /// Starts from _currentLineIndex, which every stage writes. This step therefore assumes the
        /// current index points into the transaction array.
        /// </summary>
        private bool SetNextValidTransactionAttributeToCurrent()
        {
            int line = _currentLineIndex;
            bool exist = FindNextValidTransactionAttribute(ref line);
            if (exist)
            {
                _currentLineIndex = line;
                _transactionArray[_currentLineIndex].CreateControl();
                SetNewContext(_transactionArray[_currentLineIndex], _transactionArray[_currentLineIndex].Control, AdditionalDataWindowManager.CurrentControlContext.TransactionAttribute);
            }
            return (exist);
        }

        private bool FindPreviousValidTransactionAttribute(ref int line)
        {
            bool exist = false;
            if ((_transactionArray != null) && (_transactionArray.GetLength(0) > 0))
            {
                for (int i = (line - 1); ((exist == false) && (i >= 0) && (i < _transactionArray.GetLength(0))); i--)
                {
                    Attribute aux = _transactionArray[i];

                    if ((aux != null) && (aux.ControlMustBeShow))
                    {
                        exist = true;
                        line = i;
                    }
                }
            }
            return (exist);
        }

        /// <summary>
        /// Unlike the forward moves, this does not call CreateControl; it passes the attribute's
        /// existing Control to SetNewContext.
        /// </summary>
        private bool SetPreviousValidTransactionAttributeToCurrent()
        {
            int line = _currentLineIndex;
            bool exist = FindPreviousValidTransactionAttribute(ref line);
            if (exist)
            {
                _currentLineIndex = line;
                SetNewContext(_transactionArray[_currentLineIndex], _transactionArray[_currentLineIndex].Control, AdditionalDataWindowManager.CurrentControlContext.TransactionAttribute);
            }
            return (exist);
        }

        /// <summary>
        /// Scans from the last slot toward 0 and stops at the first shown entry. line stays 0 when
        /// none is found.
        /// </summary>
        private bool FindLastValidTransactionAttribute(out int line)
        {
            bool exist = false;
            line = 0;
            if ((_transactionArray != null) && (_transactionArray.GetLength(0) > 0))
            {
                for (int i = (_transactionArray.GetLength(0) - 1); ((exist == false) && (i >= 0)); i--)
                {
                    Attribute aux = _transactionArray[i];

                    if ((aux != null) && (aux.ControlMustBeShow))
                    {
                        exist = true;
                        line = i;
                    }
                }
            }
            return (exist);
        }

        /// <summary>
        /// As with the previous step, the existing Control is passed to SetNewContext without
        /// calling CreateControl first.
        /// </summary>
        private bool SetLastValidTransactionAttributeToCurrent()
        {
            int line = 0;
            bool exist = FindLastValidTransactionAttribute(out line);
            if (exist)
            {
                _currentLineIndex = line;
                SetNewContext(_transactionArray[_currentLineIndex], _transactionArray[_currentLineIndex].Control, AdditionalDataWindowManager.CurrentControlContext.TransactionAttribute);
            }
            return (exist);
        }
        #endregion

        // MAIN MANUAL CANCELLATION
        #region Non Public Methods.MainManualCancellation
        private void InitializeMainManualCancellationArray()
        {
            // Builds _mainManualCancellationArray for product operations only. A payment
            // operation, or no operation at all, gives a size of -1 and a null array.
            int maximumSizeOfArray = 0;

            // Determines the maximum number of items that will have the array
            GetMaximumSizeOfMainManualCancellationArray(out maximumSizeOfArray);

            if (maximumSizeOfArray > 0)
            {
                if (_productOperation != null)
                {
                    // Creamos la variable
                    _mainManualCancellationArray = new Attribute[maximumSizeOfArray];

                    // Inicializamos todos los valores
                    for (int i = 0; i < maximumSizeOfArray; ++i)
                    {
                        _mainManualCancellationArray[i] = null;
                    }

                    int indArray = 0;

                    // The array was sized by an earlier call to this same service method, and the
                    // loop writes one slot per type returned, so both calls are expected to return
                    // the same number of types.
                    AttributeTypeView[] attTypeArray = ProductAdditionalDataServiceManager.MyInstance.GetProductOperationTypeAttributeTypes(_context.Login, _context.Shift, _context.Transaction, _productOperation);
                    if ((attTypeArray != null) && (attTypeArray.Length > 0))
                    {
                        foreach (AttributeTypeView attTypeAux in attTypeArray)
                        {
                            _mainManualCancellationArray[indArray] = new Attribute(_context, this, _productOperation, attTypeAux, 1, 0, 1, 0);
                            _mainManualCancellationArray[indArray].ControlMustBeShow = true;
                            indArray++;
                        }
                    }
                }
                else
                {
                    _mainManualCancellationArray = null;
                }
            }
            else
            {
                _mainManualCancellationArray = null;
            }
        }

        /// <summary>
        /// Asks the product service for the operation's attribute types only to count them. Returns
        /// -1 without a product operation and 0 when the service returns null or no types.
        /// </summary>
        private void GetMaximumSizeOfMainManualCancellationArray(out int maxSizeI)
        {
            maxSizeI = 0;
            if (_productOperation != null)
            {
                // Control de cualquier Atributos de entregado en la operacion con productos generica
                maxSizeI = 0;
                AttributeTypeView[] aux = ProductAdditionalDataServiceManager.MyInstance.GetProductOperationTypeAttributeTypes(_context.Login, _context.Shift, _context.Transaction, _productOperation);
                if ((aux != null) && (aux.Length > 0))
                {
                    maxSizeI = aux.Length;
                }
            }
            else
            {
                maxSizeI = -1;
            }
        }

        /// <summary>
        /// Reports only whether a shown main manual cancellation entry exists; the index is
        /// discarded.
        /// </summary>
        private bool ExistValidMainManualCancellation()
        {
            int auxLine = 0;
            return (FindFirstValidMainManualCancellation(out auxLine));
        }

        /// <summary>
        /// Follows the same first-then-next pattern as the transaction stage, with the extra
        /// requirement that a product operation exists.
        /// </summary>
        private bool FindFirstValidMainManualCancellation(out int line)
        {
            line = 0;
            bool exist = false;
            if ((_productOperation != null) && (_mainManualCancellationArray != null) && (_mainManualCancellationArray.GetLength(0) > 0))
            {
                Attribute aux = _mainManualCancellationArray[0];

                if ((aux != null) && (aux.ControlMustBeShow))
                {
                    line = 0;
                    exist = true;
                }
                else
                {
                    line = 0;
                    exist = FindNextValidMainManualCancellation(ref line);
                }
            }
            return (exist);
        }

        private bool SetFirstValidMainManualCancellationToCurrent()
        {
            int line = 0;
            bool exist = FindFirstValidMainManualCancellation(out line);
            if (exist)
            {
                _currentLineIndex = line;
                _mainManualCancellationArray[_currentLineIndex].CreateControl();
                SetNewContext(_mainManualCancellationArray[_currentLineIndex], _mainManualCancellationArray[_currentLineIndex].Control, AdditionalDataWindowManager.CurrentControlContext.MainManualCancellation);
            }
            return (exist);
        }

        /// <summary>
        /// Searches forward from line + 1 for a non-null entry marked to be shown, and moves line
        /// only on success.
        /// </summary>
        private bool FindNextValidMainManualCancellation(ref int line)
        {
            bool exist = false;
            if ((_productOperation != null) && (_mainManualCancellationArray != null) && (_mainManualCancellationArray.GetLength(0) > 0))
            {
                for (int i = (line + 1); ((exist == false) && (i < _mainManualCancellationArray.GetLength(0))); i++)
                {
                    Attribute aux = _mainManualCancellationArray[i];

                    if ((aux != null) && (aux.ControlMustBeShow))
                    {
                        exist = true;
                        line = i;
                    }
                }
            }
            return (exist);
        }

        /// <summary>
        /// Reads the shared _currentLineIndex as its starting point, so it is meant for when this
        /// stage is current.
        /// </summary>
        private bool SetNextValidMainManualCancellationToCurrent()
        {
            int line = _currentLineIndex;
            bool exist = FindNextValidMainManualCancellation(ref line);
            if (exist)
            {
                _currentLineIndex = line;
                _mainManualCancellationArray[_currentLineIndex].CreateControl();
                SetNewContext(_mainManualCancellationArray[_currentLineIndex], _mainManualCancellationArray[_currentLineIndex].Control, AdditionalDataWindowManager.CurrentControlContext.MainManualCancellation);
            }
            return (exist);
        }

        /// <summary>
        /// Searches backward from line - 1; a starting line past the end of the array yields false.
        /// </summary>
        private bool FindPreviousValidMainManualCancellation(ref int line)
        {
            bool exist = false;
            if ((_productOperation != null) && (_mainManualCancellationArray != null) && (_mainManualCancellationArray.GetLength(0) > 0))
            {
                for (int i = (line - 1); ((exist == false) && (i >= 0) && (i < _mainManualCancellationArray.GetLength(0))); i--)
                {
                    Attribute aux = _mainManualCancellationArray[i];

                    if ((aux != null) && (aux.ControlMustBeShow))
                    {
                        exist = true;
                        line = i;
                    }
                }
            }
            return (exist);
        }

        /// <summary>
        /// Does not create the control; it passes the entry's existing Control to SetNewContext.
        /// </summary>
        private bool SetPreviousValidMainManualCancellationToCurrent()
        {
            int line = _currentLineIndex;
            bool exist = FindPreviousValidMainManualCancellation(ref line);
            if (exist)
            {
                _currentLineIndex = line;
                SetNewContext(_mainManualCancellationArray[_currentLineIndex], _mainManualCancellationArray[_currentLineIndex].Control, AdditionalDataWindowManager.CurrentControlContext.MainManualCancellation);
            }
            return (exist);
        }

        /// <summary>
        /// Scans from the last slot toward 0; line stays 0 when no shown entry exists.
        /// </summary>
        private bool FindLastValidMainManualCancellation(out int line)
        {
            bool exist = false;
            line = 0;
            if ((_productOperation != null) && (_mainManualCancellationArray != null) && (_mainManualCancellationArray.GetLength(0) > 0))
            {
                for (int i = (_mainManualCancellationArray.GetLength(0) - 1); ((exist == false) && (i >= 0)); i--)
                {
                    Attribute aux = _mainManualCancellationArray[i];

                    if ((aux != null) && (aux.ControlMustBeShow))
                    {
                        exist = true;
                        line = i;
                    }
                }
            }
            return (exist);
        }

        private bool SetLastValidMainManualCancellationToCurrent()
        {
            int line = 0;
            bool exist = FindLastValidMainManualCancellation(out line);
            if (exist)
            {
                _currentLineIndex = line;
                SetNewContext(_mainManualCancellationArray[_currentLineIndex], _mainManualCancellationArray[_currentLineIndex].Control, AdditionalDataWindowManager.CurrentControlContext.MainManualCancellation);
            }
            return (exist);
        }
        #endregion

        // VARIABLE NUMERIC 
        #region Non Public Methods.VariableNumeric
        private void InitializeControlNumericVariation()
        {
            // Variacion Precio del  Producto
            if (_productOperation != null)
            {
                // A product operation takes precedence: its unit-price variation type is
                // requested, and the attribute is built only when the service returns one. If the
                // type is null, _attributeNumericVariation is left as it was.
                AttributeTypeView aux = ProductAdditionalDataServiceManager.MyInstance.GetProductUnitPriceVariationType(_context.Login, _context.Shift, _context.Transaction, _productOperation);

                if (aux != null)
                {
                    _attributeNumericVariation = new Attribute(_context, this, _productOperation, aux, 0, 0, 0, 0);
                }
            }
            else
            {
                if (_paymentOperation != null)
                {                    
                    // A payment operation is used only when there is no product operation, and the
                    // attribute is built from its amount variation type.
                    AttributeTypeView aux = PaymentAdditionalDataServiceManager.MyInstance.GetPaymentAmountVariationType(_context.Login, _context.Shift, _context.Transaction, _paymentOperation);

                    if (aux != null)
                    {
                        _attributeNumericVariation = new Attribute(_context, this, _paymentOperation, aux);
                    }
                }
            }
        }

        /// <summary>
        /// Returns true only when an operation exists and the numeric variation attribute is
        /// present with ControlMustBeShow set. In that case its control is created and it becomes
        /// the VariableNumeric context.
        /// </summary>
        private bool SetControlNumericVariationToCurrent()
        {
            bool result = false;

            if ((_productOperation != null) || (_paymentOperation != null))
            {
                if ((_attributeNumericVariation != null) && (_attributeNumericVariation.ControlMustBeShow == true))
                {
                    _attributeNumericVariation.CreateControl();
                    SetNewContext(_attributeNumericVariation, _attributeNumericVariation.Control, AdditionalDataWindowManager.CurrentControlContext.VariableNumeric);

                    // After SetNewContext, if the attribute held in _currentAttribute is on its
                    // first presentation, UpdateHaveToInitialize runs with this manager as sender.
                    if ((_currentAttribute != null) && (_currentAttribute.FirstPresentation))
                    {
                        UpdateHaveToInitialize(this, EventArgs.Empty);
                    }

                    result = true;
                }
            }
            return (result);
        }
        #endregion

        // MAIN MEDIUM
        #region Non Public Methods.MainMedium
        private void InitializeControlMainMedium()
        {
            // The main medium applies only when the absolute quantity is at least 1. For example,
            // a quantity of -2 passes and 2 is given to the attribute. Below 1, _mainMedium is
            // left as it was; when the service returns no media, it is set to null.
            if ((_productOperation != null) && (Math.Abs(_productOperation.Quantity) >= 1))
            {
                ListAttributeTypeView medias = ProductAdditionalDataServiceManager.MyInstance.GetProductMedia(_context.Login, _context.Shift, _context.Transaction, _productOperation);

                if (medias != null)
                {
                    _mainMedium = new Attribute(_context, this, _productOperation, medias, Math.Abs(_productOperation.Quantity), 0, 1, 0);
                    _mainMedium.ControlMustBeShow = true;
                    _mainMedium.ApplyToAll = true;
                }
                else
                {
                    _mainMedium = null;
                }
            }
        }

        /// <summary>
        /// Shows the main medium only for a product operation whose medium exists and is marked to
        /// be shown; otherwise it returns false without changing the context.
        /// </summary>
        private bool SetControlMainMediumToCurrent()
        {
            bool result = false;
            // Control de Medio de Entrega principal 

            if ((_productOperation != null) && (_mainMedium != null) && (_mainMedium.ControlMustBeShow))
            {
                _mainMedium.CreateControl();
                SetNewContext(_mainMedium, _mainMedium.Control, AdditionalDataWindowManager.CurrentControlContext.MainMedium);
                result = true;
            }
            return (result);
        }
        #endregion

        // PRODUCTOS ASOCIADOS
        #region Non Public Methods.AssociatedProducts
        private void InitializeControlPackageProduct()
        {
            // The package control manager is created only for a product operation with at least
            // one possible package product. It receives the manager's package lists and the
            // extended-adding flag.
            if ((_productOperation != null) && _existOnePossiblePackageProduct)
            {
                _packageProductsControlManager = new PackageProductsControlManager(this, _context, _productOperation, _useExtendedProductOperationAdding, _packageProducts, _packageMandatory, _packageRecommended, _packageOptional);
            }
        }

        /// <summary>
        /// The control is built once, kept in _controlPackageProducts and reused on later calls.
        /// When flagged, UpdateExtendedProductOperations runs before that first build.
        /// </summary>
        private bool SetControlPackageProductToCurrent()
        {
            bool result = false;
            // Control de Producto Opcional 
            if ((_productOperation != null) && (_packageProductsControlManager != null) && _existOnePossiblePackageProduct)
            {
                if (_controlPackageProducts == null)
                {
                    if (_firstUpdateExtendedProductOperationsNeeded)
                    {
                        UpdateExtendedProductOperations();
                    }

                    _controlPackageProducts = new ControlAdditionalProducts(_packageProductsControlManager);
                }
                SetNewContext(null, _controlPackageProducts, AdditionalDataWindowManager.CurrentControlContext.PackageProducts);
                result = true;
            }
            else
            {
                // When the package step is skipped and no additional product is possible, the
                // additional-products step will not run its update either, so the pending update
                // is done here.
                if (_firstUpdateExtendedProductOperationsNeeded && !_existOnePossibleProduct)
                {
                    UpdateExtendedProductOperations();
                }
            }
            return (result);
        }

        private void InitializeControlAdditionalProduct()
        {
            // Mirrors the package manager setup, using the mandatory, recommended and optional
            // product lists and requiring at least one possible product.
            if ((_productOperation != null) && _existOnePossibleProduct)
            {
                _additionalProductsControlManager = new AdditionalProductsControlManager(this, _context, _productOperation, _useExtendedProductOperationAdding, _mandatoryProducts, _recommendedProducts, _optionalProducts);
            }
        }

        /// <summary>
        /// Uses the same lazy, build-once control as the package step, with the additional products
        /// manager and the AdditionalProducts context.
        /// </summary>
        private bool SetControlAdditionalProductToCurrent()
        {
            bool result = false;
            // Control de Producto Opcional 
            if ((_productOperation != null) && (_additionalProductsControlManager != null) && _existOnePossibleProduct)
            {
                if (_controlAdditionalProducts == null)
                {
                    if (_firstUpdateExtendedProductOperationsNeeded)
                    {
                        UpdateExtendedProductOperations();
                    }
                    _controlAdditionalProducts = new ControlAdditionalProducts(_additionalProductsControlManager);
                }
                SetNewContext(null, _controlAdditionalProducts, AdditionalDataWindowManager.CurrentControlContext.AdditionalProducts);
                result = true;
            }
            return (result);
        }
        #endregion

        // SALE ATTRIBUTES
        #region Non Public Methods.SaleAttributes
        private void InitializeSaleAttributesArray()
        {
            // GetMaximumSizeOfSaleAttributeArray must run first: besides giving the size, it
            // rebuilds _saleAttributes, which the loop below reads.
            int maximumSizeOfArray = 0;

            // Determines the maximum number of items that will have the array
            GetMaximumSizeOfSaleAttributeArray(out maximumSizeOfArray);

            if (maximumSizeOfArray > 0)
            {
                if (_productOperation != null)
                {
                    // Creamos la variable
                    _saleAttributesArray = new Attribute[maximumSizeOfArray];

                    // Inicializamos todos los valores
                    for (int i = 0; i < maximumSizeOfArray; ++i)
                    {
                        _saleAttributesArray[i] = null;
                    }

                    int indArray = 0;

                    // Preparamos los Atributos.
                    if ((_saleAttributes != null) && (_saleAttributes.Count > 0))
                    {
                        // One Attribute per sale attribute type, in list order, each marked to be
                        // shown; the array length equals the list count, so every slot is filled.
                        foreach (AttributeTypeView attTypeAux in _saleAttributes)
                        {
                            _saleAttributesArray[indArray] = new Attribute(_context, this, attTypeAux);
                            _saleAttributesArray[indArray].ControlMustBeShow = true;
                            indArray++;
                        }
                    }
                }
                else
                {
                    _saleAttributesArray = null;
                }
            }
            else
            {
                _saleAttributesArray = null;
            }
        }

        /// <summary>
        /// Replaces _saleAttributes with a new list holding the sale attribute types the product
        /// service returns for the operations from GetProductOperations, and returns its count.
        /// Returns -1 without a product operation and 0 when the service returns no types.
        /// </summary>
        private void GetMaximumSizeOfSaleAttributeArray(out int maxSizeI)
        {
            maxSizeI = 0;
            if (_productOperation != null)
            {
                maxSizeI = 0;
                ProductOperationView[] productOperations = GetProductOperations();

                _saleAttributes = new BindingList<AttributeTypeView>();
                AttributeTypeView[] auxArray = ProductAdditionalDataServiceManager.MyInstance.GetSaleAttributeTypes(_context.Login, _context.Shift, _context.Transaction, productOperations);

                if (auxArray != null && auxArray.Length > 0)
                {
                    // Control de cualquier Atributos de Producto que no es necesario preguntar
                    foreach (AttributeTypeView aux in auxArray)
                    {
                        _saleAttributes.Add(aux);
                    }
                }

                if ((_saleAttributes != null) && (_saleAttributes.Count > 0))
                {
                    maxSizeI = _saleAttributes.Count;
                }
            }
            else
            {
                maxSizeI = -1;
            }
        }

        /// <summary>
        /// Reports only whether a first shown sale attribute is found; the index is discarded.
        /// </summary>
        private bool ExistValidSaleAttribute()
        {
            int auxLine = 0;
            return (FindFirstValidSaleAttribute(out auxLine));
        }
        #endregion
        #endregion
    }
}
