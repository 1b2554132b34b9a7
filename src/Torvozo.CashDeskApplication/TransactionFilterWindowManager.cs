/*
 * Drives the cash desk's transaction filter window. It asks the shift service which filter
 * attribute types apply to a shift filter and sets up the number, the amount and their two
 * indifferent flags from those types. It then reports each user change back to the service. The
 * constructor loads the types through UpdateControls and then seeds Number and the amount label. A
 * change to any of the four properties sends one attribute through OnPropertyChanged, and any
 * types the service returns flow back into UpdateControls. The shared dictionary of matched types
 * decides which values Attributes later returns.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using Torvozo.CashDeskServices;
using Torvozo.Services;
using Torvozo.PresentationLayer;
using Torvozo.CashDeskPresentationLayer;
using FilterView = Torvozo.CashDeskServices.FilterView;

namespace Torvozo.CashDeskApplication
{
	public class TransactionFilterWindowManager : Torvozo.CashDeskPresentationLayer.TransactionFilterWindowManager
	{
		#region Konstanten

		/// <summary>
		/// These ids are used in both directions: UpdateControls matches them against
		/// AttributeTypeView.Id, and they are written as AttributeTypeId into every AttributeView
		/// sent to the service or returned by Attributes.
		/// </summary>
		private const string _cTransactionId = "TransactionNumber";
		private const string _cIndifferentTransactionNumberId = "IndifferentTransactionNumber";
		private const string _cIndifferentTransactionAmountId = "IndifferentTransactionAmount";
		private const string _cAmountId = "TransactionAmount";

		#endregion

		#region Felder

		private Context _context;

		/// <summary>
		/// Holds each attribute type that UpdateControls has matched, keyed by its id. A later type
		/// with the same id replaces the entry, and no entry is ever removed. Attributes emits
		/// values only for ids present here.
		/// </summary>
		private Dictionary<string, AttributeTypeView> _attributeTypesDictionary = new Dictionary<string, AttributeTypeView>();

		private FilterView _filter;

		private CurrencyView _mainCurrency;
		/// <summary>
		/// One-shot flag: only the first non-null array passed to UpdateControls goes through
		/// HelperClass.GetDefaultValueOfAttribute.
		/// </summary>
		private bool _defaultValueUpdateIsNeeded = true;

		#endregion

		#region Konstruktoren

		public TransactionFilterWindowManager(Context context, FilterView filter)
		{
			this._context = context;
			this._filter = filter;
			// A null context passes a null login here. The main currency is used only to format
			// the amount label, which stays empty if no currency is returned.
			_mainCurrency = CurrencyServiceManager.MyInstance.GetMainCurrency(_context != null ? _context.Login : (Torvozo.CashDeskServices.LoginView)null);

			ValidationView validation = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
			// Without a validation result, the touch screen extension is turned on.
			if (validation != null)
				UseTouchScreenExtension = validation.Value;
			else
				UseTouchScreenExtension = true;

			// This runs before Number is seeded, so a non-empty array fills the dictionary and
			// takes the one-shot default handling first.
			AttributeTypeView[] dataArray = ShiftServiceManager.MyInstance.GetShiftFilterAttributeTypes(_context.Login, _context.Shift, _filter);
			if (dataArray != null && dataArray.Length > 0)
			{
				UpdateControls(dataArray);
			}
			// The Amount notification is raised by hand, so the amount label is built and the
			// current amount is sent to the service whether or not UpdateControls assigned it.
			Number = 1;
			this.OnPropertyChanged(new PropertyChangedEventArgs("Amount"));

			// The result starts as Cancel and only changes if another result is set later.
			DialogResult = DialogResult.Cancel;
		}

		#endregion

		/// <summary>
		/// Builds a new array on each read, in fixed order: indifferent number, number, indifferent
		/// amount, amount. Each entry appears only if its type is in the dictionary.
		/// </summary>
		public AttributeView[] Attributes
		{
			get
			{
				List<AttributeView> attributeList = new List<AttributeView>();

				if (_attributeTypesDictionary.ContainsKey(_cIndifferentTransactionNumberId))
				{
					AttributeView indifferentNumberAttribute = new AttributeView();
					indifferentNumberAttribute.AttributeTypeId = _cIndifferentTransactionNumberId;
					indifferentNumberAttribute.Value = IndifferentNumber;
					attributeList.Add(indifferentNumberAttribute);
				}
				if (_attributeTypesDictionary.ContainsKey(_cTransactionId))
				{
					AttributeView numberAttribute = new AttributeView();
					numberAttribute.AttributeTypeId = _cTransactionId;
					// When the flag is set, the number is sent as 0 instead of the field. For
					// example, IndifferentNumber true with Number 5 yields a number value of 0.
					if (!IndifferentNumber)
					{
						numberAttribute.Value = Number;
					}
					else
					{
						numberAttribute.Value = 0;
					}
					attributeList.Add(numberAttribute);
				}

				if (_attributeTypesDictionary.ContainsKey(_cIndifferentTransactionAmountId))
				{
					AttributeView indifferentValueAttribute = new AttributeView();
					indifferentValueAttribute.AttributeTypeId = _cIndifferentTransactionAmountId;
					indifferentValueAttribute.Value = IndifferentAmount;
					attributeList.Add(indifferentValueAttribute);
				}
				if (_attributeTypesDictionary.ContainsKey(_cAmountId))
				{
					AttributeView valueAttribute = new AttributeView();
					valueAttribute.AttributeTypeId = _cAmountId;
					// When IndifferentAmount is set, the amount value is null rather than the
					// current amount.
					if (!IndifferentAmount)
					{
						valueAttribute.Value = Amount;
					}
					else
					{
						valueAttribute.Value = null;
					}
					attributeList.Add(valueAttribute);
				}

				// The default helper gets its own array built from the list, and the returned
				// array is built again from the same list.
				HelperClass.SetDefaultValueOfAttribute(attributeList.ToArray());

				return attributeList.ToArray();
			}
		}

		/// <summary>
		/// Base handling runs first, then the change is pushed to the service. The four property
		/// names are checked independently, and each sends exactly one attribute. Types returned by
		/// the service reconfigure the controls, so changing one field can reset or re-enable
		/// others.
		/// </summary>
		protected override void OnPropertyChanged(PropertyChangedEventArgs e)
		{
			base.OnPropertyChanged(e);
			if (e.PropertyName == "IndifferentNumber")
			{
				AttributeView attribute = new AttributeView();
				attribute.AttributeTypeId = _cIndifferentTransactionNumberId;
				attribute.Value = IndifferentNumber;

				AttributeTypeView[] attributeTypeArray = ShiftServiceManager.MyInstance.SetShiftFilterAttribute(_context.Login, _context.Shift, _filter, attribute);
				if (attributeTypeArray != null && attributeTypeArray.Length > 0)
				{
					UpdateControls(attributeTypeArray);
				}
			}
			if (e.PropertyName == "Number")
			{
				AttributeView attribute = new AttributeView();
				attribute.AttributeTypeId = _cTransactionId;
				// A number of 0 is replaced by 1 before it is stored in the attribute, so this
				// path does not send 0 as the number.
				if (Number == 0)
				{
					Number = 1;
				}
				attribute.Value = Number;

				AttributeTypeView[] attributeTypeArray = ShiftServiceManager.MyInstance.SetShiftFilterAttribute(_context.Login, _context.Shift, _filter, attribute);
				if (attributeTypeArray != null && attributeTypeArray.Length > 0)
				{
					UpdateControls(attributeTypeArray);
				}
			}

			if (e.PropertyName == "IndifferentAmount")
			{
				AttributeView attribute = new AttributeView();
				attribute.AttributeTypeId = _cIndifferentTransactionAmountId;
				attribute.Value = IndifferentAmount;

				AttributeTypeView[] attributeTypeArray = ShiftServiceManager.MyInstance.SetShiftFilterAttribute(_context.Login, _context.Shift, _filter, attribute);
				if (attributeTypeArray != null && attributeTypeArray.Length > 0)
				{
					UpdateControls(attributeTypeArray);
				}
			}

			if (e.PropertyName == "Amount")
			{
				// If Format returns a text X, the label becomes "-> X". With no main currency, or
				// an empty formatted text, the label is empty.
				string amountLabelText = string.Empty;

				if (_mainCurrency != null)
				{
					amountLabelText = Torvozo.CashDeskServices.CurrencyServiceManager.MyInstance.Format(Amount, _mainCurrency);
				}
				if (amountLabelText.Length > 0)
				{
					amountLabelText = amountLabelText.Insert(0, "-> ");
				}
				AmountLabel = amountLabelText;

				AttributeView attribute = new AttributeView();
				attribute.AttributeTypeId = _cAmountId;
				// The raw amount is sent even when IndifferentAmount is set, unlike Attributes,
				// which sends null in that case.
				attribute.Value = Amount;

				AttributeTypeView[] attributeTypeArray = ShiftServiceManager.MyInstance.SetShiftFilterAttribute(_context.Login, _context.Shift, _filter, attribute);
				if (attributeTypeArray != null && attributeTypeArray.Length > 0)
				{
					UpdateControls(attributeTypeArray);
				}
			}
		}

		/// <summary>
		/// Applies returned attribute types to the window. For each of the four known ids it sets
		/// the value, adjusts the EnabledControls bits and records the type. Entries with other ids
		/// or other view types are skipped, and a null array does nothing.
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
				for (int i = 0; i < array.Length; i++)
				{
					// Each case first sets a fallback (open for the indifferent flags, 0 for the
					// amount) and then applies the service default if one is given; the number
					// takes 1 only when no default is given. Each
					// assignment can raise OnPropertyChanged and call the service again from
					// inside this loop.
					if (array[i] is BooleanAttributeTypeView && array[i].Id == _cIndifferentTransactionNumberId)
					{
						IndifferentNumber = true;

						BooleanAttributeTypeView attribute = (BooleanAttributeTypeView)array[i];

						if (attribute.DefaultValue != null)
						{
							IndifferentNumber = (bool)attribute.DefaultValue;
						}
						// A Mandatory restriction clears the checkbox bit; any other restriction
						// sets it.
						EnabledControls = (attribute.AttributeValueRestrictions != AttributeValueRestrictionsEnum.Mandatory) ? EnabledControls | Controls4TransactionFilterWindowEnum.IndifferentNumber : EnabledControls & (~Controls4TransactionFilterWindowEnum.IndifferentNumber);
						// The number field is enabled when IndifferentNumber is false and disabled
						// otherwise. Line 231 may set the number bit again in the same pass.
						EnabledControls = IndifferentNumber ? EnabledControls & (~Controls4TransactionFilterWindowEnum.Number) : EnabledControls | Controls4TransactionFilterWindowEnum.Number;

						// Once recorded, this id is included by Attributes from then on.
						_attributeTypesDictionary[array[i].Id] = array[i];
					}

					if (array[i] is NumericAttributeTypeView && array[i].Id == _cTransactionId)
					{
						NumericAttributeTypeView attribute = (NumericAttributeTypeView)array[i];

						if (attribute.DefaultValue != null)
						{
							// DefaultValue must box a decimal for this unboxing to succeed. The
							// cast to int then drops the fraction, so 2.7m gives 2.
							Number = (int)(decimal)attribute.DefaultValue;
						}
						else
						{
							Number = 1;
						}
						EnabledControls = (attribute.AttributeValueRestrictions != AttributeValueRestrictionsEnum.Mandatory) ? EnabledControls | Controls4TransactionFilterWindowEnum.Number : EnabledControls & (~Controls4TransactionFilterWindowEnum.Number);

						_attributeTypesDictionary[array[i].Id] = array[i];
					}

					if (array[i] is BooleanAttributeTypeView && array[i].Id == _cIndifferentTransactionAmountId)
					{
						IndifferentAmount = true;

						BooleanAttributeTypeView attribute = (BooleanAttributeTypeView)array[i];

						if (attribute.DefaultValue != null)
						{
							IndifferentAmount = (bool)attribute.DefaultValue;
						}
						EnabledControls = (attribute.AttributeValueRestrictions != AttributeValueRestrictionsEnum.Mandatory) ? EnabledControls | Controls4TransactionFilterWindowEnum.IndifferentAmount : EnabledControls & (~Controls4TransactionFilterWindowEnum.IndifferentAmount);
						// As with the number, a set IndifferentAmount clears the Amount bit. The
						// amount type's own restriction check may set that bit again if it comes
						// later in the array.
						EnabledControls = IndifferentAmount ? EnabledControls & (~Controls4TransactionFilterWindowEnum.Amount) : EnabledControls | Controls4TransactionFilterWindowEnum.Amount;

						_attributeTypesDictionary[array[i].Id] = array[i];
					}

					if (array[i] is NumericAttributeTypeView && array[i].Id == _cAmountId)
					{
						// The amount is reset to zero before any default is applied, so an amount
						// type without a default starts at 0.
						Amount = decimal.Zero;

						NumericAttributeTypeView attribute = (NumericAttributeTypeView)array[i];

						if (attribute.DefaultValue != null)
						{
							Amount = (decimal)attribute.DefaultValue;
						}
						// A Mandatory amount keeps its field disabled regardless of what the
						// indifferent flag decided earlier in the pass.
						EnabledControls = (attribute.AttributeValueRestrictions != AttributeValueRestrictionsEnum.Mandatory) ? EnabledControls | Controls4TransactionFilterWindowEnum.Amount : EnabledControls & (~Controls4TransactionFilterWindowEnum.Amount);

						_attributeTypesDictionary[array[i].Id] = array[i];
					}
				}
			}
		}
	}
}
