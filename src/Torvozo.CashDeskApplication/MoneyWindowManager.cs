/*
 * Prepares the cash drawer money window for one kind of money action and checks the entered
 * amount. The constructor sets the touch-screen mode and window size, then, per action, the icon,
 * image, localized title and definition, movement type and enabled controls. It fills the payment
 * type list and the shift's movement list from the services, using the login, shift and
 * transaction held in the given context. IsMoneyValid rejects only a zero amount. All twelve icons
 * and images are loaded per instance and released in Dispose, whichever action is shown.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;

using MoneyMovementTypeEnum = Torvozo.CashDeskPresentationLayer.MoneyMovementTypeEnum;

namespace Torvozo.CashDeskApplication
{
	#region Enums ***************************************************************

	#endregion

	#region Classes =============================================================

	#region MoneyWindowManager -----------------------------------------

	internal class MoneyWindowManager : CashDeskPresentationLayer.MoneyWindowManager
	{
		#region Consts ------------------------------------------------------------

		/// <summary>
		/// Text domain for FindMessage; each LocalizationEnum value is the text number within it.
		/// </summary>
		private const Int32 _cLocalizationDomain = 67;

		#endregion

		#region Fields ------------------------------------------------------------

		/// <summary>
		/// Supplies login, shift and transaction to the service calls; it must not be null because
		/// the constructor reads those members.
		/// </summary>
		private Context _context;

		#endregion

		#region Business Methods --------------------------------------------------

		private static String FindMessage(LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (Int32)localizationNumber);
		}

		#region Enums -------------------------------------------------------------

		/// <summary>
		/// Default numbering from 0 pairs each title with its definition: even numbers 0 to 10 are
		/// titles and odd numbers 1 to 11 definitions, so the order matters.
		/// </summary>
		private enum LocalizationEnum
		{
			SingularTextAllMovements,
			GlossaryDefinitionAllMovements,
			SingularTextInPaymentMovement,
			GlossaryDefinitionInPaymentMovement,
			SingularTextOutPaymentMovement,
			GlossaryDefinitionOutPaymentMovement,
			SingularTextAllCorrections,
			GlossaryDefinitionAllCorrections,
			SingularTextOverageCorrection,
			GlossaryDefinitionOverageCorrection,
			SingularTextShortageCorrection,
			GlossaryDefinitionShortageCorrection
		}

		#endregion

		#endregion

		#region Constructors and Destructor ---------------------------------------

		/// <summary>
		/// Six icon and image pairs, one per action; all are loaded although the constructor uses
		/// only one pair, and Dispose frees all of them.
		/// </summary>
		private Icon _defaultMoneyMovementIcon = ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Import-Export");
		private Image _defaultMoneyMovementImage = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Import-Export", 32, 32);
		private Icon _defaultInPaymentIcon = ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Import");
		private Image _defaultInPaymentImage = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Import", 32, 32);
		private Icon _defaultOutPaymentIcon = ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Export");
		private Image _defaultOutPaymentImage = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Export", 32, 32);
		private Icon _defaultMoneyCorrectionIcon = ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Erase");
		private Image _defaultMoneyCorrectionImage = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Erase", 32, 32);
		private Icon _defaultOverageCorrectionIcon = ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Erase-Plus");
		private Image _defaultOverageCorrectionImage = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Erase-Plus", 32, 32);
		private Icon _defaultShortageCorrectionIcon = ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Erase-Minus");
		private Image _defaultShortageCorrectionImage = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.CashDrawer-Erase-Minus", 32, 32);

		public MoneyWindowManager(Context context, MoneyActionEnum moneyAction)
			: base()
		{
			ValidationView touchScreenRightsView = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
			// Touch-screen support is on when no right is returned or its Value is true.
			this.UseTouchScreenExtension = touchScreenRightsView == null || touchScreenRightsView.Value;
			// Uses the small secondary window size for every action.
			this.Size = PresentationLayerHelper.cSecondaryWindowSmallSize;

			this._context = context;

			// Each action sets its own resources and texts, the movement type and the flag set of
			// enabled controls; an action outside these six leaves them unset here.
			switch (moneyAction)
			{
				// Covers both in and out movements: the flags combine the available payment type
				// list and the payment type control, and the type starts as in-payment.
				case MoneyActionEnum.CashInOut:
					this.TitleIcon = this._defaultMoneyMovementIcon;
					this.DefinitionImage = this._defaultMoneyMovementImage;
					this.TitleText = FindMessage(LocalizationEnum.SingularTextAllMovements);
					this.DefinitionText = FindMessage(LocalizationEnum.GlossaryDefinitionAllMovements);
					this.MoneyMovementType = MoneyMovementTypeEnum.InPayment;
					this.EnabledActions = EnabledActions4MoneyWindowEnum.UseAvailablePaymentTypes | EnabledActions4MoneyWindowEnum.UsePaymentType;
					break;
				case MoneyActionEnum.CashIn:
					this.TitleIcon = this._defaultInPaymentIcon;
					this.DefinitionImage = this._defaultInPaymentImage;
					this.TitleText = FindMessage(LocalizationEnum.SingularTextInPaymentMovement);
					this.DefinitionText = FindMessage(LocalizationEnum.GlossaryDefinitionInPaymentMovement);
					this.MoneyMovementType = MoneyMovementTypeEnum.InPayment;
					this.EnabledActions = EnabledActions4MoneyWindowEnum.UsePaymentType;
					break;
				// Out-payments enable only the available payment type list.
				case MoneyActionEnum.CashOut:
					this.TitleIcon = this._defaultOutPaymentIcon;
					this.DefinitionImage = this._defaultOutPaymentImage;
					this.TitleText = FindMessage(LocalizationEnum.SingularTextOutPaymentMovement);
					this.DefinitionText = FindMessage(LocalizationEnum.GlossaryDefinitionOutPaymentMovement);
					this.MoneyMovementType = MoneyMovementTypeEnum.OutPayment;
					this.EnabledActions = EnabledActions4MoneyWindowEnum.UseAvailablePaymentTypes;
					break;
				// General corrections enable the amount and show the document type; ChangeIn below
				// enables only the amount, and ChangeOut uses the shortage correction type instead
				// of the general one.
				case MoneyActionEnum.ChangeInOut:
					this.TitleIcon = this._defaultMoneyCorrectionIcon;
					this.DefinitionImage = this._defaultMoneyCorrectionImage;
					this.TitleText = FindMessage(LocalizationEnum.SingularTextAllCorrections);
					this.DefinitionText = FindMessage(LocalizationEnum.GlossaryDefinitionAllCorrections);
					this.MoneyMovementType = MoneyMovementTypeEnum.Corrections;
					this.EnabledActions = EnabledActions4MoneyWindowEnum.UseAmount | EnabledActions4MoneyWindowEnum.DocumenTypeVisible;
					break;
				case MoneyActionEnum.ChangeIn:
					this.TitleIcon = this._defaultOverageCorrectionIcon;
					this.DefinitionImage = this._defaultOverageCorrectionImage;
					this.TitleText = FindMessage(LocalizationEnum.SingularTextOverageCorrection);
					this.DefinitionText = FindMessage(LocalizationEnum.GlossaryDefinitionOverageCorrection);
					this.MoneyMovementType = MoneyMovementTypeEnum.Corrections;
					this.EnabledActions = EnabledActions4MoneyWindowEnum.UseAmount;
					break;
				case MoneyActionEnum.ChangeOut:
					this.TitleIcon = this._defaultShortageCorrectionIcon;
					this.DefinitionImage = this._defaultShortageCorrectionImage;
					this.TitleText = FindMessage(LocalizationEnum.SingularTextShortageCorrection);
					this.DefinitionText = FindMessage(LocalizationEnum.GlossaryDefinitionShortageCorrection);
					this.MoneyMovementType = MoneyMovementTypeEnum.ShortageCorrection;
					this.EnabledActions = EnabledActions4MoneyWindowEnum.UseAmount | EnabledActions4MoneyWindowEnum.DocumenTypeVisible;
					break;
			}

			// The payment types offered depend on the context's login, shift and transaction; a
			// null answer leaves AvailablePaymentTypes unassigned here, and otherwise each type
			// becomes an id/text pair.
			PaymentTypeView[] paymentTypes = PaymentOperationServiceManager.MyInstance.GetPaymentTypes(this._context.Login, this._context.Shift, this._context.Transaction);
			if (paymentTypes != null)
			{
				List<OneToOneRelationStruct> tmpAvailablePaymentTypes = new List<OneToOneRelationStruct>();
				foreach (PaymentTypeView availablePaymentType in paymentTypes)
				{
					tmpAvailablePaymentTypes.Add(new OneToOneRelationStruct(availablePaymentType.Id, availablePaymentType.StringRepresentation));
				}
				this.AvailablePaymentTypes = tmpAvailablePaymentTypes.ToArray();
			}

			// The movements of the shift so far, listed with the drawer's level after each.
			MoneyMovementView[] moneyMovements = MoneyServiceManager.MyInstance.GetMoneyMovements(this._context.Login, this._context.Shift);
			if (moneyMovements != null)
			{
				// Each movement is listed as its short transaction time, a space and its text,
				// with the time formatted for the current culture.
				this.MoneyMovements = Array.ConvertAll(moneyMovements, movement => new OneToOneRelationStruct(movement.Id, movement.TransactionDate.ToShortTimeString() + " " + movement.StringRepresentation));
			}

			// Cancel is the result unless something sets another later.
			this.DialogResult = DialogResult.Cancel;
		}

		public override MoneyValidityEnum IsMoneyValid()
		{
			Cursor currentCursor = this.Cursor;
			this.Cursor = Cursors.WaitCursor;

			// Only an amount of exactly zero is rejected: 0m returns AmountIsNotValid, while 12.50
			// or -5 both return AllIsValid.
			if (this.Amount == 0m)
			{
				this.Cursor = currentCursor;
				return MoneyValidityEnum.AmountIsNotValid;
			}

			this.Cursor = currentCursor;
			return MoneyValidityEnum.AllIsValid;
		}

		/// <summary>
		/// Returns false whether or not the selected payment type has a related object.
		/// </summary>
		public override Boolean IsDocumentCountVisible()
		{
			if (this.PaymentType.RelatedObject == null)
			{
				return false;
			}
			return false;
		}

		/// <summary>
		/// Frees every icon and image loaded by the field initializers, including the pair assigned
		/// to the title and definition.
		/// </summary>
		protected override void Dispose(Boolean disposing)
		{
			if (disposing)
			{
				if (this._defaultMoneyMovementIcon != null)
				{
					this._defaultMoneyMovementIcon.Dispose();
				}
				if (this._defaultMoneyMovementImage != null)
				{
					this._defaultMoneyMovementImage.Dispose();
				}
				if (this._defaultInPaymentIcon != null)
				{
					this._defaultInPaymentIcon.Dispose();
				}
				if (this._defaultInPaymentImage != null)
				{
					this._defaultInPaymentImage.Dispose();
				}
				if (this._defaultOutPaymentIcon != null)
				{
					this._defaultOutPaymentIcon.Dispose();
				}
				if (this._defaultOutPaymentImage != null)
				{
					this._defaultOutPaymentImage.Dispose();
				}
				if (this._defaultMoneyCorrectionIcon != null)
				{
					this._defaultMoneyCorrectionIcon.Dispose();
				}
				if (this._defaultMoneyCorrectionImage != null)
				{
					this._defaultMoneyCorrectionImage.Dispose();
				}
				if (this._defaultOverageCorrectionIcon != null)
				{
					this._defaultOverageCorrectionIcon.Dispose();
				}
				if (this._defaultOverageCorrectionImage != null)
				{
					this._defaultOverageCorrectionImage.Dispose();
				}
				if (this._defaultShortageCorrectionIcon != null)
				{
					this._defaultShortageCorrectionIcon.Dispose();
				}
				if (this._defaultShortageCorrectionImage != null)
				{
					this._defaultShortageCorrectionImage.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#endregion

		#region Methods -----------------------------------------------------------

		#endregion
	}

	#endregion

	#endregion
}
