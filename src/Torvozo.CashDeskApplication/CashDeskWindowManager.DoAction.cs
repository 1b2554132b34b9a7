/*
 * Dispatches one action-pad command for the cash desk window. Depending on the action it shows a
 * list or pad, opens an object, report or configuration window, selects customers and catalog
 * objects, switches the date, time, deposit, ticket-medium and frontal-feeding modes, or starts
 * payment, issuing, invoices and receipts. Branches read and write the window's shared fields: the
 * current context, the selected customers, the mode fields and the last transaction. Most branches
 * call ClearTransaction before changing them. After the switch, UpdateActionPad refreshes the pad
 * unless the branch cleared updateActionPad, and selecting a customer from the quick-entry window
 * re-enters DoAction with a built select action.
 */
using System;
using System.Reflection;
using System.Collections.Generic;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.Services;
using Torvozo.Helpers;
using Torvozo.Application;
using TorvoZo.Resources;
using Torvozo.CashDeskServices;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CRMApplication;
using Torvozo.PresentationLayer;
using LoginView = Torvozo.CashDeskServices.LoginView;

namespace Torvozo.CashDeskApplication
{
	internal partial class CashDeskWindowManager : Torvozo.CashDeskPresentationLayer.CashDeskWindowManager
	{
		#region Actions

