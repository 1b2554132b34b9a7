/*
 * Result of the customer display manager's configuration validity check.
 */
namespace Torvozo.CashDeskPresentationLayer
{
    public enum CustomerDisplayConfigurationValidityEnum
    {
        CustomerDisplayConfigurationIsValid,

        CommunicationChannelIsNotValid,
        InvalidCustomerDisplayConfiguration,
        /// <summary>
        /// Alias of CustomerDisplayConfigurationIsValid; both are 0, so either name compares equal
        /// to a valid result.
        /// </summary>
        ValidConfiguration = CustomerDisplayConfigurationIsValid,
    }
}
