/*
 * Reports how many trays exist and positions a tray given as TicketPosition.
 */
namespace TorvoZo.Devices
{
    public interface ITrayUnit
    {
        int TrayCount { get; }

        void PositionateTray(TicketPosition tray);
    }
}