		/// <summary>
		/// Runs one action-pad action; returns false when actionInfo is null or the action is
		/// handled elsewhere (Enter, Delete, DeleteLevel, key press, Clear), true once
		/// a handled action has run. buttonUsesBlocked lets a second press of a toggle move it into
		/// its "and blocked" state.
		/// </summary>
		private bool DoAction(ActionInfoView actionInfo, bool buttonUsesBlocked)
		{
			// Returns before the cursor is changed or tracing starts, so a null action leaves
			// nothing to restore.
			if (actionInfo == null) return false;

			// The previous cursor is kept so the finally block can put it back whatever branch
			// runs or throws, including the branches that switch to the default cursor around a
			// secondary window.
			Cursor oldCursor = this.Cursor;
			this.Cursor = Cursors.WaitCursor;

			// The entry trace records the action and the flag, for example ToggleDeposit with a
			// second press gives "ToggleDeposit;usesBlocked=True".
			if (TraceHelper.UseMethodCallTracking)
				TraceHelper.TraceMethodEntered(MethodInfo.GetCurrentMethod(), string.Format("{0};usesBlocked={1}", actionInfo.Action, buttonUsesBlocked));

			// The try also covers the early return below, so the cursor is restored and the exit
			// trace written even for actions passed back to the caller.
			try
			{
				// Any action other than a key press (which types the quantity) ends a running
				// quantity concatenation, so the flag is reset before the early return below.
				if (actionInfo.Action != ActionPadActionEnum.EmulateKeyPress) _withQuantityConcat = false;

				if (actionInfo.Action == ActionPadActionEnum.Enter ||
					actionInfo.Action == ActionPadActionEnum.Delete ||
					actionInfo.Action == ActionPadActionEnum.DeleteLevel ||
					actionInfo.Action == ActionPadActionEnum.EmulateKeyPress ||
					actionInfo.Action == ActionPadActionEnum.Clear)
					return false;

				// Null when there is no context or no login; it is used only by the two
				// StopOrderCapture calls below.
				Torvozo.Services.LoginView servicesLogin = _currentContext != null && _currentContext.Login != null ? _currentContext.Login.GetServicesLogin() : null;
				ValidationView validationView = null;

				// Starts as true; branches that open their own windows, select objects, or leave a
				// toggle unchanged set it to false so the pad is not refreshed after the switch.
				bool updateActionPad = true;

				switch (actionInfo.Action)
				{
					// Class-key, event and price-category actions only open a list to pick from;
					// no ClearTransaction call comes first.
					case ActionPadActionEnum.SelectObjectClassKey:
					case ActionPadActionEnum.ActionPadClassKey:
					case ActionPadActionEnum.ActionBarClassKey:
					case ActionPadActionEnum.ActionMenuClassKey:
					case ActionPadActionEnum.CashDeskPadClassKey:
					case ActionPadActionEnum.Event:
					case ActionPadActionEnum.DataCarrierClassKey:
					case ActionPadActionEnum.ProductClassKey:
					case ActionPadActionEnum.ProductOperationKey:
					case ActionPadActionEnum.ProductMaskKey:
					case ActionPadActionEnum.PriceCategoryClassKey:
						ShowList(actionInfo);
						break;

					// Pad-switching actions call ClearTransaction before another pad is shown.
					case ActionPadActionEnum.ActionPad:
					case ActionPadActionEnum.ActionMenu:
					case ActionPadActionEnum.ActionBar:
					case ActionPadActionEnum.Product:
					case ActionPadActionEnum.ProductOperation:
					case ActionPadActionEnum.ProductMask:
					case ActionPadActionEnum.ShowEventPad:
					case ActionPadActionEnum.ShowDataCarrierPad:
					case ActionPadActionEnum.ShowPriceCategoryPad:
					case ActionPadActionEnum.ShowSelectObjectPad:
					case ActionPadActionEnum.ShowCashDeskPads:
						ClearTransaction();
						ShowActionPad(actionInfo);
						break;

					case ActionPadActionEnum.New_B2BCustomer:
					case ActionPadActionEnum.ShowB2BCustomersPad:
					case ActionPadActionEnum.ShowB2BCustomerList:
						validationView = B2BCustomerServiceManager.MyInstance.GetB2BCustomerRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, B2BCustomerFunctionEnum.ApplyToTransaction);
						// The action runs when the login has the ApplyToTransaction right, when no
						// B2B customer is selected, or when the button has reference ids that do
						// not contain the selected customer's id. Example: with customer "B"
						// selected, no right and ReferenceIds {"A"} the action runs. With
						// ReferenceIds {"B"}, or none, the else branch runs.
						if ((validationView != null && validationView.Value) ||
							(_b2bCustomer == null ||
							(_b2bCustomer != null && actionInfo.ReferenceIds != null && actionInfo.ReferenceIds.Length > 0 && !(new List<string>(actionInfo.ReferenceIds)).Contains(_b2bCustomer.Id))))
						{
							switch (actionInfo.Action)
							{
								case ActionPadActionEnum.ShowB2BCustomerList:
									ShowList(actionInfo); break;
								case ActionPadActionEnum.ShowB2BCustomersPad:
									ClearTransaction();
									ShowActionPad(actionInfo); break;
								case ActionPadActionEnum.New_B2BCustomer:
									ShowObjectPadWindow(actionInfo); break;
							}
						}
						else
						{
							// In the else case the button acts as a toggle: the transaction is
							// cleared and the B2B customer is unset through SetCurrent with null.
							ClearTransaction();
							SetCurrent(null, _currentContext, true);
						}
						break;

					// Object-creation actions and End_Transaction each open the object pad window,
					// and the pad is not refreshed here.
					case ActionPadActionEnum.New_Family:
					case ActionPadActionEnum.New_Catalog:
					case ActionPadActionEnum.New_Quote:
					case ActionPadActionEnum.New_WorkOrder:
					case ActionPadActionEnum.New_Reservation:
					case ActionPadActionEnum.New_PriceCategory:
					case ActionPadActionEnum.New_Product:
					case ActionPadActionEnum.New_EntryLaneProductionProfile:
					case ActionPadActionEnum.New_ExitLaneProductionProfile:
					case ActionPadActionEnum.New_ProducedProduct:
					case ActionPadActionEnum.New_ReloadableProduct:
					case ActionPadActionEnum.New_Preference:
					case ActionPadActionEnum.New_PendingOrder:
					case ActionPadActionEnum.New_ProducedOrder:
					case ActionPadActionEnum.New_Order:
					case ActionPadActionEnum.New_CloseOrders:
					case ActionPadActionEnum.End_Transaction:
						updateActionPad = false;
						ShowObjectPadWindow(actionInfo);
						break;

					case ActionPadActionEnum.New_LabelsOrder:
						updateActionPad = false;
						// The manual letter configuration is checked and any message shown, but
						// the labels order window opens whatever the result.
						ValidationView validationView1 = CRMApplicationHelper.ValidateManualLetterConfiguration();
						HelperClass.ShowValidationViewMessage(this, validationView1);
						ShowObjectPadWindow(actionInfo);
						break;

					case ActionPadActionEnum.New_B2CCustomer:
						updateActionPad = false;
						// Acts as a toggle: with no B2C customer selected the creation window
						// opens, otherwise the transaction is cleared and the current customer
						// unset.
						if (_b2cCustomer == null)
							ShowObjectPadWindow(actionInfo);
						else
						{
							ClearTransaction();
							SetCurrent((B2CCustomerView)null);
						}
						break;

					case ActionPadActionEnum.ActionPadSelectB2CCustomerAction:
						updateActionPad = false;
						ClearTransaction();
						SelectObject(actionInfo);
						break;

					case ActionPadActionEnum.SelectB2CCustomer:
						updateActionPad = false;
						// A new guid identifies this block, and the RestoreUserInteraction call
						// after the window releases the same guid.
						Guid additionalDataGuid = Guid.NewGuid();
						BlockUserInteraction(additionalDataGuid);

						// The current B2C customer is unset before the window opens, and a
						// cancelled or incomplete dialog does not set it again.
						SetCurrent((B2CCustomerView)null);
						using (Torvozo.CRMApplication.FastB2CCustomersAdditionalDataWindowManager fastB2CCustomerAdditionalDataWindowManager = 
								new Torvozo.CRMApplication.FastB2CCustomersAdditionalDataWindowManager(_currentContext != null && _currentContext.Login != null ? _currentContext.Login.GetServicesLogin() : null, this))
						{
							// The window is handed on as a secondary window only when
							// ShowTheWindow returns true.
							if (fastB2CCustomerAdditionalDataWindowManager.ShowTheWindow())
							{
								this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(fastB2CCustomerAdditionalDataWindowManager));

								// A customer is applied only on OK with both a family id and a
								// customer id filled in.
								if (fastB2CCustomerAdditionalDataWindowManager.DialogResult == DialogResult.OK &&
									!string.IsNullOrEmpty(fastB2CCustomerAdditionalDataWindowManager.SelectedFamilyId) &&
									!string.IsNullOrEmpty(fastB2CCustomerAdditionalDataWindowManager.SelectedB2CCustomerId))
								{
									B2CCustomerView newB2CCustomer = B2CCustomerServiceManager.MyInstance.GetB2CCustomer(_currentContext.Login, fastB2CCustomerAdditionalDataWindowManager.SelectedB2CCustomerId);
									if (newB2CCustomer != null)
									{
										// A null validation counts as success here, as in most
										// checks in this method.
										ValidationView validationViewPrefFam = B2CCustomerServiceManager.MyInstance.SetPreferredFamily(_currentContext.Login, newB2CCustomer, fastB2CCustomerAdditionalDataWindowManager.SelectedFamilyId);

										HelperClass.ShowValidationViewMessage(this, validationViewPrefFam);

										// The customer is read again after the preferred family is
										// stored, so the nested selection uses the updated record.
										newB2CCustomer = B2CCustomerServiceManager.MyInstance.GetB2CCustomer(_currentContext.Login, newB2CCustomer.Id);

										if (validationViewPrefFam == null || validationViewPrefFam.Value)
										{
											ActionInfoView actionInfoAux = new ActionInfoView();
											actionInfoAux.Action = ActionPadActionEnum.ActionPadSelectB2CCustomerAction;
											actionInfoAux.ReferenceIds = new string[] { newB2CCustomer.Id };
											// Selecting goes through a nested customer selection
											// action with buttonUsesBlocked false, reusing the normal
											// selection path.
											DoAction(actionInfoAux, false);
											// Preferred cash desk pad data is applied only after
											// the nested selection has run.
											UpdateContextWithPreferredData(PreferredDataEnum.CashDeskPad);
										}
									}
								}
							}
						}
						RestoreUserInteraction(additionalDataGuid);
						break;

					// Selection actions clear the transaction and pass the action, with its
					// ReferenceIds, to SelectObject; the pad is not refreshed here.
					case ActionPadActionEnum.ActionPadSelectB2BCustomerAction:
					case ActionPadActionEnum.ActionPadSelectPriceCategoryAction:
					case ActionPadActionEnum.ActionPadSelectCatalogAction:
					case ActionPadActionEnum.ActionPadSelectProductCategoryAction:
					case ActionPadActionEnum.ActionPadSelectValidityCategoryAction:
					case ActionPadActionEnum.ActionPadSelectProductAction:
					case ActionPadActionEnum.ActionPadSelectConsumerCategoryAction:
						updateActionPad = false;
						ClearTransaction();
						SelectObject(actionInfo);
						break;

					case ActionPadActionEnum.EndCapturingOrder:
						ClearTransaction();
						if (_capturingOrder != null)
						{
							// With an order being captured, that order is made current; when
							// SetCurrent returns false, capture of the order is stopped and its
							// message shown.
							if (!SetCurrent(_capturingOrder, true))
							{
								validationView = CRMApplicationHelper.StopOrderCapture(servicesLogin, _capturingOrder.Id);
								HelperClass.ShowValidationViewMessage(this, validationView);
							}
						}
						else
						{
							// Without a captured order the orders and order payments to close are
							// loaded, and the automatic letter configuration is checked only when
							// at least one of the two lists has entries.
							LoadCloseOrders(actionInfo);
							if ((_ordersToClose != null && _ordersToClose.Count > 0) || (_orderPaymentsToClose != null && _orderPaymentsToClose.Count > 0))
							{
								ValidationView validationViewEmail = CRMApplicationHelper.ValidateAutomaticLetterConfiguration();
								HelperClass.ShowValidationViewMessage(this, validationViewEmail);
							}

							// The first close order starts only when ValidateCloseOrders accepts
							// the loaded set.
							if (ValidateCloseOrders())
								StartFirstCloseOrder();
						}
						break;

					case ActionPadActionEnum.SelectTomorrow:
					case ActionPadActionEnum.SelectSpecificDate:
						{
							ClearTransaction();
							DateMode oldDateMode = _dateMode;
							// The mode is reset to Today first, and the previous mode decides the
							// new one. From Today, Tomorrow gives Tomorrow. From Tomorrow, a press
							// with buttonUsesBlocked gives TomorrowAndBlocked and one without it
							// gives Today. TomorrowAndBlocked always falls back to Today.
							_dateMode = DateMode.Today;
							if (actionInfo.Action == ActionPadActionEnum.SelectTomorrow)
							{
								if (oldDateMode == DateMode.Tomorrow && buttonUsesBlocked)
									_dateMode = DateMode.TomorrowAndBlocked;
								else if (oldDateMode != DateMode.Tomorrow && oldDateMode != DateMode.TomorrowAndBlocked)
									_dateMode = DateMode.Tomorrow;

								// Only the plain Tomorrow state sets the start date; moving to the
								// blocked state keeps the date set by the earlier press.
								if (_dateMode == DateMode.Tomorrow)
									_lastSelectedValidityStartDate = DateTime.Today.AddDays(1);
							}
							else if (actionInfo.Action == ActionPadActionEnum.SelectSpecificDate)
							{
								// Same three-way toggle as Tomorrow, using the specific-date
								// states.
								if (oldDateMode == DateMode.SpecificDate && buttonUsesBlocked)
									_dateMode = DateMode.SpecificDateAndBlocked;
								else if (oldDateMode != DateMode.SpecificDate && oldDateMode != DateMode.SpecificDateAndBlocked)
									_dateMode = DateMode.SpecificDate;

								if (_dateMode == DateMode.SpecificDate)
								{
									// The mode is set to Today for a full refresh of pressed,
									// blocked, text and font, then back to SpecificDate for a
									// pressed and blocked refresh, all before the date window
									// opens.
									_dateMode = DateMode.Today;
									HelperClass.UpdateActionPadButtonsGeneric(_currentContext.Login, this, CashDeskPad, HelperClass.UpdateActionPadButtonsEnum.Pressed | HelperClass.UpdateActionPadButtonsEnum.Blocked | HelperClass.UpdateActionPadButtonsEnum.Text | HelperClass.UpdateActionPadButtonsEnum.Font);
									_dateMode = DateMode.SpecificDate;
									HelperClass.UpdateActionPadButtonsGeneric(_currentContext.Login, this, CashDeskPad, HelperClass.UpdateActionPadButtonsEnum.Pressed | HelperClass.UpdateActionPadButtonsEnum.Blocked);

									using (ValidityStartDateWindowManager validityStartDateWindowManager = new ValidityStartDateWindowManager(_currentContext.Login,
											_currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, false))
									{
										this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(validityStartDateWindowManager));

										// On OK the chosen date is kept. If it equals today or
										// tomorrow, the mode becomes Today or Tomorrow instead, so
										// choosing tomorrow's date gives the same state as the
										// Tomorrow button. Any other dialog result restores the
										// mode from before the press.
										if (validityStartDateWindowManager.DialogResult == DialogResult.OK)
										{
											_lastSelectedValidityStartDate = validityStartDateWindowManager.SelectedDateTime.Date;

											if (_lastSelectedValidityStartDate == DateTime.Today)
												_dateMode = DateMode.Today;
											else if (_lastSelectedValidityStartDate == DateTime.Today.AddDays(1))
												_dateMode = DateMode.Tomorrow;
										}
										else
											_dateMode = oldDateMode;
									}
								}
							}

							// Runs after every date press, including a cancelled dialog and a
							// switch back to Today.
							UpdateCurrentOperation();
						}
						break;

