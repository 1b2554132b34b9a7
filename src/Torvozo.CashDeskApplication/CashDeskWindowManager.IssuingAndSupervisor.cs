/*
 * Closes the current sale and opens the next one, drives ticket issuing through a 500 ms UI timer,
 * temporarily swaps the cashier's login for a supervisor's, locks the window until someone logs in
 * again, and produces invoices. State is shared through _currentContext (Login, Shift,
 * Transaction) and several fields. During an order run, _closingOrders, _ordersToClose,
 * _orderPaymentsToClose and _transactionBatch carry the run's state. BeginStopIssuing sets
 * _waitClearIssuingDone, and the timer tick later acts on it and on
 * _waitIssuingDoneNewTransaction, so those steps finish asynchronously on the UI thread. While a
 * supervisor is connected, _cashierLogin holds the cashier's login until DisconnectSupervisor
 * restores it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Torvozo.Application;

using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;

using Torvozo.CRMApplication;

using Torvozo.PresentationLayer;


using Torvozo.Services;

using TorvoZo.Windows.Forms;
using Torvozo.Helpers;
using LoginView = Torvozo.CashDeskServices.LoginView;
using LoginServiceManager = Torvozo.CashDeskServices.LoginServiceManager;

namespace Torvozo.CashDeskApplication
{
	/// <summary>
	/// The class responsible for the cash desk window manager behavior.
	/// </summary>
	internal partial class CashDeskWindowManager : Torvozo.CashDeskPresentationLayer.CashDeskWindowManager
	{
		#region making transaction

		/// <summary>
		/// Closes the current transaction and puts a new one in the context; if the close is
		/// rejected, the old one is cancelled instead. When no orders remain, it ends the order
		/// run: it prints the batch invoices and resets customers and preferences. It then looks at
		/// the closed transaction's normal sales whose issuing stayed incomplete. If any qualify,
		/// it restores that transaction's B2B customer and attributes into the new context before
		/// deleting those operations. Finally it either ends or continues the order run.
		/// </summary>
		private void MakeNewTransaction()
		{
			// During an order run, every transaction is added to the batch before it is closed, so
			// the invoice reports printed at the end of the run cover all of them.
			if (_closingOrders)
			{
				_transactionBatch.Add(_currentContext.Transaction);
			}

			// The closed transaction is kept here because _currentContext.Transaction is replaced
			// below and the incomplete-operation check further down still needs it.
			TransactionView previousTransaction = _currentContext.Transaction;

			ValidationView validation = TransactionServiceManager.MyInstance.CloseTransaction(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
			HelperClass.ShowValidationViewMessage(this, validation);
			// A null validation counts as success; only an explicit false takes the cancellation
			// path. The replacement is created before the cancellation, so the context never holds
			// the cancelled transaction.
			if ((validation != null) && (!validation.Value))
			{
				TransactionView oldTransaction = _currentContext.Transaction;
				_currentContext.Transaction = TransactionServiceManager.MyInstance.CreateTransaction(_currentContext.Login, _currentContext.Shift);
				// When the service returns null, an empty TransactionView is used so later reads
				// such as _currentContext.Transaction.Id still have an object.
				if (_currentContext.Transaction == null)
				{
					_currentContext.Transaction = new TransactionView();
				}
				Boolean cancellationWasCancelled;
				CancelTransactionView(oldTransaction, false, out cancellationWasCancelled);

                // The cancelled transaction leaves the batch, so it is not passed to the batch
                // invoice reports.
                if (_transactionBatch.Contains(oldTransaction))
                {
                    _transactionBatch.Remove(oldTransaction);
                }
			}
			else
			{
				// Called while _currentContext.Transaction is still the transaction that was just
				// closed.
				UpdateOperationsToShowWithTransactionData();
				_currentContext.Transaction = TransactionServiceManager.MyInstance.CreateTransaction(_currentContext.Login, _currentContext.Shift);
				if (_currentContext.Transaction == null)
				{
					_currentContext.Transaction = new TransactionView();
				}
			}

			// update new transaction picture
			OnPropertyChanged(new PropertyChangedEventArgs("TransactionImage"));

			_haveToEmptyOperationsToShow = true;

			// End-of-order letters are produced once for the order just issued; clearing
			// _currentIssuingOrder keeps the next call from producing them again.
			if (_closingOrders && _currentIssuingOrder != null)
			{
				CRMApplicationHelper.ProduceLettersAfterEachProducedOrder(this, _currentContext.Login.GetServicesLogin(), _currentIssuingOrder.Id);
				_currentIssuingOrder = null;
			}

			// The run continues while any order or order payment is still queued. Example: two
			// orders left and payments null gives true; both null or empty gives false and ends
			// the run below.
			_closingOrders = (_ordersToClose != null && _ordersToClose.Count > 0) || (_orderPaymentsToClose != null && _orderPaymentsToClose.Count > 0);

			if (!_closingOrders)
			{
				_ordersIndex = 0;
				_ordersQuantity = 0;

				// End-of-run letters cover all order ids collected during the run; the list is
				// nulled so the next run starts empty.
				CRMApplicationHelper.ProduceLettersAtOrdersProductionEnd(this, _currentContext.Login.GetServicesLogin(), _closedOrderIdsToProduceLettersAndLabels != null ? _closedOrderIdsToProduceLettersAndLabels.ToArray() : null);
                _closedOrderIdsToProduceLettersAndLabels = null;

				// Only reports whose mode is PrintOnTransactionEnd are printed, each one for the
				// whole batch. The batch is then cleared.
				InvoiceReportView[] invoiceReports = TransactionServiceManager.MyInstance.GetInvoiceReportsForTransactionBatch(_currentContext.Login, _currentContext.Shift, _transactionBatch.ToArray());
				if (invoiceReports != null && invoiceReports.Length > 0)
				{
					foreach (InvoiceReportView invoiceReport in invoiceReports)
					{
						if (invoiceReport != null && (invoiceReport.ProductionMode == InvoiceProductionModeEnum.PrintOnTransactionEnd))
						{
							ValidationView printValidation = TransactionServiceManager.MyInstance.PrintInvoiceReports(_currentContext.Login, _currentContext.Shift, _transactionBatch.ToArray(), null, invoiceReport);
							HelperClass.ShowValidationViewMessage(this, printValidation);
						}
					}
				}
				_transactionBatch.Clear();

				SetCurrent((B2BCustomerView)null, _currentContext, false);
				SetCurrent((B2CCustomerView)null);

				//update preferred validityStartDate automatic today
				ValidityStartDatePreferenceView alternativeValidityStartDatePreference = ProductOperationServiceManager.MyInstance.GetValidityStartDatePreference(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
				// The automatic-today preference resets the date only when the date mode is not
				// blocked, and the time only when the time mode is not blocked. Example:
				// TomorrowAndBlocked leaves both date and time unchanged.
				if (alternativeValidityStartDatePreference != null && alternativeValidityStartDatePreference.AutomaticToday && _dateMode != DateMode.SpecificDateAndBlocked && _dateMode != DateMode.TomorrowAndBlocked)
				{
					_dateMode = DateMode.Today;
					_lastSelectedValidityStartDate = DateTime.Today;
					if (_timeMode != TimeMode.SpecificTimeAndBlocked)
					{
						_timeMode = TimeMode.Now;
						_lastSelectedValidityStartTime = DateTime.Now.TimeOfDay;
					}
				}// end update preferred validityStartDate automatic today
				// Preferred data is applied after the customers are cleared and the date is reset,
				// so these values start the fresh transaction.
				UpdateContextWithPreferredData(PreferredDataEnum.Quantity | PreferredDataEnum.Date | PreferredDataEnum.B2CCustomer | PreferredDataEnum.B2BCustomer | PreferredDataEnum.PriceCategory | PreferredDataEnum.Product | PreferredDataEnum.DataCarrierMode | PreferredDataEnum.CurrentActionType);

				UpdateCurrentOperation();

				UpdateActionPad();
			}

			// An operation is collected when it is a normal sale, its issuing is Incomplete, its
			// quantity differs from the issued quantity, and cancelling it validates. Example:
			// quantity 3 with 2 issued is collected; 3 with 3 issued is not.
			ProductOperationView[] productOperationsOfTransaction = TransactionServiceManager.MyInstance.GetProductOperations(_currentContext.Login, _currentContext.Shift, previousTransaction);
			List<ProductOperationView> productOperationsToDelete = new List<ProductOperationView>();
			if (productOperationsOfTransaction != null && productOperationsOfTransaction.Length > 0)
			{
				foreach (ProductOperationView productOperation in productOperationsOfTransaction)
				{
					if (productOperation.Type == ProductOperationTypeEnum.NormalSale)
					{
						ProductOperationIssuingStatusView productOperationIssuingStatusOfProductOperation = IssuingServiceManager.MyInstance.GetProductOperationIssuingStatus(_currentContext.Login, _currentContext.Shift, previousTransaction, productOperation);
						if (productOperationIssuingStatusOfProductOperation != null && productOperationIssuingStatusOfProductOperation.Status == IssuingStatusEnum.Incomplete && productOperation.Quantity != productOperationIssuingStatusOfProductOperation.IssuingQuantity)
						{
							// The cancellation is validated against the new transaction now in the
							// context, not the closed one.
							validation = TransactionServiceManager.MyInstance.ValidateCancelProductOperation(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, productOperation, ProductCancellationModeEnum.Explicit);
							if (validation == null || validation.Value)
							{
								productOperationsToDelete.Add(productOperation);
							}
						}
					}
				}
			}
			if (productOperationsToDelete.Count > 0)
			{
				// The B2B customer of the closed transaction is looked up again and validated. It
				// is made current only if accepted, and each of its attributes is validated before
				// being added.
				if (!String.IsNullOrEmpty(previousTransaction.B2BCustomerId))
				{
                    B2BCustomerView oldB2B = B2BCustomerServiceManager.MyInstance.GetB2BCustomer(_currentContext.Login, previousTransaction.B2BCustomerId);

					validation = B2BCustomerServiceManager.MyInstance.ValidateB2BCustomer(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, oldB2B);
					HelperClass.ShowValidationViewMessage(this, validation);
					if (validation == null || validation.Value)
					{
						SetCurrent(oldB2B, _currentContext, true);

						// Attributes are read for _b2bCustomer, after SetCurrent above has been
						// given oldB2B.
						AttributeView[] additionalAttributes = B2BCustomerAdditionalDataServiceManager.MyInstance.GetB2BCustomerAttributes(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _b2bCustomer);
						if (additionalAttributes != null && additionalAttributes.Length > 0)
						{
							foreach (AttributeView additionalAttribute in additionalAttributes)
							{
								validation = B2BCustomerAdditionalDataServiceManager.MyInstance.ValidateB2BCustomerAttribute(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, oldB2B, additionalAttribute);
								HelperClass.ShowValidationViewMessage(this, validation);
								if (validation == null || validation.Value)
								{
									validation = B2BCustomerAdditionalDataServiceManager.MyInstance.AddB2BCustomerAttribute(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, oldB2B, additionalAttribute);
									HelperClass.ShowValidationViewMessage(this, validation);
								}
							}
						}
					}
				}
				else
				{
					SetCurrent((B2BCustomerView)null, _currentContext, true);
				}

				// The closed transaction's attributes are copied one by one onto the new
				// transaction; each is added only if its validation is null or true.
				AttributeView[] additionalTransactionAttributes = TransactionAdditionalDataServiceManager.MyInstance.GetTransactionAttributes(_currentContext.Login, _currentContext.Shift, previousTransaction);
				if (additionalTransactionAttributes != null && additionalTransactionAttributes.Length > 0)
				{
					foreach (AttributeView attribute in additionalTransactionAttributes)
					{
						validation = TransactionAdditionalDataServiceManager.MyInstance.ValidateTransactionAttribute(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, attribute);
						HelperClass.ShowValidationViewMessage(this, validation);
						if (validation == null || validation.Value)
						{
							validation = TransactionAdditionalDataServiceManager.MyInstance.AddTransactionAttribute(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, attribute);
							HelperClass.ShowValidationViewMessage(this, validation);
						}
					}
				}
				OnPropertyChanged(new PropertyChangedEventArgs("B2BCustomerInfo"));
				foreach (ProductOperationView productOperation in productOperationsToDelete)
				{
					// Each collected operation is passed together with the new transaction's Id.
					DeleteProductOperationView(_currentContext.Transaction.Id, productOperation, ProductCancellationModeEnum.Explicit);
				}
			}
			ProductOperationView[] newProductOperationsOfTransaction = TransactionServiceManager.MyInstance.GetProductOperations(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
			// If the new transaction already holds operations during an order run, the run ends
			// here and all order-run state is reset.
			if (newProductOperationsOfTransaction != null && newProductOperationsOfTransaction.Length > 0)
			{
				if (_closingOrders)
				{
					_ordersIndex = 0;
					_ordersQuantity = 0;
					_endOrderTransactionLabel = null;
					_ordersToClose = null;
					_orderPaymentsToClose = null;
					_closingOrders = false;

					UpdateActionPad();
				}
			}
			else if (_closingOrders)
			{
				// An empty new transaction with orders still queued starts the next close through
				// StartFirstCloseOrder.
				StartFirstCloseOrder();
			}

			if (_displayShiftTurnover)
			{
				OnPropertyChanged(new PropertyChangedEventArgs("InformationDataTopRight"));
			}

			// Raised last, after the context, batch and order-run state have all been updated.
			OnTransactionWasClosed();
		}

		#endregion making transaction

		#region do after on shown

		/// <summary>
		/// The login loading runs on the BackgroundWorker's thread, not the UI thread. Calling
		/// RunWorkerAsync again while the worker is still busy throws InvalidOperationException.
		/// </summary>
		public override void OnShown()
		{
			_workerLoadApplicationAfterCashDeskOnShown.RunWorkerAsync(_currentContext != null ? _currentContext.Login : null);
		}

		private void _workerLoadApplicationAfterCashDeskOnShown_DoWork(object sender, DoWorkEventArgs e)
		{
			// Any argument that is not a LoginView, including null, is forwarded as null.
			LoginServiceManager.MyInstance.LoadCashDeskAfterOnShown(e.Argument is LoginView ? (LoginView)e.Argument : null);
		}

		#endregion do after on shown

		#region issuing

		/// <summary>
		/// Runs every 500 ms once InitIssuing has started the timer. The stop-issuing wait is
		/// checked first and takes precedence over the new-transaction wait. Action pad updates are
		/// gathered into a single refresh at the end.
		/// </summary>
		private void tmrFollowUp_Tick(object sender, EventArgs e)
		{
			if (!IssuingManager.IsIssuingEnabled)
			{
				return;
			}

			Boolean updateActionPad = false;

			if (IssuingManager.DoFollowUp(_currentContext))
			{
				UpdateOperationsToShowWithTransactionData();
				updateActionPad = true;
			}

			// A stop requested by BeginStopIssuing completes once issuing is paused or done.
			// During an order run, the remaining order queues are dropped.
			if (_waitClearIssuingDone && (IssuingManager.IsIssuingPaused() || IssuingManager.IsIssuingDone()))
			{
				if (_closingOrders)
				{
					_ordersIndex = 0;
					_ordersQuantity = 0;
					_ordersToClose = null;
					_orderPaymentsToClose = null;
				}
				_waitClearIssuingDone = false;
				updateActionPad = true;
				IssuingManager.FinishStopIssuing(_currentContext);
			}
			else if (_waitIssuingDoneNewTransaction && IssuingManager.IsIssuingDone())
			{
                // A fresh Guid marks this block, so RestoreUserInteraction releases exactly the
                // block taken here.
                Guid blocking = Guid.NewGuid();
                BlockUserInteraction(blocking);

                _waitIssuingDoneNewTransaction = false;
				updateActionPad = true;
				IssuingManager.BeforeNewTransaction();
				// Captured before MakeNewTransaction replaces it, so the invoices refer to the
				// transaction that was just issued.
				TransactionView oldTransaction = _currentContext.Transaction;
				MakeNewTransaction();
				if (CheckAutomaticInvoice(true))
				{
					DoInvoicesOfTransaction(oldTransaction, false);
				}
                RestoreUserInteraction(blocking);
            }

			if (updateActionPad)
			{
				UpdateActionPad();
				UpdateCurrentOperationOrderVoucher();
				UpdateEnabledActions(false);
			}
		}

		/// <summary>
		/// Returns false when there are no reports or invoicing is on demand. Otherwise, any
		/// non-null report not in OnDemand mode counts as automatic, and if any automatic report
		/// shows keycard serial numbers, continueTransaction becomes false. Example: reports
		/// [OnDemand, automatic with keycard display] give true for issuingDone true and false for
		/// issuingDone false.
		/// </summary>
		private Boolean CheckAutomaticInvoice(Boolean issuingDone)
		{
			if (_invoiceReports == null || _invoiceReports.Length == 0 || _invoiceOnDemand)
			{
				return false;
			}
			bool hasAutomaticInvoice = false;
			bool continueTransaction = true;
			foreach (InvoiceReportView invoiceReport in _invoiceReports)
			{
				if (invoiceReport != null && invoiceReport.ProductionMode != InvoiceProductionModeEnum.OnDemand)
				{
					hasAutomaticInvoice = true;
					if (invoiceReport.KeycardSerialNumberDisplay)
					{
						continueTransaction = false;
					}
				}
			}
			if (!hasAutomaticInvoice)
			{
				return false;
			}
			if (issuingDone)
			{
				return !continueTransaction;
			}
			return continueTransaction;
		}

		/// <summary>
		/// The issuing follow-up stops with the window: a disposed manager follows nothing up.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// tmrFollowUp stays null when InitIssuing returned early or never ran.
			if (disposing && tmrFollowUp != null)
			{
				tmrFollowUp.Stop();
				tmrFollowUp.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Initializes the issuing manager, starts the follow-up timer and starts issuing for the
		/// displayed product operations. Each non-custom operation with a ProductOperationView tag
		/// is started always when the end of operation is automatic, and otherwise only when its
		/// status is NotStarted or InProgress.
		/// </summary>
		private void InitIssuing()
		{
			// do not init issuing in TransactionBasedOrderProcessing2 if no orderId is set
			if (_currentContext.Login.LoginMode == LoginModeEnum.OrderProcessing2 && String.IsNullOrEmpty(_currentContext.Transaction.OrderId))
			{
				return;
			}
			IssuingManager.Init(this);
			// A Windows Forms timer raises Tick on the UI thread, so the tick handler can touch
			// controls and context directly.
			tmrFollowUp = new System.Windows.Forms.Timer();
			tmrFollowUp.Interval = 500;
			tmrFollowUp.Start();
			IssuingManager.EnableIssuingFollowUp(true, this);
			tmrFollowUp.Tick += new EventHandler(tmrFollowUp_Tick);

			foreach (Operation operation in _operationsToDisplay)
			{
				if (operation.Type != OperationTypeEnum.CustomOperation)
				{
					ProductOperationView productOperation = (ProductOperationView)operation.Tag;
					if (productOperation != null)
					{
						Boolean startIssuing = false;
						if (IssuingManager.IsAutomaticEndOfOperation(_currentContext))
						{
							startIssuing = true;
						}
						else
						{
							ProductOperationIssuingStatusView productOperationIssuingStatus = IssuingServiceManager.MyInstance.GetProductOperationIssuingStatus(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, productOperation);
							if (productOperationIssuingStatus != null)
							{
								if (productOperationIssuingStatus.Status == IssuingStatusEnum.NotStarted || productOperationIssuingStatus.Status == IssuingStatusEnum.InProgress)
								{
									startIssuing = true;
								}
							}
						}
						if (startIssuing)
						{
							IssuingManager.StartTicketsIssuing(_currentContext, productOperation);
						}
					}
				}
			}
		}

		/// <summary>
		/// The flag is set only when the manager accepts the stop; the next tick that sees issuing
		/// paused or done calls FinishStopIssuing.
		/// </summary>
		private void BeginStopIssuing()
		{
			if (!IssuingManager.BeginStopIssuing(_currentContext))
			{
				return;
			}
			_waitClearIssuingDone = true;
		}

		#endregion issuing

		#region supervisor mode

		#region additional data

		/// <summary>
		/// Asks for one string between minLength and maxLength through the additional-data window.
		/// If ShowTheWindow is false, the process is finished without display, and the message box
		/// handler is attached only for that call. Returns null on cancel or when the result does
		/// not hold exactly one attribute. Returns an empty string when that attribute is null, and
		/// its value otherwise.
		/// </summary>
		internal String InputStringMessage(String caption, String header, Icon icon, String definition, String prompt, Int32 minLength, Int32 maxLength)
		{
			AttributeTypeView attributeType = new StringAttributeTypeView("InputString", prompt, null, AttributeValueRestrictionsEnum.None, minLength, maxLength, CharacterCasingEnum.None);
			AttributeView attribute = null;
			using (AdditionalDataWindowManager dlg = new AdditionalDataWindowManager(_currentContext, new AttributeTypeView[] { attributeType }, caption, header, icon, definition, false))
			{
				if (dlg.ShowTheWindow())
				{
					ShowAdditionalDataWindowManager(dlg, false);
				}
				else
				{
					dlg.StandardMessageBoxRequired += new StandardMessageBoxEventHandler(AdditionalDataWindowManager_StandardMessageBoxRequired);
					if (dlg.FinishProcess(false))
					{
						dlg.DialogResult = DialogResult.OK;
					}
					else
					{
						dlg.DialogResult = DialogResult.Cancel;
					}
					dlg.StandardMessageBoxRequired -= new StandardMessageBoxEventHandler(AdditionalDataWindowManager_StandardMessageBoxRequired);
				}
				if (dlg.DialogResult != DialogResult.OK)
				{
					return null;
				}
				if (dlg.AttributeViewResult == null || dlg.AttributeViewResult.Length != 1)
				{
					return null;
				}
				attribute = dlg.AttributeViewResult[0];
			}
			// Runs after the using block, so the dialog has already been disposed when collection
			// starts.
			GC.Collect();
			GC.WaitForPendingFinalizers();
			GC.Collect();
			if (attribute == null)
			{
				return String.Empty;
			}
			return (String)attribute.Value;
		}

		#endregion additional data

		/// <summary>
		/// Builds a Supervisor-mode login that copies company, culture and sale profile from the
		/// current login, and shows the login dialog as a secondary window. It returns the
		/// validated login only on OK with a non-null result, otherwise null. The cursor is Default
		/// while the dialog is open and is restored at the end.
		/// </summary>
		internal LoginView GetSupervisorLogin()
		{
			Cursor oldCursor = Cursor;
			Cursor = Cursors.WaitCursor;

			LoginView login = new LoginView();
			login.CompanyId = _currentContext.Login.CompanyId;
			login.CultureId = _currentContext.Login.CultureId;
			login.LoginMode = LoginModeEnum.Supervisor;
			login.SaleProfileId = _currentContext.Login.SaleProfileId;
			login.SaleProfilePassword = _currentContext.Login.SaleProfilePassword;
			LoginView supervisorLogin = null;
			using (LoginWindowManager dlg = new LoginWindowManager(_currentContext.Login, login, LoginWindowManager.LoginWindowManagerUsageEnum.SupervisorLogin))
			{
				Cursor = Cursors.Default;
				OnSecondaryWindowRequired(new SecondaryWindowEventArgs(dlg, null));
				Cursor = Cursors.WaitCursor;

				if ((dlg.DialogResult == DialogResult.OK) && (dlg.ValidatedLogin != null))
				{
					supervisorLogin = dlg.ValidatedLogin;
				}
			}

			Cursor = oldCursor;

			return supervisorLogin;
		}

		/// <summary>
		/// Refuses a supervisor who is the same user as the current login. It opens the shift under
		/// the supervisor, then swaps the context login and refreshes preferences, the operator
		/// information and the lights.
		/// </summary>
		private void ConnectAsSupervisor()
		{
			Cursor oldCursor = Cursor;
			Cursor = Cursors.WaitCursor;

			LoginView supervisorLogin = GetSupervisorLogin();
			if (supervisorLogin != null)
			{
				if (supervisorLogin.UserId == _currentContext.Login.UserId)
				{
					OnStandardMessageBoxRequired(new StandardMessageBoxEventArgs(FindMessage(LocalizationEnum.InvalidSupervisor), ApplicationServiceManager.MyInstance.GetApplicationTitle(), StandardMessageBoxButtons.Ok, StandardMessageBoxIcon.Warning));
					Cursor = oldCursor;
					return;
				}
				Cursor = Cursors.WaitCursor;
				// Set before OpenShift so that DisconnectSupervisor, called on failure below, has
				// a login to reopen the shift with.
				if (_cashierLogin == null)
				{
					_cashierLogin = _currentContext.Login;
				}
				ValidationView validation = ShiftServiceManager.MyInstance.OpenShift(supervisorLogin, _currentContext.Shift);
				if (validation != null && !validation.Value)
				{
					Cursor = Cursors.Default;
					OnStandardMessageBoxRequired(new StandardMessageBoxEventArgs(validation.Message, ApplicationServiceManager.MyInstance.GetApplicationTitle(), StandardMessageBoxButtons.Ok, StandardMessageBoxIcon.Warning));
					Cursor = Cursors.WaitCursor;
					DisconnectSupervisor();
					Cursor = oldCursor;
					return;
				}

				_cashierLogin = _currentContext.Login;
				_currentContext.Login = supervisorLogin;
				UpdateContextWithPreferredData(PreferredDataEnum.All);
				UpdateCurrentOperation();

				UserView supervisorUser = LoginServiceManager.MyInstance.GetUser(_currentContext.Login, _currentContext.Login.UserId);
				String operatorTitle = FindMessage(LocalizationEnum.Supervisor);
				// Falls back to the login Id when the supervisor's user record cannot be found.
				String operatorInformation = supervisorUser != null ? supervisorUser.StringRepresentation : _currentContext.Login.Id;
				UpdateInformationData(false, operatorTitle, operatorInformation);

				OnPropertyChanged(new PropertyChangedEventArgs("LightsMode"));

				UpdateActionPad();
			}

			Cursor = oldCursor;
		}

		/// <summary>
		/// Reopens the shift with _cashierLogin and puts that login back in the context. If the
		/// shift is rejected, the message is shown and the supervisor stays connected.
		/// </summary>
		private void DisconnectSupervisor()
		{
			Cursor oldCursor = Cursor;
			Cursor = Cursors.WaitCursor;

			ValidationView validation = ShiftServiceManager.MyInstance.OpenShift(_cashierLogin, _currentContext.Shift);
			if (validation != null && !validation.Value)
			{
				Cursor = Cursors.Default;
				OnStandardMessageBoxRequired(new StandardMessageBoxEventArgs(validation.Message, ApplicationServiceManager.MyInstance.GetApplicationTitle(), StandardMessageBoxButtons.Ok, StandardMessageBoxIcon.Warning));
				return;
			}

			_currentContext.Login = _cashierLogin;
			_cashierLogin = null;
			UpdateContextWithPreferredData(PreferredDataEnum.All);
			UpdateCurrentOperation();

			UpdateInformationData(true, null, null);

			OnPropertyChanged(new PropertyChangedEventArgs("LightsMode"));

			UpdateActionPad();

			Cursor = oldCursor;
		}

		#endregion supervisor mode

		#region lock

		/// <summary>
		/// The template login copies every identifying field of the current login, so the unlock
		/// dialog is tied to the same account. The application is locked only if the lock right is
		/// granted. The outer loop shows the locked message with one unlock button; the inner loop
		/// repeats the unlock dialog. A rejected login shows its warning and asks again, and a
		/// cancelled dialog goes back to the locked message. Only a successful SetLogin leaves both
		/// loops.
		/// </summary>
		private void RunLockApplication()
		{
			Cursor oldCursor = Cursor;
			Cursor = Cursors.WaitCursor;

			LoginView login = new LoginView();
			login.CompanyId = _currentContext.Login.CompanyId;
			login.CultureId = _currentContext.Login.CultureId;
			login.Id = _currentContext.Login.Id;
			login.Image = _currentContext.Login.Image;
			login.ImagePlacement = _currentContext.Login.ImagePlacement;
			login.LoginMode = _currentContext.Login.LoginMode;
			login.SaleProfileId = _currentContext.Login.SaleProfileId;
			login.SaleProfilePassword = _currentContext.Login.SaleProfilePassword;
			login.StringRepresentation = _currentContext.Login.StringRepresentation;
			login.UserId = _currentContext.Login.UserId;

			ValidationView validation = LoginServiceManager.MyInstance.SetLoginRight(_currentContext.Login, LoginFunctionEnum.LockAndUnlockApplication, true);
			HelperClass.ShowValidationViewMessage(this, validation);
			if (validation == null || validation.Value)
			{
				IsLocked = true;

				Boolean unlocked = false;
				while (!unlocked)
				{
					OneToOneRelationStruct unlockButton = new OneToOneRelationStruct("cmdUnlock", FindMessage(LocalizationEnum.UnlockApplicationButtonLabel));
					HelperClass.ShowInformationMessageBox(this, FindMessage(LocalizationEnum.LockedApplicationMessage), String.Empty, new List<OneToOneRelationStruct>() { unlockButton }, unlockButton);

					Boolean invalidLogin = false;
					while (!invalidLogin && !unlocked)
					{
						using (LoginWindowManager dlg = new LoginWindowManager(_currentContext.Login, login, LoginWindowManager.LoginWindowManagerUsageEnum.UnlockApplicationLogin))
						{
							Cursor = Cursors.Default;
							OnSecondaryWindowRequired(new SecondaryWindowEventArgs(dlg, null));
							Cursor = Cursors.WaitCursor;

							invalidLogin = false;
							if ((dlg.DialogResult == DialogResult.OK) && (dlg.ValidatedLogin != null))
							{
								validation = LoginServiceManager.MyInstance.SetLogin(dlg.ValidatedLogin);
								if (validation != null && validation.Value)
								{
									unlocked = true;
									// unlocked is now true, so the inner loop condition fails and
									// the outer loop ends too.
									continue;
								}
								else if (validation != null)
								{
									HelperClass.ShowWarningMessageBox(this, validation.Message, String.Empty);
								}
							}
							else
							{
								invalidLogin = true;
							}
						}
					}
				}

				// The lock right is released only after a successful unlock.
				IsLocked = false;
				validation = LoginServiceManager.MyInstance.SetLoginRight(_currentContext.Login, LoginFunctionEnum.LockAndUnlockApplication, false);
				HelperClass.ShowValidationViewMessage(this, validation);
			}

			Cursor = oldCursor;
		}

		#endregion lock

		/// <summary>
		/// Passes every entry of _invoiceReports to DoSingleInvoiceOfTransaction, including null
		/// ones and without filtering by production mode; does nothing when no reports are set.
		/// </summary>
		private void DoInvoicesOfTransaction(TransactionView transaction, Boolean withOrderEMail)
		{
			if (_invoiceReports == null || _invoiceReports.Length == 0)
			{
				return;
			}

			foreach (InvoiceReportView invoiceReport in _invoiceReports)
			{
				DoSingleInvoiceOfTransaction(invoiceReport, transaction, withOrderEMail);
			}
		}
	}
}
