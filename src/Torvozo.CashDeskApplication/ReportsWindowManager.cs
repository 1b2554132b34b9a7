/*
 * Presents a reports window for the cash desk and loads the chosen report as a Crystal Reports
 * document. The constructor asks ReportServiceManager for the reports of one type, keys them by id
 * and builds an action pad with one display-report button per report. Pad clicks go to
 * HelperClass.DoActionGeneric. DoAction handles a display-report action in order: it collects
 * filter values in a filter window, asks for an invoice addressee for the invoice report id, then
 * loads the document under a waiting form through AbortableTask_DoWork. The selected report, its
 * filters and the addressee stay in fields so SendEMail can later export the same report to PDF
 * and attach it to an e-mail window.
 */
using System;
using System.Collections.Generic;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Helpers;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using System.Windows.Forms;
using System.Drawing;
using System.Reflection;
using System.ComponentModel;
using EMailView = Torvozo.Services.EMailView;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// Window manager of the reports
    /// </summary>
    internal class ReportsWindowManager : Torvozo.CashDeskPresentationLayer.ReportsWindowManager
    {
        #region Localization
        /// <summary>
        /// Domain id passed with every LocalizationEnum value when looking up text; the pair
        /// selects one string in the localization file.
        /// </summary>
        private const int _cLocalizationDomain = 38;

        /// <summary>
        /// Localization table for this control
        /// </summary>
        private enum LocalizationEnum
        {
            /// <summary>
            /// "Reports"
            /// </summary>
            SingularTextAllReports = 0,
            /// <summary>
            /// "Shows the reports available"
            /// </summary>
            GlossaryDefinitionAllReports,
            /// <summary>
            /// "Cash-points reports"
            /// </summary>
            SingularTextShiftReports,
            /// <summary>
            /// "Shows the shift reports available"
            /// </summary>
            GlossaryDefinitionShiftReports,
            /// <summary>
            /// "Order reports"
            /// </summary>
            SingularTextOrderReports,
            /// <summary>
            /// "Shows the order reports available"
            /// </summary>
            GlossaryDefinitionOrderReports,
            /// <summary>
            /// "Loading the report, please wait..."
            /// </summary>
            AbortableTaskMessage,
            /// <summary>
            /// "Receipt printer configuration error. Please review your printer configuration."
            /// </summary>
            ReceiptErrorEMailConfiguration
        }

        /// <summary>
        /// Uses the enum's numeric value as the text id inside the domain, so the enum members'
        /// order fixes which string each member returns; inserting a member in the middle shifts
        /// every later id.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }
        #endregion

        #region Fields
        /// <summary>
        /// Report icon shown in the title bar and reused as the waiting-form icon; disposed in
        /// Dispose.
        /// </summary>
        private Icon _defaultIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Report");
        /// <summary>
        /// 32x32 report picture used as the definition image; disposed in Dispose.
        /// </summary>
        private Image _defaultImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Report", 32, 32);
        /// <summary>
        /// Every document loaded by AbortableTask_DoWork is added here, each one once, so Dispose
        /// can close and release all of them, not only the one currently in Report.
        /// </summary>
        private List<ReportDocument> _openedReports = new List<ReportDocument>();
        /// <summary>
        /// Reports returned by the service, keyed by ReportView.Id; action reference ids are looked
        /// up here to find the report to display.
        /// </summary>
        private Dictionary<string, ReportView> _reportsDictionary = new Dictionary<string, ReportView>();
        /// <summary>
        /// Login, shift and transaction used for every service call and the addressee window; must
        /// be set before UpdateReportsPad runs.
        /// </summary>
        private Context _currentContext;
        private Control _actionPadStartPanel;
        /// <summary>
        /// Report chosen by the last display action; written by DoAction, read by
        /// AbortableTask_DoWork and SendEMail.
        /// </summary>
        private ReportView _reportViewForAbortableTask;
        /// <summary>
        /// Filter values from the last filter window, or null when the report has no attribute
        /// types; shared the same way as the selected report.
        /// </summary>
        private AttributeView[] _attributesForAbortableTask;
        /// <summary>
        /// Addressee attributes from the invoice addressee window; reset to null on every display
        /// action and set only for the invoice report id.
        /// </summary>
        private AttributeView[] _attributesForAdressee;
        #endregion

        #region Constructors
        /// <summary>
        /// Order matters: the context is stored first because UpdateReportsPad reads it to fetch
        /// the report list and build the pad.
        /// </summary>
        public ReportsWindowManager(Context pContext, ReportTypeEnum reportType)
        {
            _currentContext = pContext;

            ValidationView touchScreenrRightView = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            // Touch-screen mode is on when no touch-screen right is defined or the right's value
            // is true; only an explicit false turns it off.
            UseTouchScreenExtension = touchScreenrRightView == null || touchScreenrRightView.Value;

            ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.OnlyRedButton;

            // Back-office logins get a maximized window; every other login mode gets the standard
            // window size.
            if (pContext.Login.LoginMode == LoginModeEnum.BackOffice)
            {
                WindowState = FormWindowState.Maximized;
            }
            else
            {
                Size = PresentationLayerHelper.cStandardWindowSize;
            }

            TitleIcon = _defaultIcon;
            DefinitionImage = _defaultImage;

            // No actions are shown or enabled until a report type or a loaded report turns some
            // on.
            VisibleActions = EnabledActions4ReportsWindowEnum.None;
            EnabledActions = EnabledActions4ReportsWindowEnum.None;

            // Any report type not listed here leaves TitleText and DefinitionText unset.
            switch (reportType)
            {
                case ReportTypeEnum.Any:
                case ReportTypeEnum.None:
                    TitleText = FindMessage(LocalizationEnum.SingularTextAllReports);
                    DefinitionText = FindMessage(LocalizationEnum.GlossaryDefinitionAllReports);
                    break;
                case ReportTypeEnum.OrderRelated:
                    TitleText = FindMessage(LocalizationEnum.SingularTextOrderReports);
                    DefinitionText = FindMessage(LocalizationEnum.GlossaryDefinitionOrderReports);
                    break;
                case ReportTypeEnum.WorkShopRelated:
                    TitleText = FindMessage(LocalizationEnum.SingularTextShiftReports);
                    DefinitionText = FindMessage(LocalizationEnum.GlossaryDefinitionShiftReports);
                    // Only the workshop-related type shows the send-mail action; it stays disabled
                    // until DoAction enables it after loading the invoice report.
                    VisibleActions = EnabledActions4ReportsWindowEnum.SendEMail;
                    break;
            }

            // Fills the report dictionary and builds the pad before the click handler is attached
            // below.
            UpdateReportsPad(reportType);

            if (ReportsPad != null)
            {
                ReportsPad.ButtonClicked += new EventHandler(ReportsPad_ButtonClicked);
            }
        }
        #endregion

        #region Dispose
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Closes and then disposes each document loaded during the window's life,
                // including ones replaced in Report by later loads.
                if (_openedReports.Count > 0)
                {
                    foreach (ReportDocument report in _openedReports)
                    {
                        report.Close();
                        report.Dispose();
                    }
                }

                if (_defaultIcon != null)
                {
                    _defaultIcon.Dispose();
                }

                if (_defaultImage != null)
                {
                    _defaultImage.Dispose();
                }

                if (ReportsPad != null)
                {
                    // Removing a newly created delegate works because delegate equality compares
                    // target and method, so it matches the one added in the constructor.
                    this.ReportsPad.ButtonClicked -= new EventHandler(ReportsPad_ButtonClicked);
                    this.ReportsPad.Dispose();
                    // Set to null so later code that checks ReportsPad for null does not use the
                    // disposed pad.
                    this.ReportsPad = null;
                }
            }

            // Called for both disposing and finalizer paths so the base window releases its own
            // resources.
            base.Dispose(disposing);
        }
        #endregion

        #region Event Handlers
        /// <summary>
        /// Only ActionButton senders are acted on; any other sender is ignored. The click is
        /// forwarded with the login, this window and the pad.
        /// </summary>
        void ReportsPad_ButtonClicked(object sender, EventArgs e)
        {
            if (sender is ActionButton)
            {
                ActionButton actionButton = (ActionButton)sender;
                HelperClass.DoActionGeneric(_currentContext.Login, this, ReportsPad, actionButton);
            }
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Returns whether the specified action is enabled
        /// </summary>
        private bool GetActionInfoEnabledValue(ActionInfoView actionInfo)
        {
            // Method-entry tracing is done only when call tracking is switched on; the action name
            // is logged, or an empty string for a null action.
            if (TraceHelper.UseMethodCallTracking)
            {
                TraceHelper.TraceMethodEntered(MethodBase.GetCurrentMethod(), actionInfo != null ? actionInfo.Action.ToString() : String.Empty);
            }
            try
            {
                // A null action, or any action while the whole pad is disabled, is reported as
                // disabled.
                if ((actionInfo == null) || (!ReportsPad.Enabled))
                {
                    return false;
                }

                switch (actionInfo.Action)
                {
                    case ActionPadActionEnum.DisplayReport:
                        // A display button is enabled only when its first reference id is
                        // non-empty and present in the report dictionary; DoAction relies on this
                        // because its dictionary lookup throws KeyNotFoundException for an unknown
                        // id.
                        return ((actionInfo.ReferenceIds != null) && (actionInfo.ReferenceIds.Length > 0) && (!String.IsNullOrEmpty(actionInfo.ReferenceIds[0])) && (_reportsDictionary.ContainsKey(actionInfo.ReferenceIds[0])));

                    case ActionPadActionEnum.NavigateInto:
                        // Navigation needs only a non-empty first reference id; it is not checked
                        // against the dictionary.
                        return ((actionInfo.ReferenceIds != null) && (actionInfo.ReferenceIds.Length > 0) && (!String.IsNullOrEmpty(actionInfo.ReferenceIds[0])));

                    case ActionPadActionEnum.Back:
                    case ActionPadActionEnum.CloseBrowser:
                        return true;

                    default:
                        // Every other action, including Update, is disabled here.
                        return false;
                }
            }
            finally
            {
                // Runs on every return path above, so each traced entry is paired with a traced
                // exit.
                if (TraceHelper.UseMethodCallTracking)
                {
                    TraceHelper.TraceMethodLeft(MethodBase.GetCurrentMethod(), actionInfo != null ? actionInfo.Action.ToString() : String.Empty);
                }
            }
        }

        /// <summary>
        /// Returns the control that playes the role of panel where other controls are added to in runtime
        /// </summary>
        private Control GetActionPadStartPanel()
        {
            // Returns the panel captured by the last UpdateReportsPad call, or null if the pad had
            // none.
            return _actionPadStartPanel;
        }

        private bool DoAction(ActionInfoView actionInfo, bool buttonUsesBlocked)
        {
            // A null action is not handled and returns false before the cursor is changed.
            if (actionInfo == null)
            {
                return false;
            }

            // Actions on this window
            if ((actionInfo.Action == ActionPadActionEnum.NavigateInto) ||
                (actionInfo.Action == ActionPadActionEnum.Back) ||
                (actionInfo.Action == ActionPadActionEnum.CloseBrowser) ||
                (actionInfo.Action == ActionPadActionEnum.Update))
            {
                // Pad navigation and update actions return false here and are not acted on by this
                // window; every other action returns true, even when nothing is done.
                return false;
            }

            // Cursor's management
            Cursor currentCursor = Cursor;
            // The wait cursor is set before the try block and the saved cursor is restored in the
            // finally block, so every return below puts the cursor back.
            Cursor = Cursors.WaitCursor;

            bool doAction = true;

            if (TraceHelper.UseMethodCallTracking)
            {
                TraceHelper.TraceMethodEntered(MethodBase.GetCurrentMethod(), string.Format("{0};usesBlocked={1}", actionInfo.Action, buttonUsesBlocked));
            }
            try
            {
                if ((actionInfo.Action != ActionPadActionEnum.DisplayReport) ||
                    (actionInfo.ReferenceIds == null) ||
                    (actionInfo.ReferenceIds.Length == 0))
                {
                    // Only a display action with at least one reference id goes on to load a
                    // report; other actions return true unchanged.
                    return doAction;
                }

                // The selected report
                _reportViewForAbortableTask = _reportsDictionary[actionInfo.ReferenceIds[0]];
                // A null dictionary entry clears the header and the shown report instead of
                // loading anything.
                if (_reportViewForAbortableTask == null)
                {
                    ControlHeader = String.Empty;
                    Report = null;
                    return doAction;
                }

                ControlHeader = _reportViewForAbortableTask.StringRepresentation;

                bool cancelledByUser = false;

                // Request the filters from the back-end service
                _attributesForAbortableTask = GetReportAttributes(_reportViewForAbortableTask, out cancelledByUser);
                if (cancelledByUser)
                {
                    ControlHeader = String.Empty;
                    Report = null;
                    return doAction;
                }

                // Cleared each time so an addressee chosen for an earlier invoice load is never
                // sent with a later report.
                _attributesForAdressee = null;
                // The invoice report id needs an addressee before loading; any other id skips this
                // window.
                if (actionInfo.ReferenceIds[0] == "DummyInvoiceReportId")
                {
                    string translatedRecipient = String.Empty;
                    InvoiceReportView invoiceReport = null;

                    // The addressee window is built with no invoice report and an empty recipient;
                    // its result is read once it closes.
                    InvoiceAddresseeWindowManager window = new InvoiceAddresseeWindowManager(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, invoiceReport, translatedRecipient, true);

                    // DialogResult is read right after this call, so the code relies on the call
                    // returning only once the window has closed.
                    this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(window, null));

                    // OK keeps the window's attributes for the report request; any other result
                    // counts as a user cancel.
                    if (window.DialogResult == DialogResult.OK)
                    {
                        _attributesForAdressee = window.Attributes;
                    }
                    else
                    {
                        cancelledByUser = true;
                    }

                    // Disposed right after reading Attributes, which are kept in the field for the
                    // report and e-mail requests.
                    window.Dispose();
                }

                if (cancelledByUser)
                {
                    ControlHeader = String.Empty;
                    Report = null;
                    return doAction;
                }

                // Request the report from the back-end service
                WaitingFormEventArgs args = new WaitingFormEventArgs(
                    new AbortableTask()
                    {
                        WaitingFormIcon = TitleIcon,
                        WaitingFormCaption = !String.IsNullOrEmpty(_reportViewForAbortableTask.StringRepresentation) ? _reportViewForAbortableTask.StringRepresentation : TitleText,
                        WaitingFormMessage = FindMessage(LocalizationEnum.AbortableTaskMessage)
                    }, AbortableTask_DoWork,
                        0, false);

                OnWaitingFormRequired(args);

                // If the user aborts the wait, any partly loaded report is hidden and the header
                // cleared.
                if (args.CancelledByUser == true)
                {
                    ControlHeader = String.Empty;
                    Report = null;
                    return doAction;
                }
                else
                {
                    if (Report != null)
                    {
                        // On success the header switches from the report name to the title stored
                        // in the loaded document.
                        ControlHeader = Report.SummaryInfo.ReportTitle;
                    }
                }

                // Enabled actions are recomputed on every load: send-mail is enabled only after
                // loading the invoice report, and loading any other report disables it again.
                EnabledActions4ReportsWindowEnum enabledActions = EnabledActions4ReportsWindowEnum.None;
                if (actionInfo.ReferenceIds[0] == "DummyInvoiceReportId")
                {
                    enabledActions = EnabledActions4ReportsWindowEnum.SendEMail;
                }
                EnabledActions = enabledActions;
                // Raised so bound controls refresh the action buttons after EnabledActions
                // changes.
                OnPropertyChanged(new PropertyChangedEventArgs("EnabledActions"));

                return doAction;
            }
            finally
            {
                Cursor = currentCursor;

                if (TraceHelper.UseMethodCallTracking)
                {
                    // actionInfo cannot be null here, because a null action returned before the
                    // try block.
                    TraceHelper.TraceMethodLeft(MethodBase.GetCurrentMethod(), actionInfo.Action.ToString());
                }
            }
        }

        private void AbortableTask_DoWork()
        {
            // Loads the document with the report, filters and addressee saved by DoAction; the
            // property change is raised so the viewer shows the new document.
            Report = ReportServiceManager.MyInstance.GetReportDocument(_currentContext.Login, _currentContext.Shift, _reportViewForAbortableTask, _attributesForAbortableTask, _attributesForAdressee);
            OnPropertyChanged(new PropertyChangedEventArgs("Report"));
            // Added only when not already in the list, so Dispose closes each document once even
            // if the service returns the same instance again.
            if ((Report != null) && (!_openedReports.Contains(Report)))
            {
                _openedReports.Add(Report);
            }
        }

        /// <summary>
        /// Builds a filter window from the report's attribute types, shows it and turns the entered
        /// values into AttributeView items. It returns null with cancelledByUser false when the
        /// service gives no attribute types; no window is shown then. It returns null with
        /// cancelledByUser true on Cancel, and null with false for any other non-OK result.
        /// </summary>
        private AttributeView[] GetReportAttributes(ReportView report, out bool cancelledByUser)
        {
            cancelledByUser = false;

            AttributeTypeView[] attributeTypeViews = ReportServiceManager.MyInstance.GetReportAttributeTypes(_currentContext.Login, _currentContext.Shift, report);
            if (attributeTypeViews == null)
            {
                return null;
            }

            // The window is disposed when the block ends, after its values have been copied into
            // the returned attributes.
            using (ReportFiltersWindowManager window = new ReportFiltersWindowManager())
            {
                // The "smart" filters collection
                StringAttributeTypeView firstTextBoxAttributeType = null;
                StringAttributeTypeView secondTextBoxAttributeType = null;
                StringAttributeTypeView thirdTextBoxAttributeType = null;
                ListAttributeTypeView firstOneToOneAttributeType = null;
                ListAttributeTypeView secondOneToOneAttributeType = null;
                ListAttributeTypeView thirdOneToOneAttributeType = null;
                TimePeriodAttributeTypeView firstPeriodAttributeType = null;
                TimePeriodAttributeTypeView secondPeriodAttributeType = null;

                // Attribute types fill fixed slots in the order they arrive: up to three string
                // types, three list types and two period types, and any further ones of a kind are
                // skipped. Example: String A, List B, String C, String D, String E gives text
                // boxes A, C and D and first list B; E is not shown and not returned. With an
                // empty array the loop adds nothing and the window is still shown.
                foreach (AttributeTypeView attributeType in attributeTypeViews)
                {
                    if ((attributeType is StringAttributeTypeView) && (firstTextBoxAttributeType == null))
                    {
                        firstTextBoxAttributeType = (StringAttributeTypeView)attributeType;
                        window.FirstTextBoxLabel = firstTextBoxAttributeType.StringRepresentation;
                        // A text box is prefilled only when the default is a string; any other
                        // default gives an empty box.
                        window.FirstTextBoxValue = (firstTextBoxAttributeType.DefaultValue is String) ? firstTextBoxAttributeType.DefaultValue.ToString() : String.Empty;
                        window.VisibleControls |= Controls4GenericWindowEnum.FirstTextBox;
                        window.EnabledControls |= Controls4GenericWindowEnum.FirstTextBox;
                    }
                    else if ((attributeType is StringAttributeTypeView) && (secondTextBoxAttributeType == null))
                    {
                        secondTextBoxAttributeType = (StringAttributeTypeView)attributeType;
                        window.SecondTextBoxLabel = secondTextBoxAttributeType.StringRepresentation;
                        window.SecondTextBoxValue = (secondTextBoxAttributeType.DefaultValue is String) ? secondTextBoxAttributeType.DefaultValue.ToString() : String.Empty;
                        window.VisibleControls |= Controls4GenericWindowEnum.SecondTextBox;
                        window.EnabledControls |= Controls4GenericWindowEnum.SecondTextBox;
                    }
                    else if ((attributeType is StringAttributeTypeView) && (thirdTextBoxAttributeType == null))
                    {
                        thirdTextBoxAttributeType = (StringAttributeTypeView)attributeType;
                        window.ThirdTextBoxLabel = thirdTextBoxAttributeType.StringRepresentation;
                        window.ThirdTextBoxValue = (thirdTextBoxAttributeType.DefaultValue is String) ? thirdTextBoxAttributeType.DefaultValue.ToString() : String.Empty;
                        window.VisibleControls |= Controls4GenericWindowEnum.ThirdTextBox;
                        window.EnabledControls |= Controls4GenericWindowEnum.ThirdTextBox;
                    }
                    else if ((attributeType is ListAttributeTypeView) && (firstOneToOneAttributeType == null))
                    {
                        firstOneToOneAttributeType = (ListAttributeTypeView)attributeType;
                        window.FirstOneToOneLabel = firstOneToOneAttributeType.StringRepresentation;
                        // Without a list of items the label and control are still shown, but no
                        // choices or selection are set.
                        if (firstOneToOneAttributeType.List != null)
                        {
                            OneToOneRelationStruct firstOneToOneSelectedObject = new OneToOneRelationStruct();
                            List<OneToOneRelationStruct> firstOneToOneListObjects = new List<OneToOneRelationStruct>(firstOneToOneAttributeType.List.Length);
                            foreach (ListItemView listItemView in firstOneToOneAttributeType.List)
                            {
                                OneToOneRelationStruct current = new OneToOneRelationStruct(listItemView, listItemView.StringRepresentation);
                                firstOneToOneListObjects.Add(current);
                                // The item that equals DefaultValue under == becomes the
                                // preselected entry; when none matches, the selection keeps its
                                // empty starting value.
                                if (firstOneToOneAttributeType.DefaultValue == listItemView)
                                {
                                    firstOneToOneSelectedObject = current;
                                }
                            }
                            window.FirstOneToOneObjects = firstOneToOneListObjects.ToArray();
                            // A selection is set only when a match replaced the empty starting
                            // value, which shows up as a non-null RelatedObject.
                            if (firstOneToOneSelectedObject.RelatedObject != null)
                            {
                                window.FirstOneToOneSelectedObject = firstOneToOneSelectedObject;
                            }
                        }
                        window.VisibleControls |= Controls4GenericWindowEnum.FirstOneToOne;
                        window.EnabledControls |= Controls4GenericWindowEnum.FirstOneToOne;
                    }
                    else if ((attributeType is ListAttributeTypeView) && (secondOneToOneAttributeType == null))
                    {
                        secondOneToOneAttributeType = (ListAttributeTypeView)attributeType;
                        window.SecondOneToOneLabel = secondOneToOneAttributeType.StringRepresentation;
                        if (secondOneToOneAttributeType.List != null)
                        {
                            OneToOneRelationStruct secondOneToOneSelectedObject = new OneToOneRelationStruct();
                            List<OneToOneRelationStruct> secondOneToOneListObjects = new List<OneToOneRelationStruct>(secondOneToOneAttributeType.List.Length);
                            foreach (ListItemView listItemView in secondOneToOneAttributeType.List)
                            {
                                OneToOneRelationStruct current = new OneToOneRelationStruct(listItemView, listItemView.StringRepresentation);
                                secondOneToOneListObjects.Add(current);
                                if (secondOneToOneAttributeType.DefaultValue == listItemView)
                                {
                                    secondOneToOneSelectedObject = current;
                                }
                            }
                            window.SecondOneToOneObjects = secondOneToOneListObjects.ToArray();
                            if (secondOneToOneSelectedObject.RelatedObject != null)
                            {
                                window.SecondOneToOneSelectedObject = secondOneToOneSelectedObject;
                            }
                        }
                        window.VisibleControls |= Controls4GenericWindowEnum.SecondOneToOne;
                        window.EnabledControls |= Controls4GenericWindowEnum.SecondOneToOne;
                    }
                    else if ((attributeType is ListAttributeTypeView) && (thirdOneToOneAttributeType == null))
                    {
                        thirdOneToOneAttributeType = (ListAttributeTypeView)attributeType;
                        window.ThirdOneToOneLabel = thirdOneToOneAttributeType.StringRepresentation;
                        if (thirdOneToOneAttributeType.List != null)
                        {
                            OneToOneRelationStruct thirdOneToOneSelectedObject = new OneToOneRelationStruct();
                            List<OneToOneRelationStruct> thirdOneToOneListObjects = new List<OneToOneRelationStruct>(thirdOneToOneAttributeType.List.Length);
                            foreach (ListItemView listItemView in thirdOneToOneAttributeType.List)
                            {
                                OneToOneRelationStruct current = new OneToOneRelationStruct(listItemView, listItemView.StringRepresentation);
                                thirdOneToOneListObjects.Add(current);
                                if (thirdOneToOneAttributeType.DefaultValue == listItemView)
                                {
                                    thirdOneToOneSelectedObject = current;
                                }
                            }
                            window.ThirdOneToOneObjects = thirdOneToOneListObjects.ToArray();
                            if (thirdOneToOneSelectedObject.RelatedObject != null)
                            {
                                window.ThirdOneToOneSelectedObject = thirdOneToOneSelectedObject;
                            }
                        }
                        window.VisibleControls |= Controls4GenericWindowEnum.ThirdOneToOne;
                        window.EnabledControls |= Controls4GenericWindowEnum.ThirdOneToOne;
                    }
                    else if ((attributeType is TimePeriodAttributeTypeView) && (firstPeriodAttributeType == null))
                    {
                        firstPeriodAttributeType = (TimePeriodAttributeTypeView)attributeType;
                        window.FirstPeriodLabel = firstPeriodAttributeType.StringRepresentation;
                        // The start picker is bounded by the LowerBound period and the end picker
                        // by the GreaterBound period. Each picker starts at the default period's
                        // date when the default is a TimePeriodView, else at the start of its
                        // bound.
                        window.FirstPeriodStartDatePickerMinDate = firstPeriodAttributeType.LowerBound.StartDate;
                        window.FirstPeriodStartDatePickerMaxDate = firstPeriodAttributeType.LowerBound.EndDate;
                        window.FirstPeriodStartDatePickerValue = firstPeriodAttributeType.DefaultValue is TimePeriodView ? ((TimePeriodView)firstPeriodAttributeType.DefaultValue).StartDate : firstPeriodAttributeType.LowerBound.StartDate;
                        window.FirstPeriodEndDatePickerMinDate = firstPeriodAttributeType.GreaterBound.StartDate;
                        window.FirstPeriodEndDatePickerMaxDate = firstPeriodAttributeType.GreaterBound.EndDate;
                        window.FirstPeriodEndDatePickerValue = firstPeriodAttributeType.DefaultValue is TimePeriodView ? ((TimePeriodView)firstPeriodAttributeType.DefaultValue).EndDate : firstPeriodAttributeType.GreaterBound.StartDate;
                        // Marks the period filter as in use only when the default narrows the full
                        // range; see IsPeriodFilterSpecified.
                        window.FirstPeriodIsSpecified = IsPeriodFilterSpecified(firstPeriodAttributeType);
                        window.VisibleControls |= Controls4GenericWindowEnum.FirstPeriod;
                        window.EnabledControls |= Controls4GenericWindowEnum.FirstPeriod;
                    }
                    else if ((attributeType is TimePeriodAttributeTypeView) && (secondPeriodAttributeType == null))
                    {
                        secondPeriodAttributeType = (TimePeriodAttributeTypeView)attributeType;
                        window.SecondPeriodLabel = secondPeriodAttributeType.StringRepresentation;
                        window.SecondPeriodStartDatePickerMinDate = secondPeriodAttributeType.LowerBound.StartDate;
                        window.SecondPeriodStartDatePickerMaxDate = secondPeriodAttributeType.LowerBound.EndDate;
                        window.SecondPeriodStartDatePickerValue = secondPeriodAttributeType.DefaultValue is TimePeriodView ? ((TimePeriodView)secondPeriodAttributeType.DefaultValue).StartDate : secondPeriodAttributeType.LowerBound.StartDate;
                        window.SecondPeriodEndDatePickerMinDate = secondPeriodAttributeType.GreaterBound.StartDate;
                        window.SecondPeriodEndDatePickerMaxDate = secondPeriodAttributeType.GreaterBound.EndDate;
                        window.SecondPeriodEndDatePickerValue = secondPeriodAttributeType.DefaultValue is TimePeriodView ? ((TimePeriodView)secondPeriodAttributeType.DefaultValue).EndDate : secondPeriodAttributeType.GreaterBound.StartDate;
                        window.SecondPeriodIsSpecified = IsPeriodFilterSpecified(secondPeriodAttributeType);
                        window.VisibleControls |= Controls4GenericWindowEnum.SecondPeriod;
                        window.EnabledControls |= Controls4GenericWindowEnum.SecondPeriod;
                    }
                }

                // Wait for the user's interaction
                this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(window, null));

                // Only Cancel counts as a user cancel; DoAction then stops without loading the
                // report.
                cancelledByUser = (window.DialogResult == DialogResult.Cancel);

                if (window.DialogResult == DialogResult.OK)
                {
                    // Creates the set of the filters to apply
                    List<AttributeView> attributes = new List<AttributeView>(8);
                    if (firstTextBoxAttributeType != null)
                    {
                        AttributeView attribute = new AttributeView();
                        attribute.AttributeTypeId = firstTextBoxAttributeType.Id;
                        attribute.Value = window.FirstTextBoxValue;
                        attributes.Add(attribute);
                    }
                    if (secondTextBoxAttributeType != null)
                    {
                        AttributeView attribute = new AttributeView();
                        attribute.AttributeTypeId = secondTextBoxAttributeType.Id;
                        attribute.Value = window.SecondTextBoxValue;
                        attributes.Add(attribute);
                    }
                    if (thirdTextBoxAttributeType != null)
                    {
                        AttributeView attribute = new AttributeView();
                        attribute.AttributeTypeId = thirdTextBoxAttributeType.Id;
                        attribute.Value = window.ThirdTextBoxValue;
                        attributes.Add(attribute);
                    }
                    if (firstOneToOneAttributeType != null)
                    {
                        AttributeView attribute = new AttributeView();
                        attribute.AttributeTypeId = firstOneToOneAttributeType.Id;
                        // A list selection that is not a ListItemView, including no selection, is
                        // sent as a null value.
                        attribute.Value = (window.FirstOneToOneSelectedObject.RelatedObject is ListItemView) ? (window.FirstOneToOneSelectedObject.RelatedObject as ListItemView) : null;
                        attributes.Add(attribute);
                    }
                    if (secondOneToOneAttributeType != null)
                    {
                        AttributeView attribute = new AttributeView();
                        attribute.AttributeTypeId = secondOneToOneAttributeType.Id;
                        attribute.Value = (window.SecondOneToOneSelectedObject.RelatedObject is ListItemView) ? (window.SecondOneToOneSelectedObject.RelatedObject as ListItemView) : null;
                        attributes.Add(attribute);
                    }
                    if (thirdOneToOneAttributeType != null)
                    {
                        AttributeView attribute = new AttributeView();
                        attribute.AttributeTypeId = thirdOneToOneAttributeType.Id;
                        attribute.Value = (window.ThirdOneToOneSelectedObject.RelatedObject is ListItemView) ? (window.ThirdOneToOneSelectedObject.RelatedObject as ListItemView) : null;
                        attributes.Add(attribute);
                    }
                    // A period is sent only when its "specified" flag is still set after the
                    // dialog; an unused period adds no attribute, while text boxes and lists
                    // always add one.
                    if (firstPeriodAttributeType != null && window.FirstPeriodIsSpecified)
                    {
                        AttributeView attribute = new AttributeView();
                        attribute.AttributeTypeId = firstPeriodAttributeType.Id;
                        attribute.Value = window.FirstPeriodIsSpecified ? new TimePeriodView(window.FirstPeriodStartDatePickerValue, window.FirstPeriodEndDatePickerValue) : null;
                        attributes.Add(attribute);
                    }
                    if (secondPeriodAttributeType != null && window.SecondPeriodIsSpecified)
                    {
                        AttributeView attribute = new AttributeView();
                        attribute.AttributeTypeId = secondPeriodAttributeType.Id;
                        attribute.Value = window.SecondPeriodIsSpecified ? new TimePeriodView(window.SecondPeriodStartDatePickerValue, window.SecondPeriodEndDatePickerValue) : null;
                        attributes.Add(attribute);
                    }

                    // Applies the filters
                    return attributes.ToArray();
                }
            }

            // No conditions
            return null;
        }

        /// <summary>
        /// True only when a default period exists and differs from the full range,
        /// LowerBound.StartDate to GreaterBound.EndDate. Example: a full range from day 1 to day 30
        /// with default day 1 to day 30 gives false; default day 5 to day 30 gives true.
        /// DefaultValue must be null or a TimePeriodView, or the cast throws InvalidCastException.
        /// </summary>
        private bool IsPeriodFilterSpecified(TimePeriodAttributeTypeView attributeType)
        {
            TimePeriodView defaultValue = (TimePeriodView)attributeType.DefaultValue;
            return ((defaultValue != null) && ((defaultValue.StartDate != attributeType.LowerBound.StartDate) ||
                                               (defaultValue.EndDate != attributeType.GreaterBound.EndDate)));
        }

        /// <summary>
        /// Updates the action pad
        /// </summary>
        private void UpdateReportsPad(ReportTypeEnum reportType)
        {
            if (ReportsPad == null)
            {
                // The pad is created once and reused on later updates.
                ReportsPad = new ActionPad();
            }

            // Creates the reports dictionary
            _reportsDictionary.Clear();
            ReportView[] reports = ReportServiceManager.MyInstance.GetReports(_currentContext.Login, _currentContext.Shift, reportType);
            if ((reports != null) && (reports.Length > 0))
            {
                foreach (ReportView reportView in reports)
                {
                    // Indexer assignment, so a duplicate id keeps the last report with that id
                    // instead of throwing.
                    _reportsDictionary[reportView.Id] = reportView;
                }
            }

            // Takes the current pad (or a new one when null)
            HelperClass.ComputesActionPad(
                (_currentContext != null && _currentContext.Login != null) ? _currentContext.Login.GetServicesLogin() : null,
                HelperClass.ActionPadTypeToComputeEnum.MediumSizeActionPad,
                reports,
                ActionPadActionEnum.DisplayReport,
                ReportsPad,
                false);

            // Gets the start panel
            _actionPadStartPanel = (ReportsPad != null) ? ReportsPad.CurrentPanel : null;

            // The action pad is ready: update the UI
            HelperClass.UpdateActionPadButtonsGeneric(_currentContext != null ? _currentContext.Login : null, this, ReportsPad);
            OnPropertyChanged(new PropertyChangedEventArgs("ReportsPad"));
        }
        #endregion

        #region Overridden methods
        public override void SendEMail()
        {
            // Without a loaded report there is nothing to attach, so the call does nothing.
            if (Report == null)
            {
                return;
            }

            // Gets the EMail configuration
            EMailConfigurationView emailConfigurationView = EMailServiceManager.MyInstance.GetEMailConfiguration();
            // A missing configuration, SMTP server or sender address shows a configuration warning
            // and stops before any window is opened.
            if (emailConfigurationView == null || String.IsNullOrWhiteSpace(emailConfigurationView.SMTPServerAddress) || String.IsNullOrWhiteSpace(emailConfigurationView.ShipperAddress))
            {
                StandardMessageBoxEventArgs args4MsgBoxOpeningCash = new StandardMessageBoxEventArgs(
                ReportsWindowManager.FindMessage(LocalizationEnum.ReceiptErrorEMailConfiguration),
                    ApplicationServiceManager.MyInstance.GetApplicationTitle(),
                    StandardMessageBoxButtons.OK,
                    StandardMessageBoxIcon.Warning,
                    string.Empty);
                PresentationLayerHelper.ShowStandardMessageBox(this, args4MsgBoxOpeningCash);

                return;
            }

            // The e-mail window is disposed when the block ends, after the user has closed it.
            using (EMailWindowManager window = new EMailWindowManager())
            {
                window.UseTouchScreenExtension = UseTouchScreenExtension;

                if (!String.IsNullOrEmpty(emailConfigurationView.SMTPServerAddress))
                {
                    window.EMail.SmtpClient.Host = emailConfigurationView.SMTPServerAddress;
                    // A port of zero means no port was configured, so the client is created with
                    // the server name only; otherwise the configured port is used as well.
                    if (emailConfigurationView.SMTPPortNumber == 0)
                    {
                        window.EMail.SmtpClient = new System.Net.Mail.SmtpClient(emailConfigurationView.SMTPServerAddress);
                    }
                    else
                    {
                        window.EMail.SmtpClient = new System.Net.Mail.SmtpClient(emailConfigurationView.SMTPServerAddress, emailConfigurationView.SMTPPortNumber);
                    }
                }

                // An empty login sends the current user's default network credentials; otherwise
                // the configured login and password are used.
                if (String.IsNullOrEmpty(emailConfigurationView.Login))
                {
                    window.EMail.SmtpClient.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
                }
                else
                {
                    window.EMail.SmtpClient.Credentials = new System.Net.NetworkCredential(emailConfigurationView.Login, emailConfigurationView.Password);
                }

                window.EMail.SmtpClient.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.Network;
                window.EMail.SmtpClient.EnableSsl = emailConfigurationView.UseSSLEncryption;

                window.EMail.AddressFromEnabled = String.IsNullOrEmpty(emailConfigurationView.ShipperAddress);
                // An address the mail API rejects with FormatException is not set; the sender
                // field is made editable so the user can type one.
                try
                {
                    window.EMail.AddressFrom = emailConfigurationView.ShipperAddress;
                }
                catch (FormatException)
                {
                    window.EMail.AddressFromEnabled = true;
                }

                // Requests the e-mail text for the report, filters and addressee used to load the
                // current document, so the mail matches what is on screen.
                EMailView emailContents = ReportServiceManager.MyInstance.GetReportEMail(_currentContext.Login, _currentContext.Shift, _reportViewForAbortableTask, _attributesForAbortableTask, _attributesForAdressee);

                window.EMail.AddressesToEnabled = true;
                // The service result may be null; a recipient is added only when it supplies a
                // non-empty address, and the recipient list stays editable either way.
                if (!String.IsNullOrEmpty(emailContents?.AddressTo))
                {
                    window.EMail.AddAddressTo(emailContents.AddressTo);
                }

                window.EMail.AddressesCCVisible = false;
                window.EMail.AddressesBCCVisible = false;

                if (!String.IsNullOrEmpty(emailContents?.Subject))
                {
                    window.EMail.Subject = emailContents.Subject;
                }
                else
                {
                    window.EMail.Subject = String.Empty;
                }

                // A null result gives an empty body; a missing subject gives an empty subject.
                window.EMail.Body = emailContents != null ? emailContents.Body : String.Empty;
                window.EMail.AttachmentsVisible = true;
                string attachmentName, tempFilePath;
                attachmentName = new Guid().ToString();
                // The first attachment name from the service, when one is given, replaces the
                // default name.
                if (emailContents?.Attachments != null && emailContents.Attachments.Length > 0)
                {
                    attachmentName = emailContents.Attachments[0];
                }
                // Ensures a .pdf extension: a name of "shift" becomes "shift.pdf", while
                // "shift.pdf" is kept as it is.
                if (!attachmentName.EndsWith(".pdf"))
                {
                    attachmentName += ".pdf";
                }
                // The path in the temp folder is passed through GetUniqueFilePath, and the PDF is
                // written to the path it returns and attached from there.
                tempFilePath = HelperClass.GetUniqueFilePath(System.IO.Path.Combine(System.IO.Path.GetTempPath(), attachmentName));
                Report.ExportToDisk(ExportFormatType.PortableDocFormat, tempFilePath);
                window.EMail.AddAttachment(tempFilePath);

                // Shows the e-mail window with the exported PDF attached; sending happens from
                // that window.
                this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(window, null));
            }
        }
        #endregion
    }
}
