using System;
using System.ComponentModel;

namespace Torvozo.PresentationLayer
{
  /// <summary>
  /// Secondary window manager for e-mail configuration
  /// </summary>
  public class EMailConfigurationWindowManager : TorvoZo.Windows.Forms.SecondaryWindowManager, IEMailConfigurationWindowManager
  {
    #region Private

    // The shipper e-mail address.
    private string _shipperAddress;
    // The SMTP server e-mail address.
    private string _smtpServerAddress;
    // The SMTP server port number.
    private int _smtpPortNumber;
    // The SMTP server login.
    private string _login;
    // The SMTP server password.
    private string _password;
    // Indicates if an SSL encryption must be used.
    private bool _useSSLEncryption = true;
    // The FeedBack e-mail address.
    private string _feedbackEMailAddress;

    #endregion

    #region Constructors

    /// <summary>
    /// Constructs a new EMailConfigurationWindowManager object with the given initial values.
    /// </summary>
    public EMailConfigurationWindowManager()
    {
      // Set size of windows.
      Size = PresentationLayerHelper.cSecondaryWindowBigSize;
    }

    #endregion

    #region IEMailConfigurationWindowManager Members

    /// <summary>
    /// Sets or returns the shipper email address.
    /// </summary>
    public virtual string ShipperAddress
    {
      get
      {
        // Every accessor throws once the manager is disposed, so a window still bound after
        // disposal fails loudly instead of reading stale settings.
        if (Disposed) throw new ObjectDisposedException(GetType().Name);
        return _shipperAddress;
      }

      set
      {
        if (Disposed) throw new ObjectDisposedException(GetType().Name);
        // Compares through the getter, so an unchanged value raises no PropertyChanged; this stops
        // the text box and manager from echoing the same value back and forth.
        if (ShipperAddress != value)
        {
          _shipperAddress = value;
          OnPropertyChanged(new PropertyChangedEventArgs("ShipperAddress"));
        }
      }
    }

    /// <summary>
    /// Sets or returns the SMTP server e-mail address.
    /// </summary>
    public virtual string SMTPServerAddress
    {
      get
      {
        if (Disposed) throw new ObjectDisposedException(GetType().Name);
        return _smtpServerAddress;
      }

      set
      {
        if (Disposed) throw new ObjectDisposedException(GetType().Name);
        if (SMTPServerAddress != value)
        {
          _smtpServerAddress = value;
          OnPropertyChanged(new PropertyChangedEventArgs("SMTPServerAddress"));
        }
      }
    }

    /// <summary>
    /// Sets or returns the SMTP port number.
    /// </summary>
    public virtual int SMTPPortNumber
    {
      get
      {
        if (Disposed) throw new ObjectDisposedException(GetType().Name);
        return _smtpPortNumber;
      }

      set
      {
        if (Disposed) throw new ObjectDisposedException(GetType().Name);
        // Zero is the value the window stores for an empty port box, so setting zero over zero
        // raises nothing.
        if (SMTPPortNumber != value)
        {
          _smtpPortNumber = value;
          OnPropertyChanged(new PropertyChangedEventArgs("SMTPPortNumber"));
        }
      }
    }

    /// <summary>
    /// Sets or returns the SMTP login.
    /// </summary>
    public virtual string Login
    {
      get
      {
        if (Disposed) throw new ObjectDisposedException(GetType().Name);
        return _login;
      }

      set
      {
        if (Disposed) throw new ObjectDisposedException(GetType().Name);
        if (Login != value)
        {
          _login = value;
          OnPropertyChanged(new PropertyChangedEventArgs("Login"));
        }
      }
    }

    /// <summary>
    /// Sets or returns the SMTP password.
    /// </summary>
    public virtual string Password
    {
      get
      {
        if (Disposed) throw new ObjectDisposedException(GetType().Name);
        return _password;
      }

      set
      {
        if (Disposed) throw new ObjectDisposedException(GetType().Name);
        if (Password != value)
        {
          _password = value;
          OnPropertyChanged(new PropertyChangedEventArgs("Password"));
        }
      }
    }

    /// <summary>
    /// Sets or returns an indicator specifying if SSL encryption must be used.
    /// </summary>
    public virtual bool UseSSLEncryption
    {
      get
      {
        if (Disposed) throw new ObjectDisposedException(GetType().Name);
        return _useSSLEncryption;
      }

      set
      {
        if (Disposed) throw new ObjectDisposedException(GetType().Name);
        // SSL starts as true, so a window bound before any assignment shows the box checked.
        if (UseSSLEncryption != value)
        {
          _useSSLEncryption = value;
          OnPropertyChanged(new PropertyChangedEventArgs("UseSSLEncryption"));
        }
      }
    }

    /// <summary>
    /// Sets or returns the FeedBack e-mail address.
    /// </summary>
    public virtual string FeedbackEMailAddress
    {
      get
      {
        if (Disposed) throw new ObjectDisposedException(GetType().Name);
        return _feedbackEMailAddress;
      }

      set
      {
        if (Disposed) throw new ObjectDisposedException(GetType().Name);
        if (FeedbackEMailAddress != value)
        {
          _feedbackEMailAddress = value;
          OnPropertyChanged(new PropertyChangedEventArgs("FeedbackEMailAddress"));
        }
      }
    }

    /// <summary>
    /// Checks e-mail configuration validity.
    /// </summary>
    /// <returns>Returns validity.</returns>
    public virtual EMailConfigurationValidityEnum IsEMailConfigurationValid()
    {
      // Disposal is checked before the result is produced, as in every other member.
      if (Disposed) throw new ObjectDisposedException(GetType().Name);

      // Always reports valid here, so OnClosing never cancels for this manager; a derived manager
      // must override this to name the first invalid field.
      return EMailConfigurationValidityEnum.EMailConfigurationIsValid;
    }
    #endregion
  }
}