					case ActionPadActionEnum.SelectSpecificTime:
						{
							ClearTransaction();
							TimeMode oldTimeMode = _timeMode;
							// Same toggle pattern as the date: the mode is reset to Now, then a
							// plain SpecificTime press opens the time window.
							_timeMode = TimeMode.Now;
							if (oldTimeMode == TimeMode.SpecificTime && buttonUsesBlocked)
								_timeMode = TimeMode.SpecificTimeAndBlocked;
							else if (oldTimeMode != TimeMode.SpecificTime && oldTimeMode != TimeMode.SpecificTimeAndBlocked)
								_timeMode = TimeMode.SpecificTime;

							if (_timeMode == TimeMode.SpecificTime)
							{
								// Only the pressed state of the pad buttons is refreshed before
								// the time window opens.
								HelperClass.UpdateActionPadButtonsGeneric(_currentContext.Login, this, CashDeskPad, HelperClass.UpdateActionPadButtonsEnum.Pressed);

								using (ValidityStartDateWindowManager validityStartDateWindowManager = new ValidityStartDateWindowManager(_currentContext.Login,
									_currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, true))
								{
									// The date window type is reused in time-only mode, and only
									// the TimeOfDay part of its result is kept.
									validityStartDateWindowManager.DateTimeType = DateTimeTypeEnum.OnlyTime;
									this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(validityStartDateWindowManager));

									if (validityStartDateWindowManager.DialogResult == DialogResult.OK)
									{
										_lastSelectedValidityStartTime = validityStartDateWindowManager.SelectedDateTime.TimeOfDay;

										// A chosen midnight while the date mode is a tomorrow
										// state, or a time within one minute of now, turns the
										// mode back to Now. Example: at 14:30:20, choosing 14:30
										// differs by 0.33 minutes and gives Now.
										if ((_dateMode == DateMode.Tomorrow || _dateMode == DateMode.TomorrowAndBlocked) &&
											_lastSelectedValidityStartTime == TimeSpan.Zero)
											_timeMode = TimeMode.Now;
										else if (Math.Abs((DateTime.Now.TimeOfDay - _lastSelectedValidityStartTime).TotalMinutes) < 1)
											_timeMode = TimeMode.Now;
									}
									else
										_timeMode = oldTimeMode;
								}
							}

