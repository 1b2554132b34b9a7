/*
 * Asks the user at which settings level, general or cash desk, a configuration should apply, and
 * reports on the state of the online servers. GetSettingsLevel picks a dialog manager from the
 * concrete configuration type and builds a two-item mandatory list whose default follows the
 * view's current level. It then raises OnSecondaryWindowRequired and reads the choice once that
 * call returns. GetServersStatus fetches server availability and compares it with the snapshot
 * kept in _lastGetServersStatus. It raises a ServersStatus property change only when a matching
 * entry differs. The private enums are fixed keys for messages, preference flags and UI modes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraPrinting;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.CashDeskApplication.Properties;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Helpers;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using CrystalDecisions.Windows.Forms;
using Torvozo.CRMApplication;
using Torvozo.Services;
using LoginServiceManager = Torvozo.CashDeskServices.LoginServiceManager;

namespace Torvozo.CashDeskApplication
{
    #region CashDeskWindowManager enums

    internal partial class CashDeskWindowManager : Torvozo.CashDeskPresentationLayer.CashDeskWindowManager
    {
        /// <summary>
        /// Returns null when the view is null, when its type matches none of the six configuration
        /// views, or when the dialog is not confirmed with a ListItem selected.
        /// additionalStringRepresentation is set only when CashDesk is chosen and a cash desk is
        /// known for the login; otherwise it stays null.
        /// </summary>
        private SettingsLevelEnum? GetSettingsLevel(ConfigurationView currentConfiguration, out string additionalStringRepresentation)
        {
            additionalStringRepresentation = null;
            SecondaryWindowManager configurationWindowManager = null;
            // A null view fails every type test, so it falls through to the null return below
            // without a dialog being created.
            if (currentConfiguration is IssuingConfigurationView)
            {
                configurationWindowManager = new IssuingConfigurationWindowManager();
            }
            else if (currentConfiguration is FiscalDeviceConfigurationView)
            {
                configurationWindowManager = new FiscalDeviceConfigurationWindowManager();
            }
            else if (currentConfiguration is CustomerDisplayConfigurationView)
            {
                configurationWindowManager = new CustomerDisplayConfigurationWindowManager();
            }
            else if (currentConfiguration is PaymentTerminalConfigurationView)
            {
                configurationWindowManager = new PaymentTerminalConfigurationWindowManager();
            }
            else if (currentConfiguration is ReceiptConfigurationView)
            {
                configurationWindowManager = new ReceiptConfigurationWindowManager();
            }
            else if (currentConfiguration is EMailConfigurationView)
            {
                configurationWindowManager = new EMailConfigurationWindowManager();
            }
            if (currentConfiguration == null || configurationWindowManager == null)
            {
                return null;
            }

            ListItemView generalListItemView = new ListItemView(SettingsLevelEnum.General.ToString(), FindMessage(LocalizationEnum.ConfigurationLevelGeneral));
            ListItemView cashDeskListItemView = new ListItemView(SettingsLevelEnum.CashDesk.ToString(), FindMessage(LocalizationEnum.ConfigurationLevelCashDesk));
            // The cash desk may be null for this login; in that case the item keeps only its
            // localized label.
            ShortView cashDesk = LoginServiceManager.MyInstance.GetCashDesk(_currentContext.Login);
            if (cashDesk != null)
            {
                // With a desk whose StringRepresentation is "D1", the label becomes the localized
                // cash desk text, a space, then "D1".
                cashDeskListItemView.StringRepresentation += " " + cashDesk.StringRepresentation;
            }

            // The item Ids are the enum member names, which lets the chosen item be mapped back by
            // string comparison below.
            ListItemView[] listItemViews = new ListItemView[] { generalListItemView, cashDeskListItemView};
            ListAttributeTypeView listAttributeTypeView = new ListAttributeTypeView();
            // Mandatory, single selection and no values outside the list restrict the answer to
            // exactly one of the two items.
            listAttributeTypeView.AttributeValueRestrictions = AttributeValueRestrictionsEnum.Mandatory;
            if (currentConfiguration != null)
            {
                // Any level other than General preselects the cash desk item, so only two defaults
                // are possible.
                if(currentConfiguration.Level == SettingsLevelEnum.General)
                {
                    listAttributeTypeView.DefaultValue = generalListItemView;
                }
                else
                {
                    listAttributeTypeView.DefaultValue = cashDeskListItemView;
                }
            }
            listAttributeTypeView.List = listItemViews;
            listAttributeTypeView.MultiSelectionAllowed = false;
            listAttributeTypeView.StringRepresentation = FindMessage(LocalizationEnum.ConfigurationLevel);
            listAttributeTypeView.ValueOutsideList = null;
            listAttributeTypeView.ValueOutsideListAuthorized = false;

            SettingsLevelEnum? retValue = null;
            // The nested usings dispose controlListData before the list control manager; the
            // window manager is disposed separately after both.
            using (IListDataControlManager listAttributeTypeViewControlManager = HelperClass.GetListAttributeTypeViewControlManager(listAttributeTypeView))
            {
                using (ControlListData controlListData = new ControlListData(listAttributeTypeViewControlManager))
                {
                    configurationWindowManager.Size = PresentationLayerHelper.cSecondaryWindowBigSize;
                    SecondaryWindowEventArgs e = new SecondaryWindowEventArgs(configurationWindowManager, controlListData);
                    // DialogResult and the selected value are read as soon as this event call
                    // returns.
                    OnSecondaryWindowRequired(e);

                    if (configurationWindowManager.DialogResult == DialogResult.OK
                        && listAttributeTypeViewControlManager.Value != null
                        && listAttributeTypeViewControlManager.Value is ListItem
                        )
                    {
                        // Ids that match neither enum name leave retValue null, as a cancel does.
                        string listItemValue = ((ListItem)listAttributeTypeViewControlManager.Value).Id;

                        if (listItemValue == SettingsLevelEnum.General.ToString())
                        {
                            retValue = SettingsLevelEnum.General;
                       }
                        else if (listItemValue == SettingsLevelEnum.CashDesk.ToString())
                        {
                            retValue = SettingsLevelEnum.CashDesk;
                            if (cashDesk != null)
                            {
                                additionalStringRepresentation = cashDesk.StringRepresentation; 
                            }
                        }
                    }
                }
            }
            // Disposed only after the selected value has been read.
            configurationWindowManager.Dispose();
            return retValue;
        }
        
        #region private methods

        /// <summary>
        /// Returns null, without touching the stored snapshot, when the service returns no servers.
        /// On the first successful call the list is stored and returned with no change
        /// notification.
        /// </summary>
        private List<Information> GetServersStatus(bool withServersStatusUpdate)
        {
            Cursor currentCursor = null;
            // The wait cursor is shown, and the previous cursor restored, only when the caller
            // asks for a status update.
            if (withServersStatusUpdate)
            {
                currentCursor = Cursor;
                Cursor = Cursors.WaitCursor;
            }
            OnLineServiceShortView[] onLineServicesShortViews = OnLineServiceManager.MyInstance.GetServers(_currentContext.Login);
            if (withServersStatusUpdate)
            {
                this.Cursor = currentCursor;
            }
            if (onLineServicesShortViews == null)
            {
                return null;
            }

            List<Information> toBeReturnedServersStatus = new List<Information>();
            foreach (OnLineServiceShortView osv in onLineServicesShortViews)
            {
                toBeReturnedServersStatus.Add(new Information(osv.Id, osv.AvailabilityImage, osv.AvailabilityString));
            }

            if (_lastGetServersStatus == null)
            {
                _lastGetServersStatus = toBeReturnedServersStatus;
                return toBeReturnedServersStatus;
            }
            
            // For each new entry, only old entries with the same Identifier are compared. A server
            // with no match in the previous list does not count as a change. The first differing
            // pair ends both loops; the inner break alone would only move on to the next new
            // entry.
            bool serversStatusHasChanged = false;
            foreach (Information toBeReturned in toBeReturnedServersStatus)
            {
                foreach (Information lastToBeReturned in _lastGetServersStatus)
                {
                    if (lastToBeReturned.Identifier == toBeReturned.Identifier)
                    {
                        // Example: a server whose previous Value was "Online" and whose new Value
                        // is "Offline" sets the flag, while identical Value and Image leave it
                        // false.
                        if (lastToBeReturned.Value != toBeReturned.Value || lastToBeReturned.Image != toBeReturned.Image)
                        {
                            serversStatusHasChanged = true;
                            break;
                        }
                    }
                }
                if (serversStatusHasChanged)
                {
                    break;
                }
            }
            // The snapshot is replaced even when withServersStatusUpdate is false. A change first
            // seen on such a call is therefore not reported by the next updating call.
            _lastGetServersStatus = toBeReturnedServersStatus;
            if (serversStatusHasChanged && withServersStatusUpdate)
            {
                // Only this path raises the ServersStatus notification; a first call never does.
                OnPropertyChanged(new PropertyChangedEventArgs("ServersStatus"));
            }

            return toBeReturnedServersStatus;
        }

        #endregion

        #region private types

        #region enums

        #region DateMode

        /// <summary>
        /// Implicit values start at 0, so Today is the default value of this type.
        /// </summary>
        private enum DateMode
        {
            Today,
            Tomorrow,
            TomorrowAndBlocked,
            SpecificDate,
            SpecificDateAndBlocked,
            TomorrowAfterHour,
        }

        #endregion

        #region DepositMode

        private enum DepositMode
        {
            None,
            Deposit,
            DepositAndBlocked
        }

        #endregion

        #region FrontalFeedingMode

        private enum FrontalFeedingMode
        {
            None,
            FrontalFeeding,
            FrontalFeedingAndBlocked
        }

        #endregion

        #region LocalizationEnum

        /// <summary>
        /// Members without an explicit value continue from the previous one: InvalidUser is 1,
        /// ShiftClosingButtonYes 2, ReportInvoiceTitle 15. The explicit values fix later members in
        /// place, so a member inserted after ReportInvoiceTitle would take 16 and leave
        /// EndTransactionLabel at 18.
        /// </summary>
        private enum LocalizationEnum
        {
            InvalidUser = 1,
            ShiftClosingButtonYes,
            ShiftClosingButtonNo,
            ShiftClosingMessageQuestion,
            ShiftClosingSuccess,
            InvalidDataCarrier,
            ShiftAdjustment,
            Deposit,
            ShiftClosingHeaderOpenDate,
            ShiftClosingHeaderAccountingDate,
            QuantityThreshold,
            Quantity,
            Supervisor,
            InvalidSupervisor,
            ReportInvoiceTitle,
            EndTransactionLabel = 18,
            EndTransactionLabelAdjustment,
            TransactionAttributeGuaranteeTitleBar,
            TransactionAttributeGuaranteeDefinition,
            HeaderSelection,
            HeaderCapture,
            NoB2CCustomerFound,
            OrderCapture,
            OrderInvoicePrinting,
            OrdersClose = 28,
            OrderClose,
            OrderPaymentsClose,
            OrderPaymentClose,
            OrderEndLabel,
            OrderPaymentEndLabel,

            B2BCustomersAreNotCompatible = 36,
            ShiftTurnover,
            IssuingMustBeDone,
            AskForCancellingIssuingErrors,
            AskForCancellingTransactionWithPayments,
            AskForNegativeSales,
            B2BCustomerIsMandatory = 44,
            ErrorPrinter,
            ShiftExitMessageQuestion = 48,
            SaveExitButtonLabel,
            ExitButtonLabel,
            CancelButtonLabel,

            WithMandatoryAdditionalProductsPrices = 52,
            GlossaryDefinitionForVariableText = 56,
            SingularTextForVariableText,
            RestartIsNeeded,
            CloseNow,
            StayInApplication,
            SoftwareUpdateAvailable,
            NoSoftwareUpdateAvailable,
            RecyclingWaitingMessage,
            RecycledDataCarriers,
            FeedbackSubject = 66,
            CannotUpdateApplicationNowTransactionMustBeFinished,

            OrderVoucherCapture,
            LockApplicationButtonLabel,
            UnlockApplicationButtonLabel,
            LockedApplicationMessage,
            NoAvailableReport,
            NotificationWarning,
            NotificationError,
            NotificationValidity,
            ConfigurationLevel,
            /// <summary>
            /// ConfigurationLevel above resolves to 76, so 77 is unused between it and this member.
            /// </summary>
            ConfigurationLevelGeneral = 78,
            ConfigurationLevelCashDesk,
            NoProductOperationsFound,
            QuoteCapture,
            QuoteClose,
            QuotesClose,
            GlossaryDefinitionForMailOrPrint,
            SingularTextForMailOrPrint,
            SendByMail,
            PrintOnly,
            SubjectForQuote
        }

        #endregion

        #region PreferredDataEnum

        /// <summary>
        /// Each member other than All is a distinct power of two, so members combine with bitwise
        /// OR; Quantity | Date is 3. The highest bit used is 32768, well inside int.
        /// </summary>
        [Flags]
        private enum PreferredDataEnum : int
        {
            /// <summary>
            /// All is zero, the empty combination. Any mask test such as (x &amp; All) == All is
            /// true for every value, so it cannot be tested for like the other flags.
            /// </summary>
            All = 0,
            Quantity = 1,
            Date = 2,
            B2CCustomer = 4,
            B2BCustomer = 8,
            Currency = 16,
            Catalog = 32,
            PriceCategory = 64,
            Product = 128, 
            ProductCategory = 256,
            ValidityCategory = 512,
            ConsumerCategory = 1024,
            DataCarrierMode = 2048,
            CashDeskPad = 4096, 
            IssuingMediaType = 8192,
            FavoriteCustomPad =16384,
            CurrentActionType =32768
        }

        #endregion

        #region TicketMediumTypeMode

        /// <summary>
        /// Implicit values start at 0, so Keycard is the default value of this type.
        /// </summary>
        private enum TicketMediumTypeMode
        {
            Keycard,
            KeycardAndBlocked,
            Barcode,
            BarcodeAndBlocked,
            Swatch,
            SwatchAndBlocked,
            TicketMediumOff,
        }

        #endregion

        #region TimeMode

        private enum TimeMode
        {
            Now,
            SpecificTime,
            SpecificTimeAndBlocked
        }

        #endregion

        #endregion

        #endregion private types
    }

    #endregion
}
