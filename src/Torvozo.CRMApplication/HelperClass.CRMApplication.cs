/*
 * Builds, once per process, the localized display metadata for the CRM object types. Each
 * `TypeDisplay` and `SecondaryWindowManager` combines texts from localization domain 4 with icons
 * and 32x32 bitmaps that are loaded when the type initializes. The class also turns an object-pad
 * attribute into the matching pad window manager. It wraps
 * `OrderServiceManager.ProduceLettersAndLabels` once per letter, mail, label, export or report
 * kind. Its property-sheet factories decide read-only mode from the caller's flag and, if needed,
 * from the object's update right.
 */
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Helpers;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using Torvozo.AddOnCGL.CRMApplication;
using TorvoZo.Application;
using TorvoZo.Helpers;
using TorvoZo.Internationalization;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;
using TorvoZo.Windows.Forms.CrystalReportControls;
using TorvoZo.Windows.Forms.TouchControls;
using TorvoZo.Windows.Forms.TouchControls.ViewControl;

namespace Torvozo.CRMApplication
{
	#region HelperClass

	/// <summary>
	/// All static fields are initialized in textual order during type initialization, so every
	/// icon, image and localized text is loaded on first use of any member. If a lookup throws
	/// there, the runtime wraps it in a TypeInitializationException and the class stays unusable
	/// for the rest of the process.
	/// </summary>
	internal static class HelperClass
	{
		// PRIVATE STUFF

		/// <summary>
		/// The number of the localization domain the messages are to be taken from.
		/// </summary>
		private const int _cLocalizationDomain = 4;

		/// <summary>
		/// The enumeration of the messages to be taken from the localization domain.
		/// </summary>
		private enum LocalizationEnum
		{
			#region PropertySheet

			// PropertySheetB2CCustomer
			B2CCustomerSingularText = 10,
			/// <summary>
			/// Each group starts at a multiple of ten and relies on implicit numbering, so the
			/// singular text is base, plural is base+1 and the glossary definition is base+2; here
			/// B2C customer plural is 11 and its glossary definition 12. A new member inserted
			/// inside a group shifts the numbers of the members after it.
			/// </summary>
			B2CCustomerPluralText,
			B2CCustomerGlossaryDefinition,

			// PropertySheetFamily
			FamilySingularText = 20,
			/// <summary>
			/// Implicitly 21.
			/// </summary>
			FamilyPluralText,
			FamilyGlossaryDefinition,

			// PropertySheetOrderPad
			OrderPadSingularText = 30,
			/// <summary>
			/// Implicitly 31.
			/// </summary>
			OrderPadPluralText,
			OrderPadGlossaryDefinition,

			// PropertySheetOrder
			OrderSingularText = 40,
			/// <summary>
			/// Implicitly 41.
			/// </summary>
			OrderPluralText,
			OrderGlossaryDefinition,

			// PropertySheetPendingOrder
			PendingOrderSingularText = 50,
			/// <summary>
			/// Implicitly 51.
			/// </summary>
			PendingOrderPluralText,
			PendingOrderGlossaryDefinition,

			// PropertySheetProducedOrder
			ProducedOrderSingularText = 60,
			/// <summary>
			/// Implicitly 61.
			/// </summary>
			ProducedOrderPluralText,
			ProducedOrderGlossaryDefinition,


			// PropertySheetOrderPayment
			OrderPaymentSingularText = 70,
			/// <summary>
			/// Implicitly 71.
			/// </summary>
			OrderPaymentPluralText,
			OrderPaymentGlossaryDefinition,

			// OrderConformityStatus
			ConformityStatusChecked = 80,
			/// <summary>
			/// Implicitly 81, followed by 82 for the undefined text.
			/// </summary>
			ConformityStatusInvalid,
			ConformityStatusUndefined,

			// PropertySheetB2CCustomerGroup
			B2CCustomerGroupSingularText = 90,
			/// <summary>
			/// Implicitly 91.
			/// </summary>
			B2CCustomerGroupPluralText,
			B2CCustomerGroupGlossaryDefinition,

			// PropertySheetB2BCustomer
			B2BCustomerSingularText = 100,
			/// <summary>
			/// Implicitly 101.
			/// </summary>
			B2BCustomerPluralText,
			B2BCustomerGlossaryDefinition,

