using System;
using System.Drawing;
using System.Windows.Forms;
using Torvozo.Internationalization;
using TorvoZo.Windows.Forms;

#pragma warning disable 1591

namespace Torvozo.PresentationLayer
{
    /// <summary>
    /// Login form.
    /// </summary>
    public class FormLogin : SecondaryWindowForm
    {
        /// <summary>
        /// Localization keys are the class name, an underscore and the enum member name, e.g.
        /// "FormLogin_User". Renaming the class changes every key and loses the translations.
        /// </summary>
        private static string _localizationPrefix = typeof(FormLogin).Name + "_";

        private ILoginWindowManager _manager;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label labelUserPassword;
        private System.Windows.Forms.TextBox textBoxUserPassword;
        private System.Windows.Forms.TextBox textBoxUser;
        private System.Windows.Forms.Label labelUser;

        #region private LocalizedTextEnum
        /// <summary>
        /// Member names become part of the localization key, so each must match an entry in the
        /// localization store.
        /// </summary>
        private enum LocalizedTextEnum
        {
            User,
            Password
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
            // The tag must keep the ClassName_EnumName shape or the lookup finds nothing and falls
            // back to the default value.
            string luTag = _localizationPrefix + localizedText;//Don't modify this line.
            try
            {
                return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, luTag, (LocalizedCultureEnum?)null, defaultValue);
            }
            catch (ObjectDisposedException)
            {
                // A disposed localization instance yields the default value instead of an
                // exception. Here that default is empty unless a caller passes one.
                return defaultValue;
            }
        }//GetLocalizedText(LocalizedTextEnum,string)
        #endregion

        #region public FormLogin()
        /// <summary>
        /// Initiliazes a new instance of the <see cref="FormLogin"/> class.
        /// </summary>
        public FormLogin()
            : this(new LoginWindowManager())
        {
        }//FormLogin()
        #endregion

        #region public FormLogin(ILoginWindowManager manager)
        /// <summary>
        /// Initiliazes a new instance of the <see cref="FormLogin"/> class.
        /// </summary>
        /// <param name="manager"><see cref="LoginWindowManager"/> implementation.</param>
        public FormLogin(ILoginWindowManager manager)
        {
            InitializeComponent();
            // Translated labels are skipped in the designer, which keeps the static texts set in
            // InitializeComponent.
            if (!DesignMode)
            {
                // The translated word goes through the shared colon format with an empty second
                // argument.
                this.labelUser.Text = string.Format(LocalizedText.StringConcatenationColon, GetLocalizedText(LocalizedTextEnum.User), string.Empty);
                this.labelUserPassword.Text = string.Format(LocalizedText.StringConcatenationColon, GetLocalizedText(LocalizedTextEnum.Password), string.Empty);
            }
            // Assigned after InitializeComponent because the setter at once pushes every manager
            // value into the text boxes.
            Manager = manager;
        }//FormLogin(ILoginWindowManager)
        #endregion

        #region public ILoginWindowManager Manager
        /// <summary>
        /// Gets or sets the <see cref="ILoginWindowManager"/> implementation that provides the interface for the underlying functionality.
        /// </summary>
        public ILoginWindowManager Manager
        {
            get
            {
                return _manager;
            }
            set
            {
                // Unsubscribe from the previous manager first, so a replaced manager can no longer
                // change this form.
                if (Manager != null)
                {
                    Manager.PropertyChanged -= new System.ComponentModel.PropertyChangedEventHandler(Manager_PropertyChanged);
                }
                _manager = value;
                // The base form holds the same instance. The cast throws InvalidCastException for
                // a manager that does not also implement ISecondaryWindowManager. A null manager
                // passes through as null.
                base.Manager = (ISecondaryWindowManager)_manager;
                if (Manager != null)
                {
                    Manager.PropertyChanged += new System.ComponentModel.PropertyChangedEventHandler(Manager_PropertyChanged);
                    // "AllProperties" makes the handler apply every setting in one pass, so the
                    // controls reflect the new manager straight away.
                    Manager_PropertyChanged(Manager, new System.ComponentModel.PropertyChangedEventArgs("AllProperties"));
                }
            }
        }//Manager
        #endregion

