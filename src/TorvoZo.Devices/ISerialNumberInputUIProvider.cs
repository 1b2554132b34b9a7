/*
 * Supplies chip ID, serial number and Luhn value as text, and shows SerialNumberInputError codes.
 */
namespace TorvoZo.Devices
{
    public interface ISerialNumberInputUIProvider
    {
        string GetChipId();
        string GetSerialNumber();
        string GetLuhn();

        void ShowErrorMessage(SerialNumberInputError errorCode);
        void ClearInputData();
    }
}
