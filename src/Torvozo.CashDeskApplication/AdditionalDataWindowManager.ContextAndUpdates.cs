/*
 * Manages which cell of a two-dimensional grid of attributes is current and reacts to the user's
 * edits according to the current context. The Set…ToCurrent methods call the Find… searches, store
 * the found cell in _currentLineIndex and _currentColumnIndex, and hand the cell's attribute and
 * control to SetNewContext. SetNewContext moves the Click, KeyPress or ValueChanged subscriptions
 * from the old control to the new one, so UpdateHaveToInitialize runs whenever the current control
 * changes. That handler branches on _currentControlContext: it records default attribute values,
 * recalculates prices and payment amounts through the service managers, or rebuilds the product
 * lists and attribute arrays. ValidAttribute validates the current value, or the selected
 * products, before the caller moves on, and shows any validation message.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.CashDeskServices;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using AttributeValueRestrictionFlagEnum = Torvozo.Services.AttributeValueRestrictionsEnum;

namespace Torvozo.CashDeskApplication
{
	internal partial class AdditionalDataWindowManager : Torvozo.PresentationLayer.AdditionalDataWindowManager
	{
		private bool FindPreviousValidAttribute(ref int line, ref int column)
		{
			bool found = false;
			// A null grid or one with zero lines or columns cannot hold a candidate, so the method
			// returns false without touching the arguments.
			if (_attributesArray != null && _attributesArray.GetLength(0) > 0 && _attributesArray.GetLength(1) > 0)
			{
				// Because the loop also requires indexLine to be within the grid, a starting line
				// outside the grid ends the search at once.
				for (int indexLine = line; !found && indexLine >= 0 && indexLine < _attributesArray.GetLength(0); indexLine--)
				{
					int indexColumn = _attributesArray.GetLength(1) - 1;
					if (indexLine == line)
					{
						// On the starting line, the cell itself is excluded, so the search begins
						// one column to its left. If column is 0, this gives -1 and the inner loop
						// is skipped for that line.
						indexColumn = column - 1;
					}
					while (!found && indexColumn >= 0 && indexColumn < _attributesArray.GetLength(1))
					{
						Attribute attribute = _attributesArray[indexLine, indexColumn];
						if (attribute != null && attribute.ControlMustBeShow)
						{
							found = true;
							line = indexLine;
							column = indexColumn;
						}
						indexColumn--;
					}
				}
			}
			return found;
		}

		/// <summary>
		/// Moves the current position to the cell that FindFirstValidAttribute reports and makes
		/// that cell's attribute and control the current context. It returns false and changes
		/// nothing when no cell is found.
		/// </summary>
		private bool SetFirstValidAttributeToCurrent()
		{
			int line = 0;
			int column = 0;
			bool newCurrentAttributeFound = this.FindFirstValidAttribute(out line, out column);
			if (newCurrentAttributeFound)
			{
				_currentLineIndex = line;
				_currentColumnIndex = column;
				// The control is created before SetNewContext because SetNewContext reads
				// attribute.Control and subscribes to its events. If the control were not created
				// first, a null control would be stored and no handler would be attached.
				_attributesArray[_currentLineIndex, _currentColumnIndex].CreateControl();
				this.SetNewContext(_attributesArray[_currentLineIndex, _currentColumnIndex], _attributesArray[_currentLineIndex, _currentColumnIndex].Control, CurrentControlContext.Attributes);
			}
			return newCurrentAttributeFound;
		}

		/// <summary>
		/// Same as SetFirstValidAttributeToCurrent, but it starts from the current cell and uses
		/// FindNextValidAttribute to advance. The current indexes stay unchanged when nothing
		/// further is found.
		/// </summary>
		private bool SetNextValidAttributeToCurrent()
		{
			int line = _currentLineIndex;
			int column = _currentColumnIndex;
			bool newCurrentAttributeFound = this.FindNextValidAttribute(ref line, ref column);
			if (newCurrentAttributeFound)
			{
				_currentLineIndex = line;
				_currentColumnIndex = column;
				_attributesArray[_currentLineIndex, _currentColumnIndex].CreateControl();
				this.SetNewContext(_attributesArray[_currentLineIndex, _currentColumnIndex], _attributesArray[_currentLineIndex, _currentColumnIndex].Control, CurrentControlContext.Attributes);
			}
			return newCurrentAttributeFound;
		}

		/// <summary>
		/// Steps back to the previous shown attribute found by FindPreviousValidAttribute and makes
		/// it current. Unlike the first/next variants, it calls SetNewContext with the existing
		/// Control and does not call CreateControl.
		/// </summary>
		private bool SetPreviousValidAttributeToCurrent()
		{
			int line = _currentLineIndex;
			int column = _currentColumnIndex;
			bool newCurrentAttributeFound = this.FindPreviousValidAttribute(ref line, ref column);
			if (newCurrentAttributeFound)
			{
				_currentLineIndex = line;
				_currentColumnIndex = column;
				this.SetNewContext(_attributesArray[_currentLineIndex, _currentColumnIndex], _attributesArray[_currentLineIndex, _currentColumnIndex].Control, CurrentControlContext.Attributes);
			}
			return newCurrentAttributeFound;
		}

		/// <summary>
		/// Remembers the value the user entered for an attribute type so that it can be reused as a
		/// default. _attributes and _attributesValues are parallel lists matched by position. An
		/// existing entry with the same Id has its value replaced; otherwise a new pair is appended
		/// to both lists.
		/// </summary>
		private void SetDefaultValueOfAttribute(AttributeTypeView attributeTypeView, object value)
		{
			// Defaults are kept only when no explicit list of attribute types was supplied, only
			// in the Attributes context, and never for picture attributes. In every other case the
			// call does nothing.
			if (_attributeTypeViews != null)
			{
				return;
			}
			if (_currentControlContext != CurrentControlContext.Attributes)
			{
				return;
			}
			if (attributeTypeView is PictureAttributeTypeView)
			{
				return;
			}
			// The lists must be non-null and of equal length so that an index found in _attributes
			// is valid in _attributesValues. Null values, and values whose string form is empty,
			// are not recorded, so they cannot overwrite an earlier default.
			if (_attributes != null && _attributesValues != null && _attributes.Count == _attributesValues.Count && attributeTypeView != null && value != null && !string.IsNullOrEmpty(value.ToString()))
			{
				int index = -1;
				// The loop stops at the first matching Id, so if Ids are duplicated, only the
				// first position is ever read or updated.
				for (int i = 0; index == -1 && i < _attributes.Count; i++)
				{
					if (_attributes[i].Id == attributeTypeView.Id)
					{
						index = i;
					}
				}
				if (index != -1)
				{
					_attributesValues[index] = value;
				}
				else
				{
					_attributes.Add(attributeTypeView);
					_attributesValues.Add(value);
				}
			}
		}

		/// <summary>
		/// Reads back the value stored by SetDefaultValueOfAttribute for the same attribute type
		/// Id, matched by position in the parallel lists. It returns null under the same guards,
		/// and also for object-pad attributes. Object-pad attributes can have a value stored but
		/// never get one returned here.
		/// </summary>
		private object GetDefaultValueOfAttribute(AttributeTypeView attributeTypeView)
		{
			if (_attributeTypeViews != null)
			{
				return null;
			}
			if (_currentControlContext != CurrentControlContext.Attributes)
			{
				return null;
			}
			if (attributeTypeView is PictureAttributeTypeView || attributeTypeView is ObjectPadAttributeTypeView)
			{
				return null;
			}
			object value = null;
			if (_attributes != null && _attributesValues != null && _attributes.Count == _attributesValues.Count && attributeTypeView != null)
			{
				int index = -1;
				for (int i = 0; index == -1 && i < _attributes.Count; i++)
				{
					if (_attributes[i].Id == attributeTypeView.Id)
					{
						index = i;
					}
				}
				if (index != -1)
				{
					value = _attributesValues[index];
				}
			}
			return value;
		}

		/// <summary>
		/// Switches the current attribute, control and context, and moves the change-notification
		/// subscriptions so that only the current control triggers UpdateHaveToInitialize.
		/// </summary>
		private void SetNewContext(Attribute newCurrentAttribute, Control newCurrentControl, CurrentControlContext newCurrentContext)
		{
			// Unsubscribing must happen before _currentControl is overwritten. Otherwise the old
			// control would keep firing UpdateHaveToInitialize, which would then act on the new
			// attribute and context. Removing with a new delegate instance works because delegates
			// compare equal when their target and method match.
			if (_currentControl != null)
			{
				// The package-products and additional-products controls report changes through
				// their control managers' ValueChanged events, not through Click or KeyPress. Any
				// other control of this type matches neither branch and gets no subscription.
				if (_currentControl is ControlAdditionalProducts)
				{
					if (_currentControl == _controlPackageProducts)
					{
						_packageProductsControlManager.ValueChanged -= new ValueChangedEventHandler(this.UpdateHaveToInitialize);
					}
					else if (_currentControl == _controlAdditionalProducts)
					{
						_additionalProductsControlManager.ValueChanged -= new ValueChangedEventHandler(this.UpdateHaveToInitialize);
					}
				}
				else
				{
					_currentControl.Click -= new EventHandler(this.UpdateHaveToInitialize);
					_currentControl.KeyPress -= new KeyPressEventHandler(this.UpdateHaveToInitialize);
				}
			}
			_currentAttribute = newCurrentAttribute;
			_currentControl = newCurrentControl;
			if (newCurrentControl != null)
			{
				if (newCurrentControl is ControlAdditionalProducts)
				{
					if (newCurrentControl == _controlPackageProducts)
					{
						_packageProductsControlManager.ValueChanged += new ValueChangedEventHandler(this.UpdateHaveToInitialize);
					}
					else if (newCurrentControl == _controlAdditionalProducts)
					{
						_additionalProductsControlManager.ValueChanged += new ValueChangedEventHandler(this.UpdateHaveToInitialize);
					}
				}
				else
				{
					newCurrentControl.Click += new EventHandler(this.UpdateHaveToInitialize);
					newCurrentControl.KeyPress += new KeyPressEventHandler(this.UpdateHaveToInitialize);
				}
			}
			// The context is assigned last, so nothing in this method depends on it. Handlers
			// fired after this call see the new context.
			_currentControlContext = newCurrentContext;
		}

		/// <summary>
		/// Raises PropertyChanged for every window property that depends on the current context, so
		/// that bound views refresh their title, header, control, definition, enabled actions and
		/// apply-to-all state in one pass.
		/// </summary>
		private void UpdateContext()
		{
			this.OnPropertyChanged(new PropertyChangedEventArgs("TitleIcon"));
			this.OnPropertyChanged(new PropertyChangedEventArgs("TitleText"));
			this.OnPropertyChanged(new PropertyChangedEventArgs("ControlHeader"));
			this.OnPropertyChanged(new PropertyChangedEventArgs("AdditionalDataControl"));
			this.OnPropertyChanged(new PropertyChangedEventArgs("DefinitionImage"));
			this.OnPropertyChanged(new PropertyChangedEventArgs("DefinitionText"));
			this.OnPropertyChanged(new PropertyChangedEventArgs("EnabledActions"));
			this.OnPropertyChanged(new PropertyChangedEventArgs("ApplyToAll"));
		}

		/// <summary>
		/// Event handler attached by SetNewContext. It runs after each click, key press or
		/// product-selection change on the current control and updates derived state for the
		/// current context. It always finishes by re-announcing EnabledActions.
		/// </summary>
		private void UpdateHaveToInitialize(object sender, EventArgs e)
		{
			switch (_currentControlContext)
			{
				case CurrentControlContext.TransactionAttribute:
					if (_currentAttribute != null)
					{
						if (_currentAttribute.Modified && _currentAttribute.ValueIsValid())
						{
							// The value is kept as a default only when the attribute type is not
							// restricted to a fixed value (the FixValue flag is clear) and the
							// attribute has no default of its own. Modified is cleared in both
							// cases, so the same edit is not processed twice.
							if ((_currentAttribute.AttributeTypeView.AttributeValueRestrictions & AttributeValueRestrictionFlagEnum.FixValue) != AttributeValueRestrictionFlagEnum.FixValue && !_currentAttribute.ExistDefaultValue)
							{
								this.SetDefaultValueOfAttribute(_currentAttribute.AttributeTypeView, _currentAttribute.Value);
							}
							_currentAttribute.Modified = false;
						}
					}
					break;
				case CurrentControlContext.VariableNumeric:
					if (_currentAttribute != null)
					{
						// FirstPresentation lets the computed price be shown the first time the
						// value is displayed, even before the user edits it.
						if (_currentAttribute.Modified || _currentAttribute.FirstPresentation)
						{
							// The previous text is kept so that a stale computed amount can be
							// cleared further down if no new one is produced.
							string previousPresentation = _currentAttribute.FormatedValue;
							bool presentationChanged = false;
							if (_currentAttribute.ValueIsValid())
							{
								ValidationView tmpValidationViewSetUnitPrice = null;
								if (_productOperation != null)
								{
									tmpValidationViewSetUnitPrice = ProductOperationServiceManager.MyInstance.SetProductUnitPrice(_context.Login, _context.Shift, _context.Transaction, _productOperation);
								}
								else if (_paymentOperation != null)
								{
									// The payment fields are reset to their initial values before
									// the rounding rules are applied again. This way each new
									// variable value is computed from the original amounts rather
									// than from the result of the last edit. The target amount
									// passed in is the initial amount plus the initial difference,
									// both in the main currency.
									decimal currentPaymentAmountInMainCurrency = _initialPaymentAmountInMainCurrency + _initialPaymentDifferenceInMainCurrency;
									_paymentOperation.Amount = _initialPaymentAmount;
									_paymentOperation.AmountInMainCurrency = _initialPaymentAmountInMainCurrency;
									_paymentOperation.AmountDifferenceInMainCurrency = _initialPaymentDifferenceInMainCurrency;
									tmpValidationViewSetUnitPrice = PaymentOperationServiceManager.MyInstance.ApplyPaymentOperationRoundingRules(_context.Login, _context.Shift, _context.Transaction, _paymentOperation, currentPaymentAmountInMainCurrency);
								}
								// Any message from the service is shown to the user. A null
								// validation result is treated the same as a successful one.
								HelperClass.ShowValidationViewMessage(this, tmpValidationViewSetUnitPrice);
								if (tmpValidationViewSetUnitPrice == null || tmpValidationViewSetUnitPrice.Value)
								{
									// The row index is 0 here, and a skipped value is sent as null
									// so that the service sees no variation.
									AttributeView attributeView = new AttributeView(Guid.NewGuid().ToString(), _currentAttribute.AttributeTypeView.StringRepresentation, _currentAttribute.AttributeTypeView.Id, _currentAttribute.Value, 0);
									if (_currentAttribute.ValueSkipped)
									{
										attributeView.Value = null;
									}
									if (_productOperation != null)
									{
										tmpValidationViewSetUnitPrice = ProductAdditionalDataServiceManager.MyInstance.SetProductUnitPriceVariation(_context.Login, _context.Shift, _context.Transaction, _productOperation, attributeView);
									}
									else if (_paymentOperation != null)
									{
										tmpValidationViewSetUnitPrice = PaymentAdditionalDataServiceManager.MyInstance.SetPaymentAmountVariation(_context.Login, _context.Shift, _context.Transaction, _paymentOperation, attributeView);
									}
									HelperClass.ShowValidationViewMessage(this, tmpValidationViewSetUnitPrice);
									if (tmpValidationViewSetUnitPrice == null || tmpValidationViewSetUnitPrice.Value)
									{
										if (_productOperation != null)
										{
											if (_packageProductsControlManager != null)
											{
												// After the unit-price variation is set, both
												// product control managers refresh the main
												// product's price. The amount is then recomputed as
												// quantity times unit price; for example, 3 × 2.50
												// gives 7.50.
												_packageProductsControlManager.UpdateMainProductOperationPrice();
											}
											if (_additionalProductsControlManager != null)
											{
												_additionalProductsControlManager.UpdateMainProductOperationPrice();
											}
											if (_productOperation != null)
											{
												_productOperation.Amount = _productOperation.Quantity * _productOperation.UnitPrice;
											}
										}
										if (tmpValidationViewSetUnitPrice == null || tmpValidationViewSetUnitPrice.Value)
										{
											string presentation = null;
											CurrencyView currencyView = null;
											if (_productOperation != null)
											{
												currencyView = CurrencyServiceManager.MyInstance.GetCurrency(_context.Login, _productOperation.CurrencyId);
											}
											else if (_paymentOperation != null)
											{
												if (_paymentTypeView != null)
												{
													currencyView = CurrencyServiceManager.MyInstance.GetCurrency(_context.Login, _paymentTypeView.CurrencyId);
												}
											}
											if (_productOperation != null && !_productOperation.NoUnitPrice)
											{
												// For refunds the quantity is negated before
												// multiplying, so the displayed amount is negative.
												// For example, a refund of 2 at 3.50 is formatted as
												// -7.00. Products flagged NoUnitPrice get no
												// presentation, and the value then falls back to an
												// empty string.
												decimal tmpValue = (_productOperation.Type == ProductOperationTypeEnum.Refund ? -1 * _productOperation.Quantity : _productOperation.Quantity) * _productOperation.UnitPrice;
												presentation = CurrencyServiceManager.MyInstance.Format(tmpValue, currencyView);
											}
											else if (_paymentOperation != null)
											{
												presentation = CurrencyServiceManager.MyInstance.Format(_paymentOperation.Amount, currencyView);
											}
											if (!string.IsNullOrEmpty(presentation))
											{
												// The computed amount is shown after a "-> " marker.
												// The check below uses this marker to recognise text
												// that this method produced.
												presentation = presentation.Insert(0, "-> ");
											}
											_currentAttribute.FormatedValue = (presentation != null ? presentation : string.Empty);
											presentationChanged = true;
										}
									}
								}
							}
							// If validation failed or no amount was computed, text that previously
							// held a computed amount is cut back to the bare marker, so the user
							// does not see an outdated price.
							if (!presentationChanged && !string.IsNullOrEmpty(previousPresentation) && previousPresentation.StartsWith("-> "))
							{
								_currentAttribute.FormatedValue = "-> ";
							}
						}
					}
					break;
				case CurrentControlContext.MainMedium:
					// A change to the main medium value can change which additional products are
					// mandatory, so the mandatory list is rebuilt before Modified is cleared.
					if (_currentAttribute.Modified)
					{
						this.UpdateMandatoryMainMediumList();
						_currentAttribute.Modified = false;
					}
					break;
				case CurrentControlContext.PackageProducts:
					// A change to the selected package products invalidates the attribute grids
					// built from them. The sale attributes array is always rebuilt first, with the
					// extended price update turned on or off by
					// _useExtendedProductOperationAdding.
					this.UpdateControlPackageProductsLists(_useExtendedProductOperationAdding);
					this.InitializeSaleAttributesArray();
					// When an attribute is still to be shown after the additional products,
					// rebuilding the remaining arrays is postponed, and
					// _haveToInitializeAttributesArrays tells later code to do it. Otherwise they
					// are rebuilt now and the flag is cleared.
					if (!_existOneAttributeToShowAfterAdditionalProducts)
					{
						this.InitializeAdditionalManualCancellationArray();
						this.InitializeAdditionalMediumArray();
						this.InitializeAttributesArray();
						_haveToInitializeAttributesArrays = false;
					}
					else
					{
						_haveToInitializeAttributesArrays = true;
					}
					break;
				case CurrentControlContext.AdditionalProducts:
					this.UpdateControlAdditionalProductsLists(_useExtendedProductOperationAdding);
					this.InitializeSaleAttributesArray();
					if (!_existOneAttributeToShowAfterAdditionalProducts)
					{
						this.InitializeAdditionalManualCancellationArray();
						this.InitializeAdditionalMediumArray();
						this.InitializeAttributesArray();
						_haveToInitializeAttributesArrays = false;
					}
					else
					{
						_haveToInitializeAttributesArrays = true;
					}
					break;
				case CurrentControlContext.Attributes:
					// Defaults are recorded only when the attribute types were not supplied
					// explicitly. This matches the guard inside SetDefaultValueOfAttribute.
					if (_attributeTypeViews == null)
					{
						if (_currentAttribute != null)
						{
							if (_currentAttribute.Modified && _currentAttribute.ValueIsValid())
							{
								if ((_currentAttribute.AttributeTypeView.AttributeValueRestrictions & AttributeValueRestrictionFlagEnum.FixValue) != AttributeValueRestrictionFlagEnum.FixValue && !_currentAttribute.ExistDefaultValue)
								{
									this.SetDefaultValueOfAttribute(_currentAttribute.AttributeTypeView, _currentAttribute.Value);
								}
								_currentAttribute.Modified = false;
							}
						}
					}
					break;
			}
			this.OnPropertyChanged(new PropertyChangedEventArgs("EnabledActions"));
		}

		/// <summary>
		/// Replaces _mainMediumMandatory with the products that the service says are mandatory for
		/// the current main medium value. The result is passed to the additional-products manager.
		/// When there is no main medium, or the service returns nothing, the list sent is empty,
		/// not null.
		/// </summary>
		private void UpdateMandatoryMainMediumList()
		{
			_mainMediumMandatory = new BindingList<ProductOperationView>();
			if (_mainMedium != null)
			{
				AttributeView mainMediumValue = new AttributeView(Guid.NewGuid().ToString(), _mainMedium.AttributeTypeView.StringRepresentation, _mainMedium.AttributeTypeView.Id, _mainMedium.Value, 0);
				if (_mainMedium.ValueSkipped)
				{
					mainMediumValue.Value = null;
				}
				ProductOperationView[] tmpProductOperationViewMandatory = Torvozo.CashDeskServices.ProductAdditionalDataServiceManager.MyInstance.GetProductMediumMandatoryAdditionalProducts(_context.Login, _context.Shift, _context.Transaction, _mainMedium.ProductOperationView, mainMediumValue);
				if (tmpProductOperationViewMandatory != null && tmpProductOperationViewMandatory.Length != 0)
				{
					foreach (ProductOperationView item in tmpProductOperationViewMandatory)
					{
						// Each mandatory product is counted once per main product and takes the
						// main medium's quantity. Its amount is quantity × 1 × unit price; for
						// example, a quantity of 4 at 1.25 gives 5.00.
						item.QuantityPerMainProduct = 1;
						item.Quantity = _mainMedium.ProductOperationView.Quantity;
						item.Amount = item.Quantity * item.QuantityPerMainProduct * item.UnitPrice;
						_mainMediumMandatory.Add(item);
					}
				}
			}
			if (_additionalProductsControlManager != null)
			{
				_additionalProductsControlManager.UpdateMandatoryOptionalProducts(_mainMediumMandatory);
			}
		}

		/// <summary>
		/// Copies the package control manager's current selection into
		/// _selectedPossiblePackageProducts. This is a map from each chosen package product to its
		/// optional products. Prices are refreshed only when extended adding is enabled and the
		/// caller asks for it.
		/// </summary>
		private void UpdateControlPackageProductsLists(bool withUpdateExtendedProductOperations)
		{
			if (_packageProductsControlManager != null)
			{
				_selectedPossiblePackageProducts = _packageProductsControlManager.GetSelectedPossibleProducts();
				if (_useExtendedProductOperationAdding && withUpdateExtendedProductOperations)
				{
					this.UpdateExtendedProductOperations();
				}
			}
		}

		/// <summary>
		/// Keeps only the keys of the additional products manager's selection as a flat list.
		/// _selectedPossibleProducts is set to null, not to an empty list, when nothing is
		/// selected. The validation code later checks for this.
		/// </summary>
		private void UpdateControlAdditionalProductsLists(bool withUpdateExtendedProductOperations)
		{
			if (_additionalProductsControlManager != null)
			{
				System.Collections.Generic.Dictionary<ProductOperationView, System.Collections.Generic.List<ProductOperationView>> tmpSelectedPossibleProducts = _additionalProductsControlManager.GetSelectedPossibleProducts();
				_selectedPossibleProducts = null;
				if (tmpSelectedPossibleProducts != null && tmpSelectedPossibleProducts.Count > 0)
				{
					_selectedPossibleProducts = new BindingList<ProductOperationView>();
					foreach (ProductOperationView key in tmpSelectedPossibleProducts.Keys)
					{
						_selectedPossibleProducts.Add(key);
					}
				}
				if (_useExtendedProductOperationAdding && withUpdateExtendedProductOperations)
				{
					this.UpdateExtendedProductOperations();
				}
			}
		}

		/// <summary>
		/// Asks the service to price the main product together with every related product in one
		/// call, then pushes the priced results back to whichever control managers exist. The
		/// request runs only when a manager exists or the one-time first update is still pending.
		/// </summary>
		private void UpdateExtendedProductOperations()
		{
			if (_useExtendedProductOperationAdding)
			{
				if (_productOperation != null)
				{
					if (_packageProductsControlManager != null || _additionalProductsControlManager != null || _firstUpdateExtendedProductOperationsNeeded)
					{
						System.Collections.Generic.List<ProductOperationView> tmpProductOperationViews = new System.Collections.Generic.List<ProductOperationView>();
						// The list order is: the main operation, then each package product
						// followed by its optional products, then the mandatory products, then the
						// selected additional products. The managers receive this same array after
						// the call.
						tmpProductOperationViews.Add(_productOperation);
						if (_packageProductsControlManager != null)
						{
							if (_selectedPossiblePackageProducts != null && _selectedPossiblePackageProducts.Count > 0)
							{
								foreach (ProductOperationView productOperationView in _selectedPossiblePackageProducts.Keys)
								{
									tmpProductOperationViews.Add(productOperationView);
									if (_selectedPossiblePackageProducts[productOperationView] != null && _selectedPossiblePackageProducts[productOperationView].Count > 0)
									{
										foreach (ProductOperationView optionalProductOperationView in _selectedPossiblePackageProducts[productOperationView])
										{
											tmpProductOperationViews.Add(optionalProductOperationView);
										}
									}
								}
							}
						}
						if (_mandatoryProductsList != null && _mandatoryProductsList.Count > 0)
						{
							foreach (ProductOperationView mandatoryProductOperationView in _mandatoryProductsList)
							{
								tmpProductOperationViews.Add(mandatoryProductOperationView);
							}
						}
						if (_additionalProductsControlManager != null)
						{
							if (_selectedPossibleProducts != null && _selectedPossibleProducts.Count > 0)
							{
								foreach (ProductOperationView selectedProductOperationView in _selectedPossibleProducts)
								{
									tmpProductOperationViews.Add(selectedProductOperationView);
								}
							}
						}
						System.Collections.Generic.List<ExtendedProductOperationView> tmpExtendedProductOperationViews = new System.Collections.Generic.List<ExtendedProductOperationView>();
						foreach (ProductOperationView item in tmpProductOperationViews)
						{
							// AttributeViews is left null, so the request carries only the product
							// operations.
							ExtendedProductOperationView extendedProductOperationView = new ExtendedProductOperationView();
							extendedProductOperationView.ProductOperation = item;
							extendedProductOperationView.AttributeViews = null;
							tmpExtendedProductOperationViews.Add(extendedProductOperationView);
						}
						// The wait cursor covers the service call and the display update. It is
						// reset afterwards whether or not validation succeeded.
						this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
						ExtendedProductOperationView[] tmpExtendedProductOperationViewsArray = (tmpExtendedProductOperationViews.Count > 0 ? tmpExtendedProductOperationViews.ToArray() : null);
						ValidationView tmpValidationViewSetUnitPrices = Torvozo.CashDeskServices.ProductOperationServiceManager.MyInstance.SetProductUnitPrices(_context.Login, _context.Shift, _context.Transaction, tmpExtendedProductOperationViewsArray);
						HelperClass.ShowValidationViewMessage(this, tmpValidationViewSetUnitPrices);
						if (tmpValidationViewSetUnitPrices == null || tmpValidationViewSetUnitPrices.Value)
						{
							if (_packageProductsControlManager != null)
							{
								_packageProductsControlManager.UpdateDisplayedDataFromExtendedProductOperations(tmpExtendedProductOperationViewsArray);
							}
							if (_additionalProductsControlManager != null)
							{
								_additionalProductsControlManager.UpdateDisplayedDataFromExtendedProductOperations(tmpExtendedProductOperationViewsArray);
							}
						}
						this.Cursor = System.Windows.Forms.Cursors.Default;
					}
				}
			}
			// The pending flag is cleared on every call, even when nothing was priced. It
			// therefore allows at most one pass without a manager.
			_firstUpdateExtendedProductOperationsNeeded = false;
		}

		/// <summary>
		/// Validates what the user has entered in the current context and shows any resulting
		/// message. It returns true when there is no validation result or the result's Value is
		/// true. The first matching branch decides what is validated: a failed mandatory-products
		/// check, then package products, then additional products, then the current attribute's
		/// value.
		/// </summary>
		private bool ValidAttribute(bool withSkip)
		{
			bool valid = false;
			ValidationView tmpValidationView = null;
			if (_currentAttribute != null)
			{
				// The skip choice is stored on the attribute before anything else, because the
				// AttributeView objects built below send null for skipped values.
				_currentAttribute.ValueSkipped = withSkip;
			}
			if (_mandatoryProductsValidation != null && !_mandatoryProductsValidation.Value)
			{
				tmpValidationView = _mandatoryProductsValidation;
			}
			else if (_currentAttribute == null && _currentControlContext == CurrentControlContext.PackageProducts)
			{
				System.Collections.Generic.List<ProductOperationView> productOperationViewOptional = new System.Collections.Generic.List<ProductOperationView>();
				if (_selectedPossiblePackageProducts != null && _selectedPossiblePackageProducts.Count > 0)
				{
					productOperationViewOptional.AddRange(_selectedPossiblePackageProducts.Keys);
					foreach (System.Collections.Generic.List<ProductOperationView> optionalProductOperationViews in _selectedPossiblePackageProducts.Values)
					{
						if (optionalProductOperationViews != null && optionalProductOperationViews.Count > 0)
						{
							productOperationViewOptional.AddRange(optionalProductOperationViews);
						}
					}
				}
				tmpValidationView = Torvozo.CashDeskServices.ProductAdditionalDataServiceManager.MyInstance.ValidatePackageProducts(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, productOperationViewOptional.ToArray());
			}
			else if (_currentAttribute == null && _currentControlContext == CurrentControlContext.AdditionalProducts && _selectedPossibleProducts != null && _selectedPossibleProducts.Count > 0)
			{
				ProductOperationView[] productOperationViewOptionalArray = new ProductOperationView[_selectedPossibleProducts.Count];
				_selectedPossibleProducts.CopyTo(productOperationViewOptionalArray, 0);
				tmpValidationView = Torvozo.CashDeskServices.ProductAdditionalDataServiceManager.MyInstance.ValidateAdditionalProducts(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, productOperationViewOptionalArray);
			}
			else if (_currentAttribute != null && _currentAttribute.ValueIsValid())
			{
				// With ApplyToAll, the current value is copied into every later cell, in
				// line-by-line order, whose attribute has the same type Id. The copying stops at
				// the first copy that fails ValueIsValid and reports a mandatory-value error.
				if (ApplyToAll && _currentControlContext == CurrentControlContext.Attributes)
				{
					for (int indexLine = _currentLineIndex; _attributesArray != null && indexLine < _attributesArray.GetLength(0); indexLine++)
					{
						int indexColumn = 0;
						if (indexLine == _currentLineIndex)
						{
							indexColumn = _currentColumnIndex + 1;
						}
						while (indexColumn < _attributesArray.GetLength(1))
						{
							if (_attributesArray[indexLine, indexColumn] != null && _attributesArray[indexLine, indexColumn].AttributeTypeView != null && _attributesArray[indexLine, indexColumn].AttributeTypeView.Id == _currentAttribute.AttributeTypeView.Id)
							{
								_attributesArray[indexLine, indexColumn].ValueSkipped = withSkip;
								_attributesArray[indexLine, indexColumn].Value = _currentAttribute.Value;
								if (!_attributesArray[indexLine, indexColumn].ValueIsValid())
								{
									tmpValidationView = new ValidationView(false, this.FindMessage(LocalizationEnum.AttributeErrorMandatoryValue));
									break;
								}
							}
							indexColumn++;
						}
						// A failure ends the line loop as well, so no cells beyond the failing one
						// are changed.
						if (tmpValidationView != null && !tmpValidationView.Value)
						{
							break;
						}
					}
				}
				if (tmpValidationView == null || tmpValidationView.Value)
				{
					int rowIndex = 0;
					if (_productOperation != null && _currentControlContext != CurrentControlContext.TransactionAttribute && _currentControlContext != CurrentControlContext.SaleAttributes)
					{
						// The row index is 1-based and places this attribute among the repeated
						// additional-product rows. For example, AdditionalProductQuantity 2,
						// IndexQuantity 1 and IndexAdditionalProductQuantity 0 give |2| × 1 + 0 +
						// 1 = 3. Transaction and sale attributes, and attributes with no product
						// operation, use 0.
						rowIndex = Math.Abs(_currentAttribute.AdditionalProductQuantity) * _currentAttribute.IndexQuantity + _currentAttribute.IndexAdditionalProductQuantity + 1;
					}
					AttributeView attributeView = new AttributeView(Guid.NewGuid().ToString(), _currentAttribute.AttributeTypeView.StringRepresentation, _currentAttribute.AttributeTypeView.Id, _currentAttribute.Value, rowIndex);
					if (_currentAttribute.ValueSkipped)
					{
						attributeView.Value = null;
					}
					if (_productOperation != null)
					{
						// Which service validates the value depends on the context and on the
						// owning object: the transaction, the product operation, the payment
						// operation or the B2B customer. Sale attributes on a product get no
						// service call here.
						if (_currentControlContext == CurrentControlContext.TransactionAttribute)
						{
							tmpValidationView = Torvozo.CashDeskServices.TransactionAdditionalDataServiceManager.MyInstance.ValidateTransactionAttribute(_context.Login, _context.Shift, _context.Transaction, attributeView);
						}
						else if (_currentControlContext != CurrentControlContext.SaleAttributes)
						{
							tmpValidationView = Torvozo.CashDeskServices.ProductAdditionalDataServiceManager.MyInstance.ValidateProductAttribute(_context.Login, _context.Shift, _context.Transaction, _currentAttribute.ProductOperationView, rowIndex, attributeView);
							if (ApplyToAll && _currentControlContext == CurrentControlContext.Attributes)
							{
								if (tmpValidationView == null || tmpValidationView.Value)
								{
									// The dictionary, keyed by product operation Id, ensures that
									// each other product operation is validated once, even if it
									// owns several matching cells. The current one is added first
									// so that it is skipped.
									System.Collections.Generic.Dictionary<string, ProductOperationView> productOperationViewProcessedCollection = new System.Collections.Generic.Dictionary<string, ProductOperationView>();
									productOperationViewProcessedCollection.Add(_currentAttribute.ProductOperationView.Id, _currentAttribute.ProductOperationView);
									for (int indexLine = _currentLineIndex; _attributesArray != null && indexLine < _attributesArray.GetLength(0); indexLine++)
									{
										// stop stays true to continue to the next line. It becomes
										// false to end the whole scan, either when the scan
										// reaches the cell one line below the current cell in the
										// same column, or when a validation fails. For example,
										// from (0,2) the scan covers (0,3) and onwards, then (1,0)
										// and (1,1), and ends at (1,2).
										bool stop = true;
										int indexColumn = 0;
										if (indexLine == _currentLineIndex)
										{
											indexColumn = _currentColumnIndex + 1;
										}
										while (indexColumn < _attributesArray.GetLength(1))
										{
											if (indexLine == _currentLineIndex + 1 && indexColumn == _currentColumnIndex)
											{
												stop = false;
												break;
											}
											else if (_attributesArray[indexLine, indexColumn] != null && _attributesArray[indexLine, indexColumn].AttributeTypeView != null && !productOperationViewProcessedCollection.ContainsKey(_attributesArray[indexLine, indexColumn].ProductOperationView.Id) && _attributesArray[indexLine, indexColumn].AttributeTypeView.Id == _currentAttribute.AttributeTypeView.Id)
											{
												productOperationViewProcessedCollection.Add(_attributesArray[indexLine, indexColumn].ProductOperationView.Id, _attributesArray[indexLine, indexColumn].ProductOperationView);
												// Each copied cell is validated with its own row
												// index, computed with the same formula as for the
												// current attribute.
												int currentRowIndex = Math.Abs(_attributesArray[indexLine, indexColumn].AdditionalProductQuantity) * _attributesArray[indexLine, indexColumn].IndexQuantity + _attributesArray[indexLine, indexColumn].IndexAdditionalProductQuantity + 1;
												AttributeView currentAttributeView = new AttributeView(Guid.NewGuid().ToString(), _attributesArray[indexLine, indexColumn].AttributeTypeView.StringRepresentation, _attributesArray[indexLine, indexColumn].AttributeTypeView.Id, _attributesArray[indexLine, indexColumn].Value, currentRowIndex);
												if (_attributesArray[indexLine, indexColumn].ValueSkipped)
												{
													currentAttributeView.Value = null;
												}
												tmpValidationView = Torvozo.CashDeskServices.ProductAdditionalDataServiceManager.MyInstance.ValidateProductAttribute(_context.Login, _context.Shift, _context.Transaction, _attributesArray[indexLine, indexColumn].ProductOperationView, currentRowIndex, currentAttributeView);
												if (tmpValidationView != null && !tmpValidationView.Value)
												{
													stop = false;
													break;
												}
											}
											indexColumn++;
										}
										if (!stop)
										{
											break;
										}
									}
								}
							}
						}
					}
					else if (_paymentOperation != null)
					{
						if (_currentControlContext != CurrentControlContext.TransactionAttribute)
						{
							tmpValidationView = Torvozo.CashDeskServices.PaymentAdditionalDataServiceManager.MyInstance.ValidatePaymentAttribute(_context.Login, _context.Shift, _context.Transaction, _currentAttribute.PaymentOperationView, attributeView);
						}
						else
						{
							tmpValidationView = Torvozo.CashDeskServices.TransactionAdditionalDataServiceManager.MyInstance.ValidateTransactionAttribute(_context.Login, _context.Shift, _context.Transaction, attributeView);
						}
					}
					else if (_b2bCustomer != null)
					{
						tmpValidationView = Torvozo.CashDeskServices.B2BCustomerAdditionalDataServiceManager.MyInstance.ValidateB2BCustomerAttribute(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _b2bCustomer, attributeView);
					}
					else if (_attributeTypeViews != null)
					{
						// When only attribute types were supplied, there is no owner to validate
						// against, so a value that passes ValueIsValid is accepted.
						tmpValidationView = null;
					}
				}
			}
			// The message is shown for whichever branch produced the result. A null result means
			// there is nothing to show, and the value is accepted.
			HelperClass.ShowValidationViewMessage(this, tmpValidationView);
			if (tmpValidationView == null || tmpValidationView.Value)
			{
				valid = true;
			}
			return valid;
		}
	}
}