        #region protected override void OnClosing(CancelEventArgs e)
        /// <include file='Include_DocumentationStrings.xml' path='DocumentationStrings/OnClosing(CancelEventArgs)'/>
        protected override void OnClosing(System.ComponentModel.CancelEventArgs e)
        {
            base.OnClosing(e);

            if (Manager != null)
            {
                // The manager gets the dialog result on every close attempt, Cancel included,
                // before any validation.
                Manager.DialogResult = this.DialogResult;
            }
            
            // Only an OK close is validated. Any other result closes without checking the login.
            if (Manager != null && DialogResult == System.Windows.Forms.DialogResult.OK)
            {
                Cursor oldCursor = this.Cursor;
                this.Cursor = Cursors.WaitCursor;
                // The wait cursor covers only the validity check and is put back after the switch.
                switch (Manager.IsLoginValid())
                {
                    case LoginValidityEnum.UserIsNotValid:
                        // Focus goes to the rejected field and the close is cancelled, so the
                        // dialog stays open for correction.
                        if (this.textBoxUser.CanSelect)
                        {
                            this.textBoxUser.Select();
                        }
                        if (this.textBoxUser.CanFocus)
                        {
                            this.textBoxUser.Focus();
                        }
                        e.Cancel = true;
                        break;
                    case LoginValidityEnum.UserPasswordIsNotValid:
                        if (this.textBoxUserPassword.CanSelect)
                        {
                            this.textBoxUserPassword.Select();
                        }
                        if (this.textBoxUserPassword.CanFocus)
                        {
                            this.textBoxUserPassword.Focus();
                        }
                        e.Cancel = true;
                        break;
                    // Any other result, LoginIsValid included, lets the form close.
                    default:
                        e.Cancel = false;
                        break;
                }
                this.Cursor = oldCursor;
            }

        }//OnClosing(CancelEventArgs)	
        #endregion

