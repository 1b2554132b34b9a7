using System;
using System.ComponentModel;
using System.Windows.Forms;
using Torvozo.Internationalization;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    /// <summary>
    /// <see cref="SecondaryWindowManager"/> implementation to <see cref="FormLogin"/>.
    /// </summary>
    public class LoginWindowManager : SecondaryWindowManager, ILoginWindowManager
    {
        /// <summary>
        /// Keys take the form "LoginWindowManager_TitleText". Renaming the class or an enum member
        /// loses the translation.
        /// </summary>
        private static string _localizationPrefix = typeof(LoginWindowManager).Name + "_";

        #region private LocalizedTextEnum
        /// <summary>
        /// Member names form part of the localization key and must match the store.
        /// </summary>
        private enum LocalizedTextEnum
        {
            TitleText,
            DefinitionText
        }//LocalizedTextEnum
        #endregion

        #region private string GetLocalizedText(LocalizedTextEnum localizedText)
        /// <summary>
        /// Gets a translated text from a <see cref="LocalizedTextEnum"/> value.
        /// </summary>
        /// <param name="localizedText">Text identifier to get the translated text. The value must have this format: ClassName_LocalizedTextEnumName.
        /// If the value has not this format, the text will not be translated (is equal to function that returns a default value).</param>
        private static string GetLocalizedText(LocalizedTextEnum localizedText)
        {
            return GetLocalizedText(localizedText, string.Empty);
        }//GetLocalizedText(LocalizedTextEnum)
        #endregion

        #region private string GetLocalizedText(LocalizedTextEnum localizedText, string defaultValue)
        /// <summary>
        /// Gets a translated text from a <see cref="LocalizedTextEnum"/> value.
        /// </summary>
        /// <param name="localizedText">Text identifier to get the translated text. The value must have this format: ClassName_LocalizedTextEnumName.
        /// If the value has not this format, the text will not be translated (is equal to function that returns a default value).</param>
        /// <param name="defaultValue">A string value to return if any translation is obtained.</param>
        private static string GetLocalizedText(LocalizedTextEnum localizedText, string defaultValue)
        {
            // Keep the ClassName_EnumName shape or the translation is not found.
            string luTag = _localizationPrefix + localizedText;//Don't modify this line.
            try
            {
                return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, luTag, (LocalizedCultureEnum?)null, defaultValue);
            }
            catch (ObjectDisposedException)
            {
                // A disposed localization instance gives the default value rather than throwing.
                return defaultValue;
            }
        }//GetLocalizedText(LocalizedTextEnum,string)
        #endregion

        /// <summary>
        /// This manager owns the icon and image and disposes them in Dispose. Anything still
        /// drawing them must be gone first.
        /// </summary>
        private System.Drawing.Icon _defaultIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Login");
        private System.Drawing.Image _defaultImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Login", 32, 32);
        private string _user = string.Empty;
        private string _userPassword = string.Empty;

        #region public LoginWindowManager()
        /// <summary>
        /// Initializes a new instance of the <see cref="LoginWindowManager"/> class.
        /// </summary>
        public LoginWindowManager()
        {
            //define the window size
            this.Size = PresentationLayerHelper.cLoginWindowSmallSize;

            //define the icon used in the title bar
            TitleIcon = _defaultIcon;

            //define the window title
            TitleText = LoginWindowManager.GetLocalizedText(LoginWindowManager.LocalizedTextEnum.TitleText);

            //define the title place pictogram
            ControlHeader = string.Empty;

            //define the informational text
            DefinitionImage = _defaultImage;

            // Title and definition texts use an empty default, so a missing translation leaves
            // them empty.
            DefinitionText = LoginWindowManager.GetLocalizedText(LoginWindowManager.LocalizedTextEnum.DefinitionText);
        }
        #endregion

        #region public virtual int UserMaxLength
        /// <summary>
        /// Gets the maximum length of the user text (0 means no limit).
        /// </summary>
        public virtual int UserMaxLength
        {
            // Override to return a positive limit. FormLogin ignores 0 or less and keeps the box's
            // own limit.
            get
            {
                // Exceptions
                if (Disposed)
                {
                    throw new ObjectDisposedException(this.GetType().Name);
                }
                // Returns 0 if you don't want to limit the text length 
                return 0;
            }//get
        }//UserMaxLength
        #endregion

        #region public virtual System.Windows.Forms.CharacterCasing UserCharacterCasing
        /// <summary>
        /// Gets the character casing of the user text.
        /// </summary>
        public virtual System.Windows.Forms.CharacterCasing UserCharacterCasing
        {
            // Override to force upper or lower case. FormLogin applies the value straight to the
            // user box.
            get
            {
                // Exceptions
                if (Disposed)
                {
                    throw new ObjectDisposedException(this.GetType().Name);
                }
                return System.Windows.Forms.CharacterCasing.Normal;
            }//get
        }//UserCharacterCasing
        #endregion

        #region public virtual string User
        /// <summary>
        /// Gets or sets the user (or login) text.
        /// </summary>
        public virtual string User
        {
            get
            {
                // Exceptions
                if (Disposed)
                {
                    throw new ObjectDisposedException(this.GetType().Name);
                }
                return _user;
            }//get
            set
            {
                // Exceptions
                if (Disposed)
                {
                    throw new ObjectDisposedException(this.GetType().Name);
                }
                // Assigning the same text raises no PropertyChanged. This ends the
                // form-to-manager-to-form echo on every keystroke.
                if (User != value)
                {
                    _user = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("User"));
                }
            }//set
        }//User
        #endregion

        #region public virtual string UserPassword
        /// <summary>
        /// Gets or sets the user password text.
        /// </summary>
        public virtual string UserPassword
        {
            get
            {
                // Exceptions
                if (Disposed)
                {
                    throw new ObjectDisposedException(this.GetType().Name);
                }
                return _userPassword;
            }//get
            set
            {
                // Exceptions
                if (Disposed)
                {
                    throw new ObjectDisposedException(this.GetType().Name);
                }
                // Same rule as User: only a real change is announced to the form.
                if (UserPassword != value)
                {
                    _userPassword = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("UserPassword"));
                }
            }//set
        }//UserPassword
        #endregion

        #region public virtual LoginValidityEnum IsLoginValid()
        /// <summary>
        /// Checks whether the login data is valid.
        /// </summary>
        public virtual LoginValidityEnum IsLoginValid()
        {
            // Exceptions
            if (Disposed)
            {
                throw new ObjectDisposedException(this.GetType().Name);
            }
            // The base check accepts any user and password. A derived manager returns
            // UserIsNotValid or UserPasswordIsNotValid to keep FormLogin open with focus on that
            // field.
            return LoginValidityEnum.LoginIsValid;
        }//IsLoginValid
        #endregion

        #region protected override void Dispose(bool disposing)
        /// <include file='Include_DocumentationStrings.xml' path='DocumentationStrings/Dispose(BoolArgs)'/>
        protected override void Dispose(bool disposing)
        {
            // The icon and image are disposed only once, on the first managed disposal.
            if (!Disposed)
            {
                if (disposing)
                {
                    // Dispose here your managed resources
                    _defaultIcon.Dispose();
                    _defaultImage.Dispose();
                }
            }//if
            // The base is called even on a repeated Dispose, so it sees every call.
            base.Dispose(disposing);
        }//Dispose(bool)
        #endregion
    }//LoginWindowManager
}//Torvozo.PresentationLayer
