/*
 * Fiscal device validation results; Valid aliases AllIsOK, and MissingDeviceId and
 * MissingCommunicationChannel share values one and two with the Bad members.
 */
namespace Torvozo.CashDeskServices
{
    public enum FiscalDeviceConfigurationValidationValueEnum
    {
        AllIsOK,
		BadCommunicationChannel,
		BadDeviceId,
        Valid = AllIsOK,
        MissingDeviceId,
        MissingCommunicationChannel,
    }
}