			// PropertySheetB2CCustomerSimple
			B2CCustomerSimpleSingularText = 110,
			/// <summary>
			/// Implicitly 111, followed by 112 for the glossary definition.
			/// </summary>
			B2CCustomerSimplePluralText,
			B2CCustomerSimpleGlossaryDefinition,


			#endregion


		}


		/// <summary>
		/// Determines the localized message that corresponds to the specified localization number.
		/// </summary>
		/// <param name="localizationNumber">
		/// The localization number that specifies the message to be taken from the localization domain.
		/// </param>
		/// <returns>
		/// The localized message determined by the localization number.
		/// </returns>
		private static string FindMessage(LocalizationEnum localizationNumber)
		{
			// The enum value itself is the message number inside domain 4; for example
			// `OrderPluralText` is passed as 41 and `ConformityStatusInvalid` as 81.
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, HelperClass._cLocalizationDomain, (int)localizationNumber);
		}


		// INTERNAL STUFF
		#region ToString

		internal static string GetOrderConformityStatusName(OrderConformityStatusEnum conformityStatus)
		{
			// Only CHECKED, INVALID and UNCHECKED (undefined) have their own text. Every other
			// status falls through to default.
			switch (conformityStatus)
			{
				// UNCHECKED is shown with the "undefined" message (82), not a separately named
				// one.
				case (OrderConformityStatusEnum.CHECKED):
					return HelperClass.FindMessage(LocalizationEnum.ConformityStatusChecked);
				case (OrderConformityStatusEnum.INVALID):
					return HelperClass.FindMessage(LocalizationEnum.ConformityStatusInvalid);
				case (OrderConformityStatusEnum.UNCHECKED):
					return HelperClass.FindMessage(LocalizationEnum.ConformityStatusUndefined);
				default:
					// Any status not listed above asks the same domain for message number -1
					// directly, bypassing FindMessage because -1 is not a LocalizationEnum member.
					return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, HelperClass._cLocalizationDomain, -1);
			}
		}

		#endregion ToString

		#region Icons

		/// <summary>
		/// The <see cref="System.Drawing.Icon"/> that is used for <see cref="B2BCustomer"/>s.
		/// </summary>
		private static readonly System.Drawing.Icon _iconB2BCustomer = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.B2BCustomer");

		/// <summary>
		/// The <see cref="System.Drawing.Image"/> that is used for <see cref="B2BCustomer"/>s.
		/// </summary>
		private static readonly System.Drawing.Image _imgB2BCustomer32 = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.B2BCustomer", 32, 32);


		/// <summary>
		/// The <see cref="System.Drawing.Icon"/> that is used for <see cref="B2CCustomer"/>s.
		/// </summary>
		private static readonly System.Drawing.Icon _iconB2CCustomer = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.B2CCustomer");

		/// <summary>
		/// The <see cref="System.Drawing.Image"/> that is used for <see cref="B2CCustomer"/>s.
		/// </summary>
		private static readonly System.Drawing.Image _imgB2CCustomer32 = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.B2CCustomer", 32, 32);


		/// <summary>
		/// The <see cref="System.Drawing.Icon"/> that is used for <see cref="Family"/>s.
		/// </summary>
		private static readonly System.Drawing.Icon _iconFamily = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Family");

		/// <summary>
		/// The <see cref="System.Drawing.Image"/> that is used for <see cref="Family"/>s.
		/// </summary>
		private static readonly System.Drawing.Image _imgFamily32 = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Family", 32, 32);


		/// <summary>
		/// The <see cref="System.Drawing.Icon"/> that is used for <see cref="Order"/>s.
		/// </summary>
		private static readonly System.Drawing.Icon _iconOrder = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Order");

		/// <summary>
		/// The <see cref="System.Drawing.Image"/> that is used for <see cref="Order"/>s.
		/// </summary>
		private static readonly System.Drawing.Image _imgOrder32 = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Order", 32, 32);

		/// <summary>
		/// The <see cref="System.Drawing.Icon"/> that is used for pending orders.
		/// </summary>
		private static readonly System.Drawing.Icon _iconPendingOrder = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Order");

		/// <summary>
		/// The <see cref="System.Drawing.Image"/> that is used for pending orders.
		/// </summary>
		private static readonly System.Drawing.Image _imgPendingOrder32 = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Order", 32, 32);

		/// <summary>
		/// The <see cref="System.Drawing.Icon"/> that is used for produced orders.
		/// </summary>
		private static readonly System.Drawing.Icon _iconProducedOrder = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Objects.Order-Ticket");

		/// <summary>
		/// The <see cref="System.Drawing.Image"/> that is used for produced orders.
		/// </summary>
		private static readonly System.Drawing.Image _imgProducedOrder32 = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Objects.Order-Ticket", 32, 32);

		#endregion Icons

		#region WindowManager


		/// <summary>
		/// The singular text is passed for both the second and third constructor arguments; the
		/// plural text is not used by any of the secondary window managers here.
		/// </summary>
		internal static readonly SecondaryWindowManager B2CCustomerSecondaryWindowManager = new SecondaryWindowManager(HelperClass._iconB2CCustomer, HelperClass.FindMessage(LocalizationEnum.B2CCustomerSingularText), HelperClass.FindMessage(LocalizationEnum.B2CCustomerSingularText), HelperClass._imgB2CCustomer32, HelperClass.FindMessage(LocalizationEnum.B2CCustomerGlossaryDefinition));

		/// <summary>
		/// Returns null both when the attribute is null and when its pad type is neither B2C nor
		/// B2CFamily, so callers must handle null for unsupported attribute types.
		/// </summary>
		internal static Torvozo.Application.ObjectPadWindowManager CreateObjectPadWindowManagerFromAttribute(LoginView login, ObjectPadAttributeTypeView objectPadAttribute)
		{
			if (objectPadAttribute != null)
			{
				switch (objectPadAttribute.ObjectPadType)
				{
					case ObjectPadAttributeTypeEnum.B2C:
						// The B2C pad manager is always created with false as its second argument.
						return new B2CCustomerObjectPadWindowManager(login, false);
					case ObjectPadAttributeTypeEnum.B2CFamily:
						// The family pad manager receives null as its second argument.
						return new B2CParentsObjectPadWindowManager(login, null);
				}
			}
			return null;
		}

		/// <summary>
		/// This display is keyed on the pad window manager type rather than on a business object
		/// type, but reuses the B2C customer texts and icons.
		/// </summary>
		internal static readonly TypeDisplay B2CCustomerPadTypeDisplay = new TypeDisplay(typeof(B2CCustomerObjectPadWindowManager), HelperClass.FindMessage(LocalizationEnum.B2CCustomerSingularText), HelperClass.FindMessage(LocalizationEnum.B2CCustomerPluralText), HelperClass._iconB2CCustomer, HelperClass._imgB2CCustomer32, HelperClass.FindMessage(LocalizationEnum.B2CCustomerGlossaryDefinition));

		/// <summary>
		/// Shares the B2C customer icon and image fields but takes its texts from the separate
		/// 110–112 message group.
		/// </summary>
		internal static readonly TypeDisplay B2CCustomerSimpleTypeDisplay = new TypeDisplay(typeof(B2CCustomer), HelperClass.FindMessage(LocalizationEnum.B2CCustomerSimpleSingularText), HelperClass.FindMessage(LocalizationEnum.B2CCustomerSimplePluralText), HelperClass._iconB2CCustomer, HelperClass._imgB2CCustomer32, HelperClass.FindMessage(LocalizationEnum.B2CCustomerSimpleGlossaryDefinition));

		/// <summary>
		/// Customer groups have no icon of their own and reuse the family icon and image.
		/// </summary>
		internal static readonly TypeDisplay B2CCustomerGroupTypeDisplay = new TypeDisplay(typeof(B2CCustomerGroup), HelperClass.FindMessage(LocalizationEnum.B2CCustomerGroupSingularText), HelperClass.FindMessage(LocalizationEnum.B2CCustomerGroupPluralText), HelperClass._iconFamily, HelperClass._imgFamily32, HelperClass.FindMessage(LocalizationEnum.B2CCustomerGroupGlossaryDefinition));

		/// <summary>
		/// Reads `_iconB2BCustomer` and `_imgB2BCustomer32`, which are declared above, so they are
		/// already loaded when this line runs.
		/// </summary>
		internal static readonly TypeDisplay B2BCustomerTypeDisplay = new TypeDisplay(typeof(B2BCustomer), HelperClass.FindMessage(LocalizationEnum.B2BCustomerSingularText), HelperClass.FindMessage(LocalizationEnum.B2BCustomerPluralText), HelperClass._iconB2BCustomer, HelperClass._imgB2BCustomer32, HelperClass.FindMessage(LocalizationEnum.B2BCustomerGlossaryDefinition));

		/// <summary>
		/// Depends on `_iconFamily` and `_imgFamily32`. Moving this line above their declarations
		/// would pass null, because those static initializers would not have run yet.
		/// </summary>
		internal static readonly SecondaryWindowManager FamilySecondaryWindowManager = new SecondaryWindowManager(HelperClass._iconFamily, HelperClass.FindMessage(LocalizationEnum.FamilySingularText), HelperClass.FindMessage(LocalizationEnum.FamilySingularText), HelperClass._imgFamily32, HelperClass.FindMessage(LocalizationEnum.FamilyGlossaryDefinition));

		internal static readonly TypeDisplay FamilyTypeDisplay = new TypeDisplay(typeof(Family), HelperClass.FindMessage(LocalizationEnum.FamilySingularText), HelperClass.FindMessage(LocalizationEnum.FamilyPluralText), HelperClass._iconFamily, HelperClass._imgFamily32, HelperClass.FindMessage(LocalizationEnum.FamilyGlossaryDefinition));

		/// <summary>
		/// Keyed on `OrderObjectPadWindowManager`, with the order-pad texts (30–32) and the generic
		/// order icon.
		/// </summary>
		internal static readonly TypeDisplay OrderPadTypeDisplayForAllOrders = new TypeDisplay(typeof(OrderObjectPadWindowManager), HelperClass.FindMessage(LocalizationEnum.OrderPadSingularText), HelperClass.FindMessage(LocalizationEnum.OrderPadPluralText), HelperClass._iconOrder, HelperClass._imgOrder32, HelperClass.FindMessage(LocalizationEnum.OrderPadGlossaryDefinition));


		/// <summary>
		/// Order, pending-order and payment managers all show the icon loaded from the same
		/// "Objects.Order" resource name.
		/// </summary>
		internal static readonly SecondaryWindowManager OrderSecondaryWindowManager = new SecondaryWindowManager(HelperClass._iconOrder, HelperClass.FindMessage(LocalizationEnum.OrderSingularText), HelperClass.FindMessage(LocalizationEnum.OrderSingularText), HelperClass._imgOrder32, HelperClass.FindMessage(LocalizationEnum.OrderGlossaryDefinition));

		/// <summary>
		/// `OrderTypeDisplay`, `PendingOrderTypeDisplay` and `ProducedOrderTypeDisplay` all
		/// register `typeof(Order)`. Only their texts and icons tell them apart, so a lookup by
		/// type alone cannot distinguish them.
		/// </summary>
		internal static readonly TypeDisplay OrderTypeDisplay = new TypeDisplay(typeof(Order), HelperClass.FindMessage(LocalizationEnum.OrderSingularText), HelperClass.FindMessage(LocalizationEnum.OrderPluralText), HelperClass._iconOrder, HelperClass._imgOrder32, HelperClass.FindMessage(LocalizationEnum.OrderGlossaryDefinition));

		/// <summary>
		/// `_iconPendingOrder` is loaded with its own call using the same resource name as
		/// `_iconOrder`, so it is a separate field that holds the same picture.
		/// </summary>
		internal static readonly SecondaryWindowManager PendingOrderSecondaryWindowManager = new SecondaryWindowManager(HelperClass._iconPendingOrder, HelperClass.FindMessage(LocalizationEnum.PendingOrderSingularText), HelperClass.FindMessage(LocalizationEnum.PendingOrderSingularText), HelperClass._imgPendingOrder32, HelperClass.FindMessage(LocalizationEnum.PendingOrderGlossaryDefinition));

		internal static readonly TypeDisplay PendingOrderTypeDisplay = new TypeDisplay(typeof(Order), HelperClass.FindMessage(LocalizationEnum.PendingOrderSingularText), HelperClass.FindMessage(LocalizationEnum.PendingOrderPluralText), HelperClass._iconPendingOrder, HelperClass._imgPendingOrder32, HelperClass.FindMessage(LocalizationEnum.PendingOrderGlossaryDefinition));

		/// <summary>
		/// Produced orders are the only order variant whose icon comes from the CashDeskServices
		/// resource accessor ("Order-Ticket").
		/// </summary>
		internal static readonly SecondaryWindowManager ProducedOrderSecondaryWindowManager = new SecondaryWindowManager(HelperClass._iconProducedOrder, HelperClass.FindMessage(LocalizationEnum.ProducedOrderSingularText), HelperClass.FindMessage(LocalizationEnum.ProducedOrderSingularText), HelperClass._imgProducedOrder32, HelperClass.FindMessage(LocalizationEnum.ProducedOrderGlossaryDefinition));

		internal static readonly TypeDisplay ProducedOrderTypeDisplay = new TypeDisplay(typeof(Order), HelperClass.FindMessage(LocalizationEnum.ProducedOrderSingularText), HelperClass.FindMessage(LocalizationEnum.ProducedOrderPluralText), HelperClass._iconProducedOrder, HelperClass._imgProducedOrder32, HelperClass.FindMessage(LocalizationEnum.ProducedOrderGlossaryDefinition));

		/// <summary>
		/// Payments have no icon of their own and reuse the order icon and image.
		/// </summary>
		internal static readonly SecondaryWindowManager OrderPaymentSecondaryWindowManager = new SecondaryWindowManager(HelperClass._iconOrder, HelperClass.FindMessage(LocalizationEnum.OrderPaymentSingularText), HelperClass.FindMessage(LocalizationEnum.OrderPaymentSingularText), HelperClass._imgOrder32, HelperClass.FindMessage(LocalizationEnum.OrderPaymentGlossaryDefinition));

		/// <summary>
		/// Registered for `typeof(OrderPayment)`, unlike the order variants above.
		/// </summary>
		internal static readonly TypeDisplay OrderPaymentTypeDisplay = new TypeDisplay(typeof(OrderPayment), HelperClass.FindMessage(LocalizationEnum.OrderPaymentSingularText), HelperClass.FindMessage(LocalizationEnum.OrderPaymentPluralText), HelperClass._iconOrder, HelperClass._imgOrder32, HelperClass.FindMessage(LocalizationEnum.OrderPaymentGlossaryDefinition));



		#endregion WindowManager

		/// <summary>
		/// Each of these wrappers differs only in the `OrderLetterAndLabelEnum` value. All of them
		/// pass false as the final argument and return the service's `ValidationView` unchanged,
		/// including null.
		/// </summary>
		internal static ValidationView ProduceDeliveryLetter(LoginView login, string[] orderIds)
		{
			return OrderServiceManager.MyInstance.ProduceLettersAndLabels(login, OrderLetterAndLabelEnum.DeliveryLetter, orderIds, false);
		}
		/// <summary>
		/// Same call as above with `NonConformityLetter`.
		/// </summary>
		internal static ValidationView ProduceNonConformityLetter(LoginView login, string[] orderIds)
		{
			return OrderServiceManager.MyInstance.ProduceLettersAndLabels(login, OrderLetterAndLabelEnum.NonConformityLetter, orderIds, false);
		}
		/// <summary>
		/// Same call with `Label`.
		/// </summary>
		internal static ValidationView ProduceReservationLabel(LoginView login, string[] orderIds)
		{
			return OrderServiceManager.MyInstance.ProduceLettersAndLabels(login, OrderLetterAndLabelEnum.Label, orderIds, false);
		}

		/// <summary>
		/// Same call with `DeliveryMail`; the whole id array goes to the service in one call.
		/// </summary>
		internal static ValidationView ProduceDeliveryMail(LoginView login, string[] orderIds)
		{
			return OrderServiceManager.MyInstance.ProduceLettersAndLabels(login, OrderLetterAndLabelEnum.DeliveryMail, orderIds, false);
		}

		/// <summary>
		/// Same call with `NonConformityMail`.
		/// </summary>
		internal static ValidationView ProduceNonConformityMail(LoginView login, string[] orderIds)
		{
			return OrderServiceManager.MyInstance.ProduceLettersAndLabels(login, OrderLetterAndLabelEnum.NonConformityMail, orderIds, false);
		}


		/// <summary>
		/// Same call with `DataExport`.
		/// </summary>
		internal static ValidationView ProduceDataExport(LoginView login, string[] orderIds)
		{
			return OrderServiceManager.MyInstance.ProduceLettersAndLabels(login, OrderLetterAndLabelEnum.DataExport, orderIds, false);
		}

		/// <summary>
		/// Same call with `IssuingReport`.
		/// </summary>
		internal static ValidationView ProduceIssuingReport(LoginView login, string[] orderIds)
		{
			return OrderServiceManager.MyInstance.ProduceLettersAndLabels(login, OrderLetterAndLabelEnum.IssuingReport, orderIds, false);
		}

		/// <summary>
		/// The short view is only used to query the update right and is not passed to the sheet. A
		/// null short view therefore yields a null sheet rather than an exception.
		/// </summary>
		internal static PropertySheetB2CCustomer CreatePropertySheetB2CCustomer(TorvoZo.Windows.Forms.IWindowManager windowManagerOwner, LoginView login, ShortView b2cCustomerShortView, bool forceReadOnly, bool allowNavigation, bool calledByCashDesk)
		{
			if (b2cCustomerShortView == null)
			{
				return null;
			}

			//
			// Check if the request is read-only
			//
			bool readOnly = forceReadOnly;
			// The right is only queried when the caller did not already force read-only, which
			// avoids a service round trip in that case.
			if (!readOnly)
			{
				//
				// Check if the update-object-right exists
				//
				ValidationView validationView = B2CCustomerServiceManager.MyInstance.GetObjectRight(login, b2cCustomerShortView, ObjectFunctionEnum.Update);
				// Read-only only when the service returns a view whose Value is false. A null
				// result leaves the sheet writable: forceReadOnly=false with Value=false gives
				// readOnly=true, and with a null view gives readOnly=false.
				readOnly = ((validationView != null) && (!validationView.Value));
			}
			return new PropertySheetB2CCustomer(windowManagerOwner, login, readOnly, allowNavigation, calledByCashDesk);
		}

		/// <summary>
		/// Follows the same null and read-only rules as the B2C customer factory, with the right
		/// checked by `FamilyServiceManager`. `defaultFamilyName` is passed through unchanged.
		/// </summary>
		internal static PropertySheetFamily CreatePropertySheetFamily(TorvoZo.Windows.Forms.IWindowManager windowManagerOwner, LoginView login, ShortView familyShortView, bool forceReadOnly, bool allowNavigation, string defaultFamilyName)
		{
			if (familyShortView == null)
			{
				return null;
			}

			//
			// Check if the request is read-only
			//
			bool readOnly = forceReadOnly;
			if (!readOnly)
			{
				//
				// Check if the update-object-right exists
				//
				ValidationView validationView = FamilyServiceManager.MyInstance.GetObjectRight(login, familyShortView, ObjectFunctionEnum.Update);
				// A missing validation view (null) means writable; only an explicit false Value
				// makes the sheet read-only.
				readOnly = ((validationView != null) && (!validationView.Value));
			}
			return new PropertySheetFamily(windowManagerOwner, login, readOnly, allowNavigation, defaultFamilyName);
		}

		/// <summary>
		/// Same pattern, with the update right checked by `OrderServiceManager`.
		/// </summary>
		internal static PropertySheetOrder CreatePropertySheetOrder(TorvoZo.Windows.Forms.IWindowManager windowManagerOwner, LoginView login, ShortView orderShortView, bool forceReadOnly, bool allowNavigation)
		{
			if (orderShortView == null)
			{
				return null;
			}

			//
			// Check if the request is read-only
			//
			bool readOnly = forceReadOnly;
			if (!readOnly)
			{
				//
				// Check if the update-object-right exists
				//
				ValidationView validationView = OrderServiceManager.MyInstance.GetObjectRight(login, orderShortView, ObjectFunctionEnum.Update);
				// Null from the right check keeps the order sheet writable.
				readOnly = ((validationView != null) && (!validationView.Value));
			}
			return new PropertySheetOrder(windowManagerOwner, login, readOnly, allowNavigation);
		}

		/// <summary>
		/// The payment's update right is checked through `OrderServiceManager.GetObjectRight`, not
		/// through a payment-specific manager.
		/// </summary>
		internal static PropertySheetOrderPayment CreatePropertySheetOrderPayment(TorvoZo.Windows.Forms.IWindowManager windowManagerOwner, LoginView login, ShortView orderPaymentShortView, bool forceReadOnly, bool allowNavigation)
		{
			if (orderPaymentShortView == null)
			{
				return null;
			}
			
			//
			// Check if the request is read-only
			//
			bool readOnly = forceReadOnly;
			if (!readOnly)
			{
				//
				// Check if the update-object-right exists
				//
				ValidationView validationView = OrderServiceManager.MyInstance.GetObjectRight(login, orderPaymentShortView, ObjectFunctionEnum.Update);
				// As for the other sheets, only an explicit false Value forces read-only; null
				// leaves it writable.
				readOnly = ((validationView != null) && (!validationView.Value));
			}
			return new PropertySheetOrderPayment(windowManagerOwner, login, readOnly, allowNavigation);
		}
	} 

	#endregion HelperClass
}