							UpdateCurrentOperation();
						}
						break;

					case ActionPadActionEnum.ToggleDeposit:
						{
							ClearTransaction();
							DepositMode oldDepositMode = _depositMode;
							// Three-state toggle: None gives Deposit. Deposit with
							// buttonUsesBlocked gives DepositAndBlocked. Deposit without it, or
							// DepositAndBlocked, gives None.
							_depositMode = DepositMode.None;
							if (oldDepositMode == DepositMode.Deposit && buttonUsesBlocked)
								_depositMode = DepositMode.DepositAndBlocked;
							else if (oldDepositMode == DepositMode.None)
								_depositMode = DepositMode.Deposit;

							// An unchanged mode leaves the operation and pad alone; otherwise
							// Deposit is true on the product operation for both deposit states and
							// the current operation is updated.
							if (oldDepositMode == _depositMode)
								updateActionPad = false;
							else
							{
								_currentContext.ProductOperation.Deposit = _depositMode == DepositMode.Deposit || _depositMode == DepositMode.DepositAndBlocked;
								UpdateCurrentOperation();
							}
						}
						break;

					case ActionPadActionEnum.SelectKeycard:
					case ActionPadActionEnum.SelectBarcode:
					case ActionPadActionEnum.SelectSwatch:
						{
							// Keycard is only the starting value; each of the three actions sets
							// its own media type.
							IssuingMediaTypeEnum issuingMediaType = IssuingMediaTypeEnum.Keycard;
							switch (actionInfo.Action)
							{
								case ActionPadActionEnum.SelectKeycard:
									issuingMediaType = IssuingMediaTypeEnum.Keycard;
									break;

								case ActionPadActionEnum.SelectBarcode:
									issuingMediaType = IssuingMediaTypeEnum.Barcode;
									break;

								case ActionPadActionEnum.SelectSwatch:
									issuingMediaType = IssuingMediaTypeEnum.Swatch;
									break;
							}

							TicketMediumTypeMode oldTicketMediumTypeMode = _ticketMediumTypeMode;
							// A press never clears the medium: a repeat press on the same plain
							// medium with buttonUsesBlocked adds the blocked state, and every
							// other press sets the plain medium of the button, so a press on a
							// blocked medium unblocks it.
							_ticketMediumTypeMode = TicketMediumTypeMode.Keycard;
							switch (issuingMediaType)
							{
								case IssuingMediaTypeEnum.Keycard:
									_ticketMediumTypeMode = TicketMediumTypeMode.Keycard;
									if (oldTicketMediumTypeMode == TicketMediumTypeMode.Keycard && buttonUsesBlocked)
										_ticketMediumTypeMode = TicketMediumTypeMode.KeycardAndBlocked;
									break;

								case IssuingMediaTypeEnum.Barcode:
									_ticketMediumTypeMode = TicketMediumTypeMode.Barcode;
									if (oldTicketMediumTypeMode == TicketMediumTypeMode.Barcode && buttonUsesBlocked)
										_ticketMediumTypeMode = TicketMediumTypeMode.BarcodeAndBlocked;
									break;

								case IssuingMediaTypeEnum.Swatch:
									_ticketMediumTypeMode = TicketMediumTypeMode.Swatch;
									if (oldTicketMediumTypeMode == TicketMediumTypeMode.Swatch && buttonUsesBlocked)
										_ticketMediumTypeMode = TicketMediumTypeMode.SwatchAndBlocked;
									break;
							}

							if (oldTicketMediumTypeMode == _ticketMediumTypeMode)
								updateActionPad = false;
							else
							{
								// Any change, including a change only to the blocked state, is
								// checked with ValidatePreferredIssuingMediaType before the
								// operation's preferred medium is set.
								validationView = ProductOperationServiceManager.MyInstance.ValidatePreferredIssuingMediaType(_currentContext.Login,
									_currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, issuingMediaType);
								// Here a null validation counts as a refusal: the previous mode is
								// restored and the pad is not refreshed.
								if (validationView != null && validationView.Value)
									_currentContext.ProductOperation.PreferredIssuingMediaType = issuingMediaType;
								else
								{
									_ticketMediumTypeMode = oldTicketMediumTypeMode;
									updateActionPad = false;
								}
							}
						}
						break;

