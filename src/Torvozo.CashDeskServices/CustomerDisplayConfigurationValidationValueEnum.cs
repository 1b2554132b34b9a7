/*
 * Customer display validation results; Valid aliases AllIsOK at zero, and Invalid, following it,
 * takes value one like BadCommunicationChannel.
 */
namespace Torvozo.CashDeskServices
{
    public enum CustomerDisplayConfigurationValidationValueEnum
    {
        AllIsOK,
		BadCommunicationChannel,
        Valid = AllIsOK,
        Invalid,
    }
}
