/*
 * Drives the cash desk login dialog. The constructor picks the title, icon and list of login modes
 * from the usage and from an optional auto-logon, then raises a "LoginMode" change so the
 * attribute types for that mode are loaded. Each later change of mode, sale profile, sale profile
 * password, user or user password is sent to LoginServiceManager as a login attribute. The
 * returned attribute types go through UpdateLoginAttributeTypes, which refills the fields and
 * recomputes which controls are shown and enabled. IsLoginValid builds a fresh LoginView from the
 * current values, validates it through the service, and either reports which part failed or stores
 * the result in ValidatedLogin, saving it as the auto-logon when the dialog edits that setting.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;

using LoginValidityEnum = Torvozo.CashDeskPresentationLayer.LoginValidityEnum;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;
using TorvoZo.Resources;
using LoginView = Torvozo.CashDeskServices.LoginView;
using LoginServiceManager = Torvozo.CashDeskServices.LoginServiceManager;
using LoginValidationValueEnum = Torvozo.CashDeskServices.LoginValidationValueEnum;
using LoginValidationView = Torvozo.CashDeskServices.LoginValidationView;
using AttributeValueRestrictionEnum = Torvozo.Services.AttributeValueRestrictionsEnum;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// Keeps two LoginView objects: _contextLogin fixes company and culture, and _autoLogon, which
    /// may be null, supplies preset values. When _autoLogon is set, every attribute change is
    /// written to it instead of the context.
    /// </summary>
    public class LoginWindowManager : Torvozo.CashDeskPresentationLayer.LoginWindowManager
    {
        /// <summary>
        /// Fixed domain passed to the localized text lookup together with a LocalizationEnum value
        /// cast to int.
        /// </summary>
        const int _cLocalizationDomain = 51;
        internal static string FindMessage(LocalizationEnum localizationNumber)
        { return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber); }
        /// <summary>
        /// The numeric values of these members are the keys FindMessage looks up, so renumbering a
        /// member changes which text is shown.
        /// </summary>
        internal enum LocalizationEnum
        {
            LoginModeSale = 0,
            LoginModeAdjustment = 1,
            LoginModeConsulting = 2,
            LoginModeSupervisor = 3,
            UsageSupervisorLogin = 4,
            UsageCreateEmptyClosedShiftLogin = 5,
            UsageUpdateAutoLogon = 6,
            ForbiddenUserId = 7,
            ContinueWithSaveQuestion = 8,
            UsageUnlockTitle = 9,
            UsageUnlockDefinition = 10,
        }

        /// <summary>
        /// Matched against AttributeTypeView.Id in UpdateLoginAttributeTypes; they are const so
        /// they can serve as switch case labels there.
        /// </summary>
        const string _cSaleProfileAttributeType = "SaleProfileAttributeType";
        const string _cSaleProfilePasswordAttributeType = "SaleProfilePasswordAttributeType";
        const string _cUserAttributeType = "UserAttributeType";
        const string _cUserPasswordAttributeType = "UserPasswordAttributeType";
        const string _cMessageRequiredAttributeType = "MessageRequiredAttributeType";

        /// <summary>
        /// Created in the constructor and released in Dispose; only the ones the chosen usage needs
        /// are loaded, and the others stay null.
        /// </summary>
        System.Drawing.Icon _defaultIcon;
        System.Drawing.Icon _autoLogonIcon;
        System.Drawing.Image _autoLogonImage;
        System.Drawing.Icon _applicationIcon;

        readonly LoginWindowManagerUsageEnum _usage;
        /// <summary>
        /// Last attribute types received from the service for each input field. IsLoginValid sends
        /// a field only when its type is non-null, and OnPropertyChanged reads their Id, so each
        /// must be filled before the matching property changes.
        /// </summary>
        AttributeTypeView _saleProfileAttributeType;
        AttributeTypeView _saleProfilePasswordAttributeType;
        AttributeTypeView _userAttributeType;
        AttributeTypeView _userPasswordAttributeType;

        /// <summary>
        /// After the constructor _contextLogin is never null, while _autoLogon may stay null for
        /// the whole lifetime.
        /// </summary>
        LoginView _contextLogin;
        LoginView _autoLogon;

        /// <summary>
        /// Filled from a StringAttributeTypeView for the user field and exposed through the
        /// UserMaxLength and UserCharacterCasing overrides; until such a type arrives they keep
        /// their defaults, 0 and Normal.
        /// </summary>
        int _userMaxLength;
        CharacterCasing _userCharacterCasing;

        /// <summary>
        /// Chooses title, icon, available modes and what happens after validation: UpdateAutoLogon
        /// saves the result and offers to continue after a failed check, and UnlockApplicationLogin
        /// fixes the mode and skips the same-user supervisor check.
        /// </summary>
        public enum LoginWindowManagerUsageEnum
        {
            NormalLogin,
            SupervisorLogin,
            CreateEmptyClosedShiftLogin,
            UpdateAutoLogon,
            UnlockApplicationLogin
        }
        /// <summary>
        /// application function signature
        /// </summary>
        /// <param name="contextLogin">login context</param>
        /// <param name="autoLogon">login settings</param>
        /// <param name="usage">invoking location</param>
        public LoginWindowManager(LoginView contextLogin, LoginView autoLogon, LoginWindowManagerUsageEnum usage)
        {
            // Always loaded, since several usages fall back to it and Dispose releases it.
            _defaultIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Login");

            _usage = usage;
            // A null touch-screen right counts as allowed, so the extension is off only when the
            // service returns a right whose Value is false.
            ValidationView touchScreen = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            UseTouchScreenExtension = touchScreen == null || touchScreen.Value;

            _autoLogon = autoLogon;
            // first initial context must take over the company and culture to be used at this login, to find the correct attribute types
            _contextLogin = contextLogin;

            // Only a missing context is built here; a supplied context is used as is, even if its
            // company or culture is empty.
            if (_contextLogin == null)
            {
                _contextLogin = new LoginView();
                if (_autoLogon != null)
                {
                    _contextLogin.CompanyId = _autoLogon.CompanyId;
                }
                else
                {
                    // Without an auto-logon the first company returned is taken; if the list is
                    // null, empty or starts with null, CompanyId stays unset.
                    CompanyView[] availableCompanies = LoginServiceManager.MyInstance.GetCompanies(_contextLogin);
                    if (availableCompanies != null && availableCompanies.Length > 0 && availableCompanies[0] != null)
                        _contextLogin.CompanyId = availableCompanies[0].Id;
                }
                if (_autoLogon != null)
                {
                    _contextLogin.CultureId = _autoLogon.CultureId;
                }
                else
                {
                    // Same rule as for the company; the company chosen just above is already in
                    // the context passed here.
                    CultureView[] cultures = LoginServiceManager.MyInstance.GetCultures(_contextLogin);
                    if (cultures != null && cultures.Length > 0 && cultures[0] != null)
                        _contextLogin.CultureId = cultures[0].Id;
                }
                // LoginMode is copied only from an auto-logon; otherwise the new context keeps the
                // default mode of LoginView.
                if (_autoLogon != null)
                {
                    _contextLogin.LoginMode = _autoLogon.LoginMode;
                }
            }

            // Usage values not listed here leave the base class title and icon unchanged.
            switch (_usage)
            {
                case LoginWindowManagerUsageEnum.NormalLogin:
                    TitleText = ApplicationServiceManager.MyInstance.GetApplicationTitle();
                    _applicationIcon = ApplicationServiceManager.MyInstance.GetApplicationIcon();
                    TitleIcon = _applicationIcon;
                    // Falls back to the default icon when the application provides none.
                    if (TitleIcon == null)
                        TitleIcon = _defaultIcon;
                    ControlHeader = HelperClass.FormatLocalConfigurationHeader();
                    break;
                case LoginWindowManagerUsageEnum.SupervisorLogin:
                    TitleText = FindMessage(LocalizationEnum.UsageSupervisorLogin);
                    TitleIcon = _defaultIcon;
                    break;
                case LoginWindowManagerUsageEnum.CreateEmptyClosedShiftLogin:
                    TitleText = FindMessage(LocalizationEnum.UsageCreateEmptyClosedShiftLogin);
                    TitleIcon = _defaultIcon;
                    break;
                case LoginWindowManagerUsageEnum.UpdateAutoLogon:
                    TitleText = FindMessage(LocalizationEnum.UsageUpdateAutoLogon);
                    // Both resources belong to this instance and are disposed in Dispose.
                    _autoLogonIcon = ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.Login-Configuration");
                    TitleIcon = _autoLogonIcon;
                    _autoLogonImage = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.Login-Configuration",32,32);
                    DefinitionImage = _autoLogonImage;
                    ControlHeader = HelperClass.FormatLocalConfigurationHeader();
                    break;
                case LoginWindowManagerUsageEnum.UnlockApplicationLogin:
                    TitleText = FindMessage(LocalizationEnum.UsageUnlockTitle);
                    TitleIcon = _defaultIcon;
                    DefinitionText = FindMessage(LocalizationEnum.UsageUnlockDefinition);
                    break;
            }
            // The mode list is built one of three ways: unlocking keeps only the current mode, a
            // supervisor auto-logon offers only Supervisor, and otherwise Sale is offered plus
            // Consulting and Adjustment where the login rights allow them.
            List<OneToOneRelationStruct> availableModes = new List<OneToOneRelationStruct>();
            OneToOneRelationStruct availableMode = new OneToOneRelationStruct();
            if (_usage == LoginWindowManagerUsageEnum.UnlockApplicationLogin)
            {
                OneToOneRelationStruct usageMode;
                // Uses the contextLogin parameter, not the field, so a context built in this
                // constructor counts as absent and gives Sale; any unlisted mode also gives Sale
                // through the default case.
                switch (contextLogin == null ? LoginModeEnum.Sale : contextLogin.LoginMode)
                {
                    default:
                        usageMode = new OneToOneRelationStruct(LoginModeEnum.Sale, FindMessage(LocalizationEnum.LoginModeSale));
                        break;
                    case LoginModeEnum.Adjustment:
                        usageMode = new OneToOneRelationStruct(LoginModeEnum.Adjustment, FindMessage(LocalizationEnum.LoginModeAdjustment));
                        break;
                    case LoginModeEnum.Consulting:
                        usageMode = new OneToOneRelationStruct(LoginModeEnum.Consulting, FindMessage(LocalizationEnum.LoginModeConsulting));
                        break;
                    case LoginModeEnum.Supervisor:
                        usageMode = new OneToOneRelationStruct(LoginModeEnum.Supervisor, FindMessage(LocalizationEnum.LoginModeSupervisor));
                        break;
                }
                availableModes.Add(usageMode);
                availableMode = usageMode;
            }
            else if (_autoLogon != null && _autoLogon.LoginMode == LoginModeEnum.Supervisor)
            {
                // With a single entry in the list, the mode combo ends up disabled below.
                OneToOneRelationStruct defaultMode =
                    new OneToOneRelationStruct(LoginModeEnum.Supervisor, FindMessage(LocalizationEnum.LoginModeSupervisor));
                availableModes.Add(defaultMode);
                availableMode = defaultMode;
            }
            else
            {
                OneToOneRelationStruct defaultMode =
                    new OneToOneRelationStruct(LoginModeEnum.Sale, FindMessage(LocalizationEnum.LoginModeSale));
                availableModes.Add(defaultMode);
                availableMode = defaultMode;
                // When editing the auto-logon only Sale is offered.
                if (_usage != LoginWindowManagerUsageEnum.UpdateAutoLogon)
                {
                    // A null right counts as granted. Example: null for Consulting and Value false
                    // for Adjustment gives the list Sale, Consulting.
                    ValidationView loginRight = LoginServiceManager.MyInstance.GetLoginRight(_contextLogin, LoginFunctionEnum.Consulting);
                    if (loginRight == null || loginRight.Value)
                    {
                        OneToOneRelationStruct consultingMode =
                            new OneToOneRelationStruct(LoginModeEnum.Consulting, FindMessage(LocalizationEnum.LoginModeConsulting));
                        availableModes.Add(consultingMode);
                        // Preselects the auto-logon mode when it is in the list; otherwise Sale
                        // stays selected.
                        if (_autoLogon != null && _autoLogon.LoginMode == LoginModeEnum.Consulting)
                            availableMode = consultingMode;
                    }
                    loginRight = LoginServiceManager.MyInstance.GetLoginRight(_contextLogin, LoginFunctionEnum.Adjustment);
                    if (loginRight == null || loginRight.Value)
                    {
                        OneToOneRelationStruct adjustmentMode =
                            new OneToOneRelationStruct(LoginModeEnum.Adjustment, FindMessage(LocalizationEnum.LoginModeAdjustment));
                        availableModes.Add(adjustmentMode);
                        if (_autoLogon != null && _autoLogon.LoginMode == LoginModeEnum.Adjustment)
                            availableMode = adjustmentMode;
                    }
                }
            }
            AvailableLoginModes = availableModes.ToArray();
            LoginMode = availableMode;

            HiddenControls = Controls4LoginWindowEnum.None;
            // The mode combo is disabled when a full auto-logon already supplies everything or
            // there is only one mode. Example: only Sale in the list gives Count 1, so the combo
            // is disabled.
            EnabledControls = IsItFullAutoLogon(_autoLogon) || availableModes.Count < 2 ?
                EnabledControls & ~Controls4LoginWindowEnum.ModeCombo : EnabledControls | Controls4LoginWindowEnum.ModeCombo;
            ValidationView temp = LoginServiceManager.MyInstance.GetLoginRight(_contextLogin, LoginFunctionEnum.Details);
            // Details need an explicitly granted right; unlike the Consulting and Adjustment
            // checks, a null right here means not allowed.
            AllowDetails = temp != null && temp.Value;
            // Runs the LoginMode branch of OnPropertyChanged, which fetches the attribute types
            // for the selected mode and fills the fields and control states.
            OnPropertyChanged(new PropertyChangedEventArgs("LoginMode"));
            // Cancel stays the result until IsLoginValid succeeds or the user agrees to save a
            // failed auto-logon.
            DialogResult = DialogResult.Cancel;
        }
        /// <summary>
        /// True only for a Sale-mode auto-logon that carries a sale profile id, a user id and a
        /// user password; the sale profile password is not required.
        /// </summary>
        private bool IsItFullAutoLogon(LoginView autoLogon)
        {
            return
                autoLogon != null &&
                autoLogon.LoginMode == LoginModeEnum.Sale &&
                !string.IsNullOrEmpty(autoLogon.SaleProfileId) &&
                !string.IsNullOrEmpty(autoLogon.UserId) &&
                !string.IsNullOrEmpty(autoLogon.UserPassword);
        }
        public override int UserMaxLength
        {
            get { return _userMaxLength; }
        }
        public override CharacterCasing UserCharacterCasing
        {
            get { return _userCharacterCasing; }
        }
        /// <summary>
        /// Set by IsLoginValid on success or on an accepted save; null before that.
        /// </summary>
        public LoginView ValidatedLogin { get; private set; }
        /// <summary>
        /// Each handled property pushes one value to the service as an attribute of the auto-logon,
        /// or of the context when there is none, and passes the returned attribute types to
        /// UpdateLoginAttributeTypes.
        /// </summary>
        protected override void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            base.OnPropertyChanged(e);
            if (e.PropertyName == "LoginMode")
            {
                LoginView login = _autoLogon != null ? _autoLogon : _contextLogin;
                // The mode is written into the login object before its attribute types are
                // requested, so picking a mode changes _autoLogon or _contextLogin itself. The
                // cast throws if RelatedObject is not a LoginModeEnum.
                login.LoginMode = (LoginModeEnum)LoginMode.RelatedObject;
                AttributeTypeView[] attributeTypes = LoginServiceManager.MyInstance.GetLoginAttributeTypes(login);
                UpdateLoginAttributeTypes(attributeTypes);
            }
            if (e.PropertyName == "SaleProfileId")
            {
                AttributeView attribute = new AttributeView();
                // Requires a previous UpdateLoginAttributeTypes call that contained the sale
                // profile type.
                attribute.AttributeTypeId = _saleProfileAttributeType.Id;
                attribute.Value = SaleProfileId;
                AttributeTypeView[] attributeTypes =
                    LoginServiceManager.MyInstance.SetLoginAttribute(_autoLogon != null ? _autoLogon : _contextLogin, attribute);
                UpdateLoginAttributeTypes(attributeTypes);
            }
            else if (e.PropertyName == "SaleProfilePassword")
            {
                AttributeView attribute = new AttributeView();
                attribute.AttributeTypeId = _saleProfilePasswordAttributeType.Id;
                attribute.Value = SaleProfilePassword;
                AttributeTypeView[] attributeTypes =
                    LoginServiceManager.MyInstance.SetLoginAttribute(_autoLogon != null ? _autoLogon : _contextLogin, attribute);
                UpdateLoginAttributeTypes(attributeTypes);
            }
            else if (e.PropertyName == "User")
            {
                AttributeView attribute = new AttributeView();
                attribute.AttributeTypeId = _userAttributeType.Id;
                attribute.Value = User;
                AttributeTypeView[] attributeTypes =
                    LoginServiceManager.MyInstance.SetLoginAttribute(_autoLogon != null ? _autoLogon : _contextLogin, attribute);
                UpdateLoginAttributeTypes(attributeTypes);
            }
            else if (e.PropertyName == "UserPassword")
            {
                AttributeView attribute = new AttributeView();
                attribute.AttributeTypeId = _userPasswordAttributeType.Id;
                attribute.Value = UserPassword;
                AttributeTypeView[] attributeTypes =
                    LoginServiceManager.MyInstance.SetLoginAttribute(_autoLogon != null ? _autoLogon : _contextLogin, attribute);
                UpdateLoginAttributeTypes(attributeTypes);
            }
        }
        /// <summary>
        /// Does nothing for a null or empty array. Otherwise the four input controls start hidden
        /// and disabled, and each one whose type appears in the array is shown again and enabled
        /// unless its type is Protected. A field whose type is missing from the array keeps its
        /// stored type and value but its control stays hidden.
        /// </summary>
        private void UpdateLoginAttributeTypes(AttributeTypeView[] attributeTypes)
        {
            if (attributeTypes == null || attributeTypes.Length == 0)
                return;
            Controls4LoginWindowEnum enabledControls = Controls4LoginWindowEnum.None;
            // enabledControls starts at None, so the disabling branch leaves it None and only the
            // enabling branch adds ModeCombo; the rule is the same as in the constructor.
            enabledControls = IsItFullAutoLogon(_autoLogon) || AvailableLoginModes == null || AvailableLoginModes.Length < 2 ?
                enabledControls & ~Controls4LoginWindowEnum.ModeCombo : enabledControls | Controls4LoginWindowEnum.ModeCombo;
            Controls4LoginWindowEnum hiddenControls = Controls4LoginWindowEnum.SaleProfileCombo | Controls4LoginWindowEnum.SaleProfilePassword | Controls4LoginWindowEnum.UserTextBox | Controls4LoginWindowEnum.UserPassword;
            foreach (AttributeTypeView attributeType in attributeTypes)
            {
                // Only the five known ids are handled; any other attribute type is ignored.
                switch (attributeType.Id)
                {
                    case _cSaleProfileAttributeType:
                        _saleProfileAttributeType = attributeType;
                        // Only a list type with at least one item fills the combo; any other type
                        // uses the plain default value below.
                        if (_saleProfileAttributeType is ListAttributeTypeView && ((ListAttributeTypeView)_saleProfileAttributeType).List != null && ((ListAttributeTypeView)_saleProfileAttributeType).List.Length > 0)
                        {
                            List<ListItem> availableSaleProfiles = new List<ListItem>();
                            string saleProfileId = null;
                            ListAttributeTypeView profileListAttribute = ((ListAttributeTypeView)_saleProfileAttributeType);
                            ListItemView[] profileListItems = profileListAttribute.List; // prevents the del extraction from the attribute !
                            foreach (ListItemView item in profileListItems)
                            {
                                ListItem converted = new ListItem(item.Id, item.StringRepresentation);
                                availableSaleProfiles.Add(converted);
                                // Matching ignores case through ToLowerInvariant, and the default
                                // may be a ListItemView or a plain string id. The auto-logon
                                // profile is used only when the type has no default. If several
                                // items match, the last one wins. Example: a default of "ab" with
                                // items "AB" and "Cd" selects the item "AB".
                                if (profileListAttribute.DefaultValue != null &&
                                    profileListAttribute.DefaultValue is ListItemView &&
                                    ((ListItemView)profileListAttribute.DefaultValue).Id.ToLowerInvariant() == item.Id.ToLowerInvariant())
                                    saleProfileId = converted.Id;
                                else if (profileListAttribute.DefaultValue != null &&
                                        profileListAttribute.DefaultValue is string &&
                                        profileListAttribute.DefaultValue.ToString().ToLowerInvariant() == item.Id.ToLowerInvariant())
                                    saleProfileId = converted.Id;
                                else if (profileListAttribute.DefaultValue == null && _autoLogon != null && !string.IsNullOrEmpty(_autoLogon.SaleProfileId) &&
                                    _autoLogon.SaleProfileId.ToLowerInvariant() == item.Id.ToLowerInvariant())
                                    saleProfileId = _autoLogon.SaleProfileId;
                            }

                            // With no default and no match, the first profile is preselected; a
                            // default that matches no item leaves saleProfileId null.
                            if (profileListAttribute.DefaultValue == null && string.IsNullOrEmpty(saleProfileId) && availableSaleProfiles.Count > 0)
                                saleProfileId = availableSaleProfiles[0].Id;
                            AvailableSaleProfiles = availableSaleProfiles.ToArray();
                            SaleProfileId = saleProfileId;
                        }
                        else
                        {
                            AvailableSaleProfiles = null;
                            // Without a usable list the default value, as text, becomes the id, or
                            // an empty string when there is no default.
                            if (_saleProfileAttributeType != null)
                                SaleProfileId = _saleProfileAttributeType.DefaultValue == null ? string.Empty : _saleProfileAttributeType.DefaultValue.ToString();
                            else if (_autoLogon != null && !string.IsNullOrEmpty(_autoLogon.SaleProfileId))
                                SaleProfileId = _autoLogon.SaleProfileId;
                            else
                                SaleProfileId = null;
                        }
                        hiddenControls = _saleProfileAttributeType == null ? hiddenControls | Controls4LoginWindowEnum.SaleProfileCombo : hiddenControls & ~Controls4LoginWindowEnum.SaleProfileCombo;
                        // A Protected type keeps its control visible but disabled.
                        enabledControls = _saleProfileAttributeType == null || _saleProfileAttributeType.AttributeValueRestrictions.HasFlag(AttributeValueRestrictionEnum.Protected) ?
                            enabledControls & ~Controls4LoginWindowEnum.SaleProfileCombo : enabledControls | Controls4LoginWindowEnum.SaleProfileCombo;
                        break;
                    case _cSaleProfilePasswordAttributeType:
                        _saleProfilePasswordAttributeType = attributeType;
                        // The type default wins when it is non-empty; otherwise the auto-logon
                        // sale profile password is used, and otherwise an empty string.
                        SaleProfilePassword = _saleProfilePasswordAttributeType == null || _saleProfilePasswordAttributeType.DefaultValue == null
                            || string.IsNullOrEmpty(_saleProfilePasswordAttributeType.DefaultValue.ToString()) ?
                            _autoLogon != null && !string.IsNullOrEmpty(_autoLogon.SaleProfilePassword) ? _autoLogon.SaleProfilePassword : string.Empty
                            : _saleProfilePasswordAttributeType.DefaultValue.ToString();
                        hiddenControls = _saleProfilePasswordAttributeType == null ? hiddenControls | Controls4LoginWindowEnum.SaleProfilePassword : hiddenControls & ~Controls4LoginWindowEnum.SaleProfilePassword;
                        enabledControls = _saleProfilePasswordAttributeType == null || _saleProfilePasswordAttributeType.AttributeValueRestrictions.HasFlag(AttributeValueRestrictionEnum.Protected) ?
                            enabledControls & ~Controls4LoginWindowEnum.SaleProfilePassword : enabledControls | Controls4LoginWindowEnum.SaleProfilePassword;
                        break;
                    case _cUserAttributeType:

                        _userAttributeType = attributeType;
                        // Only a string type sets length and casing; any other type keeps the
                        // earlier values.
                        if (_userAttributeType is StringAttributeTypeView)
                        {
                            StringAttributeTypeView userName = (StringAttributeTypeView)_userAttributeType;
                            _userMaxLength = userName.MaxLength;
                            _userCharacterCasing = CharacterCasing.Normal;
                            // Casing values other than Upper and Lower map to Normal.
                            switch (userName.CharacterCasing)
                            {
                                case CharacterCasingEnum.Upper:
                                    _userCharacterCasing = CharacterCasing.Upper;
                                    break;
                                case CharacterCasingEnum.Lower:
                                    _userCharacterCasing = CharacterCasing.Lower;
                                    break;
                            }
                        }
                        // A type default is used as is. An auto-logon user id is instead resolved
                        // through GetUser to that user's ShortName, so the field shows the short
                        // name, and an unknown id gives an empty field.
                        if (_userAttributeType != null && _userAttributeType.DefaultValue != null && !string.IsNullOrEmpty(_userAttributeType.DefaultValue.ToString()))
                            User = _userAttributeType.DefaultValue.ToString();
                        else if (_autoLogon != null && !string.IsNullOrEmpty(_autoLogon.UserId))
                        {
                            UserView user = LoginServiceManager.MyInstance.GetUser(_autoLogon, _autoLogon.UserId);
                            User = user == null ? string.Empty : user.ShortName;
                        }
                        else
                            User = string.Empty;
                        hiddenControls = _userAttributeType == null ? hiddenControls | Controls4LoginWindowEnum.UserTextBox : hiddenControls & ~Controls4LoginWindowEnum.UserTextBox;
                        enabledControls = _userAttributeType == null || _userAttributeType.AttributeValueRestrictions.HasFlag(AttributeValueRestrictionEnum.Protected) ?
                            enabledControls & ~Controls4LoginWindowEnum.UserTextBox : enabledControls | Controls4LoginWindowEnum.UserTextBox;
                        break;
                    case _cUserPasswordAttributeType:
                        _userPasswordAttributeType = attributeType;
                        // Same precedence as the sale profile password: the type default, then the
                        // auto-logon password, then empty.
                        string password = string.Empty;
                        if (_userPasswordAttributeType != null &&
                            _userPasswordAttributeType.DefaultValue != null && !string.IsNullOrEmpty(_userPasswordAttributeType.DefaultValue.ToString()))
                            password = _userPasswordAttributeType.DefaultValue.ToString();
                        else if (_autoLogon != null && !string.IsNullOrEmpty(_autoLogon.UserPassword))
                            password = _autoLogon.UserPassword;
                        UserPassword = password;
                        hiddenControls = _userPasswordAttributeType == null ? hiddenControls | Controls4LoginWindowEnum.UserPassword : hiddenControls & ~Controls4LoginWindowEnum.UserPassword;
                        enabledControls = _userPasswordAttributeType == null || _userPasswordAttributeType.AttributeValueRestrictions.HasFlag(AttributeValueRestrictionEnum.Protected) ?
                            enabledControls & ~Controls4LoginWindowEnum.UserPassword : enabledControls | Controls4LoginWindowEnum.UserPassword;
                        break;
                    case _cMessageRequiredAttributeType: // extra actions for specific login attributes!
                        // The default text becomes RequiredMessage and is written back as an
                        // attribute. The returned types are processed by a nested call, and this
                        // outer call then overwrites the control states with its own results when
                        // its loop ends.
                        RequiredMessage = string.Empty;
                        RequiredMessage = attributeType.DefaultValue == null ? string.Empty : attributeType.DefaultValue.ToString();
                        AttributeView attribute = new AttributeView();
                        attribute.AttributeTypeId = _cMessageRequiredAttributeType;
                        attribute.Value = RequiredMessage;
                        UpdateLoginAttributeTypes(LoginServiceManager.MyInstance.SetLoginAttribute(_autoLogon != null ? _autoLogon : _contextLogin, attribute));
                        break;
                }
            }
            // Control states are assigned once after the loop, so the whole array decides all
            // controls together.
            EnabledControls = enabledControls;
            HiddenControls = hiddenControls;
        }
        /// <summary>
        /// Disposes every icon and image this instance holds, including the one returned by
        /// GetApplicationIcon.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_defaultIcon != null)
                    _defaultIcon.Dispose();
                if (_autoLogonIcon != null)
                    _autoLogonIcon.Dispose();
                if (_autoLogonImage != null)
                    _autoLogonImage.Dispose();
                if (_applicationIcon != null)
                    _applicationIcon.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// used to verify (specific context ...) before it can be sent to the server to check ...
        /// only DialogResult is evaluated 
        /// NOT INTENDED TO BE THE ISLOGINVALID because must be distinguish between eg. sale validity and re-configuration! and login checks call
        /// the ValidateLogin method where needed
        /// </summary>
        public override LoginValidityEnum IsLoginValid()
        {
            // The previous cursor is saved so each exit path can restore it; the wait cursor stays
            // on during the service calls.
            Cursor cursorTemp = Cursor;
            Cursor = Cursors.WaitCursor;
            // options
            LoginView login =
                new LoginView(_autoLogon != null ? _autoLogon.Id : string.Empty,
                              _autoLogon != null ? _autoLogon.StringRepresentation : string.Empty);
            // Company and culture come from the auto-logon when present, else from the context.
            if (_autoLogon != null)
            {
                login.CompanyId = _autoLogon.CompanyId;
            }
            else
            {
                login.CompanyId = _contextLogin.CompanyId;
            }
            if (_autoLogon != null)
            {
                login.CultureId = _autoLogon.CultureId;
            }
            else
            {
                login.CultureId = _contextLogin.CultureId;
            }
            // Falls back to Sale when the selected mode object is not a LoginModeEnum.
            login.LoginMode = LoginMode.RelatedObject is LoginModeEnum ? (LoginModeEnum)LoginMode.RelatedObject : LoginModeEnum.Sale;
            // Only fields whose attribute type has been received are sent; the others stay unset
            // on the new login.
            if (_saleProfileAttributeType != null)
            {
                AttributeView attribute = new AttributeView();
                attribute.AttributeTypeId = _saleProfileAttributeType.Id;
                attribute.Value = SaleProfileId; // always extract .Id from relation (see generator + setter in primitive lib)
                LoginServiceManager.MyInstance.SetLoginAttribute(login, attribute);
            }
            if (_saleProfilePasswordAttributeType != null)
            {
                AttributeView attribute = new AttributeView();
                attribute.AttributeTypeId = _saleProfilePasswordAttributeType.Id;
                attribute.Value = SaleProfilePassword;
                LoginServiceManager.MyInstance.SetLoginAttribute(login, attribute);
            }
            if (_userAttributeType != null)
            {
                AttributeView attribute = new AttributeView();
                attribute.AttributeTypeId = _userAttributeType.Id;
                attribute.Value = User;
                LoginServiceManager.MyInstance.SetLoginAttribute(login, attribute);
            }
            if (_userPasswordAttributeType != null)
            {
                AttributeView attribute = new AttributeView();
                attribute.AttributeTypeId = _userPasswordAttributeType.Id;
                attribute.Value = UserPassword;
                LoginServiceManager.MyInstance.SetLoginAttribute(login, attribute);
            }
            // The returned LoginView carries the values set above as its own properties, such as
            // UserId, which the supervisor check and ValidateLogin then read.
            LoginView autoLogon = LoginServiceManager.MyInstance.UpdateLoginFromAttributes(login); // no big shake flow: no server side validation on extended attributes 
            LoginValidationView loginValidation = null;
            // A supervisor login may not use the user id of the current context, except when
            // unlocking. This local check gives InvalidUserId with the ForbiddenUserId text and
            // takes the place of the service validation. Example: context user "A" and a
            // supervisor login as "A" gives InvalidUserId.
            if(autoLogon != null && 
                autoLogon.LoginMode == LoginModeEnum.Supervisor &&
                _usage != LoginWindowManagerUsageEnum.UnlockApplicationLogin &&
                autoLogon.UserId == _contextLogin.UserId)
                loginValidation = new LoginValidationView(LoginValidationValueEnum.InvalidUserId, FindMessage(LocalizationEnum.ForbiddenUserId));
         
            if(loginValidation == null)
                loginValidation = LoginServiceManager.MyInstance.ValidateLogin(autoLogon);
            // A null validation result counts as success and falls through to the success path.
            if (loginValidation != null && loginValidation.Value != LoginValidationValueEnum.Ok)
            {
                DialogResult = DialogResult.Cancel;
                if (!string.IsNullOrEmpty(loginValidation.Message))
                {
                    StandardMessageBoxEventArgs message = Torvozo.Application.HelperClass.GetStandardMessageBoxEventArgs(loginValidation.Message, string.Empty);
                    // When editing the auto-logon, a failure becomes a Yes/No question about
                    // saving anyway; other usages show a plain warning with OK.
                    if (_usage == LoginWindowManagerUsageEnum.UpdateAutoLogon)
                    {
                        message.Parameters.Text += "\n" + FindMessage(LocalizationEnum.ContinueWithSaveQuestion);
                        message.Parameters.StandardMessageBoxIcon = TorvoZo.Windows.Forms.StandardMessageBoxIcon.Question;
                        message.Parameters.StandardMessageBoxButtons = StandardMessageBoxButtons.YesNo;
                    }
                    else
                    {
                        message.Parameters.StandardMessageBoxIcon = TorvoZo.Windows.Forms.StandardMessageBoxIcon.Warning;
                        message.Parameters.StandardMessageBoxButtons = TorvoZo.Windows.Forms.StandardMessageBoxButtons.OK;
                    }
                    // Shows the normal cursor while the message box is open, then restores the
                    // saved one.
                    Cursor = Cursors.Default;
                    PresentationLayerHelper.ShowStandardMessageBox(this, message);
                    Cursor = cursorTemp;
                    // Clears the value that failed so the refresh below does not show it again;
                    // this happens only when the result carries a message.
                    if (loginValidation.Value == LoginValidationValueEnum.InvalidSaleProfilePassword)
                        autoLogon.SaleProfilePassword = string.Empty;
                    else if (loginValidation.Value == LoginValidationValueEnum.InvalidUserId)
                        autoLogon.UserId = string.Empty;
                    else if (loginValidation.Value == LoginValidationValueEnum.InvalidUserPassword)
                        autoLogon.UserPassword = string.Empty;
                    // Yes turns the failed check into success for UpdateAutoLogon, so the method
                    // goes on to store and save the login.
                    if (_usage == LoginWindowManagerUsageEnum.UpdateAutoLogon && message.Result == StandardMessageBoxButtons.Yes)
                        DialogResult = DialogResult.OK;
                }
                // Refreshes the fields and control states from the attribute types of the checked
                // login, which now has the failed value cleared.
                AttributeTypeView[] attributeTypes = LoginServiceManager.MyInstance.GetLoginAttributeTypes(autoLogon);
                UpdateLoginAttributeTypes(attributeTypes);
                // Still Cancel means the failure was not overridden; it is mapped to a
                // LoginValidityEnum, and any other invalid value is reported as a user password
                // failure.
                if (DialogResult == DialogResult.Cancel)
                {
                    Cursor = cursorTemp;
                    switch (loginValidation.Value)
                    {
                        case LoginValidationValueEnum.InvalidLoginMode:
                            return LoginValidityEnum.LoginModeIsNotValid;
                        case LoginValidationValueEnum.InvalidSaleProfileId:
                            return LoginValidityEnum.SaleProfileIsNotValid;
                        case LoginValidationValueEnum.InvalidSaleProfilePassword:
                            return LoginValidityEnum.SaleProfilePasswordIsNotValid;
                        case LoginValidationValueEnum.InvalidUserId:
                            return LoginValidityEnum.UserIsNotValid;
                        default:
                            return LoginValidityEnum.UserPasswordIsNotValid;
                    }
                }
            }

            // Reached on success or on an accepted save; after a save the stored login is the one
            // with the failed value cleared.
            ValidatedLogin = autoLogon;
            if (_usage == LoginWindowManagerUsageEnum.UpdateAutoLogon)
            {
                // Only UpdateAutoLogon persists the login. The outcome of SetAutoLogon is shown
                // through the helper, and AllIsOK is returned whatever that outcome is.
                ValidationView settingResult = LoginServiceManager.MyInstance.SetAutoLogon(ValidatedLogin);
                Torvozo.Application.HelperClass.ShowValidationViewMessage(this, settingResult);
            }
            Cursor = cursorTemp;
            return LoginValidityEnum.AllIsOK;
        }
    }
}