					case ActionPadActionEnum.SelectForcedFrontalFeeding:
						{
							// Same three-state toggle as the deposit, but the transaction is not
							// cleared and the current operation is not recalculated; only
							// ForceManualFeed changes.
							FrontalFeedingMode oldFrontalFeedingMode = _frontalFeedingMode;
							_frontalFeedingMode = FrontalFeedingMode.None;
							if (oldFrontalFeedingMode == FrontalFeedingMode.FrontalFeeding && buttonUsesBlocked)
								_frontalFeedingMode = FrontalFeedingMode.FrontalFeedingAndBlocked;
							else if (oldFrontalFeedingMode == FrontalFeedingMode.None)
								_frontalFeedingMode = FrontalFeedingMode.FrontalFeeding;

							if (oldFrontalFeedingMode == _frontalFeedingMode)
								updateActionPad = false;
							else
								_currentContext.ProductOperation.ForceManualFeed = _frontalFeedingMode == FrontalFeedingMode.FrontalFeeding || _frontalFeedingMode == FrontalFeedingMode.FrontalFeedingAndBlocked;
						}
						break;

					case ActionPadActionEnum.Enqueue:
						// Calls AddCurrentOperation, and the pad is refreshed after the switch.
						AddCurrentOperation();
                        break;
                    case ActionPadActionEnum.Issue:
                    case ActionPadActionEnum.Account:
                    case ActionPadActionEnum.Order:
                    case ActionPadActionEnum.ReissueTransaction:
                        // Issuing follow-up is disabled while the payment or order handling below
                        // runs and enabled again after both paths.
                        IssuingManager.EnableIssuingFollowUp(false, this);
                        // A transaction without an OrderId goes on to payment; one tied to an
                        // order ends the order capture instead.
                        if (string.IsNullOrEmpty(_currentContext.Transaction.OrderId))
						{
							bool continueProcess = false;
							// A B2B customer that must use an order voucher, while _b2bEnabled is
							// false, needs either an order-voucher product operation as the last
							// displayed row or the UseOrderVoucher right.
							if (_b2bCustomer != null && _b2bCustomer.MustUseOrderVoucher && !_b2bEnabled)
							{
								if (_operationsToDisplay != null && _operationsToDisplay.Count > 0 &&
									_operationsToDisplay[_operationsToDisplay.Count - 1].Tag is ProductOperationView &&
									((ProductOperationView)_operationsToDisplay[_operationsToDisplay.Count - 1].Tag).OrderVoucher)
								{
									// BeginPersistence and EndPersistence bracket the shift
									// update. EndPersistence receives Save, which is false if
									// either earlier step failed, and the pad refreshes only when
									// all three succeed. This path never starts a payment.
									validationView = TransactionServiceManager.MyInstance.BeginPersistence(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
									HelperClass.ShowValidationViewMessage(this, validationView);
									bool Save = (validationView == null || validationView.Value);
									if (Save)
									{
										ValidationView validationView2 = null;
										validationView2 = TransactionServiceManager.MyInstance.UpdateShiftFromOrderVoucher(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
										HelperClass.ShowValidationViewMessage(this, validationView2);
										Save = Save && (validationView2 == null || validationView2.Value);
									}
									validationView = TransactionServiceManager.MyInstance.EndPersistence(Save);
									HelperClass.ShowValidationViewMessage(this, validationView);
									updateActionPad = (Save && (validationView == null || validationView.Value));
									// The displayed operations are rebuilt from the transaction
									// whatever the persistence result.
									UpdateOperationsToShowWithTransactionData();
								}
								else
								{
									validationView = TransactionServiceManager.MyInstance.GetTransactionRight(_currentContext.Login, _currentContext.Shift,
											_currentContext.Transaction, TransactionFunctionEnum.UseOrderVoucher);
									HelperClass.ShowValidationViewMessage(this, validationView);
									continueProcess = (validationView == null || validationView.Value);
								}
							}
							else
							{
								// Every case outside the order-voucher rule goes straight to
								// payment.
								continueProcess = true;
							}

							if (continueProcess)
							{
								StartPaymentProcess(actionInfo);
							}
						}
						else
						{
							// The order id is kept in a local before SetCurrent is called with a
							// null order, and capture is stopped only when SetCurrent returns
							// true.
							string orderId = _currentContext.Transaction.OrderId;
							if (SetCurrent((OrderView)null, false))
							{
								validationView = CRMApplicationHelper.StopOrderCapture(servicesLogin, orderId);
								HelperClass.ShowValidationViewMessage(this, validationView);

								// The cash desk pad window opens only when stopping the capture
								// succeeds or returns no validation.
								if (validationView == null || validationView.Value)
								{
									ActionInfoView actionInfoAux = new ActionInfoView();
									actionInfoAux.Action = ActionPadActionEnum.CashDeskPad;
									ShowObjectPadWindow(actionInfoAux);
								}
							}
						}
                        IssuingManager.EnableIssuingFollowUp(true, this);
                        break;

					case ActionPadActionEnum.ShiftHistory:
						// While the history window runs, the cursor is the default one and the
						// window holds a reference to this manager; the reference is cleared
						// before the window is disposed.
						using (ShiftHistoryWindowManager shiftHistoryWindowManager = new ShiftHistoryWindowManager(_currentContext))
						{
							shiftHistoryWindowManager.CashDeskWindowManager = this;
							Cursor = Cursors.Default;
							this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(shiftHistoryWindowManager));
							Cursor = Cursors.WaitCursor;
							shiftHistoryWindowManager.CashDeskWindowManager = null;
						}
						updateActionPad = true;
						break;

					case ActionPadActionEnum.CloseShift:
						// The window's closing asks how to leave; its save and exit closes the shift.
						updateActionPad = false;
						this.OnCloseWindowRequired(EventArgs.Empty);
						break;

					case ActionPadActionEnum.Reports:
						updateActionPad = false;
						// CashChange is used unless the first reference id equals the name
						// CashFigures or Sales, compared case-sensitively. Example: {"Sales"}
						// gives Sales, {"sales"} gives CashChange.
						ReportTypeEnum reportTypeEnum = ReportTypeEnum.CashChange;
						if (actionInfo.ReferenceIds != null &&
							actionInfo.ReferenceIds.Length > 0 &&
							!string.IsNullOrEmpty(actionInfo.ReferenceIds[0]))
						{
							if (actionInfo.ReferenceIds[0] == ReportTypeEnum.CashFigures.ToString())
							{
								reportTypeEnum = ReportTypeEnum.CashFigures;
							}
							else if (actionInfo.ReferenceIds[0] == ReportTypeEnum.Sales.ToString())
							{
								reportTypeEnum = ReportTypeEnum.Sales;
							}
                        }

                        using (ReportsWindowManager reportsWindowManager = new ReportsWindowManager(_currentContext, reportTypeEnum))
						{
							Cursor = Cursors.Default;
							this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(reportsWindowManager));
							Cursor = Cursors.WaitCursor;
						}
						break;

