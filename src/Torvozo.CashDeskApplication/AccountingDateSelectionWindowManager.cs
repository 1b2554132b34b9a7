/*
 * Sets up a date-picker dialog for choosing either an accounting date or a shift-closing date. The
 * constructor records which purpose applies, assigns the icon and image, and picks the date mode.
 * The overridden DateTimeType setter then fetches the title, definition text and group-box header
 * for that mode and purpose from localization domain 30. Next the constructor reads the
 * touch-screen right and the accounting date filter for the given login and shift, which set the
 * allowed range and the initial selection. Dispose releases the icon and image loaded at
 * construction.
 */
using System;
using System.Drawing;

using Torvozo.Internationalization;

using MyLocalization = Torvozo.CashDeskServices.MyLocalization;

namespace Torvozo.CashDeskApplication
{
    internal class AccountingDateSelectionWindowManager : Torvozo.PresentationLayer.DateTimeSelectionWindowManager
    {
        /// <summary>
        /// Each value is the message number looked up within domain 30. For each mode there is an
        /// accounting entry and a matching shift-closing entry.
        /// </summary>
        private enum LocalizationEnum
        {
            // Form 30:
            AccountingDateTime = 0,
            AccountingDate = 1,
            AccountingTime = 2,
            AccountingDateTimeDefinitionText = 3,
            AccountingDateDefinitionText = 4,
            AccountingTimeDefinitionText = 5,
            AccountingDateTimeGroupBoxHeader = 6,
            AccountingDateGroupBoxHeader = 7,
            AccountingTimeGroupBoxHeader = 8,
            ShiftClosingDateTime = 9,
            ShiftClosingDate = 10,
            ShiftClosingTime = 11,
            ShiftClosingDateTimeDefinitionText = 12,
            ShiftClosingDateDefinitionText = 13,
            ShiftClosingTimeDefinitionText = 14,
            ShiftClosingDateTimeGroupBoxHeader = 15,
            ShiftClosingDateGroupBoxHeader = 16,
            ShiftClosingTimeGroupBoxHeader = 17,
        }


        /// <summary>
        /// Domain number shared by every FindMessage lookup.
        /// </summary>
        private const Int32 _cLocalizationDomain = 30;
        /// <summary>
        /// Chooses shift-closing texts over accounting texts in the DateTimeType setter. In the
        /// constructor it also chooses the unconstrained date mode.
        /// </summary>
        private Boolean _usedForShiftClosing;

