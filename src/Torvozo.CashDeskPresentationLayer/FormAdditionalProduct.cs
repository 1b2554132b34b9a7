/*
 * Edits the manager's quantity, additional-product quantity and unit price through three numeric
 * boxes and keeps both sides in step. Assigning Manager subscribes to its change notifications and
 * replays them with the pseudo-name "AllProperties", which runs every branch of
 * Manager_PropertyChanged; that handler copies values into the boxes, applies enabled flags, sign
 * and decimal rules, and clamps the manager's values into their bounds. Each box's ValueChanged
 * handler stores an in-range value in the manager and otherwise copies the manager's value back.
 * Dispose detaches touch-screen support and clears Manager, which unsubscribes.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using Torvozo.Internationalization;
using Torvozo.CashDeskPresentationLayer;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
	public partial class FormAdditionalProduct : SecondaryWindowForm
	{
        const Int32 _cLocalizationDomain = 13;

        /// <summary>
        /// Member ordinals are the message numbers FindMessage looks up (Quantity 0,
        /// AdditionalProductQuantity 1, UnitPrice 2), so reordering or inserting members changes
        /// which texts the labels receive.
        /// </summary>
        private enum LocalizationEnum : int
        {
			Quantity,
			AdditionalProductQuantity,
			UnitPrice,
		}

		private IAdditionalProductWindowManager _manager;

		private static String FindMessage(LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(
				MyLocalization.MdbFileName,
				FormAdditionalProduct._cLocalizationDomain,
				(Int32)localizationNumber);
		}

		public FormAdditionalProduct(): this
		(
			new AdditionalProductWindowManager()
		)
		{
		}

		public FormAdditionalProduct(IAdditionalProductWindowManager manager)
			: base()
		{
			InitializeComponent();
			// Localized texts are loaded only at run time; in the designer the designer-set label
			// texts stay.
			if (!DesignMode)
			{
				LoadMessages();
			}
			Manager = manager;
			// Selecting each box's whole text lets the first keystroke replace the shown value
			// instead of appending to it.
			numericBoxAdditionalProductQuantity.SelectionStart = 0;
			numericBoxAdditionalProductQuantity.SelectionLength = numericBoxAdditionalProductQuantity.Text.Length;
			numericBoxQuantity.SelectionStart = 0;
			numericBoxQuantity.SelectionLength = numericBoxQuantity.Text.Length;
			numericBoxUnitPrice.SelectionStart = 0;
			numericBoxUnitPrice.SelectionLength = numericBoxUnitPrice.Text.Length;
		}

		public IAdditionalProductWindowManager Manager
		{
			get
			{
				return _manager;
			}
			set
			{
				// Detaching from the old manager before replacing it stops it from still driving
				// this form; the base form receives the same instance, including null, through
				// base.Manager.
				if (Manager != null)
				{
					Manager.PropertyChanged -= new PropertyChangedEventHandler(Manager_PropertyChanged);
				}
				_manager = value;
				base.Manager = _manager;
				if (Manager != null)
				{
					Manager.PropertyChanged += new PropertyChangedEventHandler(Manager_PropertyChanged);
					// Replaying with "AllProperties" brings every box, flag and bound in line with
					// the new manager at once instead of waiting for its next change.
					Manager_PropertyChanged(
						Manager,
						new PropertyChangedEventArgs("AllProperties"));
				}
			}
		}

		private void Manager_PropertyChanged(Object sender, PropertyChangedEventArgs e)
		{
			if (Manager == null)
			{
				return;
			}
			if (e.PropertyName == "DisplayQuantity" || e.PropertyName == "AllProperties")
			{
				panelQuantity.Visible = Manager.DisplayQuantity;
			}
			if (e.PropertyName == "AdditionalProductQuantity" || e.PropertyName == "AllProperties")
			{
				Double additionalProductQuantity = Manager.AdditionalProductQuantity;
				// The write and the caret move to the end happen only when the box shows something
				// else, so a matching value leaves the user's selection alone. This box is synced
				// before the bound checks below, while the Quantity and UnitPrice boxes are synced
				// after their clamps.
				if (numericBoxAdditionalProductQuantity.Value != additionalProductQuantity)
				{
					numericBoxAdditionalProductQuantity.Value = additionalProductQuantity;
					numericBoxAdditionalProductQuantity.SelectionStart = numericBoxAdditionalProductQuantity.Text.Length;
				}
			}
			if (e.PropertyName == "EnabledActions" || e.PropertyName == "AllProperties")
			{
				EnabledActions4AdditionalProductWindowEnum enabledActions = Manager.EnabledActions;
				// Each box is enabled only when its own flag bit is set; with None all three are
				// disabled.
				numericBoxQuantity.Enabled = (enabledActions & EnabledActions4AdditionalProductWindowEnum.ChangeQuantity) == EnabledActions4AdditionalProductWindowEnum.ChangeQuantity;
				numericBoxAdditionalProductQuantity.Enabled = (enabledActions & EnabledActions4AdditionalProductWindowEnum.ChangeAdditionalQuantity) == EnabledActions4AdditionalProductWindowEnum.ChangeAdditionalQuantity;
				numericBoxUnitPrice.Enabled = (enabledActions & EnabledActions4AdditionalProductWindowEnum.ChangeUnitPrice) == EnabledActions4AdditionalProductWindowEnum.ChangeUnitPrice;
			}
			if (e.PropertyName == "MaxAdditionalProductQuantity" || e.PropertyName == "AllProperties")
			{
				Int32 maxAdditionalProductQuantity = Manager.MaxAdditionalProductQuantity;
				// Clamping runs only when the bounds are consistent: with min 1, max 10 and a
				// value of 15 the manager is set to 10, while with min 5 and max 3 the value is
				// left alone. The write goes through the manager's setter, which notifies only on
				// a real change.
				if (Manager.MinAdditionalProductQuantity <= maxAdditionalProductQuantity && Manager.AdditionalProductQuantity > maxAdditionalProductQuantity)
				{
					Manager.AdditionalProductQuantity = maxAdditionalProductQuantity;
				}
			}
			if (e.PropertyName == "MaxQuantity" || e.PropertyName == "AllProperties")
			{
				Int32 maxQuantity = Manager.MaxQuantity;
				if (Manager.MinQuantity <= maxQuantity && Manager.Quantity > maxQuantity)
				{
					Manager.Quantity = maxQuantity;
				}
			}
			if (e.PropertyName == "MaxUnitPrice" || e.PropertyName == "AllProperties")
			{
				Decimal maxUnitPrice = Manager.MaxUnitPrice;
				if (Manager.MinUnitPrice <= maxUnitPrice && Manager.UnitPrice > maxUnitPrice)
				{
					Manager.UnitPrice = maxUnitPrice;
				}
			}
			if (e.PropertyName == "MinAdditionalProductQuantity" || e.PropertyName == "AllProperties")
			{
				Int32 minAdditionalProductQuantity = Manager.MinAdditionalProductQuantity;
				if (Manager.MaxAdditionalProductQuantity >= minAdditionalProductQuantity && Manager.AdditionalProductQuantity < minAdditionalProductQuantity)
				{
					Manager.AdditionalProductQuantity = minAdditionalProductQuantity;
				}
				// A minus sign can be typed only when the lower bound is negative, e.g. min -5
				// allows it, min 0 does not.
				numericBoxAdditionalProductQuantity.AllowNegativeSign = minAdditionalProductQuantity < 0;
			}
			if (e.PropertyName == "MinQuantity" || e.PropertyName == "AllProperties")
			{
				Int32 minQuantity = Manager.MinQuantity;
				if (Manager.MaxQuantity >= minQuantity && Manager.Quantity < minQuantity)
				{
					Manager.Quantity = minQuantity;
				}
				numericBoxQuantity.AllowNegativeSign = minQuantity < 0;
			}
			if (e.PropertyName == "MinUnitPrice" || e.PropertyName == "AllProperties")
			{
				Decimal minUnitPrice = Manager.MinUnitPrice;
				if (Manager.MaxUnitPrice >= minUnitPrice && Manager.UnitPrice < minUnitPrice)
				{
					Manager.UnitPrice = minUnitPrice;
				}
				numericBoxUnitPrice.AllowNegativeSign = minUnitPrice < 0;
			}
			if (e.PropertyName == "Quantity" || e.PropertyName == "AllProperties")
			{
				Double quantity = Manager.Quantity;
				if (numericBoxQuantity.Value != quantity)
				{
					numericBoxQuantity.Value = quantity;
					numericBoxQuantity.SelectionStart = numericBoxQuantity.Text.Length;
				}
			}
			if (e.PropertyName == "UnitPrice" || e.PropertyName == "AllProperties")
			{
				// The decimal price is converted to Double because the box holds a Double;
				// numericBoxUnitPrice_ValueChanged does the reverse conversion.
				Double unitPrice = (Double)Manager.UnitPrice;
				if (numericBoxUnitPrice.Value != unitPrice)
				{
					numericBoxUnitPrice.Value = unitPrice;
					numericBoxUnitPrice.SelectionStart = numericBoxUnitPrice.Text.Length;
				}
			}
			if (e.PropertyName == "UnitPriceDecimalAllowed" || e.PropertyName == "AllProperties")
			{
				numericBoxUnitPrice.AllowDecimalSeparator = Manager.UnitPriceDecimalAllowed;
			}
			if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
			{
				// Registers all three boxes with TouchScreenExtension when the manager asks for it
				// and unregisters them otherwise, so toggling the flag at run time adds or removes
				// touch support.
				if (Manager.UseTouchScreenExtension)
				{
					TouchScreenExtension.Add(numericBoxQuantity);
					TouchScreenExtension.Add(numericBoxAdditionalProductQuantity);
					TouchScreenExtension.Add(numericBoxUnitPrice);
				}
				else
				{
					TouchScreenExtension.Remove(numericBoxQuantity);
					TouchScreenExtension.Remove(numericBoxAdditionalProductQuantity);
					TouchScreenExtension.Remove(numericBoxUnitPrice);
				}
			}
        }

		private void LoadMessages()
		{
			labelQuantity.Text = FindMessage(LocalizationEnum.Quantity) + LocalizedText.Colon;
			labelAdditionalProductQuantity.Text = FindMessage(LocalizationEnum.AdditionalProductQuantity) + LocalizedText.Colon;
			labelUnitPrice.Text = FindMessage(LocalizationEnum.UnitPrice) + LocalizedText.Colon;
		}

		private void numericBoxQuantity_ValueChanged(object sender, EventArgs e)
		{
			if (Manager == null)
			{
				return;
			}
			try
			{
				// The box's Double is cast to Int32, truncating toward zero, so 2.7 is stored as
				// 2.
				Int32 quantity = (Int32)numericBoxQuantity.Value;
				// An out-of-range entry is not stored; replaying "Quantity" writes the manager's
				// value back, e.g. with bounds 1..10 and a stored 4, typing 12 turns the box back
				// to 4.
				if (quantity < Manager.MinQuantity || quantity > Manager.MaxQuantity)
				{
					Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("Quantity"));
				}
				else if (Manager.Quantity != quantity)
				{
					Manager.Quantity = quantity;
				}
			}
			catch
			{
				// Any exception while reading or converting falls back to showing the manager's
				// stored value.
				Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("Quantity"));
			}
		}

		private void numericBoxAdditionalProductQuantity_ValueChanged(object sender, EventArgs e)
		{
			if (Manager == null)
			{
				return;
			}
			try
			{
				// Same pattern as the quantity handler, checked against the additional-product
				// bounds.
				Int32 additionalProductQuantity = (Int32)numericBoxAdditionalProductQuantity.Value;
				if (additionalProductQuantity < Manager.MinAdditionalProductQuantity || additionalProductQuantity > Manager.MaxAdditionalProductQuantity)
				{
					Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AdditionalProductQuantity"));
				}
				else if (Manager.AdditionalProductQuantity != additionalProductQuantity)
				{
					Manager.AdditionalProductQuantity = additionalProductQuantity;
				}
			}
			catch
			{
				Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AdditionalProductQuantity"));
			}
		}

		private void numericBoxUnitPrice_ValueChanged(object sender, EventArgs e)
		{
			if (Manager == null)
			{
				return;
			}
			try
			{
				// new Decimal(Double) throws OverflowException for NaN, infinities or values
				// beyond decimal range; the catch below then restores the manager's price in the
				// box.
				Decimal unitPrice = new Decimal(numericBoxUnitPrice.Value);
				if (unitPrice < Manager.MinUnitPrice || unitPrice > Manager.MaxUnitPrice)
				{
					Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("UnitPrice"));
				}
				else if (Manager.UnitPrice != unitPrice)
				{
					Manager.UnitPrice = unitPrice;
				}
			}
			catch
			{
				Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("UnitPrice"));
			}
		}

		protected override void Dispose(Boolean disposing)
		{
			if (disposing)
			{
				// The boxes are unregistered here whatever the manager's touch-screen flag was.
				TouchScreenExtension.Remove(numericBoxQuantity);
				TouchScreenExtension.Remove(numericBoxAdditionalProductQuantity);
				TouchScreenExtension.Remove(numericBoxUnitPrice);
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
			// Clearing Manager after base disposal runs the setter, which unsubscribes from the
			// manager's notifications and also clears base.Manager.
			Manager = null;
		}
	}
}
