/*
 * Adapts the login dialog for the configurator. User names are capped at five upper-case
 * characters. The typed name is resolved to a user through the login service, and the service's
 * validation result becomes a LoginValidityEnum. The company given at construction is used both to
 * translate the typed user id and to validate the login. The resolved user is cached until the
 * translated id changes.
 */
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;
using Torvozo.Services;

namespace Torvozo.ConfiguratorApplication
{
    internal class LoginWindowManager : Torvozo.PresentationLayer.LoginWindowManager
    {
        private CompanyView _company;

        private UserView _userView;

        public LoginWindowManager(CompanyView company) : base()
        {
            _company = company;
            this.TitleIcon = ApplicationServiceManager.MyInstance.GetApplicationIcon();
            this.TitleText = ApplicationServiceManager.MyInstance.GetApplicationTitle();
        }

        public override int UserMaxLength
        {
            get
            {
                return 5;
            }
        }

        public override System.Windows.Forms.CharacterCasing UserCharacterCasing
        {
            get
            {
                return CharacterCasing.Upper;
            }
        }

        public UserView UserView
        {
            get
            {
                // The typed name is translated for the company on every read. The user is fetched
                // again only when nothing is cached or the translated id differs from the cached
                // user's id.
                string id = LoginServiceManager.MyInstance.TranslateUserId(_company, this.User);
                if (_userView == null || _userView.Id != id)
                {
                    _userView = LoginServiceManager.MyInstance.GetUser(id);
                }

                return _userView;
            }
        }

        public override LoginValidityEnum IsLoginValid()
        {
            LoginValidationView loginValidationView = LoginServiceManager.MyInstance.ValidateLogin(_company, UserView, UserPassword);

            // A null validation result counts as valid. For any other value than Valid, the dialog
            // result is set to Cancel and the service message is shown before a result is
            // returned.
            if (loginValidationView != null && loginValidationView.Value != LoginValidationValueEnum.Valid)
            {
                //Reset the LoginResult
                DialogResult = DialogResult.Cancel;
                OnStandardMessageBoxRequired(new StandardMessageBoxEventArgs(loginValidationView.Message, Torvozo.Services.ApplicationServiceManager.MyInstance.GetApplicationTitle(), StandardMessageBoxButtons.OK, StandardMessageBoxIcon.Error));

                if (loginValidationView.Value == LoginValidationValueEnum.MustChangeUserPassword)
                {
                    return LoginValidityEnum.MustChangeUserPassword;
                }

                return LoginValidityEnum.UserIsNotValid;
            }

            return LoginValidityEnum.LoginIsValid;
        }
    }
}
