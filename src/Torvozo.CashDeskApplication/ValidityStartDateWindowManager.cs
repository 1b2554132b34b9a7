/*
 * Sets up a date or time selection window for a product operation's validity start. The
 * constructor sets DateTimeType first, and the overridden setter loads the matching localized
 * title, definition text and group box header. It then reads the touch-screen right and a validity
 * start date or time filter from the service managers to set the allowed range and the initial
 * value. An existing validity start date on the product operation takes precedence over the
 * filter's default.
 */
using System.Windows.Forms;

namespace Torvozo.CashDeskApplication
{
	internal class ValidityStartDateWindowManager : Torvozo.PresentationLayer.DateTimeSelectionWindowManager
	{
		#region Constants
		/// <summary>
		/// used for localization
		/// </summary>
		private const int _cLocalizationDomain = 56;
		/// <summary>
		/// Each value is cast to int and used as the text number within the localization domain, so
		/// reordering members changes which text is shown.
		/// </summary>
		private enum LocalizationEnum
		{
			ValidityStartDateAndTime,
			ValidityStartDate,
			ValidityStartTime,
			ValidityStartDateAndTimeDefinitionText,
			ValidityStartDateDefinitionText,
			ValidityStartTimeDefinitionText,
			ValidityStartDateTimeGroupBoxHeader,
			ValidityStartDateGroupBoxHeader,
			ValidityStartTimeGroupBoxHeader
		}
		#endregion

		private static string FindMessage(LocalizationEnum localizationNumber)
		{
			return (Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber));
		}

		public ValidityStartDateWindowManager(
			Torvozo.CashDeskServices.LoginView login,
			Torvozo.CashDeskServices.ShiftView shift,
			Torvozo.CashDeskServices.TransactionView transaction,
			Torvozo.CashDeskServices.ProductOperationView productOperation,
			bool usedForTime)
		{
			// This assignment runs the override below, so the texts are set before the range is
			// applied.
			this.DateTimeType = usedForTime ? Torvozo.PresentationLayer.DateTimeTypeEnum.Time : Torvozo.PresentationLayer.DateTimeTypeEnum.DateNumericTextBox;
			Torvozo.Services.ValidationView touchScreenView = Torvozo.Services.TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
			// The extension stays on when no right is returned and is off only when the right's
			// Value is false.
			this.UseTouchScreenExtension = (touchScreenView == null) || touchScreenView.Value;
			Torvozo.Services.DateAttributeTypeView dateFilter = usedForTime ? Torvozo.CashDeskServices.ProductOperationServiceManager.MyInstance.GetValidityStartTimeFilter(
				login, shift, transaction, productOperation) : Torvozo.CashDeskServices.ProductOperationServiceManager.MyInstance.GetValidityStartDateFilter(
						login, shift, transaction, productOperation);
			// With no filter, the range and selection keep whatever the base class holds.
			if (dateFilter != null)
			{
				this.MinDateTime = dateFilter.MinValue;
				this.MaxDateTime = dateFilter.MaxValue;
				// DateTime.MinValue counts as unset, so the filter's default is used instead; a
				// default that is not a DateTime leaves the selection unchanged.
				if ((productOperation != null) && (productOperation.ValidityStartDate != System.DateTime.MinValue))
				{
					this.SelectedDateTime = productOperation.ValidityStartDate;
				}
				else if (dateFilter.DefaultValue is System.DateTime)
				{
					this.SelectedDateTime = (System.DateTime)dateFilter.DefaultValue;
				}
			}
		}
		public override Torvozo.PresentationLayer.DateTimeTypeEnum DateTimeType
		{
			get
			{
				return base.DateTimeType;
			}
			set
			{
				base.DateTimeType = value;
				// The switch reads back the stored type; any type not listed leaves the texts as
				// they were.
				switch (this.DateTimeType)
				{
					case Torvozo.PresentationLayer.DateTimeTypeEnum.DateAndTime:
						{
							this.TitleText = FindMessage(LocalizationEnum.ValidityStartDateAndTime);
							this.DefinitionText = FindMessage(LocalizationEnum.ValidityStartDateAndTimeDefinitionText);
							this.GroupBoxHeader = FindMessage(LocalizationEnum.ValidityStartDateTimeGroupBoxHeader);
							break;
						}
					case Torvozo.PresentationLayer.DateTimeTypeEnum.DateCalendar:
					case Torvozo.PresentationLayer.DateTimeTypeEnum.DateNumericTextBox:
						{
							this.TitleText = FindMessage(LocalizationEnum.ValidityStartDate);
							this.DefinitionText = FindMessage(LocalizationEnum.ValidityStartDateDefinitionText);
							this.GroupBoxHeader = FindMessage(LocalizationEnum.ValidityStartDateGroupBoxHeader);
							break;
						}
					case Torvozo.PresentationLayer.DateTimeTypeEnum.Time:
						{
							this.TitleText = FindMessage(LocalizationEnum.ValidityStartTime);
							this.DefinitionText = FindMessage(LocalizationEnum.ValidityStartTimeDefinitionText);
							this.GroupBoxHeader = FindMessage(LocalizationEnum.ValidityStartTimeGroupBoxHeader);
							break;
						}
				}
			}
		}
	}
}