        #region protected override void OnShown(EventArgs e)
        /// <include file='Include_DocumentationStrings.xml' path='DocumentationStrings/OnShown(EventArgs)'/>
        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);

            // The user box is selected once the dialog is first shown, after the base handling.
            textBoxUser.Select();
        }//OnShown(EventArgs)	
		#endregion

        #region private void Manager_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        /// <summary>
        /// Handles the property changed event of an implementation of <see cref="ILoginWindowManager"/>.
        /// </summary>
        /// <param name="sender">The sender of this event.</param>
        /// <param name="e">The event data of the sender containing the property name of the object that has changed its value.</param>
        private void Manager_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            //Used to limit text length (0 means no limit)
            if (e.PropertyName == "UserMaxLength" || e.PropertyName == "AllProperties")
            {
                // A negative length leaves the current MaxLength of the box untouched; 0 lifts the limit.
                int tempMaxLength = Manager.UserMaxLength;
                if (tempMaxLength >= 0)
                {
                    this.textBoxUser.MaxLength = tempMaxLength;
                }
            }

            //Used to determine text case.
            if (e.PropertyName == "UserCharacterCasing" || e.PropertyName == "AllProperties")
            {
                this.textBoxUser.CharacterCasing = Manager.UserCharacterCasing;
            }

            //Used to set the user (or login) text.
            if (e.PropertyName == "User" || e.PropertyName == "AllProperties")
            {
                // Setting Text raises TextChanged, which writes the same text back to the manager.
                // The manager raises PropertyChanged only for a different value, so the round trip
                // stops there.
                textBoxUser.Text = Manager.User;
            }

            //Used to set the user password text.
            if (e.PropertyName == "UserPassword" || e.PropertyName == "AllProperties")
            {
                textBoxUserPassword.Text = Manager.UserPassword;
            }

            //Used to determine whether or not to enable the touch screen extension.
            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
            {
                if (Manager.UseTouchScreenExtension)
                {
                    // Both boxes get the pad keyboard layout.
                    TouchScreenExtension.Add(textBoxUser, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(textBoxUserPassword, PresentationLayerHelper.PadKeyboard);
                }
                else
                {
                    // Remove also runs on the first "AllProperties" pass, when nothing has been
                    // added yet.
                    TouchScreenExtension.Remove(textBoxUser);
                    TouchScreenExtension.Remove(textBoxUserPassword);
                }
            }
        }//Manager_PropertyChanged(object,PropertyChangedEventArgs)
		#endregion

        #region private void textBoxUser_TextChanged(object sender, EventArgs e)
        private void textBoxUser_TextChanged(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                // Every edit reaches the manager at once, so IsLoginValid always sees the current
                // text.
                Manager.User = textBoxUser.Text;
            }
        }//textBoxUser_TextChanged(object,EventArgs)
        #endregion

        #region private void textBoxUserPassword_TextChanged(object sender, EventArgs e)
        private void textBoxUserPassword_TextChanged(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                Manager.UserPassword = textBoxUserPassword.Text;
            }
        }//textBoxUserPassword_TextChanged
		#endregion

        #region protected override void Dispose(bool disposing)
	    /// <include file='Include_DocumentationStrings.xml' path='DocumentationStrings/Dispose(BoolArgs)'/>
        protected override void Dispose(bool disposing)
        {
            // Touch-screen hooks are removed before the designer components are disposed.
            if (disposing)
            {
                // Dispose managed resources
                TouchScreenExtension.Remove(textBoxUser);
                TouchScreenExtension.Remove(textBoxUserPassword);
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
            // Setting Manager to null after base disposal unsubscribes from the manager's
            // PropertyChanged, so the manager no longer holds this form.
            Manager = null;
        }//Dispose(bool disposing)
	    #endregion

	    #region private void InitializeComponent()
	    /// <summary>
        /// Required method for Designer support - do not modify the contents of this method with the code editor.
	    /// </summary>
        private void InitializeComponent()
        {
            this.labelUserPassword = new System.Windows.Forms.Label();
            this.textBoxUserPassword = new System.Windows.Forms.TextBox();
            this.textBoxUser = new System.Windows.Forms.TextBox();
            this.labelUser = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelUserControl.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelHeader
            // 
            this.panelHeader.Size = new System.Drawing.Size(592, 26);
            // 
            // panelMain
            // 
            this.panelMain.Size = new System.Drawing.Size(592, 301);
            // 
            // panelUserControl
            // 
            this.panelUserControl.Controls.Add(this.labelUserPassword);
            this.panelUserControl.Controls.Add(this.textBoxUserPassword);
            this.panelUserControl.Controls.Add(this.textBoxUser);
            this.panelUserControl.Controls.Add(this.labelUser);
            // 
            // labelUserPassword
            // 
            this.labelUserPassword.AutoSize = true;
            this.labelUserPassword.Location = new System.Drawing.Point(12, 35);
            this.labelUserPassword.Name = "labelUserPassword";
            this.labelUserPassword.Size = new System.Drawing.Size(82, 13);
            this.labelUserPassword.TabIndex = 2;
            this.labelUserPassword.Text = "User Password:";
            // 
            // textBoxUserPassword
            // 
            this.textBoxUserPassword.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxUserPassword.Location = new System.Drawing.Point(118, 32);
            this.textBoxUserPassword.Name = "textBoxUserPassword";
            this.textBoxUserPassword.Size = new System.Drawing.Size(459, 21);
            this.textBoxUserPassword.TabIndex = 3;
            this.textBoxUserPassword.UseSystemPasswordChar = true;
            this.textBoxUserPassword.TextChanged += new System.EventHandler(this.textBoxUserPassword_TextChanged);
            // 
            // textBoxUser
            // 
            this.textBoxUser.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxUser.Location = new System.Drawing.Point(118, 6);
            this.textBoxUser.Name = "textBoxUser";
            this.textBoxUser.Size = new System.Drawing.Size(459, 21);
            this.textBoxUser.TabIndex = 1;
            this.textBoxUser.TextChanged += new System.EventHandler(this.textBoxUser_TextChanged);
            // 
            // labelUser
            // 
            this.labelUser.AutoSize = true;
            this.labelUser.Location = new System.Drawing.Point(12, 9);
            this.labelUser.Name = "labelUser";
            this.labelUser.Size = new System.Drawing.Size(33, 13);
            this.labelUser.TabIndex = 0;
            this.labelUser.Text = "User:";
            // 
            // FormLogin
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(592, 366);
            this.Name = "FormLogin";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelUserControl.ResumeLayout(false);
            this.panelUserControl.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }//InitializeComponent()
        #endregion
    }//FormLogin
}//Torvozo.PresentationLayer
