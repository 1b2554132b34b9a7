/*
 * Runs a cash-desk window where the user fills in the attributes of a data carrier permission
 * action, and keeps the window's controls in step with the attribute type descriptions returned by
 * DataCarrierServiceManager. The constructor passes the first attribute types to UpdateControls.
 * UpdateControls records each known type in a dictionary by Id, loads its choices, bounds and
 * default into the base class properties, and sets its enabled flag. When the user changes one of
 * those properties, OnPropertyChanged sends that single value to SetPermissionActionAttribute and
 * feeds any returned types back through UpdateControls, so one choice can reshape the others. The
 * dictionary then decides which controls are visible and which values the Attributes property
 * returns.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TorvoZo.Resources;

using TorvoZo.Resources.CashDeskServices;

using Torvozo.Internationalization;

using Torvozo.Services;
using Torvozo.PresentationLayer;

using Torvozo.CashDeskServices;
using Torvozo.CashDeskPresentationLayer;

using TorvoZo.Windows.Forms;
using TorvoZo.Windows.Forms.CrystalReportControls;

namespace Torvozo.CashDeskApplication
{
	/// <summary>
	/// Extends the presentation-layer manager of the same name, whose properties (choices,
	/// selections, bounds, labels, EnabledControls, VisibleControls) hold the window state; this
	/// class fills them from attribute types and reports user edits back to the service.
	/// </summary>
	public class DataCarrierPermissionWindowManager : Torvozo.CashDeskPresentationLayer.DataCarrierPermissionWindowManager
	{
		/// <summary>
		/// Attribute type Ids as they appear in AttributeTypeView.Id; PaylaterTimeOver and
		/// CancellationPrice are also compared directly with e.PropertyName in OnPropertyChanged,
		/// where they stand for the properties of the same name.
		/// </summary>
		private const string _cB2CCustomerId = @"B2CCustomer";
		private const string _cB2BCustomerId = @"B2BCustomer";
		private const string _cPriceCategoryId = @"PriceCategory";
		private const string _cReloadingProductId = @"ReloadingProduct";
		private const string _cReloadUnitId = @"ReloadUnit";
		private const string _cPaylaterProductId = @"PaylaterProduct";
		private const string _cPaylaterTimeOverId = @"PaylaterTimeOver";
		private const string _cPaylaterTimeReloadId = @"PaylaterTimeReload";
		private const string _cValidityStartDateId = @"ValidityStartDate";
		/// <summary>
		/// The end date only fills a read-only label; it is neither sent back in Attributes nor
		/// given a visibility flag.
		/// </summary>
		private const string _cValidityEndDateId = @"ValidityEndDate";
		private const string _cCancellationPriceId = @"CancellationPrice";
		private const string _cRefundProductId = @"RefundProduct";
		private const string _cCreditId = @"Credit";
		/// <summary>
		/// UnitPrice and Price only supply text for RefundCreditLabel; like the end date they have
		/// no control flag and no returned attribute.
		/// </summary>
		private const string _cUnitPriceId = @"UnitPrice";
		private const string _cPriceId = @"Price";
	
		/// <summary>
		/// Every service call in OnPropertyChanged reads Login, Shift, Transaction and
		/// ProductOperation from this context; only the constructor's currency lookup checks it for
		/// null.
		/// </summary>
		private Context _context = null;
		/// <summary>
		/// These four views identify the permission action being edited and are passed unchanged
		/// with each attribute sent to the service.
		/// </summary>
		private DataCarrierView _dataCarrier = null;
		private DataCarrierApplicationView _application = null;
		private DataCarrierPermissionView _permission = null;
		private DataCarrierActionView _action = null;
		/// <summary>
		/// Used only to format the cancellation price label; when it is null that label stays
		/// empty.
		/// </summary>
		private CurrencyView _mainCurrency = null;
		
		/// <summary>
		/// Attribute types last received, keyed by Id. UpdateControls adds or overwrites entries
		/// but never removes them, so once a type has been reported its control stays visible and
		/// its value keeps appearing in Attributes. Only the presence of the key counts for
		/// visibility and Attributes; the end date entry can hold null.
		/// </summary>
		private Dictionary<string, AttributeTypeView> _attributeTypesDictionary = new Dictionary<string, AttributeTypeView>();
		/// <summary>
		/// Reused backing lists for the six list attributes; each is cleared and refilled by its
		/// Update method, then copied into the matching base array property.
		/// </summary>
		private List<OneToOneRelationStruct> _b2cCustomers = new List<OneToOneRelationStruct>();
		private List<OneToOneRelationStruct> _b2bCustomers = new List<OneToOneRelationStruct>();
		private List<OneToOneRelationStruct> _priceCategories = new List<OneToOneRelationStruct>();
		private List<OneToOneRelationStruct> _reloadingProducts = new List<OneToOneRelationStruct>();
		private List<OneToOneRelationStruct> _paylaterProducts = new List<OneToOneRelationStruct>();
		private List<OneToOneRelationStruct> _refundProducts = new List<OneToOneRelationStruct>();
		
		/// <summary>
		/// The attributeTypes array is the first description of the action's attributes; when it is
		/// null or empty nothing is recorded and UpdateVisibleControls is not run here.
		/// </summary>
		public DataCarrierPermissionWindowManager(Context context, DataCarrierView dataCarrier, DataCarrierApplicationView application, DataCarrierPermissionView permission, DataCarrierActionView actionView, AttributeTypeView[] attributeTypes)
		{
			_context = context;
			_dataCarrier = dataCarrier;
			_application = application;
			_permission = permission;
			_action = actionView;
			// A null context is tolerated here by passing a null login to the currency service.
			_mainCurrency = CurrencyServiceManager.MyInstance.GetMainCurrency(_context != null ? _context.Login : null);
		
			// The touch screen extension is on unless the service returns a validation whose Value
			// is false; a null result counts as allowed.
			ValidationView validation = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
			this.UseTouchScreenExtension = validation == null || validation.Value;
		
			if (attributeTypes != null && attributeTypes.Length > 0)
			{
				UpdateControls(attributeTypes);
			}
			
			// DialogResult starts as Cancel and keeps that value unless it is set elsewhere.
			this.DialogResult = DialogResult.Cancel;
		}
		
		/// <summary>
		/// Collects the current value of each recorded attribute type into AttributeView items, in
		/// a fixed order, for the caller to submit. A type appears only when its Id is in the
		/// dictionary, so attributes never reported by the service are left out. List attributes
		/// contribute the RelatedObject of the current selection. Returns null rather than an empty
		/// array when no type is recorded.
		/// </summary>
		public AttributeView[] Attributes
		{
			get
			{
				List<AttributeView> attributes = new List<AttributeView>();
				
				if (_attributeTypesDictionary.ContainsKey(_cB2CCustomerId))
				{
					AttributeView attribute = new AttributeView();
					
					attribute.AttributeTypeId = _cB2CCustomerId;
					attribute.Value = SelectedB2CCustomer.RelatedObject;
					
					attributes.Add(attribute);
				}
				
				if (_attributeTypesDictionary.ContainsKey(_cB2BCustomerId))
				{
					AttributeView attribute = new AttributeView();
					
					attribute.AttributeTypeId = _cB2BCustomerId;
					attribute.Value = SelectedB2BCustomer.RelatedObject;
					
					attributes.Add(attribute);
				}
				
				if (_attributeTypesDictionary.ContainsKey(_cPriceCategoryId))
				{
					AttributeView attribute = new AttributeView();
					
					attribute.AttributeTypeId = _cPriceCategoryId;
					attribute.Value = SelectedPriceCategory.RelatedObject;
					
					attributes.Add(attribute);
				}
				
				if (_attributeTypesDictionary.ContainsKey(_cReloadingProductId))
				{
					AttributeView attribute = new AttributeView();
					
					attribute.AttributeTypeId = _cReloadingProductId;
					attribute.Value = SelectedReloadingProduct.RelatedObject;
					
					attributes.Add(attribute);
				}
				
				if (_attributeTypesDictionary.ContainsKey(_cReloadUnitId))
				{
					AttributeView attribute = new AttributeView();
					
					attribute.AttributeTypeId = _cReloadUnitId;
					attribute.Value = ReloadingUnit;
					
					attributes.Add(attribute);
				}
				
				if (_attributeTypesDictionary.ContainsKey(_cPaylaterProductId))
				{
					AttributeView attribute = new AttributeView();
					
					attribute.AttributeTypeId = _cPaylaterProductId;
					attribute.Value = SelectedPaylaterProduct.RelatedObject;
					
					attributes.Add(attribute);
				}
				
				if (_attributeTypesDictionary.ContainsKey(_cPaylaterTimeOverId))
				{
					AttributeView attribute = new AttributeView();
					
					attribute.AttributeTypeId = _cPaylaterTimeOverId;
					attribute.Value = PaylaterTimeOver;
					
					attributes.Add(attribute);
				}
			
				if (_attributeTypesDictionary.ContainsKey(_cPaylaterTimeReloadId))
				{
					AttributeView attribute = new AttributeView();
					
					attribute.AttributeTypeId = _cPaylaterTimeReloadId;
					attribute.Value = PaylaterTimeReload;
					
					attributes.Add(attribute);
				}
				
				if (_attributeTypesDictionary.ContainsKey(_cValidityStartDateId))
				{
					AttributeView attribute = new AttributeView();
					
					attribute.AttributeTypeId = _cValidityStartDateId;
					// The time of day is dropped, so a StartDate of 14:30 on some day is sent as
					// midnight of that day; OnPropertyChanged does the same.
					attribute.Value = StartDate.Date;
					
					attributes.Add(attribute);
				}
				
				if (_attributeTypesDictionary.ContainsKey(_cCancellationPriceId))
				{
					AttributeView attribute = new AttributeView();
					
					attribute.AttributeTypeId = _cCancellationPriceId;
					attribute.Value = CancellationPrice;
					
					attributes.Add(attribute);
				}
				
				if (_attributeTypesDictionary.ContainsKey(_cRefundProductId))
				{
					AttributeView attribute = new AttributeView();
					
					attribute.AttributeTypeId = _cRefundProductId;
					attribute.Value = SelectedRefundProduct.RelatedObject;
					
					attributes.Add(attribute);
				}
				
				if (_attributeTypesDictionary.ContainsKey(_cCreditId))
				{
					AttributeView attribute = new AttributeView();
					
					attribute.AttributeTypeId = _cCreditId;
					attribute.Value = RefundCredit;
					
					attributes.Add(attribute);
				}
				
				return attributes.Count > 0 ? attributes.ToArray() : null;
			}
		}

		/// <summary>
		/// Reacts to a change of one editable property by sending just that attribute, with the
		/// context and the action views, to SetPermissionActionAttribute. The service answers with
		/// attribute types that may have changed as a result, and a non-empty answer goes through
		/// UpdateControls, which reloads lists, bounds and defaults and recomputes visibility. Base
		/// handling runs first, before the service round trip.
		/// </summary>
		protected override void OnPropertyChanged(System.ComponentModel.PropertyChangedEventArgs e)
		{
			base.OnPropertyChanged(e);
			
			// Each block tests a different property name, so at most one of them runs per event;
			// selection changes are sent without any further check.
			if (e.PropertyName == @"SelectedB2CCustomer")
			{
				AttributeView attribute = new AttributeView();
				
				attribute.AttributeTypeId = _cB2CCustomerId;
				attribute.Value = SelectedB2CCustomer.RelatedObject;
				
				// A null or empty answer leaves the controls as they are. UpdateControls assigns
				// selections and values, and if those assignments raise property changes, this
				// method runs again for them.
				AttributeTypeView[] attributeTypes = DataCarrierServiceManager.MyInstance.SetPermissionActionAttribute(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _dataCarrier, _application, _permission, _action, attribute);
				if (attributeTypes != null && attributeTypes.Length > 0)
				{
					UpdateControls(attributeTypes);
				}
			}
			
			if (e.PropertyName == @"SelectedB2BCustomer")
			{
				AttributeView attribute = new AttributeView();
				
				attribute.AttributeTypeId = _cB2BCustomerId;
				attribute.Value = SelectedB2BCustomer.RelatedObject;
				
				AttributeTypeView[] attributeTypes = DataCarrierServiceManager.MyInstance.SetPermissionActionAttribute(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _dataCarrier, _application, _permission, _action, attribute);
				if (attributeTypes != null && attributeTypes.Length > 0)
				{
					UpdateControls(attributeTypes);
				}
			}
			
			if (e.PropertyName == @"SelectedPriceCategory")
			{
				AttributeView attribute = new AttributeView();
				
				attribute.AttributeTypeId = _cPriceCategoryId;
				attribute.Value = SelectedPriceCategory.RelatedObject;
				
				AttributeTypeView[] attributeTypes = DataCarrierServiceManager.MyInstance.SetPermissionActionAttribute(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _dataCarrier, _application, _permission, _action, attribute);
				if (attributeTypes != null && attributeTypes.Length > 0)
				{
					UpdateControls(attributeTypes);
				}
			}
			
			if (e.PropertyName == @"SelectedReloadingProduct")
			{
				AttributeView attribute = new AttributeView();
				
				attribute.AttributeTypeId = _cReloadingProductId;
				attribute.Value = SelectedReloadingProduct.RelatedObject;
				
				AttributeTypeView[] attributeTypes = DataCarrierServiceManager.MyInstance.SetPermissionActionAttribute(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _dataCarrier, _application, _permission, _action, attribute);
				if (attributeTypes != null && attributeTypes.Length > 0)
				{
					UpdateControls(attributeTypes);
				}
			}
			
			// Sent only when the reload unit type was recorded as numeric and the value lies
			// inside MinReloadingUnit..MaxReloadingUnit inclusive; with bounds 1 and 10, a value
			// of 0 or 11 is not sent until it is back in range.
			if (e.PropertyName == @"ReloadingUnit" && _attributeTypesDictionary.ContainsKey(_cReloadUnitId) && _attributeTypesDictionary[_cReloadUnitId] is NumericAttributeTypeView && (ReloadingUnit >= MinReloadingUnit && ReloadingUnit <= MaxReloadingUnit))
			{
				AttributeView attribute = new AttributeView();
				
				attribute.AttributeTypeId = _cReloadUnitId;
				attribute.Value = ReloadingUnit;
				
				AttributeTypeView[] attributeTypes = DataCarrierServiceManager.MyInstance.SetPermissionActionAttribute(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _dataCarrier, _application, _permission, _action, attribute);
				if (attributeTypes != null && attributeTypes.Length > 0)
				{
					UpdateControls(attributeTypes);
				}
			}
			
			if (e.PropertyName == @"SelectedPaylaterProduct")
			{
				AttributeView attribute = new AttributeView();
				
				attribute.AttributeTypeId = _cPaylaterProductId;
				attribute.Value = SelectedPaylaterProduct.RelatedObject;
				
				AttributeTypeView[] attributeTypes = DataCarrierServiceManager.MyInstance.SetPermissionActionAttribute(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _dataCarrier, _application, _permission, _action, attribute);
				if (attributeTypes != null && attributeTypes.Length > 0)
				{
					UpdateControls(attributeTypes);
				}
			}
			
			// Both paylater dates and the start date are sent without a range check here.
			if (e.PropertyName == _cPaylaterTimeOverId)
			{
				AttributeView attribute = new AttributeView();
				
				attribute.AttributeTypeId = _cPaylaterTimeOverId;
				attribute.Value = PaylaterTimeOver;
				
				AttributeTypeView[] attributeTypes = DataCarrierServiceManager.MyInstance.SetPermissionActionAttribute(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _dataCarrier, _application, _permission, _action, attribute);
				if (attributeTypes != null && attributeTypes.Length > 0)
				{
					UpdateControls(attributeTypes);
				}
			}
			
			if (e.PropertyName == _cPaylaterTimeReloadId)
			{
				AttributeView attribute = new AttributeView();
				
				attribute.AttributeTypeId = _cPaylaterTimeReloadId;
				attribute.Value = PaylaterTimeReload;
				
				AttributeTypeView[] attributeTypes = DataCarrierServiceManager.MyInstance.SetPermissionActionAttribute(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _dataCarrier, _application, _permission, _action, attribute);
				if (attributeTypes != null && attributeTypes.Length > 0)
				{
					UpdateControls(attributeTypes);
				}
			}
			
			if (e.PropertyName == "StartDate")
			{
				AttributeView attribute = new AttributeView();
				
				attribute.AttributeTypeId = _cValidityStartDateId;
				attribute.Value = StartDate.Date;
				
				AttributeTypeView[] attributeTypes = DataCarrierServiceManager.MyInstance.SetPermissionActionAttribute(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _dataCarrier, _application, _permission, _action, attribute);
				if (attributeTypes != null && attributeTypes.Length > 0)
				{
					UpdateControls(attributeTypes);
				}
			}
			
			// Same rule as the reload unit, on the decimal bounds
			// MinCancellationPrice..MaxCancellationPrice. The label is refreshed before the
			// service call.
			if (e.PropertyName == _cCancellationPriceId && _attributeTypesDictionary.ContainsKey(_cCancellationPriceId) && _attributeTypesDictionary[_cCancellationPriceId] is NumericAttributeTypeView && CancellationPrice >= MinCancellationPrice && CancellationPrice <= MaxCancellationPrice)
			{
				// The label is the formatted price with "-> " in front, so if Format returns
				// "12.50" the label reads "-> 12.50"; without a main currency, or when Format
				// returns an empty string, the label is cleared.
				string priceString = string.Empty;
				if (_mainCurrency != null)
				{
					priceString = CurrencyServiceManager.MyInstance.Format(CancellationPrice, _mainCurrency);
				}
				if (priceString.Length > 0)
				{
					priceString = priceString.Insert(0, @"-> ");
				}
				CancellationPriceLabel = priceString;
				
				AttributeView attribute = new AttributeView();
				
				attribute.AttributeTypeId = _cCancellationPriceId;
				attribute.Value = CancellationPrice;
				
				AttributeTypeView[] attributeTypes = DataCarrierServiceManager.MyInstance.SetPermissionActionAttribute(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _dataCarrier, _application, _permission, _action, attribute);
				if (attributeTypes != null && attributeTypes.Length > 0)
				{
					UpdateControls(attributeTypes);
				}
			}
			
			if (e.PropertyName == @"SelectedRefundProduct")
			{
				AttributeView attribute = new AttributeView();
				
				attribute.AttributeTypeId = _cRefundProductId;
				attribute.Value = SelectedRefundProduct.RelatedObject;
				
				AttributeTypeView[] attributeTypes = DataCarrierServiceManager.MyInstance.SetPermissionActionAttribute(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _dataCarrier, _application, _permission, _action, attribute);
				if (attributeTypes != null && attributeTypes.Length > 0)
				{
					UpdateControls(attributeTypes);
				}
			}
			
			// Same range rule for the refund credit, using the int bounds
			// MinRefundCredit..MaxRefundCredit.
			if (e.PropertyName == @"RefundCredit" && _attributeTypesDictionary.ContainsKey(_cCreditId) && _attributeTypesDictionary[_cCreditId] is NumericAttributeTypeView && (RefundCredit >= MinRefundCredit && RefundCredit <= MaxRefundCredit))
			{
				AttributeView attribute = new AttributeView();
				
				attribute.AttributeTypeId = _cCreditId;
				attribute.Value = RefundCredit;
				
				AttributeTypeView[] attributeTypes = DataCarrierServiceManager.MyInstance.SetPermissionActionAttribute(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _dataCarrier, _application, _permission, _action, attribute);
				if (attributeTypes != null && attributeTypes.Length > 0)
				{
					UpdateControls(attributeTypes);
				}
			}
		}

		/// <summary>
		/// Applies a batch of attribute type descriptions to the window. Each item is routed by
		/// both its runtime type and its Id; an unknown Id, or a known Id with the wrong type (such
		/// as a ReloadUnit that is not a NumericAttributeTypeView), is skipped and not recorded.
		/// Items are applied in array order, so a later duplicate Id overwrites an earlier one.
		/// Visibility is recomputed at the end from the whole dictionary, including types recorded
		/// by earlier calls.
		/// </summary>
		private void UpdateControls(AttributeTypeView[] array)
		{
			// A null array does nothing, not even a visibility update.
			if (array != null)
			{
				foreach (AttributeTypeView attributeType in array)
				{
					if (attributeType is ListAttributeTypeView && attributeType.Id == _cB2CCustomerId)
					{
						UpdateB2CCutomer(attributeType);
					}
					else if (attributeType is ListAttributeTypeView && attributeType.Id == _cB2BCustomerId)
					{
						UpdateB2BCutomer(attributeType);
					}
					else if (attributeType is ListAttributeTypeView && attributeType.Id == _cPriceCategoryId)
					{
						UpdatePriceCategory(attributeType);
					}
					else if (attributeType is ListAttributeTypeView && attributeType.Id == _cReloadingProductId)
					{
						UpdateReloadingProduct(attributeType);
					}
					else if (attributeType is NumericAttributeTypeView && attributeType.Id == _cReloadUnitId)
					{
						// Recorded before the conversions below, so the type counts as present
						// even when its NumericType is neither Integer nor Decimal and the bounds
						// and value stay unchanged.
						_attributeTypesDictionary[attributeType.Id] = attributeType;
						
						NumericAttributeTypeView numericAttributeType = (NumericAttributeTypeView)attributeType;
						
						// For an Integer type the decimal bounds are cast to int, dropping any
						// fraction, and the default must be a boxed int to unbox; a missing
						// default gives 0.
						if (numericAttributeType.NumericType == NumericAttributeTypeEnum.Integer)
						{
							MinReloadingUnit = (int)numericAttributeType.MinValue;
							MaxReloadingUnit = (int)numericAttributeType.MaxValue;
							ReloadingUnit = numericAttributeType.DefaultValue != null ? (int)numericAttributeType.DefaultValue : 0;
						}
						else if (numericAttributeType.NumericType == NumericAttributeTypeEnum.Decimal)
						{
							// For a Decimal type, decimal.ToInt32 truncates toward zero, so a
							// maximum of 9.8 becomes 9 and a default of -1.5 becomes -1.
							MinReloadingUnit = decimal.ToInt32(numericAttributeType.MinValue);
							MaxReloadingUnit = decimal.ToInt32(numericAttributeType.MaxValue);
							ReloadingUnit = numericAttributeType.DefaultValue != null ? decimal.ToInt32((decimal)numericAttributeType.DefaultValue) : 0;
						}
					
						// The compound assignment inside the conditional sets or clears only the
						// ReloadingUnit flag, and the result is stored back with every other flag
						// unchanged. Any restriction other than ReadOnly enables the control. The
						// same pattern is used for each control flag below.
						EnabledControls = numericAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.ReadOnly ? EnabledControls |= Controls4DataCarrierPermissionWindowEnum.ReloadingUnit : EnabledControls &= ~Controls4DataCarrierPermissionWindowEnum.ReloadingUnit;
					}
					else if (attributeType is ListAttributeTypeView && attributeType.Id == _cPaylaterProductId)
					{
						UpdatePaylaterProduct(attributeType);
					}
					else if (attributeType is DateAttributeTypeView && attributeType.Id == _cPaylaterTimeOverId)
					{
						_attributeTypesDictionary[attributeType.Id] = attributeType;
						
						DateAttributeTypeView dateAttributeType = (DateAttributeTypeView)attributeType;
						
						MinPaylaterTimeOver = dateAttributeType.MinValue;
						MaxPaylaterTimeOver = dateAttributeType.MaxValue;
						// A default that is not a DateTime, null included, falls back to today's
						// date at midnight; the start date and reload date branches do the same.
						PaylaterTimeOver = dateAttributeType.DefaultValue is DateTime ? (DateTime)dateAttributeType.DefaultValue : DateTime.Today;
						
						EnabledControls = dateAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.ReadOnly ? EnabledControls |= Controls4DataCarrierPermissionWindowEnum.PaylaterTimeOver : EnabledControls &= ~Controls4DataCarrierPermissionWindowEnum.PaylaterTimeOver;
					}
					else if (attributeType is DateAttributeTypeView && attributeType.Id == _cPaylaterTimeReloadId)
					{
						_attributeTypesDictionary[attributeType.Id] = attributeType;
						
						DateAttributeTypeView dateAttributeType = (DateAttributeTypeView)attributeType;
						
						MinPaylaterTimeReload = dateAttributeType.MinValue;
						MaxPaylaterTimeReload = dateAttributeType.MaxValue;
						PaylaterTimeReload = dateAttributeType.DefaultValue is DateTime ? (DateTime)dateAttributeType.DefaultValue : DateTime.Today;
					
						EnabledControls = dateAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.ReadOnly ? EnabledControls |= Controls4DataCarrierPermissionWindowEnum.PaylaterTimeReload : EnabledControls &= ~Controls4DataCarrierPermissionWindowEnum.PaylaterTimeReload;
					}
					else if (attributeType is DateAttributeTypeView && attributeType.Id == _cValidityStartDateId)
					{
						_attributeTypesDictionary[attributeType.Id] = attributeType;
						
						DateAttributeTypeView dateAttributeType = (DateAttributeTypeView)attributeType;
						
						MinStartDate = dateAttributeType.MinValue;
						MaxStartDate = dateAttributeType.MaxValue;
						StartDate = dateAttributeType.DefaultValue is DateTime ? (DateTime)dateAttributeType.DefaultValue : DateTime.Today;
					
						EnabledControls = dateAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.ReadOnly ? EnabledControls |= Controls4DataCarrierPermissionWindowEnum.StartDate : EnabledControls &= ~Controls4DataCarrierPermissionWindowEnum.StartDate;
					}
					else if (attributeType is DateAttributeTypeView && attributeType.Id == _cValidityEndDateId)
					{
						// The end date only fills a label, formatted by ToShortDateString under
						// the current culture.
						DateAttributeTypeView dateAttributeType = (DateAttributeTypeView)attributeType;
					
						if (dateAttributeType.DefaultValue is DateTime)
						{
							_attributeTypesDictionary[attributeType.Id] = attributeType;
							EndDateLabel = ((DateTime)dateAttributeType.DefaultValue).Date.ToShortDateString();
						}
						else
						{
							// The key stays in the dictionary with a null value; the shown code
							// reads this entry only through ContainsKey, and no visibility flag or
							// returned attribute depends on it.
							_attributeTypesDictionary[attributeType.Id] = null;
							EndDateLabel = string.Empty;
						}
					}
					else if (attributeType is NumericAttributeTypeView && attributeType.Id == _cCancellationPriceId)
					{
						// The bounds are taken as decimals, with no conversion.
						_attributeTypesDictionary[attributeType.Id] = attributeType;
					
						NumericAttributeTypeView numericAttributeType = (NumericAttributeTypeView)attributeType;
						
						MinCancellationPrice = numericAttributeType.MinValue;
						MaxCancellationPrice = numericAttributeType.MaxValue;
						// The default is used only when its boxed type matches NumericType; a
						// Decimal type carrying an int default, or a null default, falls through
						// to the zero below.
						if (numericAttributeType.NumericType == NumericAttributeTypeEnum.Decimal && numericAttributeType.DefaultValue is decimal)
						{
							CancellationPrice = (decimal)numericAttributeType.DefaultValue;
						}
						else if (numericAttributeType.NumericType == NumericAttributeTypeEnum.Integer && numericAttributeType.DefaultValue is int)
						{
							CancellationPrice = new decimal((int)numericAttributeType.DefaultValue);
						}
						else
						{
							// The decimal(lo, mid, hi, isNegative, scale) constructor with
							// all-zero parts gives zero with one decimal place, which compares
							// equal to 0m.
							CancellationPrice = new decimal(00, 00, 00, false, 01);
						}
					
						EnabledControls = numericAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.ReadOnly ? EnabledControls |= Controls4DataCarrierPermissionWindowEnum.CancellationPrice : EnabledControls &= ~Controls4DataCarrierPermissionWindowEnum.CancellationPrice;
					}
					else if (attributeType is ListAttributeTypeView && attributeType.Id == _cRefundProductId)
					{
						UpdateRefundProduct(attributeType);
					}
					else if (attributeType is NumericAttributeTypeView && attributeType.Id == _cCreditId)
					{
						_attributeTypesDictionary[attributeType.Id] = attributeType;
						
						NumericAttributeTypeView numericAttributeType = (NumericAttributeTypeView)attributeType;
						
						// The credit bounds are cast straight to int. A decimal default is
						// converted with decimal.ToInt32, and 0 is used when there is no default.
						MinRefundCredit = (int)numericAttributeType.MinValue;
						MaxRefundCredit = (int)numericAttributeType.MaxValue;
						// Any other non-null default is unboxed as int, so a boxed 7.9m gives 7
						// and a boxed int 5 gives 5.
						RefundCredit = numericAttributeType.DefaultValue is decimal ? decimal.ToInt32((decimal)numericAttributeType.DefaultValue) : numericAttributeType.DefaultValue != null ? (int)numericAttributeType.DefaultValue : 0;
					
						EnabledControls = numericAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.ReadOnly ? EnabledControls |= Controls4DataCarrierPermissionWindowEnum.RefundCredit : EnabledControls &= ~Controls4DataCarrierPermissionWindowEnum.RefundCredit;
					}
					else if (attributeType is StringAttributeTypeView && attributeType.Id == _cUnitPriceId)
					{
						string value = attributeType.DefaultValue != null ? attributeType.DefaultValue.ToString() : null;
						string text = RefundCreditLabel;
						
						// A label starting with "x " already has a unit price part, which ends at
						// "  =  " or at the end of the text; an empty or missing value removes it,
						// leaving for example "  =  10.00".
						if (text.StartsWith(@"x "))
						{
							if (value != null && value.Length > 0)
							{
								text = text.Replace(text.Substring(0, text.IndexOf(@"  =  ") >= 0 ? text.IndexOf(@"  =  ") : text.Length), @"x " + value);
								// The Id is recorded only when a value is applied; removing the
								// part leaves any earlier entry in place.
								_attributeTypesDictionary[attributeType.Id] = attributeType;
							}
							else
							{
								text = text.Remove(0, text.IndexOf(@"  =  ") >= 0 ? text.IndexOf(@"  =  ") : text.Length);
							}
						}
						else
						{
							// With no unit price part, a non-empty value goes in front, so "  =
							// 10.00" becomes "x 3.00  =  10.00" and an empty label becomes "x
							// 3.00".
							if (value != null && value.Length > 0)
							{
								text = text.Insert(0, @"x " + value);
								_attributeTypesDictionary[attributeType.Id] = attributeType;
							}
						}
						
						RefundCreditLabel = text;
					}
					else if (attributeType is StringAttributeTypeView && attributeType.Id == _cPriceId)
					{
						string value = attributeType.DefaultValue != null ? attributeType.DefaultValue.ToString() : null;
						string text = RefundCreditLabel;
						
						// The price part runs from the first "  =  " to the end of the text; it is
						// replaced by the new value, or cut off when the value is empty, so "x
						// 3.00  =  10.00" with no price becomes "x 3.00".
						if (text.IndexOf(@"  =  ") >= 0)
						{
							if (value != null && value.Length > 0)
							{
								text = text.Replace(text.Substring(text.IndexOf(@"  =  ")), @"  =  " + value);
								_attributeTypesDictionary[attributeType.Id] = attributeType;
							}
							else
							{
								text = text.Remove(text.IndexOf(@"  =  "));
							}
						}
						else
						{
							if (value != null && value.Length > 0)
							{
								// With no price part the value is appended, turning "x 3.00" into
								// "x 3.00  =  12.00", so both parts end up in the same order
								// whichever item is applied first.
								text = text + @"  =  " + value;
								_attributeTypesDictionary[attributeType.Id] = attributeType;
							}
						}
						
						RefundCreditLabel = text;
					}
				}
				
				// Runs after the whole batch, so visibility reflects every item applied here.
				UpdateVisibleControls();
			}
		}
		
		/// <summary>
		/// Loads the B2C customer choices from a list attribute type. Each ListItemView is wrapped
		/// in a OneToOneRelationStruct with its StringRepresentation as the display text. The first
		/// item whose RelatedObject compares == to the type's DefaultValue becomes the selection.
		/// The other five list Update methods below take the same steps for their own list, array
		/// property, selection and control flag.
		/// </summary>
		private void UpdateB2CCutomer(AttributeTypeView attributeType)
		{
			_attributeTypesDictionary[attributeType.Id] = attributeType;
			
			_b2cCustomers.Clear();
			
			// This empty instance marks that no default has been found yet; its RelatedObject is
			// tested for null.
			OneToOneRelationStruct defautRelatedObjectStruct = new OneToOneRelationStruct();
			
			// The array property is set to null before the list is rebuilt, and is then given a
			// fresh array copy, so it never holds the reused backing list itself.
			B2CCustomers = null;
			ListAttributeTypeView listAttributeType = (ListAttributeTypeView)attributeType;
			
			if (listAttributeType.List != null)
			{
				foreach (ListItemView listItemView in listAttributeType.List)
				{
					OneToOneRelationStruct relatedObjectStruct = new OneToOneRelationStruct(listItemView, listItemView.StringRepresentation);
					
					_b2cCustomers.Add(relatedObjectStruct);
					
					if (defautRelatedObjectStruct.RelatedObject == null && attributeType.DefaultValue != null && relatedObjectStruct.RelatedObject == attributeType.DefaultValue)
					{
						defautRelatedObjectStruct = relatedObjectStruct;
					}
				}
				
				// With a null List the enabled flag is left as it was and the choices become an
				// empty array.
				EnabledControls = listAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.ReadOnly ? EnabledControls |= Controls4DataCarrierPermissionWindowEnum.B2CCustomer : EnabledControls &= ~Controls4DataCarrierPermissionWindowEnum.B2CCustomer;
			}
			
			B2CCustomers = _b2cCustomers.ToArray();
			
			// Without a match the current selection is left untouched, even if it is not among the
			// new choices.
			if (defautRelatedObjectStruct.RelatedObject != null)
			{
				SelectedB2CCustomer = defautRelatedObjectStruct;
			}
		}
		
		/// <summary>
		/// Same steps as UpdateB2CCutomer, applied to the B2B customer list, B2BCustomers,
		/// SelectedB2BCustomer and the B2BCustomer control flag.
		/// </summary>
		private void UpdateB2BCutomer(AttributeTypeView attributeType)
		{
			_attributeTypesDictionary[attributeType.Id] = attributeType;
			
			_b2bCustomers.Clear();
			
			OneToOneRelationStruct defautRelatedObjectStruct = new OneToOneRelationStruct();
			
			B2BCustomers = null;
			ListAttributeTypeView listAttributeType = (ListAttributeTypeView)attributeType;
			
			if (listAttributeType.List != null)
			{
				foreach (ListItemView listItemView in listAttributeType.List)
				{
					OneToOneRelationStruct relatedObjectStruct = new OneToOneRelationStruct(listItemView, listItemView.StringRepresentation);
					
					_b2bCustomers.Add(relatedObjectStruct);
					
					if (defautRelatedObjectStruct.RelatedObject == null && attributeType.DefaultValue != null && relatedObjectStruct.RelatedObject == attributeType.DefaultValue)
					{
						defautRelatedObjectStruct = relatedObjectStruct;
					}
				}
				
				EnabledControls = listAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.ReadOnly ? EnabledControls |= Controls4DataCarrierPermissionWindowEnum.B2BCustomer : EnabledControls &= ~Controls4DataCarrierPermissionWindowEnum.B2BCustomer;
			}
			
			B2BCustomers = _b2bCustomers.ToArray();
			
			if (defautRelatedObjectStruct.RelatedObject != null)
			{
				SelectedB2BCustomer = defautRelatedObjectStruct;
			}
		}

		/// <summary>
		/// Same steps for price categories, feeding PriceCategories and SelectedPriceCategory.
		/// </summary>
		private void UpdatePriceCategory(AttributeTypeView attributeType)
		{
			_attributeTypesDictionary[attributeType.Id] = attributeType;
			
			_priceCategories.Clear();
			
			OneToOneRelationStruct defautRelatedObjectStruct = new OneToOneRelationStruct();
			
			PriceCategories = null;
			ListAttributeTypeView listAttributeType = (ListAttributeTypeView)attributeType;
			
			if (listAttributeType.List != null)
			{
				foreach (ListItemView listItemView in listAttributeType.List)
				{
					OneToOneRelationStruct relatedObjectStruct = new OneToOneRelationStruct(listItemView, listItemView.StringRepresentation);
					
					_priceCategories.Add(relatedObjectStruct);
					
					if (defautRelatedObjectStruct.RelatedObject == null && attributeType.DefaultValue != null && relatedObjectStruct.RelatedObject == attributeType.DefaultValue)
					{
						defautRelatedObjectStruct = relatedObjectStruct;
					}
				}
				
				EnabledControls = listAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.ReadOnly ? EnabledControls |= Controls4DataCarrierPermissionWindowEnum.PriceCategory : EnabledControls &= ~Controls4DataCarrierPermissionWindowEnum.PriceCategory;
			}
			
			PriceCategories = _priceCategories.ToArray();
			
			if (defautRelatedObjectStruct.RelatedObject != null)
			{
				SelectedPriceCategory = defautRelatedObjectStruct;
			}
		}
		
		/// <summary>
		/// Same steps for reloading products, feeding ReloadingProducts and
		/// SelectedReloadingProduct.
		/// </summary>
		private void UpdateReloadingProduct(AttributeTypeView attributeType)
		{
			_attributeTypesDictionary[attributeType.Id] = attributeType;
			
			_reloadingProducts.Clear();
			
			OneToOneRelationStruct defautRelatedObjectStruct = new OneToOneRelationStruct();
			
			ReloadingProducts = null;
			ListAttributeTypeView listAttributeType = (ListAttributeTypeView)attributeType;
			
			if (listAttributeType.List != null)
			{
				foreach (ListItemView listItemView in listAttributeType.List)
				{
					OneToOneRelationStruct relatedObjectStruct = new OneToOneRelationStruct(listItemView, listItemView.StringRepresentation);
					
					_reloadingProducts.Add(relatedObjectStruct);
					
					if (defautRelatedObjectStruct.RelatedObject == null && attributeType.DefaultValue != null && relatedObjectStruct.RelatedObject == attributeType.DefaultValue)
					{
						defautRelatedObjectStruct = relatedObjectStruct;
					}
				}
				
				EnabledControls = listAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.ReadOnly ? EnabledControls |= Controls4DataCarrierPermissionWindowEnum.ReloadingProduct : EnabledControls &= ~Controls4DataCarrierPermissionWindowEnum.ReloadingProduct;
			}
			
			ReloadingProducts = _reloadingProducts.ToArray();
			
			if (defautRelatedObjectStruct.RelatedObject != null)
			{
				SelectedReloadingProduct = defautRelatedObjectStruct;
			}
		}
		
		/// <summary>
		/// Same steps for paylater products, feeding PaylaterProducts and SelectedPaylaterProduct.
		/// </summary>
		private void UpdatePaylaterProduct(AttributeTypeView attributeType)
		{
			_attributeTypesDictionary[attributeType.Id] = attributeType;
			
			_paylaterProducts.Clear();
			
			OneToOneRelationStruct defautRelatedObjectStruct = new OneToOneRelationStruct();
			
			PaylaterProducts = null;
			ListAttributeTypeView listAttributeType = (ListAttributeTypeView)attributeType;
			
			if (listAttributeType.List != null)
			{
				foreach (ListItemView listItemView in listAttributeType.List)
				{
					OneToOneRelationStruct relatedObjectStruct = new OneToOneRelationStruct(listItemView, listItemView.StringRepresentation);
					
					_paylaterProducts.Add(relatedObjectStruct);
					
					if (defautRelatedObjectStruct.RelatedObject == null && attributeType.DefaultValue != null && relatedObjectStruct.RelatedObject == attributeType.DefaultValue)
					{
						defautRelatedObjectStruct = relatedObjectStruct;
					}
				}
				
				EnabledControls = listAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.ReadOnly ? EnabledControls |= Controls4DataCarrierPermissionWindowEnum.PaylaterProduct : EnabledControls &= ~Controls4DataCarrierPermissionWindowEnum.PaylaterProduct;
			}
			
			PaylaterProducts = _paylaterProducts.ToArray();
			
			if (defautRelatedObjectStruct.RelatedObject != null)
			{
				SelectedPaylaterProduct = defautRelatedObjectStruct;
			}
		}

		/// <summary>
		/// Same steps for refund products, feeding RefundProducts and SelectedRefundProduct.
		/// </summary>
		private void UpdateRefundProduct(AttributeTypeView attributeType)
		{
			_attributeTypesDictionary[attributeType.Id] = attributeType;
			
			_refundProducts.Clear();
			
			OneToOneRelationStruct defautRelatedObjectStruct = new OneToOneRelationStruct();
			
			RefundProducts = null;
			ListAttributeTypeView listAttributeType = (ListAttributeTypeView)attributeType;
			
			if (listAttributeType.List != null)
			{
				foreach (ListItemView listItemView in listAttributeType.List)
				{
					OneToOneRelationStruct relatedObjectStruct = new OneToOneRelationStruct(listItemView, listItemView.StringRepresentation);
					
					_refundProducts.Add(relatedObjectStruct);
					
					if (defautRelatedObjectStruct.RelatedObject == null && attributeType.DefaultValue != null && relatedObjectStruct.RelatedObject == attributeType.DefaultValue)
					{
						defautRelatedObjectStruct = relatedObjectStruct;
					}
				}
				
				EnabledControls = listAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.ReadOnly ? EnabledControls |= Controls4DataCarrierPermissionWindowEnum.RefundProduct : EnabledControls &= ~Controls4DataCarrierPermissionWindowEnum.RefundProduct;
			}
			
			RefundProducts = _refundProducts.ToArray();
			
			if (defautRelatedObjectStruct.RelatedObject != null)
			{
				SelectedRefundProduct = defautRelatedObjectStruct;
			}
		}
		
		/// <summary>
		/// Sets or clears the visible flag of each of the twelve controls according to whether its
		/// Id is in the dictionary. It starts from the current VisibleControls, so flags outside
		/// these twelve keep their values. Enabling is decided separately in UpdateControls, so a
		/// control can be visible but disabled when its type is ReadOnly.
		/// </summary>
		private void UpdateVisibleControls()
		{
			Controls4DataCarrierPermissionWindowEnum visibleControls = VisibleControls;
			
			visibleControls = _attributeTypesDictionary.ContainsKey(_cB2CCustomerId) ? visibleControls |= Controls4DataCarrierPermissionWindowEnum.B2CCustomer : visibleControls &= ~Controls4DataCarrierPermissionWindowEnum.B2CCustomer;
			visibleControls = _attributeTypesDictionary.ContainsKey(_cB2BCustomerId) ? visibleControls |= Controls4DataCarrierPermissionWindowEnum.B2BCustomer : visibleControls &= ~Controls4DataCarrierPermissionWindowEnum.B2BCustomer;
			visibleControls = _attributeTypesDictionary.ContainsKey(_cPriceCategoryId) ? visibleControls |= Controls4DataCarrierPermissionWindowEnum.PriceCategory : visibleControls &= ~Controls4DataCarrierPermissionWindowEnum.PriceCategory;
			visibleControls = _attributeTypesDictionary.ContainsKey(_cReloadingProductId) ? visibleControls |= Controls4DataCarrierPermissionWindowEnum.ReloadingProduct : visibleControls &= ~Controls4DataCarrierPermissionWindowEnum.ReloadingProduct;
			visibleControls = _attributeTypesDictionary.ContainsKey(_cReloadUnitId) ? visibleControls |= Controls4DataCarrierPermissionWindowEnum.ReloadingUnit : visibleControls &= ~Controls4DataCarrierPermissionWindowEnum.ReloadingUnit;
			
			visibleControls = _attributeTypesDictionary.ContainsKey(_cPaylaterProductId) ? visibleControls |= Controls4DataCarrierPermissionWindowEnum.PaylaterProduct : visibleControls &= ~Controls4DataCarrierPermissionWindowEnum.PaylaterProduct;
			visibleControls = _attributeTypesDictionary.ContainsKey(_cPaylaterTimeOverId) ? visibleControls |= Controls4DataCarrierPermissionWindowEnum.PaylaterTimeOver : visibleControls &= ~Controls4DataCarrierPermissionWindowEnum.PaylaterTimeOver;
			visibleControls = _attributeTypesDictionary.ContainsKey(_cPaylaterTimeReloadId) ? visibleControls |= Controls4DataCarrierPermissionWindowEnum.PaylaterTimeReload : visibleControls &= ~Controls4DataCarrierPermissionWindowEnum.PaylaterTimeReload;
			visibleControls = _attributeTypesDictionary.ContainsKey(_cValidityStartDateId) ? visibleControls |= Controls4DataCarrierPermissionWindowEnum.StartDate : visibleControls &= ~Controls4DataCarrierPermissionWindowEnum.StartDate;
			visibleControls = _attributeTypesDictionary.ContainsKey(_cCancellationPriceId) ? visibleControls |= Controls4DataCarrierPermissionWindowEnum.CancellationPrice : visibleControls &= ~Controls4DataCarrierPermissionWindowEnum.CancellationPrice;
			
			visibleControls = _attributeTypesDictionary.ContainsKey(_cRefundProductId) ? visibleControls |= Controls4DataCarrierPermissionWindowEnum.RefundProduct : visibleControls &= ~Controls4DataCarrierPermissionWindowEnum.RefundProduct;
			visibleControls = _attributeTypesDictionary.ContainsKey(_cCreditId) ? visibleControls |= Controls4DataCarrierPermissionWindowEnum.RefundCredit : visibleControls &= ~Controls4DataCarrierPermissionWindowEnum.RefundCredit;
			
			// Assigned once after all twelve flags are computed, rather than once per flag.
			VisibleControls = visibleControls;
		}
	}
}
