/*
 * ITicketProducer combines printer capabilities, data-carrier reading and writing and the buffered
 * ITicketPrinter2 calls with production initialization, producing and finalizing. ITicketProducer2
 * stands alone, with calls to start production, read a ticket, set imprint and data carrier,
 * produce and end.
 */
using System.Drawing;

using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
    public interface ITicketProducer :
        ITicketPrinterDevice,
        IDataCarrierReader, IDataCarrierWriter, ITicketPrinter2
    {
        /// <summary>
        /// params lets callers pass any number of production parameter objects, including none.
        /// </summary>
        void InitializeTicketProduction(params ProductionParamsBase[] prodParamsList);
        void ProduceNow();
        void FinalizeTicketProduction();
    }

    public interface ITicketProducer2
    {
        void InitProduction(params ProductionParamsBase[] prodParamsList);
        DataCarrier ReadTicket(TicketFeedParams feedParams, DataCarrierReadParams readParams, int timeout);
        void SetImprint(Bitmap imprint);
        void SetDataCarrier(DataCarrier dataCarrier);
        void Produce();
        void EndProduction();
    }

    
}
