/*
 * Two calls, opening and closing a shutter, with no return values.
 */
namespace TorvoZo.Devices
{
    public interface IShutter
    {
        void OpenShutter();
        void CloseShutter();
    }
}
