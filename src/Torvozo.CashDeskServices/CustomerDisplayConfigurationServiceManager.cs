/*
 * Singleton that implements ICustomerDisplayConfigurationService by forwarding every call to the
 * services in RegisteredServices. Most methods pack their arguments into an object array and hand
 * it, with their own MethodBase, to ServicesHelper.CallMethod;
 * IsCustomerDisplayConfigurationModificationAllowed uses CallMethodWithIntersection instead. The
 * parameterless GetCustomerDisplayConfiguration takes shortcuts when no service or only one is
 * registered. MyInstance and the list are both created on first access.
 */
using System.Collections.Generic;
using System.Reflection;

using Torvozo.Services;



namespace Torvozo.CashDeskServices
{
  public sealed class CustomerDisplayConfigurationServiceManager : ICustomerDisplayConfigurationService
  {
    #region Singleton design pattern, must be top-most within class for C# field initializer compatibility!!
    private static CustomerDisplayConfigurationServiceManager _myInstance = null;
    public static CustomerDisplayConfigurationServiceManager MyInstance
    {
      get
      {
        if (_myInstance == null)
        {
          _myInstance = new CustomerDisplayConfigurationServiceManager();
        }
        return _myInstance;
      }
    }
    private CustomerDisplayConfigurationServiceManager()
    {
    }
    #endregion



    #region properties
    /// <summary>
    /// Stays null until RegisteredServices is first read. The parameterless
    /// GetCustomerDisplayConfiguration reads this field directly and so does not create the list.
    /// </summary>
    private List<ICustomerDisplayConfigurationService> _registeredServices;
    public List<ICustomerDisplayConfigurationService> RegisteredServices
    {
      get
      {
        if (_registeredServices == null)
        {
          _registeredServices = new List<ICustomerDisplayConfigurationService>();
        }
        return _registeredServices;
      }
    }
    #endregion



    #region Local Overrides

    public CustomerDisplayConfigurationView GetCustomerDisplayConfiguration()
    {
      // Checks the field, not the property: with no list yet, or an empty one, the result is null
      // and the helper is never called.
      if (_registeredServices == null || _registeredServices.Count == 0)
      {
        return null;
      }

      // With exactly one service, its result is returned directly, with no reflection or helper
      // involved.
      if (_registeredServices.Count == 1)
      {
        return _registeredServices[0].GetCustomerDisplayConfiguration();
      }

      // Two or more services: the method takes no arguments, so a null array is passed to the
      // helper.
      object[] parameter = null;
      return (CustomerDisplayConfigurationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
    }
    
    public CustomerDisplayConfigurationView GetCustomerDisplayConfiguration(SettingsLevelEnum levelToUpdate)
    {
      object[] parameter = { levelToUpdate };
      return (CustomerDisplayConfigurationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
    }

    public CustomerDisplayConfigurationValidationView ValidateCustomerDisplayConfiguration(CustomerDisplayConfigurationView CustomerDisplayConfiguration)
    {
      object[] parameter = { CustomerDisplayConfiguration };
      return (CustomerDisplayConfigurationValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
    }

    public ValidationView SetCustomerDisplayConfiguration(CustomerDisplayConfigurationView CustomerDisplayConfiguration)
    {
      object[] parameter = { CustomerDisplayConfiguration };
      return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
    }

    public ValidationView InitializeCustomerDisplay(LoginView login, CustomerDisplayConfigurationView CustomerDisplayConfiguration)
    {
      object[] parameter = { login, CustomerDisplayConfiguration };
      return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
    }

    public ListItemView[] GetCustomerDisplayConfigurationPorts(CustomerDisplayTypeEnum DisplayType)
    {
      object[] parameter = { DisplayType };
      return (ListItemView[])ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
    }

    public ListItemView[] GetCustomerDisplayTypes()
    {
      object[] parameter = null;
      return (ListItemView[])ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
    }

    /// <summary>
    /// Uses the intersection helper rather than CallMethod, the only method in this class to do so.
    /// </summary>
    public ValidationView IsCustomerDisplayConfigurationModificationAllowed(LoginView login)
    {
      object[] parameter = { login };
      return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
    }

    #endregion
  }
}