        /// <summary>
        /// Casts the enum to its integer message number and looks it up in domain 30 of the cash
        /// desk localization file; for example, ShiftClosingDate is looked up as message 10.
        /// </summary>
        private static String FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain,
                                                             (Int32)localizationNumber);
        }

        /// <summary>
        /// The icon and the 32 by 32 bitmap are loaded for each instance. This object holds them
        /// and releases them in Dispose.
        /// </summary>
        private Icon _defaultIcon = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Objects.Shift-Date");
        private Image _defaultImage = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Objects.Shift-Date", 32, 32);

        public AccountingDateSelectionWindowManager(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift,
                                                    Boolean usedForShiftClosing)
        {
            // Must be set before DateTimeType, because the DateTimeType setter reads this flag to
            // choose between the accounting and the shift-closing titles and hints.
            this._usedForShiftClosing = usedForShiftClosing;
            this.TitleIcon = this._defaultIcon;
            this.DefinitionImage = this._defaultImage;
            // Shift closing gets a date with no constraints, while accounting gets min/max
            // constraints. Both date-only modes fall into the same text branch of the setter, so
            // only the flag decides which texts appear.
            this.DateTimeType = this._usedForShiftClosing
                                    ? PresentationLayer.DateTimeTypeEnum.OnlyDateWithoutConstraints
                                    : PresentationLayer.DateTimeTypeEnum.OnlyDateWithMinMaxConstraints;

            Torvozo.Services.ValidationView touchScreenValue = Torvozo.Services.TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            // The extension is off only when a right is returned and its value is false. A null
            // right counts as allowed.
            this.UseTouchScreenExtension = touchScreenValue == null || touchScreenValue.Value;

            Torvozo.Services.DateAttributeTypeView dateFilter = Torvozo.CashDeskServices.ShiftServiceManager.MyInstance.GetAccountingDateFilter(login, shift);
            // With a null filter, the range and the selection keep the values the base class
            // already had.
            if (dateFilter != null)
            {
                this.MinDateTime = dateFilter.MinValue;
                this.MaxDateTime = dateFilter.MaxValue;
                // The default is applied only when it is boxed as a DateTime. A null or any other
                // type leaves the selection unchanged.
                if (dateFilter.DefaultValue is DateTime)
                {
                    this.SelectedDateTime = (DateTime)dateFilter.DefaultValue;
                }
            }
        }

        public override PresentationLayer.DateTimeTypeEnum DateTimeType
        {
            get
            {
                return base.DateTimeType;
            }
            set
            {
                // The base setter runs first, so the switch below reads the stored value back
                // through the getter.
                base.DateTimeType = value;
                // A mode that no case matches leaves the title, definition text and header as they
                // were.
                switch (this.DateTimeType)
                {
                    case PresentationLayer.DateTimeTypeEnum.DateTimeWithMinMaxConstraints:
                        this.TitleText = this._usedForShiftClosing ? FindMessage(LocalizationEnum.ShiftClosingDateTime) : FindMessage(LocalizationEnum.AccountingDateTime);
                        this.DefinitionText = this._usedForShiftClosing ? FindMessage(LocalizationEnum.ShiftClosingDateTimeDefinitionText) : FindMessage(LocalizationEnum.AccountingDateTimeDefinitionText);
                        this.GroupBoxHeader = this._usedForShiftClosing ? FindMessage(LocalizationEnum.ShiftClosingDateTimeGroupBoxHeader) : FindMessage(LocalizationEnum.AccountingDateTimeGroupBoxHeader);
                        break;
                    case PresentationLayer.DateTimeTypeEnum.OnlyDateWithMinMaxConstraints:
                    case PresentationLayer.DateTimeTypeEnum.OnlyDateWithoutConstraints:
                        this.TitleText = this._usedForShiftClosing ? FindMessage(LocalizationEnum.ShiftClosingDate) : FindMessage(LocalizationEnum.AccountingDate);
                        this.DefinitionText = this._usedForShiftClosing ? FindMessage(LocalizationEnum.ShiftClosingDateDefinitionText) : FindMessage(LocalizationEnum.AccountingDateDefinitionText);
                        this.GroupBoxHeader = this._usedForShiftClosing ? FindMessage(LocalizationEnum.ShiftClosingDateGroupBoxHeader) : FindMessage(LocalizationEnum.AccountingDateGroupBoxHeader);
                        break;
                    // Only the constrained time mode has time-specific texts.
                    case PresentationLayer.DateTimeTypeEnum.OnlyTimeWithMinMaxConstraints:
                        this.TitleText =
                            this._usedForShiftClosing
                                ? FindMessage(LocalizationEnum.ShiftClosingTime)
                                : FindMessage(LocalizationEnum.AccountingTime);
                        this.DefinitionText =
                            this._usedForShiftClosing
                                ? FindMessage(LocalizationEnum.ShiftClosingTimeDefinitionText)
                                : FindMessage(LocalizationEnum.AccountingTimeDefinitionText);
                        this.GroupBoxHeader =
                            this._usedForShiftClosing
                                ? FindMessage(LocalizationEnum.ShiftClosingTimeGroupBoxHeader)
                                : FindMessage(LocalizationEnum.AccountingTimeGroupBoxHeader);
                        break;
                }
            }
        }


        protected override void Dispose(bool disposing)
        {
            // Following the standard dispose pattern, the icon and image are released only when
            // disposing is true. The base class then releases its own resources.
            if (disposing)
            {
                _defaultIcon.Dispose();
                _defaultImage.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
