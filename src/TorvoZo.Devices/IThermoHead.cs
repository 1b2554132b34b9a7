/*
 * Reads and sets whether warm-up is enabled, and exposes an integer warm-up state.
 */
namespace TorvoZo.Devices
{
    public interface IThermoHead
    {
        bool IsWarmUpEnabled();
        void SetWarmUpEnabled(bool enable);
        int WarmUpState { get; }
    }
}
