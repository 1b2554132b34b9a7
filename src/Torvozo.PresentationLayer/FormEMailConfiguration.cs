using System;
using System.ComponentModel;
using System.Windows.Forms;

using Torvozo.Internationalization;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
  /// <summary>
  /// The FormEMailConfiguration window.
  /// </summary>
  public partial class FormEMailConfiguration : SecondaryWindowForm
  {
    #region Private

    // The window manager
    private IEMailConfigurationWindowManager _manager;

    #endregion

    #region Localization

    private enum LocalizedTextEnum
    {
      ShipperAddress,
      SMTPServerAddress,
      SMTPPortNumber,
      Login,
      Password,
      UseSSLEncryption,
      FeedbackEMailAddress,

      GroupBoxEMailServer,
      GroupBoxAddressee,
      LabelEncryption
    }

    // Prefix to localized text identifier.
    private static string _localizationPrefix = typeof(FormEMailConfiguration).Name + "_";

    /// <summary>
    /// Returns a localized text.
    /// </summary>
    /// <param name="localizedText">The text to return.</param>
    private static string GetLocalizedText(LocalizedTextEnum localizedText)
    {
      return GetLocalizedText(localizedText, string.Empty);
    }

    /// <summary>
    /// Returns a localized text.
    /// </summary>
    /// <param name="localizedText">The text to return.</param>
    /// <param name="defaultValue">The text to return if localized text is not found.</param>
    private static string GetLocalizedText(LocalizedTextEnum localizedText, string defaultValue)
    {
      string id = _localizationPrefix + localizedText.ToString();
      try
      {
        // A disposed text store yields the default text, which is empty unless a default is given,
        // instead of throwing during construction.
        return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, id, null, defaultValue);
      }
      catch(ObjectDisposedException)
      {
        return defaultValue;
      }
    }

    #endregion

    #region Constructors

    /// <summary>
    /// Creates a new FormEMailConfiguration with default values.
    /// </summary>
    public FormEMailConfiguration()
      : this(null)
    {
    }

    /// <summary>
    /// Creates a new FormEMailConfiguration bound to a window manager.
    /// </summary>
    /// <param name="manager">The window manager.</param>
    public FormEMailConfiguration(IEMailConfigurationWindowManager manager)
    {
      // Required for Windows Form Designer support.
      InitializeComponent();
      // Skipped in the designer so no text store lookup runs there.
      if (!DesignMode)
      {
       // LocalizedTexts.
        groupBoxServer.Text = GetLocalizedText(LocalizedTextEnum.GroupBoxEMailServer);
        labelShipper.Text = string.Format(LocalizedText.StringConcatenationColon, GetLocalizedText(LocalizedTextEnum.ShipperAddress), string.Empty);
        labelSMTPServer.Text = string.Format(LocalizedText.StringConcatenationColon, GetLocalizedText(LocalizedTextEnum.SMTPServerAddress), string.Empty);
        labelSMTPPortNumber.Text = string.Format(LocalizedText.StringConcatenationColon, GetLocalizedText(LocalizedTextEnum.SMTPPortNumber), string.Empty);
        labelLogin.Text = string.Format(LocalizedText.StringConcatenationColon, GetLocalizedText(LocalizedTextEnum.Login), string.Empty);
        labelPassword.Text = string.Format(LocalizedText.StringConcatenationColon, GetLocalizedText(LocalizedTextEnum.Password), string.Empty);
        labelEncryption.Text = string.Format(LocalizedText.StringConcatenationColon, GetLocalizedText(LocalizedTextEnum.LabelEncryption), string.Empty);
        checkBoxUseSSLEncryption.Text = GetLocalizedText(LocalizedTextEnum.UseSSLEncryption);
        groupBoxAddressee.Text = GetLocalizedText(LocalizedTextEnum.GroupBoxAddressee);
        labelFeedbackEMailAddress.Text = string.Format(LocalizedText.StringConcatenationColon, GetLocalizedText(LocalizedTextEnum.FeedbackEMailAddress), string.Empty);
      }
      Manager = manager;
    }
    #endregion

    #region IFormEMailConfiguration Members

    /// <summary>
    /// Sets or returns the window manager.
    /// </summary>
    public IEMailConfigurationWindowManager Manager
    {
      get { return _manager; }
      set
      {
        // If a manager exists...
        if (Manager != null)
        {
          // ...unregister from current manager events.
          Manager.CloseWindowRequired -= new EventHandler(Manager_CloseWindowRequired);
          // Handlers are detached from the old manager first so a replaced manager no longer
          // drives this window.
          Manager.PropertyChanged -= new PropertyChangedEventHandler(Manager_PropertyChanged);
        }

        _manager = value;
        base.Manager = _manager;

        // If a manager exists...
        if (Manager != null)
        {
          // ...register to current manager events.
          Manager.CloseWindowRequired += new EventHandler(Manager_CloseWindowRequired);
          Manager.PropertyChanged += new PropertyChangedEventHandler(Manager_PropertyChanged);

          // Update window on internal state change.
          Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
        }
      }
    }

    #endregion

    #region Private

    /// <summary>
    /// Overrides Form.OnClosing to check configuration before closing the form.
    /// </summary>
    /// <param name="e">Event data.</param>
    protected override void OnClosing(CancelEventArgs e)
    {
      // The base handler runs first, so a cancel it sets is honoured before validation runs.
      base.OnClosing(e);
      // Set the dialog result in the window manager.
      if (Manager != null)
      {
        // Copied before validation so the manager sees the button used even when the close is then
        // cancelled.
        Manager.DialogResult = DialogResult;
      }

      // If closing was not cancelled, manager exists and user confirmed.
      if ((!e.Cancel) &&
          (Manager != null) &&
          (Manager.DialogResult == DialogResult.OK))
      {
        // Store cursor.
        Cursor oldCursor = Cursor;
        // Change cursor to WaitCursor.
        Cursor = Cursors.WaitCursor;
        EMailConfigurationValidityEnum validity = Manager.IsEMailConfigurationValid();
        switch (validity)
        {
          case EMailConfigurationValidityEnum.ShipperAddressIsNotValid:
            // Select and Focus are both guarded because a hidden or disabled field would refuse
            // them.
            if (textBoxShipper.CanSelect)
            {
              textBoxShipper.Select();
            }
            if (textBoxShipper.CanFocus)
            {
              textBoxShipper.Focus();
            }
            break;

          case EMailConfigurationValidityEnum.SMTPServerAddressIsNotValid:
            if (textBoxSMTPServer.CanSelect)
            {
              textBoxSMTPServer.Select();
            }
            if (textBoxSMTPServer.CanFocus)
            {
              textBoxSMTPServer.Focus();
            }
            break;

          case EMailConfigurationValidityEnum.SMTPPortNumberIsNotValid:
            if (maskedTextBoxSMTPPortNumber.CanSelect)
            {
              maskedTextBoxSMTPPortNumber.Select();
            }
            if (maskedTextBoxSMTPPortNumber.CanFocus)
            {
              maskedTextBoxSMTPPortNumber.Focus();
            }
            break;

          case EMailConfigurationValidityEnum.LoginIsNotValid:
            if (textBoxLogin.CanSelect)
            {
              textBoxLogin.Select();
            }
            if (textBoxLogin.CanFocus)
            {
              textBoxLogin.Focus();
            }
            break;

          case EMailConfigurationValidityEnum.PasswordIsNotValid:
            if (textBoxPassword.CanSelect)
            {
              textBoxPassword.Select();
            }
            if (textBoxPassword.CanFocus)
            {
              textBoxPassword.Focus();
            }
            break;

          case EMailConfigurationValidityEnum.FeedbackEMailAddressIsNotValid:
            if (textBoxFeedbackEMailAddress.CanSelect)
            {
              textBoxFeedbackEMailAddress.Select();
            }
            if (textBoxFeedbackEMailAddress.CanFocus)
            {
              textBoxFeedbackEMailAddress.Focus();
            }
            // This assignment is overwritten just below; the line after the switch decides Cancel
            // for every case.
            e.Cancel = true;
            break;

        }
        // Cancel is recomputed from the validity alone, so any result other than valid keeps the
        // window open, not just the feedback address case.
        e.Cancel = (validity != EMailConfigurationValidityEnum.EMailConfigurationIsValid);
        // Restore cursor.
        Cursor = oldCursor;
      }
    }

    // On manager PropertyChanged to update control values, display texts or status.
    private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
    {
      if ((e.PropertyName == "ShipperAddress") || (e.PropertyName == "AllProperties"))
      {
        // Setting Text raises TextChanged, which writes the value back; the equality check in the
        // manager stops the loop.
        textBoxShipper.Text = Manager.ShipperAddress;
      }
      if ((e.PropertyName == "SMTPServerAddress") || (e.PropertyName == "AllProperties"))
      {
        textBoxSMTPServer.Text = Manager.SMTPServerAddress;
      }
      if ((e.PropertyName == "SMTPPortNumber") || (e.PropertyName == "AllProperties"))
      {
        // Port 0 is shown as "0", not as an empty box.
        maskedTextBoxSMTPPortNumber.Text = Manager.SMTPPortNumber.ToString();
      }
      if ((e.PropertyName == "Login") || (e.PropertyName == "AllProperties"))
      {
        textBoxLogin.Text = Manager.Login;
      }
      if ((e.PropertyName == "Password") || (e.PropertyName == "AllProperties"))
      {
        textBoxPassword.Text = Manager.Password;
      }
      if ((e.PropertyName == "UseSSLEncryption") || (e.PropertyName == "AllProperties"))
      {
        checkBoxUseSSLEncryption.Checked = Manager.UseSSLEncryption;
      }
      if ((e.PropertyName == "FeedbackEMailAddress") || (e.PropertyName == "AllProperties"))
      {
        textBoxFeedbackEMailAddress.Text = Manager.FeedbackEMailAddress;
      }
      // The keypads are added or removed on every change of this flag and also on "AllProperties".
      if ((e.PropertyName == "UseTouchScreenExtension") || (e.PropertyName == "AllProperties"))
      {
        // If the integrator uses the touch display.
        if (Manager.UseTouchScreenExtension)
        {
          // Display dedicated small keypads instead of classic keyboard.
          TouchScreenExtension.Add(textBoxShipper, PresentationLayerHelper.PadKeyboard);
          TouchScreenExtension.Add(textBoxSMTPServer, PresentationLayerHelper.PadKeyboard);
          TouchScreenExtension.Add(maskedTextBoxSMTPPortNumber, PresentationLayerHelper.NumericPadKeyboard);
          TouchScreenExtension.Add(textBoxLogin, PresentationLayerHelper.PadKeyboard);
          TouchScreenExtension.Add(textBoxPassword, PresentationLayerHelper.PadKeyboard);
          TouchScreenExtension.Add(textBoxFeedbackEMailAddress, PresentationLayerHelper.PadKeyboard);
        }
        else
        {
          // Display classic keyboard.
          TouchScreenExtension.Remove(textBoxShipper);
          TouchScreenExtension.Remove(textBoxSMTPServer);
          TouchScreenExtension.Remove(maskedTextBoxSMTPPortNumber);
          TouchScreenExtension.Remove(textBoxLogin);
          TouchScreenExtension.Remove(textBoxPassword);
          TouchScreenExtension.Remove(textBoxFeedbackEMailAddress);
        }
      }
    }

    // On manager close window required to close window.
    private void Manager_CloseWindowRequired(object sender, EventArgs e)
    {
      Close();
    }

    // On shipper changed to update manager.
    private void textBoxShipper_TextChanged(object sender, EventArgs e)
    {
      // Unlike the feedback handler this has no null check, so editing this box with no manager
      // bound throws.
      Manager.ShipperAddress = textBoxShipper.Text;
    }

    // On SMTP address changed to update manager.
    private void textBoxSMTPServer_TextChanged(object sender, EventArgs e)
    {
      Manager.SMTPServerAddress = textBoxSMTPServer.Text;
    }

    // On SMTP TCP port changed to update manager.
    private void maskedTextBoxSMTPPortNumber_TextChanged(object sender, EventArgs e)
    {
      if (!string.IsNullOrEmpty(maskedTextBoxSMTPPortNumber.Text.Replace(" ", string.Empty)))
      {
        // The mask pads unused positions with spaces as prompt characters, so "25   " becomes "25"
        // before parsing; five digits at most, so 99999 still fits an int.
        Manager.SMTPPortNumber = int.Parse(maskedTextBoxSMTPPortNumber.Text.Replace(" ", string.Empty));
      }
      else
      {
        // An empty box stores port 0 rather than failing to parse.
        Manager.SMTPPortNumber = 0;
      }
    }

    // On SMTP server login changed to update manager.
    private void textBoxLogin_TextChanged(object sender, EventArgs e)
    {
      Manager.Login = textBoxLogin.Text;
    }

    // On SMTP server password changed to update manager.
    private void textBoxPassword_TextChanged(object sender, EventArgs e)
    {
      Manager.Password = textBoxPassword.Text;
    }

    // On SSL encryption choice changed to update manager.
    private void checkBoxUseSSLEncryption_CheckedChanged(object sender, EventArgs e)
    {
      Manager.UseSSLEncryption = checkBoxUseSSLEncryption.Checked;
    }

    // On FeedBack e-mail address changed to update manager.
    private void textBoxFeedbackEMailAddress_TextChanged(object sender, EventArgs e)
    {
      // Guards against a null manager, which the parameterless constructor and Dispose leave
      // behind.
      if (Manager != null)
      {
        Manager.FeedbackEMailAddress = textBoxFeedbackEMailAddress.Text;
      }
    }

    /// <summary>
    /// Disposes this window.
    /// </summary>
    /// <param name="disposing">Indicates if managed object must be disposed.</param>
    protected override void Dispose(bool disposing)
    {
      // If managed object are being disposed...
      if (disposing)
      {
        // Remove touch screen keypads.
        TouchScreenExtension.Remove(textBoxShipper);
        TouchScreenExtension.Remove(textBoxSMTPServer);
        TouchScreenExtension.Remove(maskedTextBoxSMTPPortNumber);
        TouchScreenExtension.Remove(textBoxLogin);
        TouchScreenExtension.Remove(textBoxPassword);
        TouchScreenExtension.Remove(textBoxFeedbackEMailAddress);
        if (components != null)
        {
          components.Dispose();
        }
      }

      base.Dispose(disposing);
      // Done after base disposal so the manager's events are detached and nothing reaches disposed
      // controls.
      Manager = null;
    }
    #endregion
  }
}
