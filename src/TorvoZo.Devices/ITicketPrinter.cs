/*
 * Declares two printing contracts: ITicketPrinter prints a bitmap in one call and gets
 * capabilities from ITicketPrinterDevice, while ITicketPrinter2 separates clearing and filling a
 * print buffer from printing, which returns a result.
 */
using System.Drawing;

namespace TorvoZo.Devices
{
    public interface ITicketPrinter : ITicketPrinterDevice
    {
        void PrintTicket(Bitmap imprint, TicketPrintParams printParams);
        void PrintTestCard(TicketTestCardParams printParams);
        
    }

    public interface ITicketPrinter2 
    {
        void ClearPrintBuffer();
        void UpdatePrintBuffer(Bitmap imprint);
        TicketPrintResult PrintTicket(
            TicketPrintParams printParams);
    }

    public interface ITicketPrinterDevice
    {
        TicketPrinterCapabilities TicketPrinterCapabilities { get; }
        
    }
}
