using System;
using TorvoZo.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Object which contain data and help transfer
    /// </summary>
    [Serializable]
    public class PreferenceView : BaseView
    {
        /// <summary>
        /// Initialize value
        /// </summary>
        public PreferenceView(SettingsLevelEnum level)
            : this(Guid.NewGuid().ToString(), string.Empty, level)
		{
		}

		/// <summary>
		/// Initialize value with parameters
		/// </summary>
		/// <param name="id">Primary key</param>
		/// <param name="stringRepresentation">Remarkable data</param>
        public PreferenceView(string id, string stringRepresentation, SettingsLevelEnum level)
		{
		    // Level can be set only here, because its setter is private.
		    Id = id;
		    StringRepresentation = stringRepresentation;
            Level = level;
            
            // initialize preferences with default values
            DayChangePreference = DayChangePreferenceEnum.TomorrowFrom;
            // Takes the local clock at construction, so the default time differs from one instance
            // to the next.
            DayChangeTime = DateTime.Now;
            // Zero period by default.
            CancellationPeriod = TimeSpan.Zero;
            // Credit information is shown by default on both invoice kinds.
            SInvoiceShowOnCreditInformation = true;
            InvoiceShowOnCreditInformation = true;
            // Both invoice kinds default to paper delivery.
            InvoiceDeliveryMode = InvoiceDeliveryModeEnum.Paper;
            SInvoiceDeliveryMode = InvoiceDeliveryModeEnum.Paper;
            // Confirmation is off by default for both invoice kinds.
            InvoiceConfirmation = false;
            SInvoiceConfirmation = false;
		}

        /// <summary>
        /// Level from wich those preferences is applied
        /// </summary>
        public SettingsLevelEnum Level
        {
            // Fixed by the constructor; it cannot be changed afterwards.
            private set;
            get;
        }

        /// <summary>
        /// Owner of this preference - id of some object which the preference concern
        /// </summary>
        public string OwnerId
        {
            // Not set by the constructor, so it stays null until assigned.
            get;
            set;
        }

        /// <summary>
        /// PriceCategory identifier
        /// </summary>
        public string PriceCategoryId
        {
            get;
            set;
        }

        /// <summary>
        /// Product identifier
        /// </summary>
        public string ProductId
        {
            get;
            set;
        }

        /// <summary>
        /// PaymentType identifier
        /// </summary>
        public string PaymentId
        {
            get;
            set;
        }

        /// <summary>
        /// Quantity number validation
        /// </summary>
        public int QuantityValidation
        {
            // Defaults to 0 because it is not set by the constructor.
            get;
            set;
        }

        /// <summary>
        /// Depot
        /// </summary>
        public bool Depot
        {
            get;
            set;
        }

        /// <summary>
        /// Date validity action
        /// </summary>
        public BeginningOfTransactionActionEnum StartDate
        {
            // Defaults to BackToToday, the first enum value, because it is not initialised.
            get;
            set;
        }

        /// <summary>
        /// Behaviour of the day change
        /// </summary>
        public DayChangePreferenceEnum DayChangePreference
        {
            get;
            set;
        }

        /// <summary>
        /// Day change time
        /// </summary>
        public DateTime DayChangeTime
        {
            get;
            set;
        }

        /// <summary>
        /// Cancellation period
        /// </summary>
        public TimeSpan CancellationPeriod
        {
            get;
            set;
        }

        /// <summary>
        /// Automatic refund 
        /// </summary>
        public bool AutoRefundByCash
        {
            get;
            set;
        }

        /// <summary>
        /// Immediat issuing after adding a product into the activities
        /// </summary>
        public bool ImmediatIssuing
        {
            get;
            set;
        }

        /// <summary>
        /// Duplicate ticket
        /// </summary>
        public bool DuplicateTicket
        {
            get;
            set;
        }

        /// <summary>
        /// Favorite pad - activity pad by default
        /// </summary>
        public string FavoritePadId
        {
            // Pad ids stay null until assigned.
            get;
            set;
        }

        /// <summary>
        /// Payment pad - payment pad by default
        /// </summary>
        public string PaymentPadId
        {
            get;
            set;
        }

        /// <summary>
        /// Cash desk pad - cash desk pad by default
        /// </summary>
        public string CashDeskPadId
        {
            get;
            set;
        }

        /// <summary>
        /// Shift history pad - shift history pad by default
        /// </summary>
        public string ShiftHistoryPadId
        {
            get;
            set;
        }

        /// <summary>
        /// Auto-invoice company name
        /// </summary>
        public bool SInvoiceCorporateName
        {
            // The S-prefixed members are the auto-invoice counterparts of the Invoice members
            // below; they default to false unless set in the constructor.
            get;
            set;
        }

        /// <summary>
        /// Auto-invoice company logo
        /// </summary>
        public bool SInvoiceCompanyLogo
        {
            get;
            set;
        }

        /// <summary>
        /// Auto-invoice company address
        /// </summary>
        public bool SInvoiceCompanyAddress
        {
            get;
            set;
        }

        /// <summary>
        /// Auto-invoice company SIRET
        /// </summary>
        public bool SInvoiceCompanySIRET
        {
            get;
            set;
        }

        /// <summary>
        /// Auto-invoice tax id
        /// </summary>
        public bool SInvoiceTaxId
        {
            get;
            set;
        }

        /// <summary>
        /// Auto-invoice addressee 
        /// </summary>
        public bool SInvoiceAddressee
        {
            get;
            set;
        }

        /// <summary>
        /// Auto-invoice can overwrite information on invoice
        /// </summary>
        public bool SInvoiceOverwriteAddress
        {
            get;
            set;
        }

        /// <summary>
        /// Auto-invoice automatic invoice
        /// </summary>
        public bool SAutomaticInvoice
        {
            get;
            set;
        }

        /// <summary>
        /// invoice quantity for auto-invoice
        /// </summary>
        public int SInvoiceQuantity
        {
            // Defaults to 0.
            get;
            set;
        }

        /// <summary>
        /// Auto-invoice keycard serial number on each line for auto-invoice
        /// </summary>
        public bool SInvoiceKeycardSerialOnEachLine
        {
            get;
            set;
        }

        /// <summary>
        /// Auto-invoice credit information
        /// </summary>
        public bool SInvoiceShowOnCreditInformation
        {
            get;
            set;
        }

        /// <summary>
        /// Auto-invoice invoice confirmation for multiple bill on kiosk
        /// </summary>
        public bool SInvoiceConfirmation
        {
            get;
            set;
        }

        /// <summary>
        /// Auto-invoice Invoice delivery mode
        /// </summary>
        public InvoiceDeliveryModeEnum SInvoiceDeliveryMode
        {
            get;
            set;
        }

        /// <summary>
        /// Invoice company name
        /// </summary>
        public bool InvoiceCorporateName
        {
            get;
            set;
        }

        /// <summary>
        /// Invoice company logo
        /// </summary>
        public bool InvoiceCompanyLogo
        {
            get;
            set;
        }

        /// <summary>
        /// Invoice company address
        /// </summary>
        public bool InvoiceCompanyAddress
        {
            get;
            set;
        }

        /// <summary>
        /// Invoice company SIRET
        /// </summary>
        public bool InvoiceCompanySIRET
        {
            get;
            set;
        }

        /// <summary>
        /// Invoice tax id
        /// </summary>
        public bool InvoiceTaxId
        {
            get;
            set;
        }

        /// <summary>
        /// Invoice addressee 
        /// </summary>
        public bool InvoiceAddressee
        {
            get;
            set;
        }

        /// <summary>
        /// Invoice can overwrite information on invoice
        /// </summary>
        public bool InvoiceOverwriteAddress
        {
            get;
            set;
        }

        /// <summary>
        /// Invoice automatic invoice
        /// </summary>
        public bool AutomaticInvoice
        {
            get;
            set;
        }

        /// <summary>
        /// invoice quantity for requested invoice
        /// </summary>
        public int InvoiceQuantity
        {
            get;
            set;
        }

        /// <summary>
        /// Invoice keycard serial number on each line for requested invoice
        /// </summary>
        public bool InvoiceKeycardSerialOnEachLine
        {
            get;
            set;
        }

        /// <summary>
        /// Invoice credit information
        /// </summary>
        public bool InvoiceShowOnCreditInformation
        {
            get;
            set;
        }

        /// <summary>
        /// Invoice invoice confirmation for multiple bill on kiosk
        /// </summary>
        public bool InvoiceConfirmation
        {
            get;
            set;
        }

        /// <summary>
        /// Invoice delivery mode on requested invoice
        /// </summary>
        public InvoiceDeliveryModeEnum InvoiceDeliveryMode
        {
            get;
            set;
        }

        /// <summary>
        /// Display turnover during prepayement. Display dialog if right.
        /// </summary>
        public bool TurnoverDisplay
        {
            get;
            set;
        }

        /// <summary>
        /// B2BCustomer identifier
        /// </summary>
        public string B2bCustomerId
        {
            get;
            set;
        }

        /// <summary>
        /// RidestartDate 
        /// </summary>
        public DateTime RideStartDate
        {
            // Not initialised, so it holds DateTime.MinValue.
            get;
            set;
        }
    }
}
