/*
 * A single call erasing a ticket from parameters and returning a result.
 */
namespace TorvoZo.Devices
{
    public interface ITicketEraser
    {
        TicketEraseResult EraseTicket(TicketEraseParams eraseParams);
    }

    
}
