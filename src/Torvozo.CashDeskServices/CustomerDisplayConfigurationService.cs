/*
 * Empty base implementation of ICustomerDisplayConfigurationService. Every method, when
 * TraceHelper.UseMethodCallTracking is on, reports itself through
 * ServicesHelper.TraceMethodNotImplemented and then returns null. Subclasses override only the
 * methods they support and keep this behaviour for the rest.
 */
using System.Reflection;

using Torvozo.Services;
using Torvozo.Helpers;



namespace Torvozo.CashDeskServices
{
  /// <summary>
  /// This class provides an empty implementation of the services provided by <see cref="ICustomerDisplayConfigurationService"/>.
  /// It may be used as an optional base class when implementing a <see cref="ICustomerDisplayConfigurationService"/>.
  /// </summary>
  public class CustomerDisplayConfigurationService : ICustomerDisplayConfigurationService
  {
    #region ICustomerDisplayConfigurationService Members

    public virtual CustomerDisplayConfigurationView GetCustomerDisplayConfiguration()
    {
      // GetCurrentMethod yields this exact overload, so the trace names the method that was not
      // implemented; with tracking off the call just returns null.
      if (TraceHelper.UseMethodCallTracking)
      {
        ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
      }
      return null;
    }

    /// <summary>
    /// Overload taking the settings level. Because two methods share this name, an override must
    /// match this parameter list to replace this one and not the parameterless version.
    /// </summary>
    public virtual CustomerDisplayConfigurationView GetCustomerDisplayConfiguration(SettingsLevelEnum levelToUpdate)
    {
      if (TraceHelper.UseMethodCallTracking)
      {
        ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
      }
      return null;
    }

    public virtual CustomerDisplayConfigurationValidationView ValidateCustomerDisplayConfiguration(CustomerDisplayConfigurationView CustomerDisplayConfiguration)
    {
      if (TraceHelper.UseMethodCallTracking)
      {
        ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
      }
      return null;
    }

    public virtual ValidationView SetCustomerDisplayConfiguration(CustomerDisplayConfigurationView CustomerDisplayConfiguration)
    {
      if (TraceHelper.UseMethodCallTracking)
      {
        ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
      }
      return null;
    }

    public virtual ValidationView InitializeCustomerDisplay(LoginView login, CustomerDisplayConfigurationView CustomerDisplayConfiguration)
    {
      if (TraceHelper.UseMethodCallTracking)
      {
        ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
      }
      return null;
    }

    /// <summary>
    /// Returns null rather than an empty array, so callers get no list of ports at all.
    /// </summary>
    public virtual ListItemView[] GetCustomerDisplayConfigurationPorts(CustomerDisplayTypeEnum DisplayType)
    {
      if (TraceHelper.UseMethodCallTracking)
      {
        ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
      }
      return null;
    }

    public virtual ListItemView[] GetCustomerDisplayTypes()
    {
      if (TraceHelper.UseMethodCallTracking)
      {
        ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
      }
      return null;
    }

    /// <summary>
    /// A null ValidationView here is the same answer every unimplemented method gives; it carries
    /// neither an allowed nor a denied result.
    /// </summary>
    public virtual ValidationView IsCustomerDisplayConfigurationModificationAllowed(LoginView login)
    {
      if (TraceHelper.UseMethodCallTracking)
      {
        ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
      }
      return null;
    }

    #endregion
  }
}
