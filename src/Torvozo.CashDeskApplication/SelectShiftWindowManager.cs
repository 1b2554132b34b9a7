/*
 * Two window managers for shift handling at the cash desk. SelectShiftWindowManager lists the
 * closed shifts of an accounting date, lets the user change a shift's accounting date, cancel its
 * adjustments, or create an empty closed shift after a supervisor logs in. Its enabled controls
 * and buttons are recomputed from the login mode and the selected shift.
 * AttributeFilterWindowManager builds two linked lists from attribute types supplied by the shift
 * service. Each selection is sent back to the service, and the attribute types it returns rebuild
 * the lists. Both convert between the service's ShiftView or AttributeView objects and the
 * presentation types, and both free their icon and image in Dispose.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using TorvoZo.Resources;
using TorvoZo.Windows.Forms;
using TorvoZo.Windows.Forms.GridControls;

using Torvozo.Application;
using Torvozo.CashDeskPresentationLayer;
using TorvozoInternationalization = Torvozo.Internationalization;
using TorvozoPresentationLayer = Torvozo.PresentationLayer;
using Controls4GenericWindowEnum = Torvozo.PresentationLayer.Controls4GenericWindowEnum;
using Torvozo.CashDeskServices;
using Torvozo.Services;
using LoginView = Torvozo.CashDeskServices.LoginView;
using FilterView = Torvozo.CashDeskServices.FilterView;
using MessageBoxResultEnum = TorvoZo.Windows.Forms.StandardMessageBoxButtons;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// Connects the generic select-shift window to ShiftServiceManager, using the login passed to
    /// the constructor for every service call except creating an empty shift.
    /// </summary>
    public class SelectShiftWindowManager : CashDeskPresentationLayer.SelectShiftWindowManager
    {
        #region Localisation
        /// <summary>
        /// Domain number passed with each LocalizationEnum value to look up this window's texts.
        /// </summary>
        private const int _cLocalizationDomain = 42;

        private enum LocalizationEnum
        {
            ShiftToAdjust = 0,
            ShiftToConsult = 1,
            DefinitionText = 2,
            SelectionShift = 3,
            AdjustmentsCancelConfirmation = 4,
        }

        /// <summary>
        /// Looks up text by the localization file, domain 42 and the enum's integer value. Most
        /// callers keep the base default when the result is null or empty, but the fallback title
        /// is assigned as returned.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return TorvozoInternationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }
        #endregion

        #region icons and image

        /// <summary>
        /// Created in field initializers and released in Dispose.
        /// </summary>
        private Icon _defaultIcon = ApplicationServiceManager.MyInstance.GetApplicationIcon();
        private Image _defaultImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Shift-Select", 32, 32);

        #endregion

        /// <summary>
        /// May be null; the constructor and UpdateEnabledActions then skip all login-dependent
        /// setup.
        /// </summary>
        private LoginView _login;

        #region Constructor
        public SelectShiftWindowManager(LoginView login)
        {
            _login = login;
            // A null answer from the touch-screen right check counts as allowed, so the touch
            // extension is on unless the service explicitly returns false.
            ValidationView result = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            UseTouchScreenExtension = (result == null || result.Value);
            this.ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.SaveCancel;
            this.Size = TorvozoPresentationLayer.PresentationLayerHelper.cSecondaryWindowBigSize;

            // The application title takes precedence; the localized "selection shift" text is used
            // only when no title is set.
            string title = ApplicationServiceManager.MyInstance.GetApplicationTitle();
            if (!string.IsNullOrEmpty(title))
            {
                this.TitleText = title;
            }
            else
            {
                this.TitleText = FindMessage(LocalizationEnum.SelectionShift);
            }

            this.TitleIcon = _defaultIcon;

            // Clerks get the "shift to adjust" header; every other mode, and a null login, gets
            // "shift to consult".
            string controlHeader = FindMessage(login != null && login.LoginMode == LoginModeEnum.CashDeskClerk ? LocalizationEnum.ShiftToAdjust : LocalizationEnum.ShiftToConsult);
            if (!string.IsNullOrEmpty(controlHeader))
            {
                this.ControlHeader = controlHeader;
            }

            string definitionText = FindMessage(LocalizationEnum.DefinitionText);
            if (!string.IsNullOrEmpty(definitionText))
            {
                this.DefinitionText = definitionText;
            }

            this.DefinitionImage = _defaultImage;
            // The accounting dates are loaded once here and are not reloaded later in this class.
            AccountingDates = ShiftServiceManager.MyInstance.GetAccountingDates(_login);

            // Only clerk and manager logins go back after an action; other modes and a null login
            // keep false.
            GoBackAfterAction = false;
            if (_login != null)
            {
                if (_login.LoginMode == LoginModeEnum.CashDeskClerk || _login.LoginMode == LoginModeEnum.CashDeskManager)
                {
                    GoBackAfterAction = true;
                } 

                // Every login sees the accounting date; a clerk also gets open date, execution
                // date and adjustment cancel. A manager, for example, ends with AccountingDate
                // alone.
                AvailableControls = Controls4SelectShiftEnum.AccountingDate;
                if (_login.LoginMode == LoginModeEnum.CashDeskClerk)  // operator set also the execution date
                {
                    AvailableControls |= Controls4SelectShiftEnum.OpenDate | Controls4SelectShiftEnum.ExecutionDate | Controls4SelectShiftEnum.AdjustCancel;
                }
                // Available controls only bound what may appear; this call works out which of them
                // are enabled for the current selection.
                UpdateEnabledActions();
            }
            // Starts as Cancel, so the result stays Cancel unless it is changed later.
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        }
        #endregion

        /// <summary>
        /// Asks a supervisor to log in, creates a shift under that login, sets its accounting date
        /// and closes it at once. Returns null when the login is cancelled or either service step
        /// fails.
        /// </summary>
        public override Shift CreateEmptyClosedShift(DateTime AccountingDate)
        {
            // The previous cursor is saved so each early return can restore it.
            Cursor cursor = Cursor;
            Cursor = Cursors.WaitCursor;

            // verified login
            LoginView superviseurLogin = new LoginView();
            // The supervisor login template copies only company and culture from the current login
            // and serves as both login and suggestion.
            superviseurLogin.CompanyId = _login.CompanyId;
            superviseurLogin.CultureId = _login.CultureId;
            superviseurLogin.LoginMode = LoginModeEnum.Supervisor;
            LoginWindowManager window = new LoginWindowManager(
                superviseurLogin, // login
                superviseurLogin,  // suggestionLogin,
                LoginWindowManager.LoginWindowManagerUsageEnum.CreateEmptyClosedShiftLogin
            );

            // The default cursor is shown while the login window is open.
            Cursor = Cursors.Default;

            // DialogResult and ValidatedLogin are read straight after this call.
            OnSecondaryWindowRequired(new SecondaryWindowEventArgs(
                window,
                null));

            Cursor = Cursors.WaitCursor;

            // A cancelled dialog or a missing validated login ends here, before anything is
            // created.
            if (window.DialogResult != System.Windows.Forms.DialogResult.OK || window.ValidatedLogin == null)
            {
                Cursor = cursor;
                return null;
            }

            Cursor = Cursors.WaitCursor;

            // create shift
            ShiftView newshift = ShiftServiceManager.MyInstance.CreateShift(window.ValidatedLogin);

            // If CreateShift returns null, the date and close steps are skipped and
            // ShiftViewToShift turns the null into a null result.
            if (newshift != null)
            {
                // The accounting date is set before closing. A null validation counts as success,
                // and the message helper is called whatever the outcome.
                ValidationView validation = ShiftServiceManager.MyInstance.SetShiftAccountingDate(window.ValidatedLogin, newshift, AccountingDate);
                HelperClass.ShowValidationViewMessage(this, validation);
                if (validation != null && !validation.Value)
                {
                    Cursor = cursor;
                    return null;
                }

                // for an empty shift there is no reason to prevent its creation because of positive balances
                validation = ShiftServiceManager.MyInstance.CloseShift(window.ValidatedLogin, newshift, true);
                // A failed close returns null, even though the shift was already created and
                // dated.
                HelperClass.ShowValidationViewMessage(this, validation);
                if (validation != null && !validation.Value)
                {
                    Cursor = cursor;
                    return null;
                }
            }
            Cursor = Cursors.Default;

            // The returned Shift keeps a reference to the service's view as its last constructor
            // argument.
            return ShiftViewToShift(newshift);
        }

        /// <summary>
        /// Returns an empty list when the service gives null or no shifts, and drops any entry
        /// whose converted Identifier is null.
        /// </summary>
        public override BindingList<Shift> GetClosedShifts(DateTime AccountingDate)
        {
            BindingList<Shift> result = new BindingList<Shift>();
            ShiftView[] shiftViewArray = ShiftServiceManager.MyInstance.GetClosedShifts(_login, AccountingDate);
            if (shiftViewArray != null && shiftViewArray.Length > 0)
            {
                foreach (ShiftView shiftView in shiftViewArray)
                {
                    Shift shift = ShiftViewToShift(shiftView);
                    if (shift != null && shift.Identifier != null)
                    {
                        result.Add(shift);
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Works in a fixed order: the selected shift must be adjusted, its signature must verify,
        /// and the user must confirm before adjustments are removed. A null return means nothing
        /// was removed.
        /// </summary>
        public override Shift CancelAdjustments()
        {
            // Builds a new view from the Shift's fields, or null when nothing is selected.
            ShiftView shiftView = ShiftToShiftView(SelectedShift);
            if (shiftView == null || !shiftView.IsAdjusted)
            {
                return null;
            }

            // The signature is checked before the question, so the user is never asked about a
            // shift that fails verification. A null validation passes.
            ValidationView validation = ShiftServiceManager.MyInstance.VerifyShiftSignature(_login, shiftView);
            if (validation != null && !validation.Value)
            {
                HelperClass.ShowValidationViewMessage(this, validation);
                return null;
            }

            // Only a No answer stops here; any other result goes on to the removal.
            if (HelperClass.ShowQuestionMessageBox(this, FindMessage(LocalizationEnum.AdjustmentsCancelConfirmation), string.Empty) == MessageBoxResultEnum.No)
            {
                return null;
            }

            Cursor = Cursors.WaitCursor;

            validation = ShiftServiceManager.MyInstance.RemoveAdjustments(_login, shiftView);

            Cursor = Cursors.Default;

            // A null validation from the removal counts as success.
            if (validation != null && !validation.Value)
            {
                HelperClass.ShowValidationViewMessage(this, validation);
                return null;
            }

            // The result is built from the same view passed to RemoveAdjustments.
            return ShiftViewToShift(shiftView);
        }

        /// <summary>
        /// Returns true only when the dialog ends with OK, the picked date differs from the shift's
        /// date, and the service accepts it. The check reads shiftView.AccountingDate, so a
        /// selected shift is expected.
        /// </summary>
        public override bool UpdateAccountingDate()
        {
            ShiftView shiftView = ShiftToShiftView(SelectedShift);
            // The using block disposes the date dialog after it has been read.
            using (AccountingDateSelectionWindowManager window = new AccountingDateSelectionWindowManager(_login, shiftView, false))
            {
                OnSecondaryWindowRequired(new SecondaryWindowEventArgs(
                    window,
                    null));
                // If the user confirms the shift's current date, no service call is made and the
                // method returns false.
                if (window.DialogResult == System.Windows.Forms.DialogResult.OK && window.SelectedDateTime != shiftView.AccountingDate)
                {
                    Cursor = Cursors.WaitCursor;

                    ValidationView validation = ShiftServiceManager.MyInstance.SetShiftAccountingDate(_login, shiftView, window.SelectedDateTime);

                    Cursor = Cursors.Default;

                    if (validation != null && !validation.Value)
                    {
                        HelperClass.ShowValidationViewMessage(this, validation);
                        return false;
                    }

                    // The local Shift is updated only after the service accepts the date, so the
                    // list keeps the stored value on failure.
                    SelectedShift.AccountingDate = window.SelectedDateTime;
                    return true;
                }
            }
            return false;
        }

        public override void UpdateSelectedShiftAction()
        {
            // A selection change re-runs the same rules used at construction.
            UpdateEnabledActions();
        }

        /// <summary>
        /// Releases the icon and image that the field initializers created.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                _defaultIcon.Dispose();
                _defaultImage.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Subs, functions
        /// <summary>
        /// Null maps to null. Otherwise the service view itself is stored as the Shift's last
        /// argument.
        /// </summary>
        private Shift ShiftViewToShift(ShiftView shiftView)
        {
            Shift result = null;
            if (shiftView != null)
            {
                result = new Shift(
                    shiftView.Id,
                    shiftView.StringRepresentation,
                    shiftView.OpenDate,
                    shiftView.AccountingDate,
                    shiftView.IsAdjustable,
                    shiftView.IsAdjusted,
                    shiftView);
            }
            return result;
        }

        /// <summary>
        /// Builds a fresh view from six Shift fields only, so a ShiftView held by the Shift is not
        /// reused here.
        /// </summary>
        private ShiftView ShiftToShiftView(Shift shift)
        {
            ShiftView result = null;
            if (shift != null)
            {
                result = new ShiftView(
                    shift.Identifier,
                    shift.Name,
                    shift.OpenDate,
                    shift.AccountingDate,
                    shift.IsAdjustable,
                    shift.IsAdjusted);
            }
            return result;
        }

        /// <summary>
        /// Recomputes enabled controls and buttons from scratch each time. For example, a clerk
        /// with an adjustable, adjusted shift selected and the adjust right granted gets
        /// AccountingDate, OpenDate, ExecutionDate and AdjustCancel, plus Close and Select.
        /// </summary>
        private void UpdateEnabledActions()
        {
            if(_login != null)
            {
                // Managers get the accounting date only; every other mode also gets the open date.
                EnabledControls = Controls4SelectShiftEnum.AccountingDate;
                if (_login.LoginMode != LoginModeEnum.CashDeskManager)
                {
                    EnabledControls |= Controls4SelectShiftEnum.OpenDate;
                }

                // Close is always enabled, and this assignment resets the buttons before Select is
                // decided.
                EnabledValidationButtons = ValidationButtons4SelectShiftWindow.Close;
                // Select needs a selected shift, and clerks additionally need that shift to be
                // adjustable.
                bool isEnabledSelectButton = SelectedShift != null && (_login.LoginMode != LoginModeEnum.CashDeskClerk || 
                    (_login.LoginMode == LoginModeEnum.CashDeskClerk && SelectedShift.IsAdjustable));
                EnabledValidationButtons = isEnabledSelectButton ? (EnabledValidationButtons | ValidationButtons4SelectShiftWindow.Select)
                    : (EnabledValidationButtons & ~ValidationButtons4SelectShiftWindow.Select);
                // Both enabled sets are reported through explicit change notifications after they
                // are assigned.
                OnPropertyChanged(new PropertyChangedEventArgs("EnabledValidationButtons"));

                // The right is queried even with no selection, in which case a null view is
                // passed. A null answer counts as granted.
                ValidationView validation = ShiftServiceManager.MyInstance.GetShiftRight(_login, ShiftToShiftView(SelectedShift), ShiftFunctionEnum.AdjustClosedShift);
                bool isEnabledAdjustment = isEnabledSelectButton && _login.LoginMode == LoginModeEnum.CashDeskClerk && (validation == null || (validation != null && validation.Value));
                if (isEnabledAdjustment)
                {
                    EnabledControls |= Controls4SelectShiftEnum.ExecutionDate;
                }
                // Adjustment cancel also requires the selected shift to carry adjustments already.
                if (isEnabledAdjustment && SelectedShift.IsAdjusted)
                {
                    EnabledControls |= Controls4SelectShiftEnum.AdjustCancel;
                }
                OnPropertyChanged(new PropertyChangedEventArgs("EnabledControls"));
            }
        }
        #endregion
    }

    /// <summary>
    /// Edits the attribute part of a shift filter through two linked lists, sending each choice to
    /// ShiftServiceManager and rebuilding the lists from its reply.
    /// </summary>
    public class AttributeFilterWindowManager : PresentationLayer.GenericWindowManager
    {
        #region Localisation

        private enum LocalizationEnum
        {
            TitleText = 0,
            PluralText = 1,
            DefinitionText = 2,
            Attribute = 3,
            AttributeValue = 4
        }

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return TorvozoInternationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }
        #endregion

        /// <summary>
        /// Domain number for this window's texts, separate from the shift window's domain.
        /// </summary>
        private const int _cLocalizationDomain = 23;

        /// <summary>
        /// Used both as dictionary keys and as the AttributeTypeId of returned views, and matched
        /// against the Id of incoming attribute types.
        /// </summary>
        private const string _cAttributeId = "Attribute";
        private const string _cAttributeValueId = "AttributeValue";
        private Icon _defaultIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Filter");
        private Image _defaultImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Filter", 32, 32);
        /// <summary>
        /// Holds the latest attribute type received per id. It decides which list is visible and
        /// which values the Attributes getter returns.
        /// </summary>
        private Dictionary<string, AttributeTypeView> _attributeTypesDictionary = new Dictionary<string, AttributeTypeView>();
        /// <summary>
        /// These items back FirstOneToOneObjects; _attributeValues plays the same role for the
        /// second list.
        /// </summary>
        private List<OneToOneRelationStruct> _attributes = new List<OneToOneRelationStruct>();
        private List<OneToOneRelationStruct> _attributeValues = new List<OneToOneRelationStruct>();

        private Context _context;
        private FilterView _filter;

        /// <summary>
        /// Service defaults are filled in only on the first UpdateControls call, so later refreshes
        /// keep the user's choices.
        /// </summary>
        private bool _defaultValueUpdateIsNeeded = true;

        #region Constructor
        public AttributeFilterWindowManager(Context context, FilterView filter)
        {
            // Context supplies the login and shift for every service call, and the filter is
            // passed with them unchanged.
            _context = context;
            _filter = filter;

            // labels
            string titleText = FindMessage(LocalizationEnum.TitleText);
            if(!string.IsNullOrEmpty(titleText))
            {
                this.TitleText = titleText;
            }

            this.TitleIcon = _defaultIcon;

            string controlHeader = FindMessage(LocalizationEnum.PluralText);
            if(!string.IsNullOrEmpty(controlHeader))
            {
                this.ControlHeader = controlHeader;
            }

            string definitionText = FindMessage(LocalizationEnum.DefinitionText);
            if(!string.IsNullOrEmpty(definitionText))
            {
                this.DefinitionText = definitionText;
            }

            this.DefinitionImage = _defaultImage;

            // These two labels are assigned without the empty check used for the other texts.
            FirstOneToOneLabel = FindMessage(LocalizationEnum.Attribute);
            SecondOneToOneLabel = FindMessage(LocalizationEnum.AttributeValue);

            // controls
            ValidationView result = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            // A null right answer leaves the touch extension on.
            UseTouchScreenExtension = (result == null || result.Value);

            // update controls
            AttributeTypeView[] array = ShiftServiceManager.MyInstance.GetShiftFilterAttributeTypes(
                _context.Login,
                _context.Shift,
                _filter);
            // With a null or empty reply, UpdateControls is not called and the lists keep the base
            // window's state.
            if (array != null && array.Length > 0)
            {
                UpdateControls(array);
            }

            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        }
        #endregion

        #region Props & methods
        /// <summary>
        /// Builds up to two views from the current selections, one for each id received so far. The
        /// helper is given one array copy and the caller another, but both copies hold the same
        /// AttributeView objects.
        /// </summary>
        public AttributeView[] Attributes
        {
            get
            {
                List<AttributeView> array = new List<AttributeView>();

                // only on/2 type of attributes are allowed
                if (_attributeTypesDictionary.ContainsKey(_cAttributeId))
                {
                    // Takes the value from the first list's current selection.
                    AttributeView attributeView = new AttributeView();
                    attributeView.AttributeTypeId = _cAttributeId;
                    attributeView.Value = FirstOneToOneSelectedObject.RelatedObject;
                    array.Add(attributeView);
                }

                // only on/2 type of attributes are allowed
                if (_attributeTypesDictionary.ContainsKey(_cAttributeValueId))
                {
                    // Takes the value from the second list's current selection.
                    AttributeView attributeView = new AttributeView();
                    attributeView.AttributeTypeId = _cAttributeValueId;
                    attributeView.Value = SecondOneToOneSelectedObject.RelatedObject;
                    array.Add(attributeView);
                }

                HelperClass.SetDefaultValueOfAttribute(array.ToArray());

                return array.ToArray();
            }
        }

        // events
        protected override void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            // The base handler runs first. A change in either selection is then sent to the
            // service, which returns the attribute types that now apply, and these rebuild the
            // lists.
            base.OnPropertyChanged(e);

            if (e.PropertyName == "FirstOneToOneSelectedObject")
            {
                AttributeView attributeView = new AttributeView();
                attributeView.AttributeTypeId = _cAttributeId;
                attributeView.Value = FirstOneToOneSelectedObject.RelatedObject;

                // For example, choosing an attribute can return a new value list for the second
                // attribute type, which UpdateControls then loads.
                AttributeTypeView[] array = ShiftServiceManager.MyInstance.SetShiftFilterAttribute(
                    _context.Login,
                    _context.Shift,
                    _filter,
                    attributeView);
                // An empty or null reply leaves both lists as they are.
                if (array != null && array.Length > 0)
                {
                    UpdateControls(array);
                }
            }

            if (e.PropertyName == "SecondOneToOneSelectedObject")
            {
                AttributeView attributeView = new AttributeView();
                attributeView.AttributeTypeId = _cAttributeValueId;
                attributeView.Value = SecondOneToOneSelectedObject.RelatedObject;

                AttributeTypeView[] array = ShiftServiceManager.MyInstance.SetShiftFilterAttribute(
                    _context.Login,
                    _context.Shift,
                    _filter,
                    attributeView);
                if (array != null && array.Length > 0)
                {
                    UpdateControls(array);
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                _defaultIcon.Dispose();
                _defaultImage.Dispose();
            }
            base.Dispose(disposing);
        }
        

        #region subs, functions

        /// <summary>
        /// Handles only list attribute types whose id matches one of the two constants; other types
        /// are ignored and never stored.
        /// </summary>
        private void UpdateControls(AttributeTypeView[] array)
        {
            if (array != null)
            {
                // Runs once per window, before the first rebuild, to fill in the default values.
                if (_defaultValueUpdateIsNeeded)
                {
                    HelperClass.GetDefaultValueOfAttribute(array);
                    _defaultValueUpdateIsNeeded = false;
                }

                // Each matching type rebuilds its list, preselects its default if one is found,
                // and then replaces its dictionary entry.
                foreach (AttributeTypeView attributeType in array)
                {
                    // attribute
                    if (attributeType is ListAttributeTypeView && attributeType.Id == _cAttributeId)
                    {
                        _attributes.Clear();
                        OneToOneRelationStruct defaultSelectedListItem = new OneToOneRelationStruct();
                        // The bound objects are cleared before the rebuild and assigned a new
                        // array after it.
                        FirstOneToOneObjects = null;

                        ListAttributeTypeView listAttributeType = (ListAttributeTypeView)attributeType;
                        if (listAttributeType.List != null)
                        {
                            foreach (ListItemView listItem in listAttributeType.List)
                            {
                                OneToOneRelationStruct oneToOneStruct = new OneToOneRelationStruct(listItem, listItem.StringRepresentation);
                                _attributes.Add(oneToOneStruct);

                                // The first item equal to the default value by == is chosen; later
                                // matches are ignored.
                                if (defaultSelectedListItem.RelatedObject == null && attributeType.DefaultValue != null
                                    && oneToOneStruct.RelatedObject == attributeType.DefaultValue)
                                {
                                    defaultSelectedListItem = oneToOneStruct;
                                }
                            }
                            // The list is enabled unless values are restricted to its items. With
                            // a null list, the enabled state is left unchanged.
                            EnabledControls = listAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.LimitedToValues
                                ? (EnabledControls | Controls4GenericWindowEnum.FirstOneToOneList) : (EnabledControls & ~Controls4GenericWindowEnum.FirstOneToOneList);
                        }
                        FirstOneToOneObjects = _attributes.ToArray();
                        // A default selection is assigned only when one was found; otherwise the
                        // previous selection stays.
                        if (defaultSelectedListItem.RelatedObject != null)
                        {
                            FirstOneToOneSelectedObject = defaultSelectedListItem;
                        }

                        // replacement
                        _attributeTypesDictionary[attributeType.Id] = attributeType;
                    }

                    // attribute value
                    if (attributeType is ListAttributeTypeView && attributeType.Id == _cAttributeValueId)
                    {
                        // Same steps as the first list, applied to the value list and its own
                        // items.
                        _attributeValues.Clear();
                        OneToOneRelationStruct defaultSelectedListItem = new OneToOneRelationStruct();
                        SecondOneToOneObjects = null;

                        ListAttributeTypeView listAttributeType = (ListAttributeTypeView)attributeType;
                        if (listAttributeType.List != null)
                        {
                            foreach (ListItemView listItem in listAttributeType.List)
                            {
                                OneToOneRelationStruct oneToOneStruct = new OneToOneRelationStruct(listItem, listItem.StringRepresentation);
                                _attributeValues.Add(oneToOneStruct);

                                // The same first-match rule picks the default for the value list.
                                if (defaultSelectedListItem.RelatedObject == null && oneToOneStruct.RelatedObject == attributeType.DefaultValue
                                    && attributeType.DefaultValue != null)
                                {
                                    defaultSelectedListItem = oneToOneStruct;
                                }
                            }
                            // Enabling follows the same restriction rule as the first list.
                            EnabledControls = listAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.LimitedToValues
                                ? (EnabledControls | Controls4GenericWindowEnum.SecondOneToOneList) : (EnabledControls & ~Controls4GenericWindowEnum.SecondOneToOneList);
                        }
                        SecondOneToOneObjects = _attributeValues.ToArray();
                        if (defaultSelectedListItem.RelatedObject != null)
                        {
                            SecondOneToOneSelectedObject = defaultSelectedListItem;
                        }

                        // replacement
                        _attributeTypesDictionary[attributeType.Id] = attributeType;
                    }
                }

                // Visibility follows the dictionary. Since entries are only replaced and never
                // removed, a list stays visible once its type has been received.
                VisibleControls = _attributeTypesDictionary.ContainsKey(_cAttributeId)
                    ? (VisibleControls | Controls4GenericWindowEnum.FirstOneToOneList) : (VisibleControls & ~Controls4GenericWindowEnum.FirstOneToOneList);
                VisibleControls = _attributeTypesDictionary.ContainsKey(_cAttributeValueId)
                    ? (VisibleControls | Controls4GenericWindowEnum.SecondOneToOneList) : (VisibleControls & ~Controls4GenericWindowEnum.SecondOneToOneList);
            }
        }
        #endregion

        #endregion


    }
}
