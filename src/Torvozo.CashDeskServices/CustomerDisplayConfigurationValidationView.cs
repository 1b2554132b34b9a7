/*
 * Serializable result of validating a customer display configuration: one enumerated value plus a
 * message. The parameterless constructor gives AllIsOK with an empty message, and the one-argument
 * constructor pairs the given value with an empty message.
 */
using System;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
  [Serializable]
  public class CustomerDisplayConfigurationValidationView : BaseView
  {
    #region Constructors
    public CustomerDisplayConfigurationValidationView() : this(CustomerDisplayConfigurationValidationValueEnum.AllIsOK)
    {
    }
    public CustomerDisplayConfigurationValidationView(CustomerDisplayConfigurationValidationValueEnum value)
      : this(value, String.Empty)
    {
    }
    public CustomerDisplayConfigurationValidationView(CustomerDisplayConfigurationValidationValueEnum value, String message)
    {
      Value = value;
      Message = message;
    }
    #endregion



    #region Properties
    public CustomerDisplayConfigurationValidationValueEnum Value { get; set; }
    public String Message { get; set; }
    #endregion
  }
}
