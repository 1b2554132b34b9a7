/*
 * Result of the fiscal device manager's configuration validity check.
 */
namespace Torvozo.CashDeskPresentationLayer
{
    public enum FiscalDeviceConfigurationValidityEnum
    {
        FiscalDeviceConfigurationIsValid,

        CommunicationChannelIsNotValid,

        DeviceIdIsNotValid,
        MissingDeviceId,
        MissingCommunicationChannel,
        /// <summary>
        /// Alias of FiscalDeviceConfigurationIsValid; both are 0, the enum's default value.
        /// </summary>
        Valid = FiscalDeviceConfigurationIsValid,
    }
}