					case ActionPadActionEnum.StartTicketsIssuing:
                        // Tickets of the whole transaction are issued, then the display is rebuilt
                        // from the transaction data.
                        IssuingManager.StartTransactionTicketsIssuing(_currentContext, false);
						UpdateOperationsToShowWithTransactionData();
						break;

					case ActionPadActionEnum.StopTicketsIssuing:
						// Stopping goes through BeginStopIssuing, and the pad is refreshed
						// afterwards.
						BeginStopIssuing();
						break;

					case ActionPadActionEnum.Preferences:
						updateActionPad = false;
						ClearTransaction();

						// The preferences window is followed by UpdatePreferences, whatever the
						// window's result.
						using (PreferencePropertySheetWindowManager propertySheetWindowManager = new PreferencePropertySheetWindowManager(_currentContext.Login))
						{
							Cursor = Cursors.Default;
							this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(propertySheetWindowManager));
							Cursor = Cursors.WaitCursor;
						}
						UpdatePreferences();
						break;

					case ActionPadActionEnum.ReadDataCarrier:
					case ActionPadActionEnum.ReadTravelVoucher:
					case ActionPadActionEnum.ReadOrderVoucher:
						{
							// TravelRollComponent stays for ReadTravelVoucher; ReadDataCarrier
							// uses Transceiver and ReadOrderVoucher uses OrderRollComponent.
							DataCarrierLoadingMediumEnum dataCarrierLoadingMediumEnum = DataCarrierLoadingMediumEnum.TravelRollComponent;
							if (actionInfo.Action == ActionPadActionEnum.ReadDataCarrier)
							{
								dataCarrierLoadingMediumEnum = DataCarrierLoadingMediumEnum.Transceiver;
							}
							else if (actionInfo.Action == ActionPadActionEnum.ReadOrderVoucher)
							{
								dataCarrierLoadingMediumEnum = DataCarrierLoadingMediumEnum.OrderRollComponent;
							}

							ShowDataCarrierView(dataCarrierLoadingMediumEnum);
						}
						break;

					case ActionPadActionEnum.StartDataCarrierAssembling:
						// Without a data carrier on the operation one is read and selected first,
						// with false for assembling. With one set, preferred customer,
						// price-category and carrier-mode data are applied and the product rebuilt
						// from the categories.
						if (string.IsNullOrEmpty(_currentContext.ProductOperation.DataCarrierId))
						{
							ReadAndSelectDataCarrier(false);
						}
						else
						{
							UpdateContextWithPreferredData(PreferredDataEnum.B2CCustomer | PreferredDataEnum.B2BCustomer | PreferredDataEnum.PriceCategory | PreferredDataEnum.DataCarrierMode);
							UpdateProductFromCategories();
						}
						break;

					case ActionPadActionEnum.StartPassageCreation:
						// Same as assembling, but the carrier is read with true for passage
						// creation.
						if (string.IsNullOrEmpty(_currentContext.ProductOperation.DataCarrierId))
						{
							ReadAndSelectDataCarrier(true);
						}
						else
						{
							UpdateContextWithPreferredData(PreferredDataEnum.B2CCustomer | PreferredDataEnum.B2BCustomer | PreferredDataEnum.PriceCategory | PreferredDataEnum.DataCarrierMode);
							UpdateProductFromCategories();
						}
						break;

					case ActionPadActionEnum.RecycleInSeries:
						ClearTransaction();
						DoRecycleInSeries();
						break;

					case ActionPadActionEnum.RecycleDataCarriers:
						ClearTransaction();
						DoRecycleDataCarriers();
						break;

					case ActionPadActionEnum.DuplicateOperation:

						// In supervisor mode the duplicate action does nothing, though the pad is
						// still refreshed.
						if (_currentContext.Login.LoginMode == LoginModeEnum.Supervisor)
							break;

						if (SelectedOperation != null)
						{
							// Only product and order-product rows are duplicated, and their Tag
							// holds the product operation.
							if (SelectedOperation.Type == OperationTypeEnum.Product || SelectedOperation.Type == OperationTypeEnum.OrderProduct)
							{
								ProductOperationView operation = (ProductOperationView)SelectedOperation.Tag;
								if (operation != null)
                                    IssuingManager.DoDuplicateOfOperation(_currentContext, operation);
                            }
						}
						break;
					case ActionPadActionEnum.InvoiceOfTransactionWithReducedFormat:
						if (_lastTransaction != null)
						{
							// The reduced-format reports of the last transaction are stored in
							// _invoiceReports before DoInvoicesOfTransaction runs, and a null or
							// empty result shows the no-report message.
							_invoiceReports = TransactionServiceManager.MyInstance.GetInvoiceReportsOnDemandWithReducedFormat(_currentContext.Login, _currentContext.Shift, _lastTransaction);
							DoInvoicesOfTransaction(_lastTransaction, false);

							if (_invoiceReports == null || _invoiceReports.Length == 0)
								HelperClass.ShowInformationMessageBox(this, FindMessage(LocalizationEnum.NoAvailableReport), string.Empty);

							// Set after the invoices are handled, even when no report was
							// available.
							_invoiceOnDemand = true;
						}
						break;
					case ActionPadActionEnum.InvoiceOfTransactionWithStandardFormat:
						if (_lastTransaction != null)
						{
							// Same steps as the reduced format, using the standard-format reports.
							_invoiceReports = TransactionServiceManager.MyInstance.GetInvoiceReportsOnDemandWithStandardFormat(_currentContext.Login, _currentContext.Shift, _lastTransaction);
							DoInvoicesOfTransaction(_lastTransaction, false);

							if (_invoiceReports == null || _invoiceReports.Length == 0)
								HelperClass.ShowInformationMessageBox(this, FindMessage(LocalizationEnum.NoAvailableReport), string.Empty);

							_invoiceOnDemand = true;
						}
						break;
					case ActionPadActionEnum.ReprintReceipt:
						// The receipt of the transaction the end screen shows, as the invoices.
						updateActionPad = false;
						// Nothing is printed when there is no last transaction.
						if (_lastTransaction != null)
						{
							IssuingManager.StartReceiptIssuing(_currentContext.Login, _currentContext.Shift, _lastTransaction);
						}
						break;
					case ActionPadActionEnum.SwitchLoginModeSupervisor:
						// The button toggles supervisor mode: it disconnects the supervisor in
						// supervisor mode and connects as supervisor otherwise.
						if (_currentContext.Login.LoginMode == LoginModeEnum.Supervisor)
						{
							this.DisconnectSupervisor();
						}
						else
						{
							this.ConnectAsSupervisor();
						}
						break;
					case ActionPadActionEnum.LaunchSTWeb:
						updateActionPad = false;
						// Only the first reference id is passed as the path; without reference ids
						// nothing is launched.
						if (actionInfo.ReferenceIds != null && actionInfo.ReferenceIds.Length > 0)
						{
							LaunchApplicationWithPath(actionInfo.ReferenceIds[0]);
						}
						break;
					case ActionPadActionEnum.OpenCashDrawer:
						{
							updateActionPad = false;

							// The drawer is opened for the current login, shift and transaction,
							// and any message from the result is shown.
							ValidationView validationViewCashDr = Torvozo.CashDeskServices.CashDrawerServiceManager.MyInstance.OpenCashDrawer(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
							Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationViewCashDr);
						}
						break;
					// This and the configuration, help and about actions below each open their
					// window or run their step and skip the pad refresh.
					case ActionPadActionEnum.AutomaticConnectionLogonConfiguration:
						updateActionPad = false;
						ShowAutoLogonConfiguration();
						break;
					case ActionPadActionEnum.IssuingConfiguration:
						updateActionPad = false;
						ShowIssuingConfiguration();
						break;
					case ActionPadActionEnum.LetterConfiguration:
						updateActionPad = false;
						ShowLetterConfiguration();
						break;
					case ActionPadActionEnum.TraceConfiguration:
						updateActionPad = false;
						ShowTraceConfiguration();
						break;
					case ActionPadActionEnum.ReceiptConfiguration:
						updateActionPad = false;
						ShowReceiptConfiguration();
						break;
					case ActionPadActionEnum.EMailConfiguration:
						updateActionPad = false;
						ShowEMailConfiguration();
						break;
					case ActionPadActionEnum.CoderMaintenance:
						updateActionPad = false;
						ShowCoderMaintenance();
						break;
					case ActionPadActionEnum.UpdateSoftware:
						updateActionPad = false;
						UpdateSoftware();
						break;
					case ActionPadActionEnum.AboutBox:
						updateActionPad = false;
						ShowAboutBox();
						break;
					case ActionPadActionEnum.Help:
						updateActionPad = false;
						ShowHelp();
						break;
					case ActionPadActionEnum.ShowTraceWindow:
						updateActionPad = false;
						ShowTraceWindow();
						break;
					case ActionPadActionEnum.MailTo:
						updateActionPad = false;
						MailTo();
						break;
					case ActionPadActionEnum.PrintVariableTextOnTicket:
						updateActionPad = false;
						PrintVariableTextOnTicket();
						break;
					case ActionPadActionEnum.FiscalDeviceConfiguration:
						updateActionPad = false;
						ShowFiscalDeviceConfiguration();
						break;
					case ActionPadActionEnum.CustomerDisplayConfiguration:
						updateActionPad = false;
						ShowCustomerDisplayConfiguration();
						break;
					case ActionPadActionEnum.PreferenceConfiguration:
						updateActionPad = false;
						ShowCashDeskPreferences();
						break;
					case ActionPadActionEnum.PaymentTerminalConfiguration:
						updateActionPad = false;
						ShowPaymentTerminalConfiguration();
						break;
					case ActionPadActionEnum.CheckServerConnection:
						updateActionPad = false;
						// A reconnect is tried first, then the server status is read again with
						// true, after any reconnect message has been shown.
						ValidationView valServL = OnLineServiceManager.MyInstance.ReconnectServerOffLine(_currentContext.Login);
						HelperClass.ShowValidationViewMessage(this, valServL);
						GetServersStatus(true);
						break;
					case ActionPadActionEnum.ControlCashIn:
						{
							updateActionPad = false;
							// CashInOut is the default; a first reference id equal to the name
							// CashIn or CashOut narrows it to that direction.
							MoneyActionEnum moneyActionEnum = MoneyActionEnum.CashInOut;
							if (actionInfo.ReferenceIds != null &&
								actionInfo.ReferenceIds.Length > 0 &&
								!string.IsNullOrEmpty(actionInfo.ReferenceIds[0]))
							{
								if (actionInfo.ReferenceIds[0] == MoneyActionEnum.CashIn.ToString())
								{
									moneyActionEnum = MoneyActionEnum.CashIn;
								}
								else if (actionInfo.ReferenceIds[0] == MoneyActionEnum.CashOut.ToString())
								{
									moneyActionEnum = MoneyActionEnum.CashOut;
								}
							}

							this.ShowMoneyWindow(moneyActionEnum);
						}
						break;
					case ActionPadActionEnum.ControlCashAdjustment:
						{
							updateActionPad = false;
							// Same rule for change money: ChangeInOut unless the first reference
							// id names ChangeIn or ChangeOut.
							MoneyActionEnum moneyActionEnum = MoneyActionEnum.ChangeInOut;
							if (actionInfo.ReferenceIds != null &&
								actionInfo.ReferenceIds.Length > 0 &&
								!string.IsNullOrEmpty(actionInfo.ReferenceIds[0]))
							{
								if (actionInfo.ReferenceIds[0] == MoneyActionEnum.ChangeIn.ToString())
								{
									moneyActionEnum = MoneyActionEnum.ChangeIn;
								}
								else if (actionInfo.ReferenceIds[0] == MoneyActionEnum.ChangeOut.ToString())
								{
									moneyActionEnum = MoneyActionEnum.ChangeOut;
								}
							}

							this.ShowMoneyWindow(moneyActionEnum);
						}
						break;
					default:
						// An action not listed here does nothing, skips the pad refresh and still
						// returns true.
						updateActionPad = false;
						break;
				}

				// The refresh runs inside the try, so it is skipped when a branch throws.
				if (updateActionPad)
					UpdateActionPad();
			}
			finally
			{
				// Also reverts a default cursor left by a branch that threw while a secondary
				// window was shown.
				this.Cursor = oldCursor;

				// The exit trace records only the action name, not the flag.
				if (TraceHelper.UseMethodCallTracking)
					TraceHelper.TraceMethodLeft(MethodInfo.GetCurrentMethod(), actionInfo.Action.ToString());
			}

			// Reached for every action past the early return, including the default branch and
			// branches whose dialogs were cancelled.
			return true;
		}

		#endregion
	}
}
