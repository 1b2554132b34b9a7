/*
 * Commits or navigates the data gathered by the cash-desk additional-data window. GoToBack steps
 * backwards through a fixed order of stages: transaction attributes, main manual cancellations,
 * numeric variation, main medium, package products, additional products, sale attributes,
 * additional cancellations, additional media, then per-item attributes. It tries the nearest
 * earlier stage first and falls back until a setter succeeds. FinishProcess validates the current
 * attribute and, for most modes, wraps its service calls in a TransactionServiceManager
 * persistence session. It then sends transaction attributes, the product or payment operation with
 * its cancellations, media, package and additional products, and finally the per-item attributes.
 * From the point where DialogResult is set, every failing service result leaves through
 * EndFinishProcessError, which ends that session with false.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Helpers;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;

namespace Torvozo.CashDeskApplication
{
	internal partial class AdditionalDataWindowManager : Torvozo.PresentationLayer.AdditionalDataWindowManager
	{
		/// <summary>
		/// Picks the step to show before the current one. Each case calls setters in a fixed order
		/// and stops at the first that returns true. The chain ends at the last valid transaction
		/// attribute, which is the earliest stage. The boolean result only gates the chain and is
		/// not used after the switch.
		/// </summary>
		public override void GoToBack()
		{
			// The wait cursor covers the whole backward step and is reset to the default at the
			// end of the method.
			Cursor = Cursors.WaitCursor;
			// Raised while the setters and UpdateContext below run, and cleared only after
			// UpdateContext returns.
			_goToBackMethodRunning = true;

			if (_currentAttribute != null)
			{
				// The attribute being left is marked as already presented before focus moves away
				// from it.
				_currentAttribute.FirstPresentation = false;
			}

			// Stays false until some setter has made a target current; each later fallback runs
			// only while it is still false.
			bool myResult = false;
			switch (_currentControlContext)
			{
				// The first stage has nothing before it, so only an earlier transaction attribute
				// can be chosen.
				case CurrentControlContext.TransactionAttribute:
					myResult = SetPreviousValidTransactionAttributeToCurrent();
					break;
				// For example, on the first main cancellation the previous-cancellation setter
				// returns false, so control falls back to the last valid transaction attribute.
				case CurrentControlContext.MainManualCancellation:
					myResult = SetPreviousValidMainManualCancellationToCurrent();
					if (!myResult)
					{
						myResult = SetLastValidTransactionAttributeToCurrent();
					}
					break;
				// The variable numeric step is a single control, so going back starts at the last
				// entry of the cancellation stage rather than at a previous entry of its own.
				case CurrentControlContext.VariableNumeric:
					myResult = SetLastValidMainManualCancellationToCurrent();
					if (!myResult)
					{
						myResult = SetLastValidTransactionAttributeToCurrent();
					}
					break;
				// From the main medium, the numeric variation control is tried first, then the two
				// earlier list stages.
				case CurrentControlContext.MainMedium:
					myResult = SetControlNumericVariationToCurrent();
					if (!myResult)
					{
						myResult = SetLastValidMainManualCancellationToCurrent();
					}
					if (!myResult)
					{
						myResult = SetLastValidTransactionAttributeToCurrent();
					}
					break;
				// Package products fall back through main medium, numeric variation, cancellations
				// and transaction attributes in that order.
				case CurrentControlContext.PackageProducts:
					myResult = SetControlMainMediumToCurrent();
					if (!myResult)
					{
						myResult = SetControlNumericVariationToCurrent();
					}
					if (!myResult)
					{
						myResult = SetLastValidMainManualCancellationToCurrent();
					}
					if (!myResult)
					{
						myResult = SetLastValidTransactionAttributeToCurrent();
					}
					break;
				// Additional products try the package products control first and then repeat the
				// package-products chain.
				case CurrentControlContext.AdditionalProducts:
					myResult = SetControlPackageProductToCurrent();
					if (!myResult)
					{
						myResult = SetControlMainMediumToCurrent();
					}
					if (!myResult)
					{
						myResult = SetControlNumericVariationToCurrent();
					}
					if (!myResult)
					{
						myResult = SetLastValidMainManualCancellationToCurrent();
					}
					if (!myResult)
					{
						myResult = SetLastValidTransactionAttributeToCurrent();
					}
					break;
				// Within the sale attribute stage an earlier sale attribute wins; only on the
				// first one does the chain move to the single-control stages.
				case CurrentControlContext.SaleAttributes:
					myResult = SetPreviousValidSaleAttributeToCurrent();
					if (!myResult)
					{
						myResult = SetControlAdditionalProductToCurrent();
					}
					if (!myResult)
					{
						myResult = SetControlPackageProductToCurrent();
					}
					if (!myResult)
					{
						myResult = SetControlMainMediumToCurrent();
					}
					if (!myResult)
					{
						myResult = SetControlNumericVariationToCurrent();
					}
					if (!myResult)
					{
						myResult = SetLastValidMainManualCancellationToCurrent();
					}
					if (!myResult)
					{
						myResult = SetLastValidTransactionAttributeToCurrent();
					}
					break;
				// Leaving the first additional cancellation lands on the last sale attribute,
				// because "last" setters enter an earlier list stage at its end.
				case CurrentControlContext.AdditionalManualCancellation:
					myResult = SetPreviousValidAdditionalManualCancellationToCurrent();
					if (!myResult)
					{
						myResult = SetLastValidSaleAttributeToCurrent();
					}
					if (!myResult)
					{
						myResult = SetControlAdditionalProductToCurrent();
					}
					if (!myResult)
					{
						myResult = SetControlPackageProductToCurrent();
					}
					if (!myResult)
					{
						myResult = SetControlMainMediumToCurrent();
					}
					if (!myResult)
					{
						myResult = SetControlNumericVariationToCurrent();
					}
					if (!myResult)
					{
						myResult = SetLastValidMainManualCancellationToCurrent();
					}
					if (!myResult)
					{
						myResult = SetLastValidTransactionAttributeToCurrent();
					}
					break;
				// Same pattern one stage later: previous medium, then the last additional
				// cancellation, then everything before it.
				case CurrentControlContext.AdditionalMedium:
					myResult = SetPreviousValidAdditionalMediumToCurrent();
					if (!myResult)
					{
						myResult = SetLastValidAdditionalManualCancellationToCurrent();
					}
					if (!myResult)
					{
						myResult = SetLastValidSaleAttributeToCurrent();
					}
					if (!myResult)
					{
						myResult = SetControlAdditionalProductToCurrent();
					}
					if (!myResult)
					{
						myResult = SetControlPackageProductToCurrent();
					}
					if (!myResult)
					{
						myResult = SetControlMainMediumToCurrent();
					}
					if (!myResult)
					{
						myResult = SetControlNumericVariationToCurrent();
					}
					if (!myResult)
					{
						myResult = SetLastValidMainManualCancellationToCurrent();
					}
					if (!myResult)
					{
						myResult = SetLastValidTransactionAttributeToCurrent();
					}
					break;
				// Only a previous per-item attribute is tried when no product operation, product
				// array or payment operation is set. In that case there is no earlier stage to
				// fall back to.
				case CurrentControlContext.Attributes:
					myResult = SetPreviousValidAttributeToCurrent();
					if (_productOperation != null || _productOperationArray != null || _paymentOperation != null)
					{
						if (!myResult)
						{
							myResult = SetLastValidAdditionalMediumToCurrent();
						}
						if (!myResult)
						{
							myResult = SetLastValidAdditionalManualCancellationToCurrent();
						}
						if (!myResult)
						{
							myResult = SetLastValidSaleAttributeToCurrent();
						}
						if (!myResult)
						{
							myResult = SetControlAdditionalProductToCurrent();
						}
						if (!myResult)
						{
							myResult = SetControlPackageProductToCurrent();
						}
						if (!myResult)
						{
							myResult = SetControlMainMediumToCurrent();
						}
						if (!myResult)
						{
							myResult = SetControlNumericVariationToCurrent();
						}
						if (!myResult)
						{
							myResult = SetLastValidMainManualCancellationToCurrent();
						}
						if (!myResult)
						{
							myResult = SetLastValidTransactionAttributeToCurrent();
						}
					}
					break;
			}

			// Read after the switch, so this is the attribute the setters made current,
			// invalidated in the newly chosen context.
			if (_currentAttribute != null)
			{
				this.InvalidateAttribute(_currentControlContext, _currentAttribute);
			}

			// Runs after the new context and attribute have been chosen, so it reflects the
			// destination step.
			UpdateContext();
			_goToBackMethodRunning = false;
			Cursor = Cursors.Default;
		}

		/// <summary>
		/// Returns true only when the data was committed and EndProcessOnClosing ran. It returns
		/// false when validation fails, when the process moves on to another sale attribute, or
		/// when any service call fails. The withSkip flag is passed to ValidAttribute and, on the
		/// sale-attribute path, to GoToNext.
		/// </summary>
		public override bool FinishProcess(bool withSkip)
		{
			// Collects every mandatory, package, package-content and additional product added
			// below, so tickets can be issued for them after persistence succeeds.
			var packageProducts = new List<ProductOperationView>();
			// In extended adding mode, products are queued here as keys with a null attribute
			// list. Attributes are attached later and everything is sent in one
			// AddProductOperations call.
			var extendedList = new Dictionary<ProductOperationView, List<AttributeView>>();

			// An invalid current attribute ends the call with false before any service is
			// contacted.
			if (ValidAttribute(withSkip))
			{
				// A sale attribute is stored at once, before DialogResult is set or persistence
				// begins. For that reason its failure returns plain false instead of going through
				// EndFinishProcessError.
				if (_productOperation != null && _currentControlContext == CurrentControlContext.SaleAttributes)
				{
					// Each AttributeView gets a fresh GUID string as its identifier, the attribute
					// type's representation and id, the entered value, and index 0.
					var attribute = new AttributeView(Guid.NewGuid().ToString(), _currentAttribute.AttributeTypeView.StringRepresentation, _currentAttribute.AttributeTypeView.Id, _currentAttribute.Value, 0);
					// A skipped attribute is sent with a null value rather than whatever the
					// control held.
					if (_currentAttribute.ValueSkipped)
					{
						attribute.Value = null;
					}

					var productOperations = GetProductOperations();
					ValidationView validationView = ProductAdditionalDataServiceManager.MyInstance.SetSaleAttribute(_context.Login, _context.Shift, _context.Transaction, productOperations, attribute);
					HelperClass.ShowValidationViewMessage(this, validationView);
					if (validationView != null && !validationView.Value)
					{
						return false;
					}

					// The attributes array is rebuilt once the sale attribute is stored. If a
					// valid attribute now exists, the window advances to it instead of finishing,
					// and returns false with DialogResult still untouched.
					InitializeAttributesArray();
					if (ExistValidAttribute())
					{
						GoToNext(withSkip);
						return false;
					}
				}

				Cursor = Cursors.WaitCursor;
				// Set before any persisting call, so it remains OK even when a later step fails
				// and the method returns false.
				DialogResult = DialogResult.OK;

				ValidationView validationViewMaster = null;
				// The same condition guards EndPersistence here and in EndFinishProcessError. A
				// session opened here is therefore always closed on both the success and the
				// failure paths.
				if (_productOperationArray == null && _attributeTypeViews == null)
				{
					validationViewMaster = TransactionServiceManager.MyInstance.BeginPersistence(_context.Login, _context.Shift, _context.Transaction);
					HelperClass.ShowValidationViewMessage(this, validationViewMaster);
					if (validationViewMaster != null && !validationViewMaster.Value)
					{
						return EndFinishProcessError(validationViewMaster);
					}
				}

				// Transaction attributes gathered in this window are sent only when a product or a
				// payment operation is being completed.
				if (_productOperation != null || _paymentOperation != null)
				{
					if (_transactionArray != null)
					{
						for (int i = 0; i < _transactionArray.GetLength(0); i++)
						{
							if (_transactionArray[i] != null)
							{
								var transactionAttribute = _transactionArray[i];
								if (transactionAttribute.AttributeTypeView != null)
								{
									var attribute = new AttributeView(Guid.NewGuid().ToString(), transactionAttribute.AttributeTypeView.StringRepresentation, transactionAttribute.AttributeTypeView.Id, transactionAttribute.Value, 0);
									if (transactionAttribute.ValueSkipped)
									{
										attribute.Value = null;
									}

									ValidationView validationView = TransactionAdditionalDataServiceManager.MyInstance.AddTransactionAttribute(_context.Login, _context.Shift, _context.Transaction, attribute);
									HelperClass.ShowValidationViewMessage(this, validationView);
									if (validationView != null && !validationView.Value)
									{
										return EndFinishProcessError(validationView);
									}
								}
							}
						}
					}
				}

				// Product path order: price variation, the main product, main cancellations, main
				// medium, the product lists, then mandatory, package and additional products, and
				// finally additional cancellations.
				if (_productOperation != null)
				{
					// When finishing on the numeric variation step, the unit price is stored
					// first, then the variation attribute. The amount is then recomputed locally,
					// e.g. quantity 3 at 2.50 gives 7.50.
					if (_currentControlContext == CurrentControlContext.VariableNumeric)
					{
						ValidationView validationView = ProductOperationServiceManager.MyInstance.SetProductUnitPrice(_context.Login, _context.Shift, _context.Transaction, _productOperation);
						HelperClass.ShowValidationViewMessage(this, validationView);
						if (validationView != null && !validationView.Value)
						{
							return EndFinishProcessError(validationView);
						}

						var attribute = new AttributeView(Guid.NewGuid().ToString(), _currentAttribute.AttributeTypeView.StringRepresentation, _currentAttribute.AttributeTypeView.Id, _currentAttribute.Value, 0);
						if (_currentAttribute.ValueSkipped)
						{
							attribute.Value = null;
						}

						validationView = ProductAdditionalDataServiceManager.MyInstance.SetProductUnitPriceVariation(_context.Login, _context.Shift, _context.Transaction, _productOperation, attribute);
						HelperClass.ShowValidationViewMessage(this, validationView);
						if (validationView != null && !validationView.Value)
						{
							return EndFinishProcessError(validationView);
						}

						_productOperation.Amount = _productOperation.Quantity * _productOperation.UnitPrice;
					}

					// In extended mode the main product is only queued here; it reaches the
					// service in the batch call near the end.
					if (_useExtendedProductOperationAdding)
					{
						extendedList[_productOperation] = null;
					}
					else
					{
						ValidationView validationView = TransactionServiceManager.MyInstance.AddProductOperation(_context.Login, _context.Shift, _context.Transaction, _productOperation);
						HelperClass.ShowValidationViewMessage(this, validationView);
						if (validationView != null && !validationView.Value)
						{
							return EndFinishProcessError(validationView);
						}
					}

					// Each main cancellation attribute is attached to the product operation stored
					// on that entry, not necessarily to _productOperation.
					if (_mainManualCancellationArray != null)
					{
						for (int i = 0; i < _mainManualCancellationArray.GetLength(0); i++)
						{
							if (_mainManualCancellationArray[i] != null)
							{
								var manualCancellationAttribute = _mainManualCancellationArray[i];
								if (manualCancellationAttribute.AttributeTypeView != null)
								{
									var attribute = new AttributeView(Guid.NewGuid().ToString(), manualCancellationAttribute.AttributeTypeView.StringRepresentation, manualCancellationAttribute.AttributeTypeView.Id, manualCancellationAttribute.Value, 0);
									if (manualCancellationAttribute.ValueSkipped)
									{
										attribute.Value = null;
									}

									ValidationView validationView = ProductAdditionalDataServiceManager.MyInstance.AddProductOperationTypeAttribute(_context.Login, _context.Shift, _context.Transaction, manualCancellationAttribute.ProductOperationView, attribute);
									HelperClass.ShowValidationViewMessage(this, validationView);
									if (validationView != null && !validationView.Value)
									{
										return EndFinishProcessError(validationView);
									}
								}
							}
						}
					}

					// The main medium is sent only when it carries an attribute type; otherwise no
					// medium call is made.
					if (_mainMedium != null && _mainMedium.AttributeTypeView != null)
					{
						var attribute = new AttributeView(Guid.NewGuid().ToString(), _mainMedium.AttributeTypeView.StringRepresentation, _mainMedium.AttributeTypeView.Id, _mainMedium.Value, 0);
						if (_mainMedium.ValueSkipped)
						{
							attribute.Value = null;
						}

						ValidationView validationView = ProductAdditionalDataServiceManager.MyInstance.SetProductMedium(_context.Login, _context.Shift, _context.Transaction, _mainMedium.ProductOperationView, attribute);
						HelperClass.ShowValidationViewMessage(this, validationView);
						if (validationView != null && !validationView.Value)
						{
							return EndFinishProcessError(validationView);
						}
					}

					// The package and additional product lists are refreshed before the mandatory
					// and selected collections below are read.
					UpdateControlPackageProductsLists(false);
					UpdateControlAdditionalProductsLists(false);

					// These products are always added directly, even in extended mode. They are
					// neither scaled nor added to packageProducts, so no tickets are started for
					// them here.
					if (_mainMediumMandatory != null && _mainMediumMandatory.Count > 0)
					{
						foreach (var productOperation in _mainMediumMandatory)
						{
							ValidationView validationView = TransactionServiceManager.MyInstance.AddProductOperation(_context.Login, _context.Shift, _context.Transaction, productOperation);
							HelperClass.ShowValidationViewMessage(this, validationView);
							if (validationView != null && !validationView.Value)
							{
								return EndFinishProcessError(validationView);
							}
						}
					}

					// For example, quantity 2 with QuantityPerMainProduct 3 becomes 6, and at 1.20
					// each the amount becomes 7.20.
					if (_mandatoryProductsList != null && _mandatoryProductsList.Count > 0)
					{
						foreach (var productOperation in _mandatoryProductsList)
						{
							// As with the package and optional products, the quantity is scaled
							// and the amount recomputed from it.
							productOperation.Quantity *= productOperation.QuantityPerMainProduct;
							productOperation.Amount = productOperation.Quantity * productOperation.UnitPrice;

							if (_useExtendedProductOperationAdding)
							{
								extendedList[productOperation] = null;
							}
							else
							{
								ValidationView validationView = TransactionServiceManager.MyInstance.AddProductOperation(_context.Login, _context.Shift, _context.Transaction, productOperation);
								HelperClass.ShowValidationViewMessage(this, validationView);
								if (validationView != null && !validationView.Value)
								{
									return EndFinishProcessError(validationView);
								}
							}

							// The medium is saved with true right after the product call; in
							// extended mode this happens before the product itself is sent in the
							// batch.
							ValidationView validationViewMedium = SaveAdditionalMedium(productOperation, true);
							HelperClass.ShowValidationViewMessage(this, validationViewMedium);
							if (validationViewMedium != null && !validationViewMedium.Value)
							{
								return EndFinishProcessError(validationViewMedium);
							}

							packageProducts.Add(productOperation);
						}
					}

					// Keys of the selected package dictionary are package products; each value
					// lists that package's content products.
					if (_packageProductsControlManager != null)
					{
						if (_selectedPossiblePackageProducts != null && _selectedPossiblePackageProducts.Count > 0)
						{
							foreach (var productOperationKey in _selectedPossiblePackageProducts.Keys)
							{
								// The package quantity is scaled first, because the content
								// quantities below multiply by this already-scaled value.
								productOperationKey.Quantity = productOperationKey.Quantity * productOperationKey.QuantityPerMainProduct;
								productOperationKey.UnitPrice = productOperationKey.UnitPrice;
								productOperationKey.Amount = productOperationKey.Quantity * productOperationKey.UnitPrice;

								if (_useExtendedProductOperationAdding)
								{
									extendedList[productOperationKey] = null;
								}
								else
								{
									ValidationView validationView = TransactionServiceManager.MyInstance.AddProductOperation(_context.Login, _context.Shift, _context.Transaction, productOperationKey);
									HelperClass.ShowValidationViewMessage(this, validationView);
									if (validationView != null && !validationView.Value)
									{
										return EndFinishProcessError(validationView);
									}
								}

								ValidationView validationViewMedium = SaveAdditionalMedium(productOperationKey, true);
								HelperClass.ShowValidationViewMessage(this, validationViewMedium);
								if (validationViewMedium != null && !validationViewMedium.Value)
								{
									return EndFinishProcessError(validationViewMedium);
								}

								packageProducts.Add(productOperationKey);

								if (_selectedPossiblePackageProducts[productOperationKey] != null && _selectedPossiblePackageProducts[productOperationKey].Count > 0)
								{
									foreach (var productOperation in _selectedPossiblePackageProducts[productOperationKey])
									{
										// Content quantity is the scaled package quantity times
										// its own quantity times its per-main factor, e.g. 2 × 1 ×
										// 4 = 8.
										productOperation.Quantity = productOperationKey.Quantity * productOperation.Quantity * productOperation.QuantityPerMainProduct;
										productOperation.UnitPrice = productOperation.UnitPrice;
										productOperation.Amount = productOperation.Quantity * productOperation.UnitPrice;

										if (_useExtendedProductOperationAdding)
										{
											extendedList[productOperation] = null;
										}
										else
										{
											ValidationView validationView = TransactionServiceManager.MyInstance.AddProductOperation(_context.Login, _context.Shift, _context.Transaction, productOperation);
											HelperClass.ShowValidationViewMessage(this, validationView);
											if (validationView != null && !validationView.Value)
											{
												return EndFinishProcessError(validationView);
											}
										}

										validationViewMedium = SaveAdditionalMedium(productOperation, true);
										HelperClass.ShowValidationViewMessage(this, validationViewMedium);
										if (validationViewMedium != null && !validationViewMedium.Value)
										{
											return EndFinishProcessError(validationViewMedium);
										}

										packageProducts.Add(productOperation);
									}
								}
							}
						}
					}

					// Individually selected additional products get the same scaling, adding,
					// medium saving and ticket collection as the package products.
					if (_additionalProductsControlManager != null)
					{
						if (_selectedPossibleProducts != null && _selectedPossibleProducts.Count > 0)
						{
							foreach (var productOperation in _selectedPossibleProducts)
							{
								productOperation.Quantity = productOperation.Quantity * productOperation.QuantityPerMainProduct;
								productOperation.UnitPrice = productOperation.UnitPrice;
								productOperation.Amount = productOperation.Quantity * productOperation.UnitPrice;

								if (_useExtendedProductOperationAdding)
								{
									extendedList[productOperation] = null;
								}
								else
								{
									ValidationView validationView = TransactionServiceManager.MyInstance.AddProductOperation(_context.Login, _context.Shift, _context.Transaction, productOperation);
									HelperClass.ShowValidationViewMessage(this, validationView);
									if (validationView != null && !validationView.Value)
									{
										return EndFinishProcessError(validationView);
									}
								}

								ValidationView validationViewMedium = SaveAdditionalMedium(productOperation, true);
								HelperClass.ShowValidationViewMessage(this, validationViewMedium);
								if (validationViewMedium != null && !validationViewMedium.Value)
								{
									return EndFinishProcessError(validationViewMedium);
								}

								packageProducts.Add(productOperation);
							}
						}
					}

					// Additional cancellation attributes are sent after all products have been
					// added or queued, each against the product operation stored on its entry.
					if (_additionalManualCancellationArray != null)
					{
						for (int i = 0; i < _additionalManualCancellationArray.GetLength(0); i++)
						{
							if (_additionalManualCancellationArray[i] != null)
							{
								var manualCancellationAttribute = _additionalManualCancellationArray[i];
								if (manualCancellationAttribute.AttributeTypeView != null)
								{
									var attribute = new AttributeView(Guid.NewGuid().ToString(), manualCancellationAttribute.AttributeTypeView.StringRepresentation, manualCancellationAttribute.AttributeTypeView.Id, manualCancellationAttribute.Value, 0);
									if (manualCancellationAttribute.ValueSkipped)
									{
										attribute.Value = null;
									}

									ValidationView validationView = ProductAdditionalDataServiceManager.MyInstance.AddProductOperationTypeAttribute(_context.Login, _context.Shift, _context.Transaction, manualCancellationAttribute.ProductOperationView, attribute);
									HelperClass.ShowValidationViewMessage(this, validationView);
									if (validationView != null && !validationView.Value)
									{
										return EndFinishProcessError(validationView);
									}
								}
							}
						}
					}
				}
				else if (_paymentOperation != null)
				{
					// The payment is reset to its initial amounts before rounding is applied
					// again. The old main-currency total passed in is the initial amount plus the
					// initial difference, e.g. 10.00 + 0.03 = 10.03.
					if (_currentControlContext == CurrentControlContext.VariableNumeric)
					{
						decimal oldAmountInMainCurrency = _initialPaymentAmountInMainCurrency + _initialPaymentDifferenceInMainCurrency;
						_paymentOperation.Amount = _initialPaymentAmount;
						_paymentOperation.AmountInMainCurrency = _initialPaymentAmountInMainCurrency;
						_paymentOperation.AmountDifferenceInMainCurrency = _initialPaymentDifferenceInMainCurrency;
						ValidationView validationView = PaymentOperationServiceManager.MyInstance.ApplyPaymentOperationRoundingRules(_context.Login, _context.Shift, _context.Transaction, _paymentOperation, oldAmountInMainCurrency);
						HelperClass.ShowValidationViewMessage(this, validationView);
						if (validationView != null && !validationView.Value)
						{
							return EndFinishProcessError(validationView);
						}

						var attribute = new AttributeView(Guid.NewGuid().ToString(), _currentAttribute.AttributeTypeView.StringRepresentation, _currentAttribute.AttributeTypeView.Id, _currentAttribute.Value, 0);
						if (_currentAttribute.ValueSkipped)
						{
							attribute.Value = null;
						}

						validationView = PaymentAdditionalDataServiceManager.MyInstance.SetPaymentAmountVariation(_context.Login, _context.Shift, _context.Transaction, _paymentOperation, attribute);
						HelperClass.ShowValidationViewMessage(this, validationView);
						if (validationView != null && !validationView.Value)
						{
							return EndFinishProcessError(validationView);
						}
					}

					// The payment operation is added after any variation, so it carries the
					// rounded amounts.
					ValidationView validationView2 = TransactionServiceManager.MyInstance.AddPaymentOperation(_context.Login, _context.Shift, _context.Transaction, _paymentOperation);
					HelperClass.ShowValidationViewMessage(this, validationView2);
					if (validationView2 != null && !validationView2.Value)
					{
						return EndFinishProcessError(validationView2);
					}
				}
				else if (_productOperationArray != null)
				{
					// For a product array no session was opened; only each item's additional
					// medium is saved, with false as the second argument.
					if (_productOperationArray.Length > 0)
					{
						foreach (var productOperation in _productOperationArray)
						{
							ValidationView validationView = SaveAdditionalMedium(productOperation, false);
							HelperClass.ShowValidationViewMessage(this, validationView);
							if (validationView != null && !validationView.Value)
							{
								return EndFinishProcessError(validationView);
							}
						}
					}
				}
				else if (_attributeTypeViews != null)
				{
					// For bare attribute types nothing is sent; the results are gathered into a
					// fresh list that replaces any earlier one.
					_attributeViewResult = new BindingList<AttributeView>();
				}

				// Every non-null cell of the two-dimensional attributes array is routed to one
				// target. The branches are checked in this order: product or product array,
				// payment, B2B customer, attribute types, transaction modification.
				if (_attributesArray != null)
				{
					for (int i = 0; i < _attributesArray.GetLength(0); i++)
					{
						for (int j = 0; j < _attributesArray.GetLength(1); j++)
						{
							if (_attributesArray[i, j] != null)
							{
								Attribute attributeAux = _attributesArray[i, j];
								// The index is one-based. For example, AdditionalProductQuantity
								// -2 gives 2, and with IndexQuantity 1 and
								// IndexAdditionalProductQuantity 0 the index is 2 × 1 + 0 + 1 = 3.
								int index = Math.Abs(attributeAux.AdditionalProductQuantity) * attributeAux.IndexQuantity + attributeAux.IndexAdditionalProductQuantity + 1;
								if (attributeAux.AttributeTypeView != null)
								{
									var attribute = new AttributeView(Guid.NewGuid().ToString(), attributeAux.AttributeTypeView.StringRepresentation, attributeAux.AttributeTypeView.Id, attributeAux.Value, index);
									if (attributeAux.ValueSkipped)
									{
										attribute.Value = null;
									}

									ValidationView validationView = null;
									if (_productOperation != null || _productOperationArray != null)
									{
										// In extended mode an attribute is attached only when its
										// product is a queued key in extendedList; on this path no
										// service call is made for it.
										if (_productOperation != null && _useExtendedProductOperationAdding)
										{
											if (attributeAux.ProductOperationView != null && extendedList.ContainsKey(attributeAux.ProductOperationView))
											{
												// The first attribute for a queued product replaces
												// the null placeholder with a new list.
												if (extendedList[attributeAux.ProductOperationView] == null)
												{
													extendedList[attributeAux.ProductOperationView] = new List<AttributeView>();
												}

												extendedList[attributeAux.ProductOperationView].Add(attribute);
											}
										}
										else
										{
											validationView = ProductAdditionalDataServiceManager.MyInstance.AddProductAttribute(_context.Login, _context.Shift, _context.Transaction, attributeAux.ProductOperationView, index, attribute);
										}
									}
									else if (_paymentOperation != null)
									{
										validationView = PaymentAdditionalDataServiceManager.MyInstance.AddPaymentAttribute(_context.Login, _context.Shift, _context.Transaction, attributeAux.PaymentOperationView, attribute);
									}
									else if (_b2bCustomer != null)
									{
										// B2B customer attributes are stored against the product
										// operation held by the context, not one from this window.
										validationView = B2BCustomerAdditionalDataServiceManager.MyInstance.AddB2BCustomerAttribute(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, attributeAux.B2BCustomerView, attribute);
									}
									else if (_attributeTypeViews != null)
									{
										_attributeViewResult.Add(attribute);
									}
									else if (_transactionAttributesModification)
									{
										// If no branch matches, validationView stays null, and the
										// null check below treats that as success.
										validationView = TransactionAdditionalDataServiceManager.MyInstance.AddTransactionAttribute(_context.Login, _context.Shift, _context.Transaction, attribute);
									}

									HelperClass.ShowValidationViewMessage(this, validationView);
									if (validationView != null && !validationView.Value)
									{
										return EndFinishProcessError(validationView);
									}
								}
							}
						}
					}
				}

				// Each queued product becomes an extended view whose attribute array is null when
				// it has none; an empty queue sends null instead of an empty array.
				if (_productOperation != null && _useExtendedProductOperationAdding)
				{
					var productOperationList = new List<ExtendedProductOperationView>();
					foreach(var productOperation in extendedList.Keys)
					{
						var extendedProductOperation = new ExtendedProductOperationView();
						extendedProductOperation.ProductOperation = productOperation;
						extendedProductOperation.AttributeViews = (extendedList[productOperation] != null && extendedList[productOperation].Count > 0) ? extendedList[productOperation].ToArray() : null;
						productOperationList.Add(extendedProductOperation);
					}

					ExtendedProductOperationView[] productOperations = (productOperationList.Count > 0) ? productOperationList.ToArray() : null;
					ValidationView validationResult = TransactionServiceManager.MyInstance.AddProductOperations(_context.Login, _context.Shift, _context.Transaction, productOperations);
					HelperClass.ShowValidationViewMessage(this, validationResult);
					if (validationResult != null && !validationResult.Value)
					{
						return EndFinishProcessError(validationResult);
					}
				}

				// The cursor is restored before the session is closed and tickets are started.
				Cursor = Cursors.Default;

				// Finish persistence
				if (_productOperationArray == null && _attributeTypeViews == null)
				{
					// validationViewMaster still holds the BeginPersistence result here, so the
					// session is closed as successful unless that result reported failure. It is
					// then replaced by the end result.
					validationViewMaster = TransactionServiceManager.MyInstance.EndPersistence(validationViewMaster == null || validationViewMaster.Value);
					HelperClass.ShowValidationViewMessage(this, validationViewMaster);
					if (validationViewMaster == null || validationViewMaster.Value)
					{
						if (_productOperation != null)
						{
							// Tickets are started only after a successful end of persistence:
							// first for the main product, then for each collected package product,
							// when issuing is forced or configured to be automatic.
							if (this.ForceIssuing || IssuingManager.IsAutomaticEndOfOperation(_context))
							{
								IssuingManager.StartTicketsIssuing(_context, _productOperation);

								if (packageProducts != null && packageProducts.Count > 0)
								{
									foreach (var productOperation in packageProducts)
									{
										IssuingManager.StartTicketsIssuing(_context, productOperation);
									}
								}
							}
						}
					}
				}

				// Without a persistence session validationViewMaster stays null, so array and
				// attribute-type runs always end here with true.
				if (validationViewMaster == null || validationViewMaster.Value)
				{
					EndProcessOnClosing();
					return true;
				}

				return false;
			}

			return false;
		}

		/// <summary>
		/// Common failure exit. It restores the cursor and closes any open session as failed under
		/// the same condition used to open it. It still calls EndProcessOnClosing and returns
		/// false, so callers can return its result directly. The caller has already shown the
		/// original failure message.
		/// </summary>
		bool EndFinishProcessError(ValidationView validationView)
		{
			Cursor = Cursors.Default;

			if (_productOperationArray == null && _attributeTypeViews == null)
			{
				validationView = TransactionServiceManager.MyInstance.EndPersistence(false);
				HelperClass.ShowValidationViewMessage(this, validationView);
			}

			EndProcessOnClosing();
			return false;
		}
	}
}
