/*
 * Reads data carriers and applies them to the sale, opens the carrier viewer, recycles carriers
 * one after another, remembers list selections per entity type and ends a transaction. Service
 * calls return a ValidationView that is shown to the user. In these methods a null result counts
 * as success and Value false stops the step. Both card-reading methods reject a failed read the
 * same way before any service work. Recycling is split between a UI loop and a worker run under a
 * waiting form. They share instance fields, and the worker returns early wherever the user must
 * answer or a message must be shown.
 */
using System;
using System.Collections.Generic;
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
namespace Torvozo.CashDeskApplication
{
	internal partial class CashDeskWindowManager : Torvozo.CashDeskPresentationLayer.CashDeskWindowManager
	{

		/// <summary>
		/// Reads a card-holder carrier and returns an order pad for the B2C customer linked to its
		/// id, or null. It changes neither the current customer nor the transaction.
		/// </summary>
		private OrderObjectPadWindowManager ReadAndSelectOrderOfCardOwner()
		{
			// The caller's cursor is saved so that every exit path can restore it after the wait
			// cursor.
			Cursor cursor = this.Cursor;
			this.Cursor = Cursors.WaitCursor;
			bool processResult;
			ReadDataCarrierExView result = DataCarrierHelperClass.ReadDataCarrier(this, Torvozo.CashDeskPresentationLayer.DataCarrierLoadingMediumEnum.CardHolder, _currentContext, out processResult);
			// A read counts as failed when processResult is true or when no carrier id came back.
			// Only the processResult false case shows an error; a true processResult returns null
			// without a message.
			if (processResult || result == null || result.DataCarrier == null || string.IsNullOrEmpty(result.DataCarrier.Id))
			{
				// The default cursor is set while the message box is shown, and the saved cursor
				// is put back just after.
				this.Cursor = Cursors.Default;
				if (!processResult)
				{
					// The service's own error text is used when present; otherwise the localized
					// invalid-carrier message is shown.
					string text = (result == null || string.IsNullOrEmpty(result.ErrorMessage)) ? FindMessage(CashDeskWindowManager.LocalizationEnum.InvalidDataCarrier) : result.ErrorMessage;
					Torvozo.Application.HelperClass.ShowValidationViewMessage(this, new ValidationView(false, text));
				}
				this.Cursor = cursor;
				return null;
			}
			DataCarrierView dataCarrier = result.DataCarrier;
			// A missing context or login gives a null services login, which is passed as is to the
			// CRM helper calls.
			Torvozo.Services.LoginView serviceLoginView = (_currentContext == null || _currentContext.Login == null) ? null : _currentContext.Login.GetServicesLogin();
			string b2CCustomerId = string.Empty;
			if (CRMApplicationHelper.IsB2CCustomerSelectionAllowed(serviceLoginView))
			{
				// A card with no linked customer yields an empty id, which leads to the optional
				// warning below rather than a pad.
				b2CCustomerId = CRMApplicationHelper.GetB2CCustomerIdFromCardId(serviceLoginView, dataCarrier.Id);
				if (!string.IsNullOrEmpty(b2CCustomerId))
				{
					OrderObjectPadWindowManager cardOwnerOrderPad = new OrderObjectPadWindowManager(serviceLoginView, b2CCustomerId, false);
					this.Cursor = cursor;
					return cardOwnerOrderPad;
				}
			}
			// The warning is shown only when the CRM setting asks for it; in both cases the method
			// returns null.
			if (string.IsNullOrEmpty(b2CCustomerId) && CRMApplicationHelper.WarnIfNullOnB2CCustomerSelection(serviceLoginView))
			{
				ValidationView vv = new ValidationView(true, FindMessage(CashDeskWindowManager.LocalizationEnum.NoB2CCustomerFound));
				Torvozo.Application.HelperClass.ShowValidationViewMessage(this, vv);
			}
			this.Cursor = cursor;
			return null;
		}

