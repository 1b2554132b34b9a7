/*
 * Drives a payment-type filter dialog for a cash desk shift. The constructor asks
 * ShiftServiceManager for the filter's attribute types, and UpdateControls turns each known type
 * into list contents, default selections, a flag and enabled-control bits. Every later change to
 * the selected payment type, indifferent-amount flag, amount, attribute or attribute value is sent
 * back through SetShiftFilterAttribute, and any non-empty reply goes to UpdateControls again, so
 * the dialog and the service take turns. _attributeTypesDictionary records which types have been
 * applied, and FilterAttributes reads it to build the final selection.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using FilterView = Torvozo.CashDeskServices.FilterView;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// Summary description for PaymentTypeFilterWindowManager.
    /// </summary>

    public class PaymentTypeFilterWindowManager : CashDeskPresentationLayer.PaymentTypeFilterWindowManager
    {
        /// <summary>
        /// Supplies the Login and Shift passed to the shift, payment and currency service calls.
        /// </summary>
        private Context _context;
        /// <summary>
        /// Attribute types already applied by UpdateControls, keyed by Id. FilterAttributes emits
        /// an attribute only for IDs present here, and a repeated Id replaces the earlier entry.
        /// </summary>
        private Dictionary<string, AttributeTypeView> _attributeTypesDictionary = new Dictionary<string, AttributeTypeView>();
        private FilterView _filter;
        /// <summary>
        /// Backing list for the payment type combo. It and the two lists below are cleared and
        /// refilled when their attribute type arrives, then published to the control as a new
        /// array.
        /// </summary>
        private List<OneToOneRelationStruct> _paymentTypes = new List<OneToOneRelationStruct>();
        private List<OneToOneRelationStruct> _attributes = new List<OneToOneRelationStruct>();
        private List<OneToOneRelationStruct> _attributeValues = new List<OneToOneRelationStruct>();
        /// <summary>
        /// Attribute type IDs expected from the shift filter service. UpdateControls handles a type
        /// only when both its Id and its view class match.
        /// </summary>
        private const string _cPaymentTypeId = "PaymentType";
        private const string _cIndifferentPaymentAmountId = "IndifferentPaymentAmount";
        private const string _cAmountId = "PaymentAmount";
        private const string _cAttributeId = "PaymentAttribute";
        private const string _cValueId = "PaymentAttributeValue";
        /// <summary>
        /// Main currency fetched once in the constructor. Amounts are converted into it and
        /// formatted with it for AmountLabel, and while it is null the label stays empty.
        /// </summary>
        private CurrencyView _mainCurrency;
        /// <summary>
        /// Full payment type fetched when the selection changes, whose CurrencyId decides whether
        /// the amount label is converted. It stays null until the first SelectedPaymentType change.
        /// </summary>
        private PaymentTypeView _selectedPaymentType;
        /// <summary>
        /// Makes UpdateControls call HelperClass.GetDefaultValueOfAttribute only on the first array
        /// it handles.
        /// </summary>
        private bool _defaultValueUpdateIsNeeded = true;

        public PaymentTypeFilterWindowManager(Context context, FilterView filter)
        {
            _context = context;

            _filter = filter;

            // The login is passed as null when there is no context.
            this._mainCurrency = CurrencyServiceManager.MyInstance.GetMainCurrency(_context!=null ? _context.Login : null);

            ValidationView validationView = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();

            // The touch screen extension stays on when no validation view comes back. Only a view
            // whose Value is false turns it off.
            this.UseTouchScreenExtension = validationView == null || validationView.Value;

            // Initial attribute types for this filter. A null or empty reply leaves every list and
            // the dictionary empty, and FilterAttributes then returns an empty array.
            AttributeTypeView[] array = ShiftServiceManager.MyInstance.GetShiftFilterAttributeTypes(_context.Login, _context.Shift, _filter);
            if (array != null && array.Length > 0)
            {
                UpdateControls(array);
            }

            // Preset to Cancel, the result the dialog reports unless it is changed later.
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        }

        #region --- public properties ---

        /// <summary>
        /// Builds the filter attributes from the current control values in a fixed order: payment
        /// type, indifferent flag, amount, attribute, attribute value. Any type not yet received
        /// from the service is skipped. Example: if only PaymentType and PaymentAmount were
        /// received and IndifferentAmount is false, the result has two entries: the selected
        /// payment item, then this.Amount.
        /// </summary>
        public AttributeView[] FilterAttributes
        {
            get
            {
                List<AttributeView> attributeViewList = new List<AttributeView>();

                if (_attributeTypesDictionary.ContainsKey(_cPaymentTypeId))
                {
                    AttributeView attribute = new AttributeView();
                    attribute.AttributeTypeId = _cPaymentTypeId;
                    attribute.Value = this.SelectedPaymentType.RelatedObject;
                    attributeViewList.Add(attribute);
                }

                if (_attributeTypesDictionary.ContainsKey(_cIndifferentPaymentAmountId))
                {
                    AttributeView attribute = new AttributeView();
                    attribute.AttributeTypeId = _cIndifferentPaymentAmountId;
                    attribute.Value = this.IndifferentAmount;
                    attributeViewList.Add(attribute);
                }

                if (_attributeTypesDictionary.ContainsKey(_cAmountId) )
                {
                    AttributeView attribute = new AttributeView();
                    attribute.AttributeTypeId = _cAmountId;

                    // When the amount is marked indifferent, the amount attribute is still
                    // included, but with a null value.
                    if ( !this.IndifferentAmount )
                    {
                        attribute.Value = this.Amount;
                    }
                    else
                    {
                        attribute.Value = null;
                    }

                    attributeViewList.Add(attribute);
                }

                if (_attributeTypesDictionary.ContainsKey(_cAttributeId))
                {
                    AttributeView attribute = new AttributeView();
                    attribute.AttributeTypeId = _cAttributeId;
                    attribute.Value = this.SelectedAttribute.RelatedObject;
                    attributeViewList.Add(attribute);
                }

                if (_attributeTypesDictionary.ContainsKey(_cValueId))
                {
                    AttributeView attribute = new AttributeView();
                    attribute.AttributeTypeId = _cValueId;
                    attribute.Value = this.SelectedAttributeValue.RelatedObject;
                    attributeViewList.Add(attribute);
                }

                // HelperClass receives its own array built from the list, and the caller gets a
                // second array from the next ToArray.
                HelperClass.SetDefaultValueOfAttribute(attributeViewList.ToArray());

                return attributeViewList.ToArray();
            }
        }

        #endregion

        #region --- event handling method ---

        /// <summary>
        /// Each branch wraps the changed value as a single AttributeView and passes it, with the
        /// current filter, to SetShiftFilterAttribute. Any non-empty reply goes to UpdateControls.
        /// UpdateControls assigns these same properties and, in its Amount section, calls this
        /// method directly, so a handler can run again before the outer call returns.
        /// </summary>
        protected override void OnPropertyChanged(System.ComponentModel.PropertyChangedEventArgs e)
        {
            // The base handler runs before the filter is updated.
            base.OnPropertyChanged(e);

            if (e.PropertyName == "SelectedPaymentType")
            {
                // Looks up the full payment type by the Id of the selected list item. The item's
                // RelatedObject is cast to ListItemView, which is how UpdateControls builds the
                // payment type items.
                _selectedPaymentType = PaymentOperationServiceManager.MyInstance.GetPaymentType(this._context.Login, ((ListItemView)this.SelectedPaymentType.RelatedObject).Id);
                AttributeView attributePaymentType = new AttributeView();
                attributePaymentType.AttributeTypeId = _cPaymentTypeId;
                attributePaymentType.Value = this.SelectedPaymentType.RelatedObject;

                AttributeTypeView[] array = ShiftServiceManager.MyInstance.SetShiftFilterAttribute(_context.Login, _context.Shift, _filter, attributePaymentType);
                if (array != null && array.Length > 0)
                {
                    UpdateControls(array);
                }
            }

            if (e.PropertyName == "IndifferentAmount")
            {
                AttributeView attributeIndifferentPaymentAmount = new AttributeView();
                attributeIndifferentPaymentAmount.AttributeTypeId = _cIndifferentPaymentAmountId;
                attributeIndifferentPaymentAmount.Value = this.IndifferentAmount;

                AttributeTypeView[] array = ShiftServiceManager.MyInstance.SetShiftFilterAttribute(_context.Login, _context.Shift, _filter, attributeIndifferentPaymentAmount);
                if (array != null && array.Length > 0)
                {
                    UpdateControls(array);
                } 
            }

            if (e.PropertyName == "Amount")
            {
                // Label text for the amount: formatted in the main currency and prefixed with "->
                // ", or empty when no main currency is known.
                string amountText = string.Empty;
                decimal amount = this.Amount;
                CurrencyView currency = null;
                // Converts only when a payment type is selected, it has a currency, a main
                // currency is known and the two currency Ids differ. Otherwise, or when the
                // currency lookup returns null, the amount is formatted as entered.
                if (_selectedPaymentType != null && _selectedPaymentType.CurrencyId != null && this._mainCurrency != null && _selectedPaymentType.CurrencyId.CompareTo(this._mainCurrency.Id) != 0)
                {
                    currency = CurrencyServiceManager.MyInstance.GetCurrency(_context!=null ? _context.Login : null, _selectedPaymentType.CurrencyId);
                    if (currency != null)
                    {
                        amount = CurrencyServiceManager.MyInstance.Convert(amount, currency, this._mainCurrency);
                    }
                }

                if (this._mainCurrency != null)
                {
                    amountText = CurrencyServiceManager.MyInstance.Format(amount, this._mainCurrency);
                }

                // Example: with a main currency set, an amount of 10 in the payment type's own
                // currency is converted, formatted and shown as "-> " followed by that text.
                if (amountText.Length > 0)
                {
                    amountText = amountText.Insert(0, "-> ");
                }

                this.AmountLabel = amountText;

                AttributeView attributeAmount = new AttributeView();
                attributeAmount.AttributeTypeId = _cAmountId;
                // The filter receives the amount as entered, not the converted value shown in the
                // label.
                attributeAmount.Value = this.Amount;

                AttributeTypeView[] array = ShiftServiceManager.MyInstance.SetShiftFilterAttribute(_context.Login, _context.Shift, _filter, attributeAmount);
                if (array != null && array.Length > 0)
                {
                    UpdateControls(array);
                } 
            }

            if (e.PropertyName == "SelectedAttribute")
            {
                AttributeView attribute = new AttributeView();
                attribute.AttributeTypeId = _cAttributeId;
                attribute.Value = this.SelectedAttribute.RelatedObject;

                AttributeTypeView[] array = ShiftServiceManager.MyInstance.SetShiftFilterAttribute(_context.Login, _context.Shift, _filter, attribute);
                if (array != null && array.Length > 0)
                {
                    UpdateControls(array);
                }
            }

            if (e.PropertyName == "SelectedAttributeValue")
            {
                AttributeView attribute = new AttributeView();
                attribute.AttributeTypeId = _cValueId;
                attribute.Value = this.SelectedAttributeValue.RelatedObject;

                AttributeTypeView[] array = ShiftServiceManager.MyInstance.SetShiftFilterAttribute(_context.Login, _context.Shift, _filter, attribute);
                if (array != null && array.Length > 0)
                {
                    UpdateControls(array);
                }
            }
        }

        #endregion

        #region --- private methods ---

        /// <summary>
        /// Applies a service reply of attribute types to the controls. Each element is matched by
        /// Id and view class, and unmatched elements are skipped. A match refills its control,
        /// picks its default, sets its enabled bit from its restriction and is recorded in
        /// _attributeTypesDictionary. Elements are handled in array order, so a later element can
        /// override an enabled bit set by an earlier one.
        /// </summary>
        private void UpdateControls(AttributeTypeView[] array)
        {
            if (array != null)
            {
                if (_defaultValueUpdateIsNeeded)
                {
                    HelperClass.GetDefaultValueOfAttribute(array);
                    _defaultValueUpdateIsNeeded = false;
                }

                foreach (AttributeTypeView attributeType in array)
                {
                
                    #region --- PaymentType ---
                
                    // Payment type list: the control is set to null, then given a new array. The
                    // first item whose RelatedObject equals DefaultValue by == becomes the
                    // selection.
                    if (attributeType is ListAttributeTypeView && attributeType.Id == _cPaymentTypeId)
                    {
                        this._paymentTypes.Clear();
                        OneToOneRelationStruct defaultPaymentType = new OneToOneRelationStruct();
                        this.PaymentTypes = null;

                        ListAttributeTypeView listAttributeType = (ListAttributeTypeView)attributeType;
                        if (listAttributeType.List != null)
                        {
                            foreach (ListItemView item in listAttributeType.List)
                            {
                                OneToOneRelationStruct oneToOneRelationStruct = new OneToOneRelationStruct(item, item.StringRepresentation);
                                this._paymentTypes.Add(oneToOneRelationStruct);

                                if (defaultPaymentType.RelatedObject == null && attributeType.DefaultValue != null && oneToOneRelationStruct.RelatedObject == attributeType.DefaultValue)
                                {
                                    defaultPaymentType = oneToOneRelationStruct;
                                }
                            }

                            // The combo is enabled unless the type is Unchangeable. A null List
                            // skips this step, so the enabled bit keeps its previous value while
                            // the combo gets an empty array.
                            this.EnabledControls = listAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.Unchangeable ?
                                this.EnabledControls | Controls4PaymentTypeFilterWindowEnum.PaymentTypes :
                                this.EnabledControls & ~Controls4PaymentTypeFilterWindowEnum.PaymentTypes;
                        }

                        this.PaymentTypes = this. _paymentTypes.ToArray();

                        // Without a matching default, SelectedPaymentType is not assigned here.
                        if (defaultPaymentType.RelatedObject != null)
                        {
                            this.SelectedPaymentType = defaultPaymentType;
                        }

                        // Registered even when List is null, so FilterAttributes will then read
                        // SelectedPaymentType.
                        _attributeTypesDictionary[attributeType.Id] = attributeType;
                    }

                    #endregion

                    #region --- IndifferentAmount ---

                    if (attributeType is BooleanAttributeTypeView && attributeType.Id == _cIndifferentPaymentAmountId)
                    {
                        // The flag is reset to true before the default is applied, so a type with
                        // no DefaultValue leaves the amount marked indifferent.
                        this.IndifferentAmount = true;
                        BooleanAttributeTypeView booleanAmount = (BooleanAttributeTypeView)attributeType;

                        if (booleanAmount.DefaultValue != null)
                        {
                            // DefaultValue must be a boxed bool here, or the cast throws.
                            this.IndifferentAmount = (bool)booleanAmount.DefaultValue;
                        }

                        this.EnabledControls = booleanAmount.AttributeValueRestrictions != AttributeValueRestrictionsEnum.Unchangeable ?
                            this.EnabledControls | Controls4PaymentTypeFilterWindowEnum.IndifferentPaymentAmount :
                            this.EnabledControls & ~Controls4PaymentTypeFilterWindowEnum.IndifferentPaymentAmount;

                        // This follows the shown flag logic: Amount is enabled while
                        // IndifferentAmount is false. The Amount section, if present in the same
                        // reply, sets the Amount flag again from its own restriction.
                        this.EnabledControls = !this.IndifferentAmount ?
                            this.EnabledControls | Controls4PaymentTypeFilterWindowEnum.Amount :
                            this.EnabledControls & ~Controls4PaymentTypeFilterWindowEnum.Amount;

                        _attributeTypesDictionary[attributeType.Id] = attributeType;
                    }

                    #endregion

                    #region --- Amount ---

                    if (attributeType is NumericAttributeTypeView && attributeType.Id == _cAmountId)
                    {
                        // The old amount is kept so a zero can be detected, since assigning 0 to
                        // an amount that is already 0 changes nothing.
                        decimal decimalAmount = this.Amount;
                        this.Amount = 0m;

                        if (decimalAmount == 0m)
                        {
                            // Runs the Amount handler directly, which refreshes AmountLabel and
                            // sends the zero amount to the service. That handler can call
                            // UpdateControls again with its reply while this loop is still
                            // running.
                            this.OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("Amount"));
                        }

                        NumericAttributeTypeView numericAmount = (NumericAttributeTypeView)attributeType;

                        if (numericAmount.DefaultValue != null)
                        {
                            // DefaultValue must be a boxed decimal for this cast. Without a
                            // default the amount stays 0.
                            this.Amount = (decimal)numericAmount.DefaultValue;
                        }

                        // When both types arrive in one reply and this one comes later, this
                        // replaces the Amount bit the indifferent-amount section derived from the
                        // flag.
                        this.EnabledControls = numericAmount.AttributeValueRestrictions != AttributeValueRestrictionsEnum.Unchangeable ?
                            this.EnabledControls | Controls4PaymentTypeFilterWindowEnum.Amount :
                            this.EnabledControls & ~Controls4PaymentTypeFilterWindowEnum.Amount;

                        _attributeTypesDictionary[attributeType.Id] = attributeType;
                    }

                    #endregion

                    #region --- Attribute ---
                
                    // Attribute list: the same refill, default and enable steps as the payment
                    // type list, using its own backing list and property.
                    if (attributeType is ListAttributeTypeView && attributeType.Id == _cAttributeId)
                    {
                        this._attributes.Clear();
                        OneToOneRelationStruct defaultAttribute = new OneToOneRelationStruct();
                        this.Attributes = null;

                        ListAttributeTypeView listAttributeType = (ListAttributeTypeView)attributeType;
                        if (listAttributeType.List != null)
                        {
                            foreach (ListItemView item in listAttributeType.List)
                            {
                                OneToOneRelationStruct oneToOneRelationStruct = new OneToOneRelationStruct(item, item.StringRepresentation);
                                this._attributes.Add(oneToOneRelationStruct);

                                if (defaultAttribute.RelatedObject == null && attributeType.DefaultValue != null && oneToOneRelationStruct.RelatedObject == attributeType.DefaultValue)
                                {
                                    defaultAttribute = oneToOneRelationStruct;
                                }
                            }

                            this.EnabledControls = listAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.Unchangeable ?
                                this.EnabledControls | Controls4PaymentTypeFilterWindowEnum.Attributes :
                                this.EnabledControls & ~Controls4PaymentTypeFilterWindowEnum.Attributes;
                        }

                        this.Attributes = this._attributes.ToArray();

                        if (defaultAttribute.RelatedObject != null)
                        {
                            this.SelectedAttribute = defaultAttribute;
                        }

                        _attributeTypesDictionary[attributeType.Id] = attributeType;
                    }

                    #endregion

                    #region --- AttributeValue ---
                
                    // Attribute value list, built the same way. Here the default test compares
                    // before checking DefaultValue for null, which gives the same outcome.
                    if (attributeType is ListAttributeTypeView && attributeType.Id == _cValueId)
                    {
                        this._attributeValues.Clear();
                        OneToOneRelationStruct defaultAttributeValue = new OneToOneRelationStruct();
                        this.AttributeValues = null;

                        ListAttributeTypeView listAttributeType = (ListAttributeTypeView)attributeType;
                        if (listAttributeType.List != null)
                        {
                            foreach (ListItemView item in listAttributeType.List)
                            {
                                OneToOneRelationStruct oneToOneRelationStruct = new OneToOneRelationStruct(item, item.StringRepresentation);
                                this._attributeValues.Add(oneToOneRelationStruct);

                                if (defaultAttributeValue.RelatedObject == null && oneToOneRelationStruct.RelatedObject == attributeType.DefaultValue && attributeType.DefaultValue != null)
                                {
                                    defaultAttributeValue = oneToOneRelationStruct;
                                }
                            }

                            this.EnabledControls = listAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.Unchangeable ?
                                this.EnabledControls | Controls4PaymentTypeFilterWindowEnum.AttributeValues :
                                this.EnabledControls & ~Controls4PaymentTypeFilterWindowEnum.AttributeValues;
                        }

                        this.AttributeValues = this._attributeValues.ToArray();

                        if (defaultAttributeValue.RelatedObject != null)
                        {
                            this.SelectedAttributeValue = defaultAttributeValue;
                        }

                        _attributeTypesDictionary[attributeType.Id] = attributeType;
                    }

                    #endregion
                }
            }
        }

        #endregion
    }
}
