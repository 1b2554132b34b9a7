/*
 * Moves a ticket between two positions, optionally with TransportOptions flags combined bitwise.
 */
namespace TorvoZo.Devices
{
    public interface ITicketTransporter
    {
        void Transport(TicketPosition source, TicketPosition destination);
        void Transport(TicketPosition source, TicketPosition destination, TransportOptions options);
    }
}
