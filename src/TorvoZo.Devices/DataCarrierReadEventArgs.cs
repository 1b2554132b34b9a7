/*
 * Event data for one read of a data carrier: the reader that produced it, the carrier that was
 * read and when. All three are fixed at construction and exposed read-only.
 */
using System;

using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
    public class DataCarrierReadEventArgs : EventArgs
    {
        private readonly DateTime time;
        private readonly IDataCarrierReader reader;
        private readonly DataCarrier dataCarrier;

        public DataCarrierReadEventArgs(IDataCarrierReader reader, DataCarrier dataCarrier)
        {
            // Stamps the local time at construction, so the time reflects when the args were
            // created, not necessarily when the reader saw the carrier. Use the other constructor
            // to pass an earlier time.
            this.time = DateTime.Now;
            this.reader = reader;
            this.dataCarrier = dataCarrier;
        }

        public DataCarrierReadEventArgs(IDataCarrierReader reader, DataCarrier dataCarrier, DateTime time)
        {
            this.time = time;
            this.reader = reader;
            this.dataCarrier = dataCarrier;
        }

        public DateTime Time
        {
            get
            {
                return this.time;
            }
        }

        public IDataCarrierReader Reader
        {
            get
            {
                return this.reader;
            }
        }

        public DataCarrier DataCarrier
        {
            get
            {
                return this.dataCarrier;
            }
        }
    }

}