		/// <summary>
		/// Reads a card-holder carrier, makes its linked B2C customer current when valid, and
		/// writes the carrier into the transaction and product operation inside one persistence
		/// bracket. It then adds the carrier's product operations to the sale and resets the
		/// catalog view. showB2CCustomerFromDataCarrier opens the customer sheet before the link is
		/// validated.
		/// </summary>
		private void ReadAndSelectDataCarrier(bool showB2CCustomerFromDataCarrier)
		{
			Cursor cursor = this.Cursor;
			this.Cursor = Cursors.WaitCursor;
			bool processResult;
			ReadDataCarrierExView result = DataCarrierHelperClass.ReadDataCarrier(this, Torvozo.CashDeskPresentationLayer.DataCarrierLoadingMediumEnum.CardHolder, _currentContext, out processResult);
			// Same failure test as in ReadAndSelectOrderOfCardOwner: a failed read returns with
			// nothing changed.
			if (processResult || result == null || result.DataCarrier == null || string.IsNullOrEmpty(result.DataCarrier.Id))
			{
				this.Cursor = Cursors.Default;
				if (!processResult)
				{
					string text = (result == null || string.IsNullOrEmpty(result.ErrorMessage)) ? FindMessage(CashDeskWindowManager.LocalizationEnum.InvalidDataCarrier) : result.ErrorMessage;
					Torvozo.Application.HelperClass.ShowValidationViewMessage(this, new ValidationView(false, text));
				}
				this.Cursor = cursor;
				return;
			}
			DataCarrierView dataCarrier = result.DataCarrier;
			this.Cursor = Cursors.WaitCursor;
			Torvozo.Services.LoginView serviceLoginView = (_currentContext == null || _currentContext.Login == null) ? null : _currentContext.Login.GetServicesLogin();
			DataCarrierServiceManager.MyInstance.TranslateDataCarrierId(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, string.Empty);
			B2CCustomerView b2cCustomerViewToBe = null;
			if (CRMApplicationHelper.IsB2CCustomerSelectionAllowed(serviceLoginView))
			{
				// The carrier id is mapped to a customer id; empty means no customer is linked to
				// this card.
				string text = CRMApplicationHelper.GetB2CCustomerIdFromCardId(serviceLoginView, dataCarrier.Id);
				if (!string.IsNullOrEmpty(text))
				{
					if (showB2CCustomerFromDataCarrier && !string.IsNullOrEmpty(text))
					{
						this.Cursor = Cursors.Default;
						// The property sheet is shown modally through the secondary-window event
						// and disposed when it closes. The id is then read again, so the
						// validation below uses the link as it stands after the sheet.
						using (B2CCustomerPropertySheetWindowManager secondaryWindowManager = new B2CCustomerPropertySheetWindowManager(_currentContext.Login, text))
						{
							base.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(secondaryWindowManager, null));
						}
						this.Cursor = Cursors.WaitCursor;
						text = CRMApplicationHelper.GetB2CCustomerIdFromCardId(serviceLoginView, dataCarrier.Id);
					}
					if (!string.IsNullOrEmpty(text))
					{
						// The card-to-customer check is shown to the user, and the customer is
						// loaded only when it passes or returns null.
						ValidationView validationView = CRMApplicationHelper.ValidateCardForB2CCustomer(serviceLoginView, dataCarrier.Id, text);
						Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);
						if (validationView == null || validationView.Value)
						{
							b2cCustomerViewToBe = B2CCustomerServiceManager.MyInstance.GetB2CCustomer(_currentContext.Login, text);
						}
					}
				}
			}
			// SetCurrent is called even with null, so a card without a valid customer leaves no
			// customer selected.
			SetCurrent(b2cCustomerViewToBe);
			if (b2cCustomerViewToBe == null && CRMApplicationHelper.WarnIfNullOnB2CCustomerSelection(serviceLoginView))
			{
				ValidationView vv = new ValidationView(true, FindMessage(CashDeskWindowManager.LocalizationEnum.NoB2CCustomerFound));
				Torvozo.Application.HelperClass.ShowValidationViewMessage(this, vv);
			}
			// BeginPersistence opens a bracket closed by EndPersistence below. beginValidation is
			// reused for every step, so one failure skips the later steps and ends persistence
			// with false.
			ValidationView beginValidation = TransactionServiceManager.MyInstance.BeginPersistence( _currentContext.Login,  _currentContext.Shift,  _currentContext.Transaction);
			Torvozo.Application.HelperClass.ShowValidationViewMessage(this, beginValidation);
			if (beginValidation == null || beginValidation.Value)
			{
				// Example: if the transaction update returns Value false, the product operation
				// update is skipped and EndPersistence receives false. A null result lets the
				// chain go on.
				beginValidation = DataCarrierServiceManager.MyInstance.UpdateTransactionFromDataCarrier(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, dataCarrier);
				Torvozo.Application.HelperClass.ShowValidationViewMessage(this, beginValidation);
				base.OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("TransactionImage"));
				// The id is translated only when the transaction now holds this carrier's id,
				// meaning the update actually attached it.
				if (!string.IsNullOrEmpty(_currentContext.Transaction.DataCarrierId) && _currentContext.Transaction.DataCarrierId == dataCarrier.Id)
				{
					DataCarrierServiceManager.MyInstance.TranslateDataCarrierId(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _currentContext.Transaction.DataCarrierId);
				}
			}
			if (beginValidation == null || beginValidation.Value)
			{
				beginValidation = DataCarrierServiceManager.MyInstance.UpdateProductOperationFromDataCarrier(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, dataCarrier);
				Torvozo.Application.HelperClass.ShowValidationViewMessage(this, beginValidation);
				if (!string.IsNullOrEmpty(_currentContext.ProductOperation.DataCarrierId) && _currentContext.ProductOperation.DataCarrierId == dataCarrier.Id)
				{
					DataCarrierServiceManager.MyInstance.TranslateDataCarrierId(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _currentContext.ProductOperation.DataCarrierId);
				}
			}
			// The success flag passed in is true only when the last step ran without a Value false
			// result. EndPersistence's own result replaces beginValidation and is shown.
			beginValidation = TransactionServiceManager.MyInstance.EndPersistence(beginValidation == null || beginValidation.Value);
			Torvozo.Application.HelperClass.ShowValidationViewMessage(this, beginValidation);
			// The operation list is refreshed only if the transaction or the product operation now
			// carries this carrier.
			if (_currentContext.Transaction.DataCarrierId == dataCarrier.Id || _currentContext.ProductOperation.DataCarrierId == dataCarrier.Id)
			{
				UpdateOperationsToShowWithTransactionData();
			}
			// The operations stored on the carrier are fetched after persistence, whatever its
			// outcome.
			ProductOperationView[] productOperations = DataCarrierServiceManager.MyInstance.GetProductOperationsFromDataCarrier(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, dataCarrier);
			if (productOperations == null || productOperations.Length == 0)
			{
				// An empty or null list raises a warning only when the service says one is wanted
				// for this carrier.
				if (DataCarrierServiceManager.MyInstance.WarnIfNullProductOperationsOnDataCarrierSelection(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, dataCarrier))
				{
					ValidationView vv = new ValidationView(true, FindMessage(CashDeskWindowManager.LocalizationEnum.NoProductOperationsFound));
					Torvozo.Application.HelperClass.ShowValidationViewMessage(this, vv);
				}
			}
			else if (!AddProductOperations(productOperations, true))
			{
				// When AddProductOperations returns false, the context falls back to the preferred
				// data for data-carrier mode.
				UpdateContextWithPreferredData(PreferredDataEnum.DataCarrierMode);
			}
			ChangePriceCategoryForFlexible = true;
			SetCurrent(_catalog, true);
			this.Cursor = cursor;
		}

		/// <summary>
		/// Opens the carrier viewer for the given medium, ejects the carrier when it closes, and
		/// adds the operations chosen in the viewer.
		/// </summary>
		private void ShowDataCarrierView(Torvozo.CashDeskPresentationLayer.DataCarrierLoadingMediumEnum medium)
		{
			Cursor cursor = this.Cursor;
			this.Cursor = Cursors.WaitCursor;
			using (DataCarrierViewWindowManager secondaryWindowManager = new DataCarrierViewWindowManager(_currentContext))
			{
				this.Cursor = Cursors.Default;
				// This event shows the viewer modally, so the code below runs only after it
				// closes. The cursor is set to default while it is open.
				OnDataCarrierViewWindowRequired(new DataCarrierViewWindowEventArgs(secondaryWindowManager, this, medium));
				this.Cursor = Cursors.WaitCursor;
				base.OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("TransactionImage"));
				// Ejection runs whatever the dialog result was. A Value false result returns
				// early, so the chosen operations are not added; the using block still disposes
				// the viewer, but the collection below is skipped.
				ValidationView vv = DataCarrierServiceManager.MyInstance.EjectDataCarrier();
				Torvozo.Application.HelperClass.ShowValidationViewMessage(this, vv);
				if (vv != null && !vv.Value)
				{
					this.Cursor = cursor;
					return;
				}
				// Operations are added only when the dialog ended with OK and at least one
				// operation was chosen.
				if (secondaryWindowManager.DialogResult == DialogResult.OK && secondaryWindowManager.OperationsToAdd != null && secondaryWindowManager.OperationsToAdd.Length != 0)
				{
					AddProductOperations(secondaryWindowManager.OperationsToAdd, true);
				}
			}
			// Forces a full collection, waits for finalizers, and collects again, so objects
			// released by those finalizers are reclaimed too.
			System.GC.Collect();
			System.GC.WaitForPendingFinalizers();
			System.GC.Collect();
			this.Cursor = cursor;
		}

		/// <summary>
		/// Starts a new transaction before a B2B customer is modified.
		/// </summary>
		internal void UpdateSaleBeforeB2BCustomerModification()
		{
			MakeNewTransaction();
		}

		/// <summary>
		/// Maps an action pad action to the type name of the view it works on, such as
		/// "CatalogView" for OpenCatalogAndShowInformations. New, open and show variants of one
		/// entity share a key, so they share one remembered selection. Null or unlisted actions
		/// give an empty string.
		/// </summary>
		private string GetKey(Torvozo.Services.ActionInfoView actionInfoView)
		{
			if (actionInfoView == null)
			{
				return string.Empty;
			}
			switch (actionInfoView.Action)
			{
			case Torvozo.Services.ActionPadActionEnum.CreateB2CCustomer:
			case Torvozo.Services.ActionPadActionEnum.CreateB2CCustomerAndShowInformations:
			case Torvozo.Services.ActionPadActionEnum.ModifyB2CCustomer:
			case Torvozo.Services.ActionPadActionEnum.ShowB2CCustomerInformations:
				return typeof(B2CCustomerView).Name;
			case Torvozo.Services.ActionPadActionEnum.CreateB2BCustomer:
			case Torvozo.Services.ActionPadActionEnum.CreateB2BCustomerAndShowInformations:
			case Torvozo.Services.ActionPadActionEnum.ModifyB2BCustomer:
			case Torvozo.Services.ActionPadActionEnum.ShowB2BCustomerInformations:
				return typeof(B2BCustomerView).Name;
			case Torvozo.Services.ActionPadActionEnum.NewCatalog:
			case Torvozo.Services.ActionPadActionEnum.NewCatalogAndShowInformations:
			case Torvozo.Services.ActionPadActionEnum.OpenCatalog:
			case Torvozo.Services.ActionPadActionEnum.OpenCatalogAndShowInformations:
				return typeof(CatalogView).Name;
			case Torvozo.Services.ActionPadActionEnum.NewPriceCategory:
			case Torvozo.Services.ActionPadActionEnum.NewPriceCategoryAndShowInformations:
			case Torvozo.Services.ActionPadActionEnum.OpenPriceCategory:
			case Torvozo.Services.ActionPadActionEnum.OpenPriceCategoryAndShowInformations:
				return typeof(PriceCategoryView).Name;
			case Torvozo.Services.ActionPadActionEnum.NewProductCategory:
			case Torvozo.Services.ActionPadActionEnum.NewProductCategoryAndShowInformations:
			case Torvozo.Services.ActionPadActionEnum.OpenProductCategory:
			case Torvozo.Services.ActionPadActionEnum.OpenProductCategoryAndShowInformations:
				return typeof(ProductCategoryView).Name;
			case Torvozo.Services.ActionPadActionEnum.NewConsumerCategory:
			case Torvozo.Services.ActionPadActionEnum.NewConsumerCategoryAndShowInformations:
			case Torvozo.Services.ActionPadActionEnum.OpenConsumerCategory:
			case Torvozo.Services.ActionPadActionEnum.OpenConsumerCategoryAndShowInformations:
				return typeof(ConsumerCategoryView).Name;
			case Torvozo.Services.ActionPadActionEnum.NewValidityCategory:
			case Torvozo.Services.ActionPadActionEnum.NewValidityCategoryAndShowInformations:
			case Torvozo.Services.ActionPadActionEnum.OpenValidityCategory:
			case Torvozo.Services.ActionPadActionEnum.OpenValidityCategoryAndShowInformations:
				return typeof(ValidityCategoryView).Name;
			case Torvozo.Services.ActionPadActionEnum.NewProduct:
			case Torvozo.Services.ActionPadActionEnum.NewProductAndShowInformations:
			case Torvozo.Services.ActionPadActionEnum.OpenProduct:
			case Torvozo.Services.ActionPadActionEnum.OpenProductAndShowInformations:
				return typeof(ProductView).Name;
			case Torvozo.Services.ActionPadActionEnum.NewOrder:
			case Torvozo.Services.ActionPadActionEnum.NewOrderAndShowProcessesVisualisation:
			case Torvozo.Services.ActionPadActionEnum.OpenOrder:
				return typeof(OrderView).Name;
			default:
				return string.Empty;
			}
		}

		/// <summary>
		/// Remembers id as the last selection for the action's entity key, overwriting any earlier
		/// one. Null actions, empty ids and actions without a key are ignored.
		/// </summary>
		private void SetLastSelectedId(Torvozo.Services.ActionInfoView actionInfoView, string id)
		{
			if (actionInfoView == null || string.IsNullOrEmpty(id))
			{
				return;
			}
			string key = GetKey(actionInfoView);
			if (string.IsNullOrEmpty(key))
			{
				return;
			}
			_lastSelectedValuesInList[key] = id;
		}

		/// <summary>
		/// Returns the id stored by SetLastSelectedId for the action's entity key, or an empty
		/// string when nothing was stored or the action has no key.
		/// </summary>
		private string GetLastSelectedId(Torvozo.Services.ActionInfoView actionInfoView)
		{
			if (actionInfoView == null)
			{
				return string.Empty;
			}
			string key = GetKey(actionInfoView);
			if (string.IsNullOrEmpty(key) || !_lastSelectedValuesInList.ContainsKey(key))
			{
				return string.Empty;
			}
			return _lastSelectedValuesInList[key];
		}

		/// <summary>
		/// Shows an additional data window. When it is not used for payment, the window is
		/// bracketed by start and stop of product attribute editing.
		/// </summary>
		internal void ShowAdditionalDataWindowManager(IAdditionalDataWindowManager additionalDataWindowManager, bool usedForPayment)
		{
			if (!usedForPayment)
			{
				ValidationView vv = ProductAdditionalDataServiceManager.MyInstance.StartProductAttributesEdition(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, AttributeEditionModeEnum.AttributesForProductAttributesOrigin);
				Torvozo.Application.HelperClass.ShowValidationViewMessage(this, vv);
				// A failed start returns before the window is shown, so no stop call is made for
				// it.
				if (vv != null && !vv.Value)
				{
					return;
				}
			}
			base.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(additionalDataWindowManager, null));
			if (!usedForPayment)
			{
				// The stop call runs after the window closes, whatever the user did in it.
				ValidationView validationView = ProductAdditionalDataServiceManager.MyInstance.StopProductAttributesEdition(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, AttributeEditionModeEnum.AttributesForProductAttributesOrigin);
				Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);
			}
		}

		/// <summary>
		/// Recycles carriers in a single service call using a recycling medium chosen by the user.
		/// It keeps no counters and uses no worker.
		/// </summary>
		private void DoRecycleInSeries()
		{
			ListAttributeTypeView mediumAttributeType = DataCarrierServiceManager.MyInstance.GetRecyclingMedia(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
			// With no recycling media configured, nothing happens and no message is shown.
			if (mediumAttributeType == null || mediumAttributeType.List == null || mediumAttributeType.List.Length == 0)
			{
				return;
			}
			AttributeView attributeView = new AttributeView();
			attributeView.AttributeTypeId = mediumAttributeType.Id;
			attributeView.Value = mediumAttributeType.DefaultValue;
			// A choice window appears only when there are two or more media. With one medium the
			// default value is used, or the first item if the default is null.
			if (mediumAttributeType.List.Length > 1)
			{
				using (IListDataControlManager dataControlManager = Torvozo.Application.HelperClass.GetListAttributeTypeViewControlManager(mediumAttributeType))
				{
					using (ControlListData controlListData = new ControlListData(dataControlManager))
					{
						SecondaryWindowManager windowManager = new SecondaryWindowManager();
						windowManager.TitleIcon = MediumTypeDisplay.MyInstanceForRecycling.Icon;
						windowManager.DefinitionImage = MediumTypeDisplay.MyInstanceForRecycling.Image;
						windowManager.DefinitionText = MediumTypeDisplay.MyInstanceForRecycling.GlossaryDefinition;
						windowManager.TitleText = MediumTypeDisplay.MyInstanceForRecycling.PluralText;
						windowManager.Size = PresentationLayerHelper.cSecondaryWindowBigSize;
						SecondaryWindowEventArgs e = new SecondaryWindowEventArgs(windowManager, controlListData);
						base.OnSecondaryWindowRequired(e);
						// Closing the choice window with anything but OK cancels the whole
						// recycling.
						if (windowManager.DialogResult != DialogResult.OK)
						{
							return;
						}
						ListItem listItem = (ListItem)dataControlManager.Value;
						ListItemView value = null;
						if (listItem != null)
						{
							value = new ListItemView(listItem.Id, listItem.Name);
						}
						attributeView.Value = value;
					}
				}
			}
			// Example: if the user confirms without selecting a row, Value is null and the first
			// listed medium is used.
			if (attributeView.Value == null && mediumAttributeType.List.Length != 0)
			{
				attributeView.Value = mediumAttributeType.List[0];
			}
			this.Cursor = Cursors.WaitCursor;
			ValidationView serviceValidationView = DataCarrierServiceManager.MyInstance.RecycleDataCarriers(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, attributeView);
			this.Cursor = Cursors.Default;
			// Only results that carry a message text are shown; a silent success shows nothing.
			if (serviceValidationView != null && !string.IsNullOrEmpty(serviceValidationView.Message))
			{
				Torvozo.Application.HelperClass.ShowValidationViewMessage(this, serviceValidationView);
			}
		}

		/// <summary>
		/// Recycles carriers one at a time. The medium is chosen as in DoRecycleInSeries but kept
		/// in _recyclingMedium for the worker. The loop runs DoRecyclingAsync under a waiting form,
		/// and each time the worker returns it handles the question or message that stopped it. It
		/// loops while a carrier is pending, then shows the recycled/total count.
		/// </summary>
		private void DoRecycleDataCarriers()
		{
			ListAttributeTypeView mediumAttributeType = DataCarrierServiceManager.MyInstance.GetRecyclingMedia(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
			if (mediumAttributeType == null || mediumAttributeType.List == null || mediumAttributeType.List.Length == 0)
			{
				return;
			}
			_recyclingMedium = new AttributeView();
			_recyclingMedium.AttributeTypeId = mediumAttributeType.Id;
			_recyclingMedium.Value = mediumAttributeType.DefaultValue;
			if (mediumAttributeType.List.Length > 1)
			{
				using (IListDataControlManager dataControlManager = Torvozo.Application.HelperClass.GetListAttributeTypeViewControlManager(mediumAttributeType))
				{
					using (ControlListData controlListData = new ControlListData(dataControlManager))
					{
						SecondaryWindowManager windowManager = new SecondaryWindowManager();
						windowManager.TitleIcon = MediumTypeDisplay.MyInstanceForRecycling.Icon;
						windowManager.DefinitionImage = MediumTypeDisplay.MyInstanceForRecycling.Image;
						windowManager.DefinitionText = MediumTypeDisplay.MyInstanceForRecycling.GlossaryDefinition;
						windowManager.TitleText = MediumTypeDisplay.MyInstanceForRecycling.PluralText;
						windowManager.Size = PresentationLayerHelper.cSecondaryWindowBigSize;
						SecondaryWindowEventArgs e = new SecondaryWindowEventArgs(windowManager, controlListData);
						base.OnSecondaryWindowRequired(e);
						if (windowManager.DialogResult != DialogResult.OK)
						{
							return;
						}
						ListItem listItem = (ListItem)dataControlManager.Value;
						ListItemView value = null;
						if (listItem != null)
						{
							value = new ListItemView(listItem.Id, listItem.Name);
						}
						_recyclingMedium.Value = value;
					}
				}
			}
			if (_recyclingMedium.Value == null && mediumAttributeType.List.Length != 0)
			{
				_recyclingMedium.Value = mediumAttributeType.List[0];
			}
			AbortableTask abortableTask = new AbortableTask();
			abortableTask.WaitingFormMessage = FindMessage(CashDeskWindowManager.LocalizationEnum.RecyclingWaitingMessage);
			// All state shared with DoRecyclingAsync is reset so that a fresh run starts with
			// StartRecycleDataCarrier and zero counters.
			_toRecycleDataCarrier = null;
			_validateRecycleDataCarrierResult = null;
			_validateRecycleDataCarrierAnswer = StandardMessageBoxButtons.None;
			_recycleDataCarrierResult = null;
			_toRecycleDataCarrierEjectionNeeded = true;
			_ejectRecycledDataCarrierResult = null;
			_recycledDataCarriersNumber = 0;
			_totalDataCarriersNumber = 0;
			do
			{
				WaitingFormEventArgs waitingFormEventArgs = new WaitingFormEventArgs(abortableTask, new AbortableTask.Worker(DoRecyclingAsync), 0, false);
				OnWaitingFormRequired(waitingFormEventArgs);
				// On cancel the carrier is ejected with any error ignored, and the loop stops. The
				// count summary still follows.
				if (waitingFormEventArgs.CancelledByUser)
				{
					try
					{
						DataCarrierServiceManager.MyInstance.EjectDataCarrier();
					}
					catch
					{
					}
					break;
				}
				// A validation result with no recycle or eject result means the worker stopped to
				// let the UI handle validation.
				if (_validateRecycleDataCarrierResult != null && _recycleDataCarrierResult == null && _ejectRecycledDataCarrierResult == null)
				{
					switch (_validateRecycleDataCarrierResult.Value)
					{
					case RecycleDataCarrierValidationValueEnum.AskConfirmation:
						// The answer is stored, and continue goes to the loop condition. The
						// carrier is still set, so the worker runs again, keeps its validation
						// result and acts on the answer.
						_validateRecycleDataCarrierAnswer = Torvozo.Application.HelperClass.ShowQuestionMessageBox(this, _validateRecycleDataCarrierResult.Message, string.Empty);
						continue;
					case RecycleDataCarrierValidationValueEnum.DenyRecycling:
						Torvozo.Application.HelperClass.ShowWarningMessageBox(this, _validateRecycleDataCarrierResult.Message, string.Empty);
						// Clearing the carrier makes the loop condition false, so a denial ejects
						// the card and ends the run with the summary.
						DataCarrierServiceManager.MyInstance.EjectDataCarrier();
						_toRecycleDataCarrier = null;
						continue;
					default:
						continue;
					}
				}
				// A recycle result without an eject result is a failed recycle. The next worker
				// run skips both recycling and ejection for that carrier, because ejection was
				// marked not needed, and moves on.
				if (_recycleDataCarrierResult != null && _ejectRecycledDataCarrierResult == null)
				{
					Torvozo.Application.HelperClass.ShowValidationViewMessage(this, _recycleDataCarrierResult);
				}
				else if (_ejectRecycledDataCarrierResult != null)
				{
					Torvozo.Application.HelperClass.ShowValidationViewMessage(this, _ejectRecycledDataCarrierResult);
				}
			}
			while (_toRecycleDataCarrier != null);
			string text = FindMessage(CashDeskWindowManager.LocalizationEnum.RecycledDataCarriers) + Torvozo.Internationalization.LocalizedText.Colon + " ";
			// Example: one card recycled, one recycle failure and one AskConfirmation answered
			// with the value compared against 1024 give "1/3.": the failure counts in the total
			// only.
			text = text + _recycledDataCarriersNumber + "/" + _totalDataCarriersNumber + ".";
			Torvozo.Application.HelperClass.ShowInformationMessageBox(this, text, string.Empty);
		}

		/// <summary>
		/// Worker body. It starts recycling if no carrier is pending, then validates, recycles or
		/// ejects each carrier and asks the service for the next. It returns with its state kept
		/// whenever the UI must act, and the rerun resumes where it stopped. The results that are
		/// already set act as markers, so no step is repeated.
		/// </summary>
		private void DoRecyclingAsync()
		{
			try
			{
				if (_toRecycleDataCarrier == null)
				{
					_toRecycleDataCarrier = DataCarrierServiceManager.MyInstance.StartRecycleDataCarrier(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _recyclingMedium);
				}
				while (true)
				{
					// The validation is kept across reruns, so after a question the stored answer
					// applies to the same result.
					if (_validateRecycleDataCarrierResult == null)
					{
						_validateRecycleDataCarrierResult = DataCarrierServiceManager.MyInstance.ValidateRecycleDataCarrier(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _toRecycleDataCarrier);
					}
					if (_validateRecycleDataCarrierResult != null && _validateRecycleDataCarrierResult.Value == RecycleDataCarrierValidationValueEnum.DenyRecycling)
					{
						return;
					}
					if (_validateRecycleDataCarrierResult != null && _validateRecycleDataCarrierResult.Value == RecycleDataCarrierValidationValueEnum.AskConfirmation && _validateRecycleDataCarrierAnswer == StandardMessageBoxButtons.None)
					{
						return;
					}
					// Recycling runs for a Recyclable result, or for AskConfirmation answered with
					// the value compared against 512. The null check on the recycle result stops a
					// rerun from recycling the same carrier twice.
					if (_validateRecycleDataCarrierResult != null && (_validateRecycleDataCarrierResult.Value == RecycleDataCarrierValidationValueEnum.Recyclable || (_validateRecycleDataCarrierResult.Value == RecycleDataCarrierValidationValueEnum.AskConfirmation && (int)_validateRecycleDataCarrierAnswer == 512)) && _recycleDataCarrierResult == null)
					{
						// A carrier sent to recycling is not ejected afterwards by this loop.
						_toRecycleDataCarrierEjectionNeeded = false;
						_totalDataCarriersNumber++;
						_recycledDataCarriersNumber++;
						_recycleDataCarrierResult = DataCarrierServiceManager.MyInstance.RecycleDataCarrier(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _toRecycleDataCarrier);
						if (_recycleDataCarrierResult != null && !_recycleDataCarrierResult.Value)
						{
							// The recycled count is rolled back, so the carrier counts in the
							// total only. Returning lets the UI show the failure.
							_recycledDataCarriersNumber--;
							return;
						}
					}
					// The eject-result check keeps a rerun after a failed ejection from counting
					// the same carrier a second time.
					if (_validateRecycleDataCarrierResult != null && _validateRecycleDataCarrierResult.Value == RecycleDataCarrierValidationValueEnum.AskConfirmation && (int)_validateRecycleDataCarrierAnswer == 1024 && _ejectRecycledDataCarrierResult == null)
					{
						_totalDataCarriersNumber++;
					}
					if (_toRecycleDataCarrierEjectionNeeded && _ejectRecycledDataCarrierResult == null)
					{
						_ejectRecycledDataCarrierResult = DataCarrierServiceManager.MyInstance.EjectDataCarrier();
						if (_ejectRecycledDataCarrierResult != null && !_ejectRecycledDataCarrierResult.Value)
						{
							// Break leaves the eject result set, and the UI shows it. The next run
							// skips ejection for this carrier and continues with the next one.
							break;
						}
					}
					// The state is cleared for the next carrier. A null carrier ends the worker
					// and, through the UI loop's condition, the whole run.
					_toRecycleDataCarrier = DataCarrierServiceManager.MyInstance.ContinueRecycleDataCarrier(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
					_validateRecycleDataCarrierResult = null;
					_validateRecycleDataCarrierAnswer = StandardMessageBoxButtons.None;
					_recycleDataCarrierResult = null;
					_toRecycleDataCarrierEjectionNeeded = true;
					_ejectRecycledDataCarrierResult = null;
					if (_toRecycleDataCarrier == null)
					{
						break;
					}
				}
			}
			catch (System.Threading.ThreadAbortException)
			{
				// On thread abort the carrier is cleared so the UI loop does not start the worker
				// again.
				_toRecycleDataCarrier = null;
			}
		}

		/// <summary>
		/// Finishes the current sale. It keeps the transaction as _lastTransaction, refreshes the
		/// shown operations and loads the end-of-transaction invoice reports. It then either starts
		/// a new transaction at once in simple login mode or starts ticket issuing.
		/// </summary>
		private void EndTransaction()
		{
			_showTransactionEnd = true;
			_lastTransaction = _currentContext.Transaction;
			UpdateOperationsToShowWithTransactionData();
			_invoiceReports = TransactionServiceManager.MyInstance.GetInvoiceReportsForEndTransaction(_currentContext.Login, _currentContext.Shift, _lastTransaction);
			_invoiceOnDemand = false;
			if (_currentContext.Login.LoginMode == LoginModeEnum.SimpleLogin)
			{
				// In simple login mode no tickets are issued and no automatic invoice is made.
				MakeNewTransaction();
				return;
			}
			IssuingManager.StartTransactionTicketsIssuing(_currentContext, false);
			// Here no new transaction is started right away; the flag records that one is awaited
			// once issuing is done.
			_waitIssuingDoneNewTransaction = true;
			if (CheckAutomaticInvoice(false))
			{
				// _currentContext.Transaction is still the ended transaction at this point, so the
				// invoices are for it.
				DoInvoicesOfTransaction( _currentContext.Transaction, false);
			}
			if (_displayShiftTurnover)
			{
				base.OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("InformationDataTopRight"));
			}
		}
	}
}
