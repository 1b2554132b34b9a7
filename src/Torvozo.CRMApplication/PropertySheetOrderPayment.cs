/*
 * Shows and edits one or more order payments in a Windows Forms property sheet. The constructor
 * localizes the labels and links each control to an OrderPayment property by name. It then loads
 * the business-customer and payment-type lists from the order service. BindProperties picks the
 * working payment and assigns it to the private OrderPayment property, which subscribes to
 * PropertyChanged and pushes every property value into the controls. From then on, control
 * handlers write user edits into the working payment, and OrderPayment_PropertyChanged writes
 * payment changes back into the controls. SaveBoundObjects copies the enabled fields to every
 * bound payment and saves each one.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Reflection;
using Torvozo.CRMServices;
using Torvozo.Services;
using Torvozo.Application;
using TorvoZo.Windows.Forms;
using Torvozo.Internationalization;
using TorvoZo.ResourcesServices;
using Torvozo.PresentationLayer;

namespace Torvozo.CRMApplication
{
	/// <summary>
	/// The base constructor receives the login, the order service manager and the type display. The
	/// members boundObjects, WorkingObject, SetLabelControls, SetControlProperty and
	/// SetMandatoryDataFilled are used here without being declared in this class.
	/// </summary>
	internal class PropertySheetOrderPayment : Torvozo.Application.PropertySheetControl
	{
		/// <summary>
		/// Stays true until PropertySheetOrderPayment_Load runs. While it is true, the
		/// business-customer, payment-type and currency selection handlers return early, and
		/// UpdateB2BCustomerList does not clear B2BCustomerId.
		/// </summary>
		private bool _firstPresentation = true;
		/// <summary>
		/// Maps a business customer id to the entry shown in oneToOneRelationB2BCustomer. It is
		/// rebuilt together with that list by LoadControls and UpdateB2BCustomerList. The
		/// B2BCustomerId case uses it to select an entry by id.
		/// </summary>
		private Dictionary<String, OneToOneRelationStruct> _b2bCustomers = new Dictionary<String, OneToOneRelationStruct>();
		/// <summary>
		/// Maps a payment type id to its list entry. It is filled once in LoadControls and read by
		/// the PaymentTypeId case.
		/// </summary>
		private Dictionary<String, OneToOneRelationStruct> _paymentTypes = new Dictionary<String, OneToOneRelationStruct>();
		/// <summary>
		/// Maps a currency id to its list entry. It stays empty until the PaymentTypeId case first
		/// runs. Its Count also decides whether the currency picker may be enabled: only with more
		/// than one entry.
		/// </summary>
		private Dictionary<String, OneToOneRelationStruct> _currencies = new Dictionary<String, OneToOneRelationStruct>();
		/// <summary>
		/// Private customers shown so far, keyed by id; the values are the whole list of
		/// oneToOneB2CCustomer. The trim in the B2CCustomerId case keeps it at 31 entries at most.
		/// At 31 entries, a new id drops one entry (leaving 30) and then adds itself (back to 31).
		/// At 30 entries, nothing is dropped and the new id makes 31.
		/// </summary>
		private Dictionary<String, OneToOneRelationStruct> _selectedB2CCustomers = new Dictionary<String, OneToOneRelationStruct>();
		/// <summary>
		/// The three status texts are filled by LoadMessages and shown by the Status case. They
		/// stay empty when LoadMessages is skipped in design mode.
		/// </summary>
		private String _statusPendingMessage = String.Empty;
		private String _statusClosedMessage = String.Empty;
		private String _statusArchivedMessage = String.Empty;
		/// <summary>
		/// Domain number passed with every lookup in FindMessage.
		/// </summary>
		private const int _cLocalizationDomain = 6;
		/// <summary>
		/// Set by the constructor and reported by IsReadOnly. BindProperties uses it to decide
		/// whether the private customer may be edited.
		/// </summary>
		private bool _isReadOnly = true;
		/// <summary>
		/// Passed to every service call and secondary window opened from this sheet.
		/// </summary>
		private Torvozo.Services.LoginView _login;
		private IWindowManager _windowManagerOwner;
		/// <summary>
		/// Set by any key press in the amount box. While it is true, a currency change leaves the
		/// amount as typed instead of converting it. SaveBoundObjects resets it.
		/// </summary>
		private bool _currencyIsChanged = false;
		/// <summary>
		/// Backing field of the OrderPayment property. Assign through the property so that the
		/// PropertyChanged subscription and Tag stay in step.
		/// </summary>
		private OrderPayment _orderPayment = null;

		#region Localization

		/// <summary>
		/// Each member's value is the text number FindMessage asks for, so changing a value changes
		/// which localized text appears.
		/// </summary>
		private enum LocalizationEnum : int
		{
			Identification = 0,
			OrderPaymentStatus = 1,
			PaymentData = 2,
			B2CCustomer = 3,
			B2BCustomer = 4,
			OrderId = 5,
			ExternalRef = 6,
			OrderPaymentDate = 7,
			RegistrationDate = 8,
			Status = 9,
			Comment = 10,
			EncashmentDate = 11,
			PaymentType = 12,
			CurrencyId = 13,
			CurrencyAmount = 14,
			ValidityEndDate = 15,
			ValidityEndDateUnknown = 16,
			StatusPending = 17,
			StatusClosed = 18,
			StatusArchived = 19,
		}

		/// <summary>
		/// Looks up the text of the given number in the fixed domain of the localization file.
		/// </summary>
		private static string FindMessage(LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
		}

		#endregion

		#region Constructors

		/// <summary>
		/// Builds the controls only. No messages, login or lists are loaded, and the base
		/// constructor gets no arguments.
		/// </summary>
		protected PropertySheetOrderPayment()
		{
			InitializeComponent();
		}

		/// <summary>
		/// The order matters here. InitializeComponent must create the controls before
		/// oneToOneB2CCustomer is configured, and _login must be stored before LoadControls passes
		/// it to GetListItem.
		/// </summary>
		public PropertySheetOrderPayment(IWindowManager windowManagerOwner, Torvozo.Services.LoginView login, bool isReadOnly, bool allowNavigation)
			: base(login, OrderServiceManager.MyInstance, HelperClass.OrderPaymentTypeDisplay)
		{
			InitializeComponent();
			// Shows the edit button of the private-customer picker, which InitializeComponent
			// hides, and resets both button images.
			oneToOneB2CCustomer.ButtonEditVisible = true;
			oneToOneB2CCustomer.ResetButtonBrowseImage();
			oneToOneB2CCustomer.ResetButtonEditImage();
			if (!DesignMode)
				LoadMessages();
			_login = login;
			_windowManagerOwner = windowManagerOwner;
			_isReadOnly = isReadOnly;
			AllowItemNavigation = allowNavigation;
			LoadControls();
		}


		#endregion

		#region Private methods

		/// <summary>
		/// Pairs each label with its controls and each control with an OrderPayment property. It
		/// then fills the business-customer and payment-type lists and their id caches from the
		/// order service.
		/// </summary>
		private void LoadControls()
		{
			SetLabelControls(massEditionLabelOrderPaymentId, textBoxOrderPaymentId);
			SetLabelControls(massEditionLabelB2CCustomer, oneToOneB2CCustomer);
			SetLabelControls(massEditionLabelB2BCustomer, oneToOneRelationB2BCustomer);
			SetLabelControls(massEditionLabelStatus, textBoxStatus);
			SetLabelControls(massEditionLabelRegistrationDate, textBoxRegistrationDate);
			SetLabelControls(massEditionLabelOrderPaymentDate, dateTimePickerOrderPaymentDate);
			SetLabelControls(massEditionLabelExternalRef, textBoxExternalRef);
			SetLabelControls(massEditionLabelComment, textBoxComment);
			SetLabelControls(massEditionLabelValidityEndDate, checkBoxValidityEndDateUnknown);
			SetLabelControls(massEditionLabelEncashmentDate, textBoxEncashmentDate);
			SetLabelControls(massEditionLabelPaymentType, oneToOneRelationPaymentType, oneToOneRelationCurrency, numericBoxCurrencyAmount);
			// GetProperty looks the property up by name string and returns null if no such
			// property exists. Renaming a property of OrderPayment therefore breaks this link
			// without a compile error.
			SetControlProperty(oneToOneRelationB2BCustomer, typeof(OrderPayment).GetProperty("B2BCustomerId"));
			SetControlProperty(oneToOneB2CCustomer, typeof(OrderPayment).GetProperty("B2CCustomerId"));
			SetControlProperty(textBoxComment, typeof(OrderPayment).GetProperty("Comment"));
			SetControlProperty(numericBoxCurrencyAmount, typeof(OrderPayment).GetProperty("CurrencyAmount"));
			SetControlProperty(oneToOneRelationCurrency, typeof(OrderPayment).GetProperty("CurrencyId"));
			SetControlProperty(textBoxEncashmentDate, typeof(OrderPayment).GetProperty("EncashmentDate"));
			SetControlProperty(textBoxExternalRef, typeof(OrderPayment).GetProperty("ExternalReference"));
			SetControlProperty(textBoxOrderPaymentId, typeof(OrderPayment).GetProperty("InternalReference"));
			SetControlProperty(dateTimePickerOrderPaymentDate, typeof(OrderPayment).GetProperty("OrderPaymentDate"));
			SetControlProperty(oneToOneRelationPaymentType, typeof(OrderPayment).GetProperty("PaymentTypeId"));
			SetControlProperty(textBoxRegistrationDate, typeof(OrderPayment).GetProperty("RegistrationDate"));
			SetControlProperty(textBoxStatus, typeof(OrderPayment).GetProperty("Status"));
			SetControlProperty(dateTimePickerValidityEndDate, typeof(OrderPayment).GetProperty("ValidityEndDate"));
			SetControlProperty(checkBoxValidityEndDateUnknown, typeof(OrderPayment).GetProperty("ValidityEndDateUnknown"));
			List<OneToOneRelationStruct> b2bCustomersToFill = null;
			ShortView[] retValues = null;
			b2bCustomersToFill = new List<OneToOneRelationStruct>();
			_b2bCustomers.Clear();
			// No payment exists yet, so the list is requested with a null view.
			// UpdateB2BCustomerList replaces it once a private customer is known.
			retValues = OrderServiceManager.MyInstance.GetListItem(_login, null, OrderPaymentDataListEnum.B2BCustomerFromB2CCustomerId);
			if (retValues != null)
			{
				foreach (ShortView shortView in retValues)
				{
					OneToOneRelationStruct relation = new OneToOneRelationStruct(shortView, shortView.StringRepresentation);
					b2bCustomersToFill.Add(relation);
					// The indexer overwrites any earlier entry with the same id, so a duplicate id
					// appears twice in the list but only once in the cache.
					_b2bCustomers[shortView.Id] = relation;
				}
			}
			// A null reply from the service still refills the control, with an empty list.
			oneToOneRelationB2BCustomer.FillValuesList(b2bCustomersToFill.ToArray());
			List<OneToOneRelationStruct> paymentTypesToFill = null;
			retValues = null;
			paymentTypesToFill = new List<OneToOneRelationStruct>();
			_paymentTypes.Clear();
			retValues = OrderServiceManager.MyInstance.GetListItem(_login, null, OrderPaymentDataListEnum.PaymentType);
			if (retValues != null)
			{
				foreach (ShortView shortView in retValues)
				{
					OneToOneRelationStruct relation = new OneToOneRelationStruct(shortView, shortView.StringRepresentation);
					paymentTypesToFill.Add(relation);
					_paymentTypes[shortView.Id] = relation;
				}
			}
			oneToOneRelationPaymentType.FillValuesList(paymentTypesToFill.ToArray());
		}

		/// <summary>
		/// The working payment shown by the sheet. It is assigned only in BindProperties.
		/// </summary>
		private OrderPayment OrderPayment
		{
			get { return _orderPayment; }
			set
			{
				// The handler is removed from the previous payment before switching, otherwise the
				// old object would keep updating this sheet.
				if (OrderPayment != null)
				{
					//Eliminazione evento PropertyChanged
					OrderPayment.PropertyChanged -= new PropertyChangedEventHandler(OrderPayment_PropertyChanged);
				}
				_orderPayment = value;
				// Tag holds the same object as _orderPayment and is updated together with it.
				Tag = OrderPayment;
				if (OrderPayment != null)
				{
					//Inserimento evento PropertyChanged
					OrderPayment.PropertyChanged += new PropertyChangedEventHandler(OrderPayment_PropertyChanged);
					// Raising PropertyChanged for every property of the type pushes all current
					// values into the controls at once, the same path used for later
					// single-property updates.
					foreach (PropertyInfo pInfo in typeof(OrderPayment).GetProperties())
						//Refresh dei valori su controlli
						OrderPayment_PropertyChanged(OrderPayment, new PropertyChangedEventArgs(pInfo.Name));
					//Aggiorna lo stato di validità delle classi mandatory
					SetMandatoriesDataFilled();
				}
			}
		}

		/// <summary>
		/// Copies one named property of the payment into its control. Names that match no case are
		/// ignored. Besides PropertyChanged, it is called from the OrderPayment setter for every
		/// property, from the PaymentTypeId case for CurrencyId, and after the customer edit window
		/// closes. Setting a control here can raise that control's own change handler, which writes
		/// the value back into the payment.
		/// </summary>
		void OrderPayment_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			if (OrderPayment == null)
				return;
			switch (e.PropertyName)
			{
				case "B2BCustomerId":
					{
						//Selezione B2BCustomer
						String b2bCustomerId = OrderPayment.B2BCustomerId;
						// The null check comes first because Dictionary.ContainsKey throws
						// ArgumentNullException on a null key.
						if ((b2bCustomerId != null) && (_b2bCustomers.ContainsKey(b2bCustomerId)))
						{
							oneToOneRelationB2BCustomer.SelectedObject = _b2bCustomers[b2bCustomerId];
						}
						else
							oneToOneRelationB2BCustomer.SelectedObject = null;
						break;
					}
				case "B2CCustomerId":
					{
						// The short view is fetched again on every change, so the cached entry and
						// the selection always use the service's current text.
						ShortView shortView = B2CCustomerServiceManager.MyInstance.GetShortView(_login, OrderPayment.B2CCustomerId);
						if (shortView != null && !String.IsNullOrEmpty(shortView.Id))
						{
							// When a new customer would be added and more than 30 are cached, the
							// first non-empty key in enumeration order is dropped so the list
							// stays bounded; Dictionary enumeration order is not guaranteed to be
							// insertion order, so this is not strictly the oldest entry.
							if (!_selectedB2CCustomers.ContainsKey(shortView.Id) && _selectedB2CCustomers.Keys.Count > 30)
							{
								string keyToRemove = null;
								foreach (string key in _selectedB2CCustomers.Keys)
								{
									if (!string.IsNullOrEmpty(key))
									{
										keyToRemove = key;
										break;
									}
								}
								if (!string.IsNullOrEmpty(keyToRemove))
								{
									_selectedB2CCustomers.Remove(keyToRemove);
								}
							}
							_selectedB2CCustomers[shortView.Id] = new OneToOneRelationStruct(shortView, shortView.StringRepresentation);

							// The handler is detached while the list is refilled and the selection
							// set, so that selecting the customer from code does not write
							// B2CCustomerId back into the payment and re-enter this case.
							oneToOneB2CCustomer.SelectedObjectChanged -= new EventHandler(oneToOneB2CCustomer_SelectedObjectChanged);
							// The cache values are copied into an array because FillValuesList
							// takes the whole list at once.
							OneToOneRelationStruct[] oneToOneRelationStructList = new OneToOneRelationStruct[_selectedB2CCustomers.Values.Count];
							_selectedB2CCustomers.Values.CopyTo(oneToOneRelationStructList, 0);
							oneToOneB2CCustomer.FillValuesList(oneToOneRelationStructList);
							oneToOneB2CCustomer.SelectedObject = _selectedB2CCustomers[shortView.Id];
							oneToOneB2CCustomer.SelectedObjectChanged += new EventHandler(oneToOneB2CCustomer_SelectedObjectChanged);
						}
						else
						{
							// An empty or unresolved id clears the picker's selection.
							if (oneToOneB2CCustomer.SelectedObject != null)
								oneToOneB2CCustomer.SelectedObject = null;
						}
						// Any private-customer change, found or not, reloads the business
						// customers for it and recomputes whether the mandatory fields are filled.
						UpdateB2BCustomerList();
						SetMandatoriesDataFilled();
						break;
					}
				case "Comment":
					{
						// A null comment is shown as an empty box.
						if (OrderPayment.Comment != null)
							textBoxComment.Text = OrderPayment.Comment;
						else
							textBoxComment.Text = String.Empty;
						break;
					}
				case "CurrencyAmount":
					{
						decimal currencyAmount = OrderPayment.CurrencyAmount;
						// NumericBox holds a double, so the decimal amount is converted here.
						// numericBoxCurrencyAmount_ValueChanged converts it back and checks it.
						numericBoxCurrencyAmount.Value = (double)currencyAmount;
						break;
					}
				case "CurrencyId":
					{
						//Selezione Currency
						String currencyId = OrderPayment.CurrencyId;
						if ((currencyId != null) && (_currencies.ContainsKey(currencyId)))
						{
							oneToOneRelationCurrency.SelectedObject = _currencies[currencyId];
						}
						else
							oneToOneRelationCurrency.SelectedObject = null;
						break;
					}
				case "EncashmentDate":
					{
						DateTime encashmentDate = OrderPayment.EncashmentDate;
						// ToString and the TryParse in textBoxEncashmentDate_TextChanged both use
						// the current culture. Setting Text here runs that handler, which parses
						// the text back.
						textBoxEncashmentDate.Text = encashmentDate.ToString();
						break;
					}
				case "ExternalReference":
					{
						if (OrderPayment.ExternalReference != null)
							textBoxExternalRef.Text = OrderPayment.ExternalReference;
						else
							textBoxExternalRef.Text = String.Empty;
						break;
					}
				case "InternalReference":
					{
						if (OrderPayment.InternalReference != null)
							textBoxOrderPaymentId.Text = OrderPayment.InternalReference;
						else
							textBoxOrderPaymentId.Text = String.Empty;
						break;
					}
				case "OrderPaymentDate":
					{
						DateTime orderPaymentDate = OrderPayment.OrderPaymentDate;
						dateTimePickerOrderPaymentDate.Value = orderPaymentDate;
						break;
					}
				// Besides selecting the type, this case rebuilds the currency list and cache for
				// the payment, sets whether the currency picker is enabled, and reselects the
				// currency.
				case "PaymentTypeId":
					{
						//Selezione PaymentType
						String paymentTypeId = OrderPayment.PaymentTypeId;
						if ((paymentTypeId != null) && (_paymentTypes.ContainsKey(paymentTypeId)))
						{
							oneToOneRelationPaymentType.SelectedObject = _paymentTypes[paymentTypeId];
						}
						else
							oneToOneRelationPaymentType.SelectedObject = null;
						//Caricamento valute
						List<OneToOneRelationStruct> currenciesToFill = null;
						ShortView[] retValues = null;
						currenciesToFill = new List<OneToOneRelationStruct>();
						// Currencies are loaded for the current payment, so the list depends on
						// the chosen payment type and must be reloaded each time PaymentTypeId
						// changes.
						retValues = OrderServiceManager.MyInstance.GetListItem(_login, Torvozo.CRMApplication.OrderPayment.OrderPaymentToOrderPaymentView(OrderPayment), OrderPaymentDataListEnum.CurrencyId);
						// The cache is cleared only after the service call, just before it is
						// refilled from the reply. A null reply leaves it empty.
						_currencies.Clear();
						if (retValues != null)
						{
							foreach (ShortView shortView in retValues)
							{
								OneToOneRelationStruct relation = new OneToOneRelationStruct(shortView, shortView.StringRepresentation);
								currenciesToFill.Add(relation);
								_currencies[shortView.Id] = relation;
							}
						}
						oneToOneRelationCurrency.FillValuesList(currenciesToFill.ToArray());
						// Cambio manuale del controllo tant'è una volta selezionata 
						// la nuova currency sarà l'unico elemento della lista quindi non scatenerà eventi
						if ((_currencies.Count > 1) && (OrderPayment.Status != OrderStatusEnum.Closed) && (OrderPayment.Status != OrderStatusEnum.Archived))
						{
							// For example, two currencies on a Pending payment enable the picker.
							// One currency, or any number of currencies on a Closed or Archived
							// payment, disables it.
							massEditionLabelCurrency.Enabled = true;
							oneToOneRelationCurrency.Enabled = true;
						}
						else
						{
							massEditionLabelCurrency.Enabled = false;
							oneToOneRelationCurrency.Enabled = false;
						}
						// The currency list was just rebuilt, so the CurrencyId case is replayed
						// to select the payment's currency in the new list; without it the control
						// would keep showing nothing or a stale entry.
						OrderPayment_PropertyChanged(OrderPayment, new PropertyChangedEventArgs("CurrencyId"));
						break;
					}
				case "RegistrationDate":
					{
						DateTime registrationDate = OrderPayment.RegistrationDate;
						textBoxRegistrationDate.Text = registrationDate.ToString();
						break;
					}
				case "Status":
					{
						// Each known status shows its localized text; any other status shows an
						// empty box.
						OrderStatusEnum status = OrderPayment.Status;
						switch (status)
						{
							case OrderStatusEnum.Pending:
								textBoxStatus.Text = _statusPendingMessage;
								break;
							case OrderStatusEnum.Closed:
								textBoxStatus.Text = _statusClosedMessage;
								break;
							case OrderStatusEnum.Archived:
								textBoxStatus.Text = _statusArchivedMessage;
								break;
							default:
								textBoxStatus.Text = String.Empty;
								break;

						}
						break;
					}
				case "ValidityEndDate":
					{
						DateTime validityEndDate = OrderPayment.ValidityEndDate;
						dateTimePickerValidityEndDate.Value = validityEndDate;
						break;
					}
				case "ValidityEndDateUnknown":
					{
						// Setting Checked raises checkBoxValidityEndDateUnknown_CheckedChanged,
						// which enables or disables the date picker and writes the same value
						// back.
						Boolean validityEndDateUnknown = OrderPayment.ValidityEndDateUnknown;
						checkBoxValidityEndDateUnknown.Checked = validityEndDateUnknown;
						break;
					}
			}
		}

		/// <summary>
		/// Replaces the designer texts with localized ones, adding the localized colon to field
		/// labels. It also caches the three status texts used by the Status case. The constructor
		/// calls it only outside design mode.
		/// </summary>
		private void LoadMessages()
		{
			groupBoxIdentification.Text = FindMessage(LocalizationEnum.Identification);
			groupBoxOrderPaymentStatus.Text = FindMessage(LocalizationEnum.OrderPaymentStatus);
			groupBoxOrderPaymentData.Text = FindMessage(LocalizationEnum.PaymentData);
			massEditionLabelB2CCustomer.Text = FindMessage(LocalizationEnum.B2CCustomer) + LocalizedText.Colon;
			massEditionLabelB2BCustomer.Text = FindMessage(LocalizationEnum.B2BCustomer) + LocalizedText.Colon;
			massEditionLabelOrderPaymentId.Text = FindMessage(LocalizationEnum.OrderId) + LocalizedText.Colon;
			massEditionLabelExternalRef.Text = FindMessage(LocalizationEnum.ExternalRef) + LocalizedText.Colon;
			massEditionLabelOrderPaymentDate.Text = FindMessage(LocalizationEnum.OrderPaymentDate) + LocalizedText.Colon;
			massEditionLabelRegistrationDate.Text = FindMessage(LocalizationEnum.RegistrationDate) + LocalizedText.Colon;
			massEditionLabelStatus.Text = FindMessage(LocalizationEnum.Status) + LocalizedText.Colon;
			massEditionLabelComment.Text = FindMessage(LocalizationEnum.Comment) + LocalizedText.Colon;
			massEditionLabelEncashmentDate.Text = FindMessage(LocalizationEnum.EncashmentDate) + LocalizedText.Colon;
			massEditionLabelPaymentType.Text = FindMessage(LocalizationEnum.PaymentType) + LocalizedText.Colon;
			massEditionLabelCurrency.Text = FindMessage(LocalizationEnum.CurrencyId) + LocalizedText.Colon;
			massEditionLabelCurrencyAmount.Text = FindMessage(LocalizationEnum.CurrencyAmount) + LocalizedText.Colon;
			massEditionLabelValidityEndDate.Text = FindMessage(LocalizationEnum.ValidityEndDate) + LocalizedText.Colon;
			checkBoxValidityEndDateUnknown.Text = FindMessage(LocalizationEnum.ValidityEndDateUnknown);
			_statusPendingMessage = FindMessage(LocalizationEnum.StatusPending);
			_statusClosedMessage = FindMessage(LocalizationEnum.StatusClosed);
			_statusArchivedMessage = FindMessage(LocalizationEnum.StatusArchived);
		}

		/// <summary>
		/// Salvataggio delle proprietà modificate nella lista boundObjects
		/// </summary>
		public override void SaveBoundObjects()
		{
			// Without a working payment nothing is saved.
			if (OrderPayment == null)
				return;
			if ((WorkingObject is OrderPayment) && (boundObjects.Count > 0))
			{
				// With a single bound payment, WorkingObject is boundObjects[0] itself, so these
				// copies assign each value to itself and Save persists the direct edits.
				foreach (OrderPayment orderPayment in boundObjects)
				{
					// Mass edit: each field of the working copy is written to every selected
					// payment only if its control is enabled, so disabled fields keep each
					// payment's own value.
					if (oneToOneRelationB2BCustomer.Enabled)
					{
						orderPayment.B2BCustomerId = OrderPayment.B2BCustomerId;
					}
					if (oneToOneB2CCustomer.Enabled)
					{
						orderPayment.B2CCustomerId = OrderPayment.B2CCustomerId;
					}
					if (textBoxComment.Enabled)
					{
						orderPayment.Comment = OrderPayment.Comment;
					}
					// Payment type, currency and amount are saved together because the currency
					// list and amount depend on the payment type.
					if (oneToOneRelationPaymentType.Enabled)
					{
						orderPayment.PaymentTypeId = OrderPayment.PaymentTypeId;
						orderPayment.CurrencyId = OrderPayment.CurrencyId;
						orderPayment.CurrencyAmount = OrderPayment.CurrencyAmount;
						// The keyboard flag is reset so that a later currency change converts the
						// amount again.
						_currencyIsChanged = false;
					}
					if (textBoxEncashmentDate.Enabled)
					{
						orderPayment.EncashmentDate = OrderPayment.EncashmentDate;
					}
					if (textBoxExternalRef.Enabled)
					{
						orderPayment.ExternalReference = OrderPayment.ExternalReference;
					}
					if (dateTimePickerOrderPaymentDate.Enabled)
					{
						orderPayment.OrderPaymentDate = OrderPayment.OrderPaymentDate;
					}
					if (textBoxRegistrationDate.Enabled)
					{
						orderPayment.RegistrationDate = OrderPayment.RegistrationDate;
					}
					if (textBoxStatus.Enabled)
					{
						orderPayment.Status = OrderPayment.Status;
					}
					// The validity end date is copied only when both its picker and the unknown
					// checkbox are enabled.
					if (dateTimePickerValidityEndDate.Enabled && checkBoxValidityEndDateUnknown.Enabled)
					{
						orderPayment.ValidityEndDate = OrderPayment.ValidityEndDate;
					}
					if (checkBoxValidityEndDateUnknown.Enabled)
					{
						orderPayment.ValidityEndDateUnknown = OrderPayment.ValidityEndDateUnknown;
					}
					// Each payment is saved inside the loop, so if Save throws, the loop stops and
					// the later payments are not saved.
					orderPayment.Save();
				}
				// After saving, the private customer can no longer be changed from this sheet.
				massEditionLabelB2CCustomer.Enabled = false;
				oneToOneB2CCustomer.Enabled = false;
			}
		}

		/// <summary>
		/// Effettua il binding dei dati della OrderPayment con la schermata
		/// </summary>
		protected override void BindProperties()
		{
			// The body runs only while the working object is not yet an OrderPayment, so binding
			// happens once and later calls do nothing.
			if ((WorkingObject == null) || (!(WorkingObject is OrderPayment)))
			{
				Boolean firstOrderPaymentWindowIsEditable = true;
				// With one selected payment the sheet edits it directly; the private customer is
				// editable only if the sheet is not read-only, the right is granted or not
				// returned, and the payment has no private customer yet.
				if (this.boundObjects.Count == 1)
				{
					// The single payment is edited directly, with no copy.
					WorkingObject = (IStorableObject)this.boundObjects[0];
					Torvozo.CRMServices.OrderPaymentView orderPaymentView = Torvozo.CRMApplication.OrderPayment.OrderPaymentToOrderPaymentView((OrderPayment)WorkingObject);
					ValidationView rightForEditB2CCustomerId = OrderServiceManager.MyInstance.GetOrderPaymentRight(_login, orderPaymentView, OrderPaymentFunctionEnum.EditB2CCustomerId);
					// For example, a sheet that is not read-only, with a null or true right and a
					// payment whose B2CCustomerId is null or empty, is editable. Any payment that
					// already has a customer id is locked.
					firstOrderPaymentWindowIsEditable = (!_isReadOnly) && ((rightForEditB2CCustomerId == null) || (rightForEditB2CCustomerId.Value)) && (orderPaymentView != null) && (String.IsNullOrEmpty(orderPaymentView.B2CCustomerId));
				}
				else
				{
					// With several selected payments a clone of the first is edited, so nothing
					// changes until SaveBoundObjects copies the enabled fields to each one; the
					// private customer stays locked.
					OrderPayment orderPayment = ((OrderPayment)boundObjects[0]);
					WorkingObject = (IStorableObject)orderPayment.Clone();
					firstOrderPaymentWindowIsEditable = false;
				}
				// Assigning the property subscribes to PropertyChanged and fills every control
				// before the enabled states below are set.
				OrderPayment = (OrderPayment)WorkingObject;
				// Each input control gets the touch pad that fits it (date pad, keyboard pad or
				// default), or has its pad removed.
				ValidationView touchScreenRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
				// A missing touch-screen right counts as granted, so the touch pads are added
				// unless the service explicitly returns false.
				if ((touchScreenRight == null) || (touchScreenRight.Value))
				{
					dateTimePickerOrderPaymentDate.Add(PresentationLayerHelper.PadDateTime);
					dateTimePickerValidityEndDate.Add(PresentationLayerHelper.PadDateTime);
					numericBoxCurrencyAmount.Add();
					oneToOneRelationB2BCustomer.Add();
					oneToOneRelationCurrency.Add();
					oneToOneRelationPaymentType.Add();
					oneToOneB2CCustomer.Add();
					textBoxComment.Add(PresentationLayerHelper.PadKeyboard);
					textBoxEncashmentDate.Add(PresentationLayerHelper.PadKeyboard);
					textBoxExternalRef.Add(PresentationLayerHelper.PadKeyboard);
					textBoxOrderPaymentId.Add(PresentationLayerHelper.PadKeyboard);
					textBoxRegistrationDate.Add(PresentationLayerHelper.PadKeyboard);
					textBoxStatus.Add(PresentationLayerHelper.PadKeyboard);
				}
				else
				{
					dateTimePickerOrderPaymentDate.Remove();
					dateTimePickerValidityEndDate.Remove();
					numericBoxCurrencyAmount.Remove();
					oneToOneRelationB2BCustomer.Remove();
					oneToOneRelationCurrency.Remove();
					oneToOneRelationPaymentType.Remove();
					oneToOneB2CCustomer.Remove();
					textBoxComment.Remove();
					textBoxEncashmentDate.Remove();
					textBoxExternalRef.Remove();
					textBoxOrderPaymentId.Remove();
					textBoxRegistrationDate.Remove();
					textBoxStatus.Remove();
				}
				// Applied after the controls are filled, so the private-customer picker ends in
				// the state computed above.
				massEditionLabelB2CCustomer.Enabled = firstOrderPaymentWindowIsEditable;
				oneToOneB2CCustomer.Enabled = firstOrderPaymentWindowIsEditable;
				// The business customer is never picked by hand; it is derived from the private
				// customer in UpdateB2BCustomerList.
				massEditionLabelB2BCustomer.Enabled = false;
				oneToOneRelationB2BCustomer.Enabled = false;
				// Focus goes to the private customer when it can be chosen, otherwise to the
				// external reference.
				if (firstOrderPaymentWindowIsEditable)
				{
					oneToOneB2CCustomer.Select();
					oneToOneB2CCustomer.Focus();
				}
				else
				{
					textBoxExternalRef.Select();
					textBoxExternalRef.Focus();
				}
				// Statuses other than Pending, Closed and Archived leave visibility and enabled
				// states as InitializeComponent set them.
				if (OrderPayment != null)
				{
					switch (OrderPayment.Status)
					{
						case OrderStatusEnum.Pending:
							{
								massEditionLabelEncashmentDate.Visible = false;
								textBoxEncashmentDate.Visible = false;
								break;
							}
						// Closed and archived payments show the encashment date and lock payment
						// type, currency and amount.
						case OrderStatusEnum.Closed:
						case OrderStatusEnum.Archived:
							{
								massEditionLabelEncashmentDate.Visible = true;
								textBoxEncashmentDate.Visible = true;
								massEditionLabelPaymentType.Enabled = false;
								oneToOneRelationPaymentType.Enabled = false;
								massEditionLabelCurrency.Enabled = false;
								oneToOneRelationCurrency.Enabled = false;
								massEditionLabelCurrencyAmount.Enabled = false;
								numericBoxCurrencyAmount.Enabled = false;
								break;
							}
					}
				}
			}
		}

		#endregion

		#region Public methods and properties

		/// <summary>
		/// Indica se la schermata deve lavorare in formato modal dialog.
		/// </summary>
		public override bool ShowAsModalDialog
		{
			// Tells the base to show this sheet as a modal dialog.
			get { return true; }
		}

		/// <summary>
		/// Indica se il form deve essere readonly
		/// </summary>
		public override bool IsReadOnly
		{
			get
			{
				// Returns the flag given to the constructor.
				return _isReadOnly;
			}
		}

		#endregion

		#region Event Handlers

		#endregion

		#region Private methods

		/// <summary>
		/// Runs after binding, after a private-customer or payment-type change, and when a customer
		/// arrives through PropertyChanged. A null selection fails the "is" test, so it counts as
		/// missing.
		/// </summary>
		private void SetMandatoriesDataFilled()
		{
			// Both the private customer and the payment type are required before the data counts
			// as complete.
			Boolean mandatoriesDataFilled = ((oneToOneB2CCustomer.SelectedObject is OneToOneRelationStruct) && (oneToOneRelationPaymentType.SelectedObject != null));
			SetMandatoryDataFilled(mandatoriesDataFilled);
		}

		#endregion

		#region "User Interface"

		/// <summary>
		/// Uses the same currency rule as the PaymentTypeId case, except that a missing payment
		/// does not block enabling.
		/// </summary>
		private void PropertySheetOrderPayment_Load(object sender, EventArgs e)
		{
			// Selection handlers for business customer, payment type and currency ignore changes
			// until Load has run, so filling the lists during construction and binding does not
			// overwrite the payment.
			_firstPresentation = false;
			// Controllo sull'abilitazione del controllo 
			if ((_currencies.Count > 1) && ((OrderPayment == null) || ((OrderPayment.Status != OrderStatusEnum.Closed) && (OrderPayment.Status != OrderStatusEnum.Archived))))
			{
				massEditionLabelCurrency.Enabled = true;
				oneToOneRelationCurrency.Enabled = true;
			}
			else
			{
				massEditionLabelCurrency.Enabled = false;
				oneToOneRelationCurrency.Enabled = false;
			}
		}

		/// <summary>
		/// Opens the customer search window and takes its single confirmed pick. When the payment
		/// raises PropertyChanged, the new id reaches the picker through the B2CCustomerId case,
		/// which caches and selects it. The wait cursor stays until the window closes, then the
		/// previous cursor is restored.
		/// </summary>
		private void oneToOneB2CCustomer_BrowseButtonClicked(object sender, EventArgs e)
		{
			if (OrderPayment == null)
				return;
			Cursor currentCursor = Cursor;
			Cursor = Cursors.WaitCursor;
			using (Torvozo.Application.ObjectPadWindowManager sw = new B2CCustomerObjectPadWindowManager(_login, false))
			{
				// DialogResult and SelectedIds are read right after this call returns.
				PresentationLayerHelper.OnSecondaryWindowRequired(FindForm(), new SecondaryWindowEventArgs(sw, null));
				// Only a single confirmed selection is taken; cancelling or choosing several
				// customers leaves the payment unchanged.
				if ((sw.DialogResult == DialogResult.OK) && (sw.SelectedIds != null) && (sw.SelectedIds.Length == 1))
					OrderPayment.B2CCustomerId = (string)sw.SelectedIds[0];
			}
			Cursor = currentCursor;
		}

		/// <summary>
		/// Writes the picked customer id into the payment only when it differs from the stored one.
		/// Anything other than a ShortView entry, or no selection, stores null. It then refreshes
		/// the business customers and the mandatory state.
		/// </summary>
		private void oneToOneB2CCustomer_SelectedObjectChanged(object sender, EventArgs e)
		{
			if (oneToOneB2CCustomer.SelectedObject is OneToOneRelationStruct)
			{
				OneToOneRelationStruct oneToOneRelationStruct = (OneToOneRelationStruct)oneToOneB2CCustomer.SelectedObject;
				if (oneToOneRelationStruct.RelatedObject is ShortView)
				{
					ShortView shortView = (ShortView)oneToOneRelationStruct.RelatedObject;
					if (OrderPayment.B2CCustomerId != shortView.Id)
						OrderPayment.B2CCustomerId = shortView.Id;
				}
				else
				{
					if (OrderPayment.B2CCustomerId != null)
						OrderPayment.B2CCustomerId = null;
				}
			}
			else
			{
				if (OrderPayment.B2CCustomerId != null)
					OrderPayment.B2CCustomerId = null;
			}
			UpdateB2BCustomerList();
			SetMandatoriesDataFilled();
		}

		/// <summary>
		/// Opens the full view of the selected customer for editing, but only when the entry
		/// carries a non-empty id and the service returns a view.
		/// </summary>
		private void oneToOneB2CCustomer_EditButtonClicked(object sender, EventArgs e)
		{
			if (OrderPayment == null)
				return;
			Cursor currentCursor = Cursor;
			Cursor = Cursors.WaitCursor;
			if (oneToOneB2CCustomer.SelectedObject is OneToOneRelationStruct)
			{
				OneToOneRelationStruct oneToOneRelationStruct = (OneToOneRelationStruct)oneToOneB2CCustomer.SelectedObject;
				if (oneToOneRelationStruct.RelatedObject is ShortView)
				{
					ShortView shortView = (ShortView)oneToOneRelationStruct.RelatedObject;
					string identifier = shortView.Id;
					if (!String.IsNullOrEmpty(identifier))
					{
						B2CCustomerView b2CCustomerView = (B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(_login, OrderPayment.B2CCustomerId);
						if (b2CCustomerView != null)
						{
							// The wait cursor is dropped before the window opens, so it does not
							// stay on during the secondary window.
							Cursor = Cursors.Default;
							using (B2CCustomerPropertySheetWindowManager sw = new B2CCustomerPropertySheetWindowManager(_login, b2CCustomerView, false, false))
							{
								PresentationLayerHelper.OnSecondaryWindowRequired(FindForm(), new SecondaryWindowEventArgs(sw, null));
							}
							// The customer may have been edited in the secondary window, so its
							// display text is reloaded.
							OrderPayment_PropertyChanged(OrderPayment, new PropertyChangedEventArgs("B2CCustomerId"));
						}
					}
				}
			}
			Cursor = currentCursor;
		}

		/// <summary>
		/// Stores the id of the picked business customer in the payment. The entry's related object
		/// is taken to be a ShortView.
		/// </summary>
		private void oneToOneRelationB2BCustomer_SelectedObjectChanged(object sender, EventArgs e)
		{
			if ((OrderPayment == null) || (_firstPresentation))
				return;
			if (oneToOneRelationB2BCustomer.SelectedObject != null)
			{
				OrderPayment.B2BCustomerId = ((ShortView)((OneToOneRelationStruct)oneToOneRelationB2BCustomer.SelectedObject).RelatedObject).Id;
			}
			else
				OrderPayment.B2BCustomerId = null;
		}

		private void textBoxStatus_TextChanged(object sender, EventArgs e)
		{
			if (OrderPayment == null)
				return;
			// The status text box shows localized messages, so this comparison with enum names
			// only matches when the text equals the name.
			if (textBoxStatus.Text == OrderStatusEnum.Pending.ToString())
				OrderPayment.Status = OrderStatusEnum.Pending;
			else
			{
				if (textBoxStatus.Text == OrderStatusEnum.Closed.ToString())
					OrderPayment.Status = OrderStatusEnum.Closed;
				else
				{
					if (textBoxStatus.Text == OrderStatusEnum.Archived.ToString())
						OrderPayment.Status = OrderStatusEnum.Archived;
				}
			}
		}

		private void textBoxRegistrationDate_TextChanged(object sender, EventArgs e)
		{
			if (OrderPayment == null)
				return;
			DateTime result = DateTime.Now;
			// Text that does not parse as a date leaves RegistrationDate unchanged.
			if (DateTime.TryParse(textBoxRegistrationDate.Text, out result))
				OrderPayment.RegistrationDate = result;
		}

		/// <summary>
		/// Every picker change is written straight into the payment.
		/// </summary>
		private void dateTimePickerOrderPaymentDate_ValueChanged(object sender, EventArgs e)
		{
			if (OrderPayment == null)
				return;
			OrderPayment.OrderPaymentDate = dateTimePickerOrderPaymentDate.Value;
		}

		private void textBoxExternalReference_TextChanged(object sender, EventArgs e)
		{
			if (OrderPayment == null)
				return;
			OrderPayment.ExternalReference = textBoxExternalRef.Text;
		}

		private void textBoxComment_TextChanged(object sender, EventArgs e)
		{
			if (OrderPayment == null)
				return;
			OrderPayment.Comment = textBoxComment.Text;
		}

		/// <summary>
		/// A checked box always disables the date picker. An unchecked box gives the picker the
		/// checkbox's own enabled state: enabled and unchecked enables it, disabled and unchecked
		/// disables it.
		/// </summary>
		private void checkBoxValidityEndDateUnknown_CheckedChanged(object sender, EventArgs e)
		{
			if (OrderPayment == null)
				return;
			if (checkBoxValidityEndDateUnknown.Checked)
				dateTimePickerValidityEndDate.Enabled = false;
			else
				dateTimePickerValidityEndDate.Enabled = checkBoxValidityEndDateUnknown.Enabled;
			OrderPayment.ValidityEndDateUnknown = checkBoxValidityEndDateUnknown.Checked;
		}

		private void checkBoxValidityEndDateUnknown_EnabledChanged(object sender, EventArgs e)
		{
			if (OrderPayment == null)
				return;
			// Re-evaluating on EnabledChanged keeps the date picker's state in step when the
			// checkbox is enabled or disabled from code.
			checkBoxValidityEndDateUnknown_CheckedChanged(sender, e);
		}

		private void dateTimePickerValidityEndDate_ValueChanged(object sender, EventArgs e)
		{
			if (OrderPayment == null)
				return;
			OrderPayment.ValidityEndDate = dateTimePickerValidityEndDate.Value;
		}

		private void textBoxEncashmentDate_TextChanged(object sender, EventArgs e)
		{
			if (OrderPayment == null)
				return;
			// As with the registration date, text that does not parse leaves EncashmentDate
			// unchanged. TryParse always overwrites the DateTime.Now start value, which is used
			// only on success.
			DateTime result = DateTime.Now;
			if (DateTime.TryParse(textBoxEncashmentDate.Text, out result))
				OrderPayment.EncashmentDate = result;
		}

		/// <summary>
		/// The mandatory state is refreshed before the early return, so it updates during the first
		/// presentation and without a payment.
		/// </summary>
		private void oneToOneRelationPaymentType_SelectedObjectChanged(object sender, EventArgs e)
		{
			// Va gestita la scelta del pagamento
			SetMandatoriesDataFilled();
			if ((OrderPayment == null) || (_firstPresentation))
				return;
			if (oneToOneRelationPaymentType.SelectedObject != null)
			{
				// The new type reaches the model, and the PaymentTypeId case then reloads the
				// currencies for it.
				OrderPayment.PaymentTypeId = ((ShortView)((OneToOneRelationStruct)oneToOneRelationPaymentType.SelectedObject).RelatedObject).Id;
			}
			else
				OrderPayment.PaymentTypeId = null;
		}

		private void oneToOneRelationCurrency_EnabledChanged(object sender, EventArgs e)
		{
			// With a single currency the control is kept disabled whatever enabled it, and the
			// label always follows the control.
			if (_currencies.Count == 1)
				oneToOneRelationCurrency.Enabled = false;
			// Running after the single-currency check, the label always ends with the picker's
			// final state.
			massEditionLabelCurrency.Enabled = oneToOneRelationCurrency.Enabled;
		}

		private void oneToOneRelationCurrency_SelectedObjectChanged(object sender, EventArgs e)
		{
			if ((OrderPayment == null) || (_firstPresentation))
				return;
			if (oneToOneRelationCurrency.SelectedObject != null)
			{
				// The old currency is read before CurrencyId is overwritten so the amount can be
				// converted from it.
				CurrencyView oldCurrencyView = CurrencyServiceManager.MyInstance.GetCurrency(OrderPayment.CurrencyId);
				OrderPayment.CurrencyId = ((ShortView)((OneToOneRelationStruct)oneToOneRelationCurrency.SelectedObject).RelatedObject).Id;
				// The amount is converted only while the user has not typed an amount; a typed
				// amount is kept as entered.
				if (!_currencyIsChanged)
				{
					// Convert receives the amount, the old currency and the new one; the result
					// goes to the box, and its ValueChanged handler checks it before storing it.
					CurrencyView currencyView = CurrencyServiceManager.MyInstance.GetCurrency(OrderPayment.CurrencyId);
					numericBoxCurrencyAmount.Value = (double)CurrencyServiceManager.MyInstance.Convert(OrderPayment.CurrencyAmount, oldCurrencyView, currencyView);
				}
			}
			else 
				OrderPayment.CurrencyId = null;
		}

		/// <summary>
		/// The amount label follows the amount box whenever the box is enabled or disabled.
		/// </summary>
		private void numericBoxCurrencyAmount_EnabledChanged(object sender, EventArgs e)
		{
			massEditionLabelCurrencyAmount.Enabled = numericBoxCurrencyAmount.Enabled;
		}

		private void numericBoxCurrencyAmount_ValueChanged(object sender, EventArgs e)
		{
			if (OrderPayment == null)
				return;
			try
			{
				// new decimal(double) throws OverflowException for NaN, infinity or values beyond
				// the decimal range. The catch below handles that by restoring the stored amount.
				decimal newValue = new decimal(numericBoxCurrencyAmount.Value);
				// Values outside the decimal range or with more than two decimals are rejected by
				// restoring the stored amount; for example 12.345 is reset, while 12.34 is
				// accepted.
				if ((newValue <= decimal.MinValue) || (newValue >= decimal.MaxValue))
					numericBoxCurrencyAmount.Value = (double)OrderPayment.CurrencyAmount;
				else
				{
					if (newValue != Decimal.Round((decimal)numericBoxCurrencyAmount.Value, 2))
					{
						numericBoxCurrencyAmount.Value = (double)OrderPayment.CurrencyAmount;
					}
					else
						OrderPayment.CurrencyAmount = newValue;
				}
			}
			catch
			{
				// Any failure in the checks puts the stored amount back into the box.
				numericBoxCurrencyAmount.Value = (double)OrderPayment.CurrencyAmount;
			}
		}

		/// <summary>
		/// The flag stays set until SaveBoundObjects saves with the payment-type picker enabled.
		/// </summary>
		private void numericBoxCurrencyAmount_KeyPress(object sender, KeyPressEventArgs e)
		{
			// per cambiare controllo solo dalla modifica da tastiera dell'utente
			_currencyIsChanged = true;
		}

		/// <summary>
		/// Rebuilds the business-customer list and cache from the current payment and selects the
		/// first entry. Once Load has run, the selection handler writes that id into the payment.
		/// </summary>
		private void UpdateB2BCustomerList()
		{
			List<OneToOneRelationStruct> b2bCustomersToFill = new List<OneToOneRelationStruct>();
			// The business customers are fetched for the current payment, so the list follows the
			// chosen private customer.
			ShortView[] retValues = OrderServiceManager.MyInstance.GetListItem(_login, Torvozo.CRMApplication.OrderPayment.OrderPaymentToOrderPaymentView(OrderPayment), OrderPaymentDataListEnum.B2BCustomerFromB2CCustomerId);
			_b2bCustomers.Clear();
			if (retValues != null)
			{
				foreach (ShortView shortView in retValues)
				{
					OneToOneRelationStruct relation = new OneToOneRelationStruct(shortView, shortView.StringRepresentation);
					b2bCustomersToFill.Add(relation);
					_b2bCustomers[shortView.Id] = relation;
				}
			}
			oneToOneRelationB2BCustomer.FillValuesList(b2bCustomersToFill.ToArray());
			// The first returned business customer is selected automatically.
			if (b2bCustomersToFill.Count > 0)
				oneToOneRelationB2BCustomer.SelectedObject = _b2bCustomers[((ShortView)b2bCustomersToFill[0].RelatedObject).Id];
			// FillValuesList empties the list without SelectedObjectChanged: a customer without
			// company leaves the payment none.
			else if (!_firstPresentation && OrderPayment != null)
				OrderPayment.B2BCustomerId = null;
		}


		#endregion

		#region Layout

		/// <summary>
		/// Resize and Layout are wired only on panelIdentification1 and panelPayment1, the two
		/// panels holding the mandatory panels around the private-customer and payment-type
		/// pickers.
		/// </summary>
		private void panel_Resize(object sender, EventArgs e)
		{
			PresentationLayerHelper.UpdateMandatoryPanelOnResize((Control)sender);
		}

		private void panel_Layout(object sender, LayoutEventArgs e)
		{
			PresentationLayerHelper.UpdateMandatoryPanelOnResize((Control)sender);
		}

		#endregion

		#region Component Designer generated code

		private IContainer components;
		/// <summary>
		/// The two mandatory panels wrap the required private-customer and payment-type pickers.
		/// </summary>
		private MandatoryPanel mandatoryPanelB2CCustomer;
		private TableLayoutPanel tableLayoutPanel;
		private GroupBox groupBoxIdentification;
		private GroupBox groupBoxOrderPaymentStatus;
		private MassEditionLabel massEditionLabelComment;
		private MassEditionLabel massEditionLabelOrderPaymentDate;
		private MassEditionLabel massEditionLabelExternalRef;
		private OneToOneRelation oneToOneB2CCustomer;
		private MassEditionLabel massEditionLabelRegistrationDate;
		private MassEditionLabel massEditionLabelStatus;
		private MassEditionLabel massEditionLabelB2CCustomer;
		private GroupBox groupBoxOrderPaymentData;
		private CheckBox checkBoxValidityEndDateUnknown;
		private MassEditionLabel massEditionLabelEncashmentDate;
		private MassEditionLabel massEditionLabelValidityEndDate;
		private MassEditionLabel massEditionLabelPaymentType;
		private TextBox textBoxStatus;
		private TextBox textBoxRegistrationDate;
		private DateTimePicker dateTimePickerOrderPaymentDate;
		private TextBox textBoxExternalRef;
		private TextBox textBoxComment;
		private DateTimePicker dateTimePickerValidityEndDate;
		private OneToOneRelation oneToOneRelationPaymentType;
		private NumericBox numericBoxCurrencyAmount;
		private OneToOneRelation oneToOneRelationCurrency;
		private MassEditionLabel massEditionLabelOrderPaymentId;
		private TextBox textBoxOrderPaymentId;
		private MandatoryPanel mandatoryPanelPaymentType;
		private MassEditionLabel massEditionLabelCurrency;
		private MassEditionLabel massEditionLabelCurrencyAmount;
		private OneToOneRelation oneToOneRelationB2BCustomer;
		private MassEditionLabel massEditionLabelB2BCustomer;
		private TableLayoutPanel tableLayoutPanelIdentification;
		private Panel panelIdentification1;
		private Panel panelIdentification2;
		private TableLayoutPanel tableLayoutPanelPayment;
		private Panel panelPayment1;
		private Panel panelPayment2;
		private TableLayoutPanel tableLayoutPanelStatus;
		private Panel panelStatus2;
		private Panel panelStatus1;
		private TextBox textBoxEncashmentDate;

		/// <summary>
		/// Removes the same touch pads BindProperties may have added and unsubscribes from the
		/// payment before the base disposes the control.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				dateTimePickerOrderPaymentDate.Remove();
				dateTimePickerValidityEndDate.Remove();
				numericBoxCurrencyAmount.Remove();
				oneToOneRelationB2BCustomer.Remove();
				oneToOneRelationCurrency.Remove();
				oneToOneRelationPaymentType.Remove();
				oneToOneB2CCustomer.Remove();
				textBoxComment.Remove();
				textBoxEncashmentDate.Remove();
				textBoxExternalRef.Remove();
				textBoxOrderPaymentId.Remove();
				textBoxRegistrationDate.Remove();
				textBoxStatus.Remove();
				if (OrderPayment != null)
					OrderPayment.PropertyChanged -= new PropertyChangedEventHandler(OrderPayment_PropertyChanged);
				// The private customer handler is removed here as well because it is detached and
				// re-attached at runtime.
				oneToOneB2CCustomer.SelectedObjectChanged -= new EventHandler(oneToOneB2CCustomer_SelectedObjectChanged);
				if (components != null)
					components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Builds the three group boxes (identification, status and payment data) and wires every
		/// control event to the handlers above. The business-customer picker starts disabled, and
		/// the validity checkbox starts checked with its date picker disabled. Both constructors
		/// call it first, and LoadMessages later replaces its texts.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(PropertySheetOrderPayment));
			this.groupBoxIdentification = new GroupBox();
			this.tableLayoutPanelIdentification = new TableLayoutPanel();
			this.panelIdentification1 = new Panel();
			this.oneToOneRelationB2BCustomer = new OneToOneRelation();
			this.mandatoryPanelB2CCustomer = new MandatoryPanel();
			this.oneToOneB2CCustomer = new OneToOneRelation();
			this.textBoxOrderPaymentId = new TextBox();
			this.massEditionLabelB2CCustomer = new MassEditionLabel();
			this.massEditionLabelB2BCustomer = new MassEditionLabel();
			this.massEditionLabelOrderPaymentId = new MassEditionLabel();
			this.panelIdentification2 = new Panel();
			this.dateTimePickerOrderPaymentDate = new DateTimePicker();
			this.textBoxExternalRef = new TextBox();
			this.textBoxRegistrationDate = new TextBox();
			this.massEditionLabelRegistrationDate = new MassEditionLabel();
			this.massEditionLabelOrderPaymentDate = new MassEditionLabel();
			this.massEditionLabelExternalRef = new MassEditionLabel();
			this.textBoxStatus = new TextBox();
			this.massEditionLabelStatus = new MassEditionLabel();
			this.groupBoxOrderPaymentStatus = new GroupBox();
			this.tableLayoutPanelStatus = new TableLayoutPanel();
			this.panelStatus2 = new Panel();
			this.textBoxEncashmentDate = new TextBox();
			this.massEditionLabelEncashmentDate = new MassEditionLabel();
			this.panelStatus1 = new Panel();
			this.textBoxComment = new TextBox();
			this.massEditionLabelComment = new MassEditionLabel();
			this.groupBoxOrderPaymentData = new GroupBox();
			this.tableLayoutPanelPayment = new TableLayoutPanel();
			this.panelPayment1 = new Panel();
			this.numericBoxCurrencyAmount = new NumericBox();
			this.mandatoryPanelPaymentType = new MandatoryPanel();
			this.oneToOneRelationPaymentType = new OneToOneRelation();
			this.oneToOneRelationCurrency = new OneToOneRelation();
			this.massEditionLabelPaymentType = new MassEditionLabel();
			this.massEditionLabelCurrencyAmount = new MassEditionLabel();
			this.massEditionLabelCurrency = new MassEditionLabel();
			this.panelPayment2 = new Panel();
			this.dateTimePickerValidityEndDate = new DateTimePicker();
			this.checkBoxValidityEndDateUnknown = new CheckBox();
			this.massEditionLabelValidityEndDate = new MassEditionLabel();
			this.tableLayoutPanel = new TableLayoutPanel();
			this.panelUserControl.SuspendLayout();
			this.groupBoxIdentification.SuspendLayout();
			this.tableLayoutPanelIdentification.SuspendLayout();
			this.panelIdentification1.SuspendLayout();
			this.mandatoryPanelB2CCustomer.SuspendLayout();
			this.panelIdentification2.SuspendLayout();
			this.groupBoxOrderPaymentStatus.SuspendLayout();
			this.tableLayoutPanelStatus.SuspendLayout();
			this.panelStatus2.SuspendLayout();
			this.panelStatus1.SuspendLayout();
			this.groupBoxOrderPaymentData.SuspendLayout();
			this.tableLayoutPanelPayment.SuspendLayout();
			this.panelPayment1.SuspendLayout();
			this.mandatoryPanelPaymentType.SuspendLayout();
			this.panelPayment2.SuspendLayout();
			this.tableLayoutPanel.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelUserControl
			// 
			this.panelUserControl.Controls.Add(this.tableLayoutPanel);
			this.panelUserControl.Size = new Size(902, 490);
			this.panelUserControl.TabIndex = 0;
			// 
			// groupBoxIdentification
			// 
			this.groupBoxIdentification.Controls.Add(this.tableLayoutPanelIdentification);
			this.groupBoxIdentification.Dock = DockStyle.Fill;
			this.groupBoxIdentification.Location = new Point(3, 3);
			this.groupBoxIdentification.Name = "groupBoxIdentification";
			this.groupBoxIdentification.Size = new Size(890, 109);
			this.groupBoxIdentification.TabIndex = 0;
			this.groupBoxIdentification.TabStop = false;
			this.groupBoxIdentification.Text = "Identification";
			// 
			// tableLayoutPanelIdentification
			// 
			this.tableLayoutPanelIdentification.ColumnCount = 2;
			this.tableLayoutPanelIdentification.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
			this.tableLayoutPanelIdentification.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
			this.tableLayoutPanelIdentification.Controls.Add(this.panelIdentification1, 0, 0);
			this.tableLayoutPanelIdentification.Controls.Add(this.panelIdentification2, 1, 0);
			this.tableLayoutPanelIdentification.Dock = DockStyle.Fill;
			this.tableLayoutPanelIdentification.Location = new Point(3, 17);
			this.tableLayoutPanelIdentification.Name = "tableLayoutPanelIdentification";
			this.tableLayoutPanelIdentification.RowCount = 1;
			this.tableLayoutPanelIdentification.RowStyles.Add(new RowStyle(SizeType.Percent, 50F));
			this.tableLayoutPanelIdentification.Size = new Size(884, 89);
			this.tableLayoutPanelIdentification.TabIndex = 13;
			// 
			// panelIdentification1
			// 
			this.panelIdentification1.Controls.Add(this.oneToOneRelationB2BCustomer);
			this.panelIdentification1.Controls.Add(this.mandatoryPanelB2CCustomer);
			this.panelIdentification1.Controls.Add(this.textBoxOrderPaymentId);
			this.panelIdentification1.Controls.Add(this.massEditionLabelB2CCustomer);
			this.panelIdentification1.Controls.Add(this.massEditionLabelB2BCustomer);
			this.panelIdentification1.Controls.Add(this.massEditionLabelOrderPaymentId);
			this.panelIdentification1.Dock = DockStyle.Fill;
			this.panelIdentification1.Location = new Point(0, 0);
			this.panelIdentification1.Margin = new Padding(0);
			this.panelIdentification1.Name = "panelIdentification1";
			this.panelIdentification1.Size = new Size(442, 89);
			this.panelIdentification1.TabIndex = 0;
			this.panelIdentification1.Layout += new LayoutEventHandler(this.panel_Layout);
			this.panelIdentification1.Resize += new EventHandler(this.panel_Resize);
			// 
			// oneToOneRelationB2BCustomer
			// 
			this.oneToOneRelationB2BCustomer.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right)));
			this.oneToOneRelationB2BCustomer.ButtonBrowseImage = ((Image)(resources.GetObject("oneToOneRelationB2BCustomer.ButtonBrowseImage")));
			this.oneToOneRelationB2BCustomer.ButtonBrowseVisible = false;
			this.oneToOneRelationB2BCustomer.ButtonEditImage = ((Image)(resources.GetObject("oneToOneRelationB2BCustomer.ButtonEditImage")));
			this.oneToOneRelationB2BCustomer.ButtonEditVisible = false;
			this.oneToOneRelationB2BCustomer.Enabled = false;
			this.oneToOneRelationB2BCustomer.Font = new Font("Tahoma", 8.25F);
			this.oneToOneRelationB2BCustomer.Location = new Point(127, 60);
			this.oneToOneRelationB2BCustomer.Name = "oneToOneRelationB2BCustomer";
			this.oneToOneRelationB2BCustomer.SelectedObject = null;
			this.oneToOneRelationB2BCustomer.Size = new Size(306, 21);
			this.oneToOneRelationB2BCustomer.Sorted = false;
			this.oneToOneRelationB2BCustomer.TabIndex = 4;
			this.oneToOneRelationB2BCustomer.WithNullObject = false;
			this.oneToOneRelationB2BCustomer.SelectedObjectChanged += new EventHandler(this.oneToOneRelationB2BCustomer_SelectedObjectChanged);
			// 
			// mandatoryPanelB2CCustomer
			// 
			this.mandatoryPanelB2CCustomer.AutoSize = true;
			this.mandatoryPanelB2CCustomer.AutoSizeMode = AutoSizeMode.GrowAndShrink;
			this.mandatoryPanelB2CCustomer.Controls.Add(this.oneToOneB2CCustomer);
			this.mandatoryPanelB2CCustomer.Location = new Point(127, 29);
			this.mandatoryPanelB2CCustomer.Name = "mandatoryPanelB2CCustomer";
			this.mandatoryPanelB2CCustomer.Padding = new Padding(2);
			this.mandatoryPanelB2CCustomer.Size = new Size(306, 25);
			this.mandatoryPanelB2CCustomer.TabIndex = 1;
			// 
			// oneToOneB2CCustomer
			// 
			this.oneToOneB2CCustomer.ButtonBrowseImage = ((Image)(resources.GetObject("oneToOneB2CCustomer.ButtonBrowseImage")));
			this.oneToOneB2CCustomer.ButtonEditImage = ((Image)(resources.GetObject("oneToOneB2CCustomer.ButtonEditImage")));
			this.oneToOneB2CCustomer.ButtonEditVisible = false;
			this.oneToOneB2CCustomer.Font = new Font("Tahoma", 8.25F);
			this.oneToOneB2CCustomer.Location = new Point(2, 2);
			this.oneToOneB2CCustomer.Margin = new Padding(0);
			this.oneToOneB2CCustomer.Name = "oneToOneB2CCustomer";
			this.oneToOneB2CCustomer.SelectedObject = null;
			this.oneToOneB2CCustomer.Size = new Size(302, 21);
			this.oneToOneB2CCustomer.TabIndex = 0;
			this.oneToOneB2CCustomer.BrowseButtonClicked += new EventHandler(this.oneToOneB2CCustomer_BrowseButtonClicked);
			this.oneToOneB2CCustomer.EditButtonClicked += new EventHandler(this.oneToOneB2CCustomer_EditButtonClicked);
			this.oneToOneB2CCustomer.SelectedObjectChanged += new EventHandler(this.oneToOneB2CCustomer_SelectedObjectChanged);
			// 
			// textBoxOrderPaymentId
			// 
			this.textBoxOrderPaymentId.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right)));
			this.textBoxOrderPaymentId.Enabled = false;
			this.textBoxOrderPaymentId.Location = new Point(127, 3);
			this.textBoxOrderPaymentId.Name = "textBoxOrderPaymentId";
			this.textBoxOrderPaymentId.Size = new Size(306, 21);
			this.textBoxOrderPaymentId.TabIndex = 1;
			// 
			// massEditionLabelB2CCustomer
			// 
			this.massEditionLabelB2CCustomer.AutoSize = true;
			this.massEditionLabelB2CCustomer.Enabled = false;
			this.massEditionLabelB2CCustomer.Location = new Point(3, 35);
			this.massEditionLabelB2CCustomer.Name = "massEditionLabelB2CCustomer";
			this.massEditionLabelB2CCustomer.Size = new Size(79, 13);
			this.massEditionLabelB2CCustomer.TabIndex = 2;
			this.massEditionLabelB2CCustomer.Text = "B2C Customer:";
			this.massEditionLabelB2CCustomer.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// massEditionLabelB2BCustomer
			// 
			this.massEditionLabelB2BCustomer.AutoSize = true;
			this.massEditionLabelB2BCustomer.Enabled = false;
			this.massEditionLabelB2BCustomer.Location = new Point(3, 64);
			this.massEditionLabelB2BCustomer.Name = "massEditionLabelB2BCustomer";
			this.massEditionLabelB2BCustomer.Size = new Size(78, 13);
			this.massEditionLabelB2BCustomer.TabIndex = 3;
			this.massEditionLabelB2BCustomer.Text = "B2B Customer:";
			this.massEditionLabelB2BCustomer.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// massEditionLabelOrderPaymentId
			// 
			this.massEditionLabelOrderPaymentId.AutoSize = true;
			this.massEditionLabelOrderPaymentId.Enabled = false;
			this.massEditionLabelOrderPaymentId.Location = new Point(3, 7);
			this.massEditionLabelOrderPaymentId.Name = "massEditionLabelOrderPaymentId";
			this.massEditionLabelOrderPaymentId.Size = new Size(92, 13);
			this.massEditionLabelOrderPaymentId.TabIndex = 0;
			this.massEditionLabelOrderPaymentId.Text = "Payment Order#:";
			this.massEditionLabelOrderPaymentId.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// panelIdentification2
			// 
			this.panelIdentification2.Controls.Add(this.dateTimePickerOrderPaymentDate);
			this.panelIdentification2.Controls.Add(this.textBoxExternalRef);
			this.panelIdentification2.Controls.Add(this.textBoxRegistrationDate);
			this.panelIdentification2.Controls.Add(this.massEditionLabelRegistrationDate);
			this.panelIdentification2.Controls.Add(this.massEditionLabelOrderPaymentDate);
			this.panelIdentification2.Controls.Add(this.massEditionLabelExternalRef);
			this.panelIdentification2.Dock = DockStyle.Fill;
			this.panelIdentification2.Location = new Point(442, 0);
			this.panelIdentification2.Margin = new Padding(0);
			this.panelIdentification2.Name = "panelIdentification2";
			this.panelIdentification2.Size = new Size(442, 89);
			this.panelIdentification2.TabIndex = 1;
			// 
			// dateTimePickerOrderPaymentDate
			// 
			this.dateTimePickerOrderPaymentDate.Format = DateTimePickerFormat.Short;
			this.dateTimePickerOrderPaymentDate.Location = new Point(127, 33);
			this.dateTimePickerOrderPaymentDate.Name = "dateTimePickerOrderPaymentDate";
			this.dateTimePickerOrderPaymentDate.Size = new Size(90, 21);
			this.dateTimePickerOrderPaymentDate.TabIndex = 3;
			this.dateTimePickerOrderPaymentDate.ValueChanged += new EventHandler(this.dateTimePickerOrderPaymentDate_ValueChanged);
			// 
			// textBoxExternalRef
			// 
			this.textBoxExternalRef.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right)));
			this.textBoxExternalRef.Location = new Point(127, 4);
			this.textBoxExternalRef.Name = "textBoxExternalRef";
			this.textBoxExternalRef.Size = new Size(306, 21);
			this.textBoxExternalRef.TabIndex = 1;
			this.textBoxExternalRef.TextChanged += new EventHandler(this.textBoxExternalReference_TextChanged);
			// 
			// textBoxRegistrationDate
			// 
			this.textBoxRegistrationDate.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right)));
			this.textBoxRegistrationDate.Enabled = false;
			this.textBoxRegistrationDate.Location = new Point(127, 60);
			this.textBoxRegistrationDate.Name = "textBoxRegistrationDate";
			this.textBoxRegistrationDate.Size = new Size(306, 21);
			this.textBoxRegistrationDate.TabIndex = 5;
			this.textBoxRegistrationDate.TextChanged += new EventHandler(this.textBoxRegistrationDate_TextChanged);
			// 
			// massEditionLabelRegistrationDate
			// 
			this.massEditionLabelRegistrationDate.AutoSize = true;
			this.massEditionLabelRegistrationDate.Enabled = false;
			this.massEditionLabelRegistrationDate.Location = new Point(3, 63);
			this.massEditionLabelRegistrationDate.Name = "massEditionLabelRegistrationDate";
			this.massEditionLabelRegistrationDate.Size = new Size(95, 13);
			this.massEditionLabelRegistrationDate.TabIndex = 4;
			this.massEditionLabelRegistrationDate.Text = "Registration Date:";
			this.massEditionLabelRegistrationDate.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// massEditionLabelOrderPaymentDate
			// 
			this.massEditionLabelOrderPaymentDate.AutoSize = true;
			this.massEditionLabelOrderPaymentDate.Location = new Point(3, 37);
			this.massEditionLabelOrderPaymentDate.Name = "massEditionLabelOrderPaymentDate";
			this.massEditionLabelOrderPaymentDate.Size = new Size(110, 13);
			this.massEditionLabelOrderPaymentDate.TabIndex = 2;
			this.massEditionLabelOrderPaymentDate.Text = "Order Payment Date:";
			this.massEditionLabelOrderPaymentDate.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// massEditionLabelExternalRef
			// 
			this.massEditionLabelExternalRef.AutoSize = true;
			this.massEditionLabelExternalRef.Location = new Point(3, 8);
			this.massEditionLabelExternalRef.Name = "massEditionLabelExternalRef";
			this.massEditionLabelExternalRef.Size = new Size(104, 13);
			this.massEditionLabelExternalRef.TabIndex = 0;
			this.massEditionLabelExternalRef.Text = "External Reference:";
			this.massEditionLabelExternalRef.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// textBoxStatus
			// 
			this.textBoxStatus.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right)));
			this.textBoxStatus.Enabled = false;
			this.textBoxStatus.Location = new Point(127, 3);
			this.textBoxStatus.Name = "textBoxStatus";
			this.textBoxStatus.Size = new Size(306, 21);
			this.textBoxStatus.TabIndex = 1;
			this.textBoxStatus.TextChanged += new EventHandler(this.textBoxStatus_TextChanged);
			// 
			// massEditionLabelStatus
			// 
			this.massEditionLabelStatus.AutoSize = true;
			this.massEditionLabelStatus.Enabled = false;
			this.massEditionLabelStatus.Location = new Point(5, 7);
			this.massEditionLabelStatus.Name = "massEditionLabelStatus";
			this.massEditionLabelStatus.Size = new Size(42, 13);
			this.massEditionLabelStatus.TabIndex = 0;
			this.massEditionLabelStatus.Text = "Status:";
			this.massEditionLabelStatus.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// groupBoxOrderPaymentStatus
			// 
			this.groupBoxOrderPaymentStatus.Controls.Add(this.tableLayoutPanelStatus);
			this.groupBoxOrderPaymentStatus.Dock = DockStyle.Fill;
			this.groupBoxOrderPaymentStatus.Location = new Point(3, 118);
			this.groupBoxOrderPaymentStatus.Name = "groupBoxOrderPaymentStatus";
			this.groupBoxOrderPaymentStatus.Size = new Size(890, 94);
			this.groupBoxOrderPaymentStatus.TabIndex = 1;
			this.groupBoxOrderPaymentStatus.TabStop = false;
			this.groupBoxOrderPaymentStatus.Text = "Order Payment Status";
			// 
			// tableLayoutPanelStatus
			// 
			this.tableLayoutPanelStatus.ColumnCount = 2;
			this.tableLayoutPanelStatus.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
			this.tableLayoutPanelStatus.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
			this.tableLayoutPanelStatus.Controls.Add(this.panelStatus2, 1, 0);
			this.tableLayoutPanelStatus.Controls.Add(this.panelStatus1, 0, 0);
			this.tableLayoutPanelStatus.Dock = DockStyle.Fill;
			this.tableLayoutPanelStatus.Location = new Point(3, 17);
			this.tableLayoutPanelStatus.Name = "tableLayoutPanelStatus";
			this.tableLayoutPanelStatus.RowCount = 1;
			this.tableLayoutPanelStatus.RowStyles.Add(new RowStyle(SizeType.Percent, 50F));
			this.tableLayoutPanelStatus.Size = new Size(884, 74);
			this.tableLayoutPanelStatus.TabIndex = 4;
			// 
			// panelStatus2
			// 
			this.panelStatus2.Controls.Add(this.textBoxEncashmentDate);
			this.panelStatus2.Controls.Add(this.massEditionLabelEncashmentDate);
			this.panelStatus2.Dock = DockStyle.Fill;
			this.panelStatus2.Location = new Point(442, 0);
			this.panelStatus2.Margin = new Padding(0);
			this.panelStatus2.Name = "panelStatus2";
			this.panelStatus2.Size = new Size(442, 74);
			this.panelStatus2.TabIndex = 1;
			// 
			// textBoxEncashmentDate
			// 
			this.textBoxEncashmentDate.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right)));
			this.textBoxEncashmentDate.Enabled = false;
			this.textBoxEncashmentDate.Location = new Point(127, 4);
			this.textBoxEncashmentDate.Name = "textBoxEncashmentDate";
			this.textBoxEncashmentDate.Size = new Size(306, 21);
			this.textBoxEncashmentDate.TabIndex = 6;
			this.textBoxEncashmentDate.TextChanged += new EventHandler(this.textBoxEncashmentDate_TextChanged);
			// 
			// massEditionLabelEncashmentDate
			// 
			this.massEditionLabelEncashmentDate.AutoSize = true;
			this.massEditionLabelEncashmentDate.Enabled = false;
			this.massEditionLabelEncashmentDate.Location = new Point(3, 7);
			this.massEditionLabelEncashmentDate.Name = "massEditionLabelEncashmentDate";
			this.massEditionLabelEncashmentDate.Size = new Size(95, 13);
			this.massEditionLabelEncashmentDate.TabIndex = 0;
			this.massEditionLabelEncashmentDate.Text = "Encashment Date:";
			this.massEditionLabelEncashmentDate.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// panelStatus1
			// 
			this.panelStatus1.Controls.Add(this.textBoxComment);
			this.panelStatus1.Controls.Add(this.textBoxStatus);
			this.panelStatus1.Controls.Add(this.massEditionLabelStatus);
			this.panelStatus1.Controls.Add(this.massEditionLabelComment);
			this.panelStatus1.Dock = DockStyle.Fill;
			this.panelStatus1.Location = new Point(0, 0);
			this.panelStatus1.Margin = new Padding(0);
			this.panelStatus1.Name = "panelStatus1";
			this.panelStatus1.Size = new Size(442, 74);
			this.panelStatus1.TabIndex = 0;
			// 
			// textBoxComment
			// 
			this.textBoxComment.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right)));
			this.textBoxComment.Location = new Point(127, 31);
			this.textBoxComment.Multiline = true;
			this.textBoxComment.Name = "textBoxComment";
			this.textBoxComment.ScrollBars = ScrollBars.Vertical;
			this.textBoxComment.Size = new Size(306, 34);
			this.textBoxComment.TabIndex = 3;
			this.textBoxComment.TextChanged += new EventHandler(this.textBoxComment_TextChanged);
			// 
			// massEditionLabelComment
			// 
			this.massEditionLabelComment.AutoSize = true;
			this.massEditionLabelComment.Location = new Point(5, 31);
			this.massEditionLabelComment.Name = "massEditionLabelComment";
			this.massEditionLabelComment.Size = new Size(56, 13);
			this.massEditionLabelComment.TabIndex = 2;
			this.massEditionLabelComment.Text = "Comment:";
			this.massEditionLabelComment.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// groupBoxOrderPaymentData
			// 
			this.groupBoxOrderPaymentData.Controls.Add(this.tableLayoutPanelPayment);
			this.groupBoxOrderPaymentData.Dock = DockStyle.Fill;
			this.groupBoxOrderPaymentData.Location = new Point(3, 218);
			this.groupBoxOrderPaymentData.Name = "groupBoxOrderPaymentData";
			this.groupBoxOrderPaymentData.Size = new Size(890, 114);
			this.groupBoxOrderPaymentData.TabIndex = 2;
			this.groupBoxOrderPaymentData.TabStop = false;
			this.groupBoxOrderPaymentData.Text = "Payment Data";
			// 
			// tableLayoutPanelPayment
			// 
			this.tableLayoutPanelPayment.ColumnCount = 2;
			this.tableLayoutPanelPayment.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
			this.tableLayoutPanelPayment.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
			this.tableLayoutPanelPayment.Controls.Add(this.panelPayment1, 0, 0);
			this.tableLayoutPanelPayment.Controls.Add(this.panelPayment2, 1, 0);
			this.tableLayoutPanelPayment.Dock = DockStyle.Fill;
			this.tableLayoutPanelPayment.Location = new Point(3, 17);
			this.tableLayoutPanelPayment.Name = "tableLayoutPanelPayment";
			this.tableLayoutPanelPayment.RowCount = 1;
			this.tableLayoutPanelPayment.RowStyles.Add(new RowStyle(SizeType.Percent, 50F));
			this.tableLayoutPanelPayment.Size = new Size(884, 94);
			this.tableLayoutPanelPayment.TabIndex = 9;
			// 
			// panelPayment1
			// 
			this.panelPayment1.Controls.Add(this.numericBoxCurrencyAmount);
			this.panelPayment1.Controls.Add(this.mandatoryPanelPaymentType);
			this.panelPayment1.Controls.Add(this.oneToOneRelationCurrency);
			this.panelPayment1.Controls.Add(this.massEditionLabelPaymentType);
			this.panelPayment1.Controls.Add(this.massEditionLabelCurrencyAmount);
			this.panelPayment1.Controls.Add(this.massEditionLabelCurrency);
			this.panelPayment1.Dock = DockStyle.Fill;
			this.panelPayment1.Location = new Point(0, 0);
			this.panelPayment1.Margin = new Padding(0);
			this.panelPayment1.Name = "panelPayment1";
			this.panelPayment1.Size = new Size(442, 94);
			this.panelPayment1.TabIndex = 0;
			this.panelPayment1.Layout += new LayoutEventHandler(this.panel_Layout);
			this.panelPayment1.Resize += new EventHandler(this.panel_Resize);
			// 
			// numericBoxCurrencyAmount
			// 
			this.numericBoxCurrencyAmount.AllowDecimalSeparator = true;
			this.numericBoxCurrencyAmount.AllowNegativeSign = true;
			this.numericBoxCurrencyAmount.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right)));
			this.numericBoxCurrencyAmount.Location = new Point(127, 62);
			this.numericBoxCurrencyAmount.Name = "numericBoxCurrencyAmount";
			this.numericBoxCurrencyAmount.Size = new Size(306, 21);
			this.numericBoxCurrencyAmount.TabIndex = 5;
			this.numericBoxCurrencyAmount.Text = "0";
			this.numericBoxCurrencyAmount.TextAlign = HorizontalAlignment.Right;
			this.numericBoxCurrencyAmount.Value = 0D;
			this.numericBoxCurrencyAmount.ValueChanged += new EventHandler(this.numericBoxCurrencyAmount_ValueChanged);
			this.numericBoxCurrencyAmount.EnabledChanged += new EventHandler(this.numericBoxCurrencyAmount_EnabledChanged);
			this.numericBoxCurrencyAmount.KeyPress += new KeyPressEventHandler(this.numericBoxCurrencyAmount_KeyPress);
			// 
			// mandatoryPanelPaymentType
			// 
			this.mandatoryPanelPaymentType.AutoSize = true;
			this.mandatoryPanelPaymentType.AutoSizeMode = AutoSizeMode.GrowAndShrink;
			this.mandatoryPanelPaymentType.Controls.Add(this.oneToOneRelationPaymentType);
			this.mandatoryPanelPaymentType.Location = new Point(127, 4);
			this.mandatoryPanelPaymentType.Name = "mandatoryPanelPaymentType";
			this.mandatoryPanelPaymentType.Padding = new Padding(2);
			this.mandatoryPanelPaymentType.Size = new Size(306, 25);
			this.mandatoryPanelPaymentType.TabIndex = 1;
			// 
			// oneToOneRelationPaymentType
			// 
			this.oneToOneRelationPaymentType.ButtonBrowseImage = ((Image)(resources.GetObject("oneToOneRelationPaymentType.ButtonBrowseImage")));
			this.oneToOneRelationPaymentType.ButtonBrowseVisible = false;
			this.oneToOneRelationPaymentType.ButtonEditImage = ((Image)(resources.GetObject("oneToOneRelationPaymentType.ButtonEditImage")));
			this.oneToOneRelationPaymentType.ButtonEditVisible = false;
			this.oneToOneRelationPaymentType.Font = new Font("Tahoma", 8.25F);
			this.oneToOneRelationPaymentType.Location = new Point(2, 2);
			this.oneToOneRelationPaymentType.Margin = new Padding(0);
			this.oneToOneRelationPaymentType.Name = "oneToOneRelationPaymentType";
			this.oneToOneRelationPaymentType.SelectedObject = null;
			this.oneToOneRelationPaymentType.Size = new Size(302, 21);
			this.oneToOneRelationPaymentType.Sorted = false;
			this.oneToOneRelationPaymentType.TabIndex = 0;
			this.oneToOneRelationPaymentType.WithNullObject = false;
			this.oneToOneRelationPaymentType.SelectedObjectChanged += new EventHandler(this.oneToOneRelationPaymentType_SelectedObjectChanged);
			// 
			// oneToOneRelationCurrency
			// 
			this.oneToOneRelationCurrency.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right)));
			this.oneToOneRelationCurrency.ButtonBrowseImage = ((Image)(resources.GetObject("oneToOneRelationCurrency.ButtonBrowseImage")));
			this.oneToOneRelationCurrency.ButtonBrowseVisible = false;
			this.oneToOneRelationCurrency.ButtonEditImage = ((Image)(resources.GetObject("oneToOneRelationCurrency.ButtonEditImage")));
			this.oneToOneRelationCurrency.ButtonEditVisible = false;
			this.oneToOneRelationCurrency.Font = new Font("Tahoma", 8.25F);
			this.oneToOneRelationCurrency.Location = new Point(127, 35);
			this.oneToOneRelationCurrency.Name = "oneToOneRelationCurrency";
			this.oneToOneRelationCurrency.SelectedObject = null;
			this.oneToOneRelationCurrency.Size = new Size(306, 21);
			this.oneToOneRelationCurrency.TabIndex = 3;
			this.oneToOneRelationCurrency.WithNullObject = false;
			this.oneToOneRelationCurrency.SelectedObjectChanged += new EventHandler(this.oneToOneRelationCurrency_SelectedObjectChanged);
			this.oneToOneRelationCurrency.EnabledChanged += new EventHandler(this.oneToOneRelationCurrency_EnabledChanged);
			// 
			// massEditionLabelPaymentType
			// 
			this.massEditionLabelPaymentType.AutoSize = true;
			this.massEditionLabelPaymentType.Location = new Point(3, 10);
			this.massEditionLabelPaymentType.Name = "massEditionLabelPaymentType";
			this.massEditionLabelPaymentType.Size = new Size(80, 13);
			this.massEditionLabelPaymentType.TabIndex = 0;
			this.massEditionLabelPaymentType.Text = "Payment Type:";
			this.massEditionLabelPaymentType.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// massEditionLabelCurrencyAmount
			// 
			this.massEditionLabelCurrencyAmount.AutoSize = true;
			this.massEditionLabelCurrencyAmount.Location = new Point(3, 65);
			this.massEditionLabelCurrencyAmount.Name = "massEditionLabelCurrencyAmount";
			this.massEditionLabelCurrencyAmount.Size = new Size(95, 13);
			this.massEditionLabelCurrencyAmount.TabIndex = 4;
			this.massEditionLabelCurrencyAmount.Text = "Currency Amount:";
			this.massEditionLabelCurrencyAmount.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// massEditionLabelCurrency
			// 
			this.massEditionLabelCurrency.AutoSize = true;
			this.massEditionLabelCurrency.Location = new Point(3, 38);
			this.massEditionLabelCurrency.Name = "massEditionLabelCurrency";
			this.massEditionLabelCurrency.Size = new Size(55, 13);
			this.massEditionLabelCurrency.TabIndex = 2;
			this.massEditionLabelCurrency.Text = "Currency:";
			this.massEditionLabelCurrency.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// panelPayment2
			// 
			this.panelPayment2.Controls.Add(this.dateTimePickerValidityEndDate);
			this.panelPayment2.Controls.Add(this.checkBoxValidityEndDateUnknown);
			this.panelPayment2.Controls.Add(this.massEditionLabelValidityEndDate);
			this.panelPayment2.Dock = DockStyle.Fill;
			this.panelPayment2.Location = new Point(442, 0);
			this.panelPayment2.Margin = new Padding(0);
			this.panelPayment2.Name = "panelPayment2";
			this.panelPayment2.Size = new Size(442, 94);
			this.panelPayment2.TabIndex = 1;
			// 
			// dateTimePickerValidityEndDate
			// 
			this.dateTimePickerValidityEndDate.Enabled = false;
			this.dateTimePickerValidityEndDate.Format = DateTimePickerFormat.Short;
			this.dateTimePickerValidityEndDate.Location = new Point(127, 29);
			this.dateTimePickerValidityEndDate.Name = "dateTimePickerValidityEndDate";
			this.dateTimePickerValidityEndDate.Size = new Size(90, 21);
			this.dateTimePickerValidityEndDate.TabIndex = 2;
			this.dateTimePickerValidityEndDate.ValueChanged += new EventHandler(this.dateTimePickerValidityEndDate_ValueChanged);
			// 
			// checkBoxValidityEndDateUnknown
			// 
			this.checkBoxValidityEndDateUnknown.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right)));
			this.checkBoxValidityEndDateUnknown.AutoSize = true;
			this.checkBoxValidityEndDateUnknown.Checked = true;
			this.checkBoxValidityEndDateUnknown.CheckState = CheckState.Checked;
			this.checkBoxValidityEndDateUnknown.Location = new Point(127, 6);
			this.checkBoxValidityEndDateUnknown.Name = "checkBoxValidityEndDateUnknown";
			this.checkBoxValidityEndDateUnknown.Size = new Size(70, 17);
			this.checkBoxValidityEndDateUnknown.TabIndex = 1;
			this.checkBoxValidityEndDateUnknown.Text = "Unknown";
			this.checkBoxValidityEndDateUnknown.UseVisualStyleBackColor = true;
			this.checkBoxValidityEndDateUnknown.CheckedChanged += new EventHandler(this.checkBoxValidityEndDateUnknown_CheckedChanged);
			this.checkBoxValidityEndDateUnknown.EnabledChanged += new EventHandler(this.checkBoxValidityEndDateUnknown_EnabledChanged);
			// 
			// massEditionLabelValidityEndDate
			// 
			this.massEditionLabelValidityEndDate.AutoSize = true;
			this.massEditionLabelValidityEndDate.Location = new Point(3, 7);
			this.massEditionLabelValidityEndDate.Name = "massEditionLabelValidityEndDate";
			this.massEditionLabelValidityEndDate.Size = new Size(92, 13);
			this.massEditionLabelValidityEndDate.TabIndex = 0;
			this.massEditionLabelValidityEndDate.Text = "Validity End Date:";
			this.massEditionLabelValidityEndDate.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// tableLayoutPanel
			// 
			this.tableLayoutPanel.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right)));
			this.tableLayoutPanel.ColumnCount = 1;
			this.tableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
			this.tableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
			this.tableLayoutPanel.Controls.Add(this.groupBoxIdentification, 0, 0);
			this.tableLayoutPanel.Controls.Add(this.groupBoxOrderPaymentData, 0, 2);
			this.tableLayoutPanel.Controls.Add(this.groupBoxOrderPaymentStatus, 0, 1);
			this.tableLayoutPanel.Location = new Point(3, 3);
			this.tableLayoutPanel.Name = "tableLayoutPanel";
			this.tableLayoutPanel.RowCount = 4;
			this.tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 115F));
			this.tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 100F));
			this.tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 120F));
			this.tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Absolute, 66F));
			this.tableLayoutPanel.Size = new Size(896, 357);
			this.tableLayoutPanel.TabIndex = 0;
			// 
			// PropertySheetOrderPayment
			// 
			this.AutoScaleMode = AutoScaleMode.Inherit;
			this.Name = "PropertySheetOrderPayment";
			this.Size = new Size(902, 524);
			this.Load += new EventHandler(this.PropertySheetOrderPayment_Load);
			this.panelUserControl.ResumeLayout(false);
			this.groupBoxIdentification.ResumeLayout(false);
			this.tableLayoutPanelIdentification.ResumeLayout(false);
			this.panelIdentification1.ResumeLayout(false);
			this.panelIdentification1.PerformLayout();
			this.mandatoryPanelB2CCustomer.ResumeLayout(false);
			this.panelIdentification2.ResumeLayout(false);
			this.panelIdentification2.PerformLayout();
			this.groupBoxOrderPaymentStatus.ResumeLayout(false);
			this.tableLayoutPanelStatus.ResumeLayout(false);
			this.panelStatus2.ResumeLayout(false);
			this.panelStatus2.PerformLayout();
			this.panelStatus1.ResumeLayout(false);
			this.panelStatus1.PerformLayout();
			this.groupBoxOrderPaymentData.ResumeLayout(false);
			this.tableLayoutPanelPayment.ResumeLayout(false);
			this.panelPayment1.ResumeLayout(false);
			this.panelPayment1.PerformLayout();
			this.mandatoryPanelPaymentType.ResumeLayout(false);
			this.panelPayment2.ResumeLayout(false);
			this.panelPayment2.PerformLayout();
			this.tableLayoutPanel.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		#endregion

	}
}
