using System;
using System.Collections.Generic;
using TorvoZo.Diagnostics;
using Trace = TorvoZo.Diagnostics.Trace;

namespace TorvoZo.Devices
{
    /// <summary>Finds the pieces of a Co460 read in a card data list.</summary>
    public static class Co460PhysicalCardDataHelper
    {
        public static bool CardDataListContainsBllOnlineId(PhysicalCardDataCollection cardDatas)
        {
            return PhysicalCardDataUtils.CardDataListContainsType(cardDatas, typeof(Co460BllOnlineId));
        }

        public static bool CardDataListContainsBllDirectory(PhysicalCardDataCollection cardDatas)
        {
            return PhysicalCardDataUtils.CardDataListContainsType(cardDatas, typeof(Bll4.Directory));
        }

        public static bool CardDataListContainsBllLayer(PhysicalCardDataCollection cardDatas)
        {
            return PhysicalCardDataUtils.CardDataListContainsType(cardDatas, typeof(Bll4.Layer));
        }

        public static bool CardDataListContainsMagnetTrack(PhysicalCardDataCollection cardDatas)
        {
            return PhysicalCardDataUtils.CardDataListContainsType(cardDatas, typeof(Co460MagneticTrack));
        }

        public static bool CardDataListContainsBarcodeBlock(PhysicalCardDataCollection cardDatas)
        {
            return PhysicalCardDataUtils.CardDataListContainsType(cardDatas, typeof(Co460BarcodeBlock));
        }

        public static Bll4.Directory CardDataListExtractBllDirectory(PhysicalCardDataCollection cardDatas)
        {
            return First<Bll4.Directory>(cardDatas);
        }

        public static Co460BllOnlineId CardDataListExtractFirstBllOnlineId(PhysicalCardDataCollection cardDatas)
        {
            return First<Co460BllOnlineId>(cardDatas);
        }

        public static Bll4.Layer CardDataListExtractFirstBllLayer(PhysicalCardDataCollection cardDatas)
        {
            return First<Bll4.Layer>(cardDatas);
        }

        public static Co460MagneticTrack CardDataListExtractFirstMagnetTrack(PhysicalCardDataCollection cardDatas)
        {
            return First<Co460MagneticTrack>(cardDatas);
        }

        /// <summary>The first barcode block read without error, else the first one, else null.</summary>
        public static Co460BarcodeBlock CardDataListExtractMainBarcode(PhysicalCardDataCollection cardDatas)
        {
            Co460BarcodeBlock first = null;
            foreach (PhysicalCardData cardData in cardDatas)
            {
                Co460BarcodeBlock block = cardData as Co460BarcodeBlock;
                if (block == null)
                    continue;
                if (block.ReadError == 0)
                    return block;
                if (first == null)
                    first = block;
            }
            return first;
        }

        private static T First<T>(PhysicalCardDataCollection cardDatas) where T : PhysicalCardData
        {
            foreach (PhysicalCardData cardData in cardDatas)
            {
                T item = cardData as T;
                if (item != null)
                    return item;
            }
            return null;
        }
    }

    /// <summary>Traces how long a named step takes (Begin ... End on the same thread).</summary>
    public static class StopClockTrace
    {
        [ThreadStatic]
        private static Dictionary<string, System.Diagnostics.Stopwatch> _clocks;

        public static void Begin(string name, string category, string component)
        {
            if (_clocks == null)
                _clocks = new Dictionary<string, System.Diagnostics.Stopwatch>();
            _clocks[name] = System.Diagnostics.Stopwatch.StartNew();
        }

        public static void End(string name, string category, string component)
        {
            System.Diagnostics.Stopwatch clock;
            if (_clocks != null && _clocks.TryGetValue(name, out clock))
            {
                _clocks.Remove(name);
                Trace.Write("### " + name + " takes " + clock.ElapsedMilliseconds + " ms", TraceLevel.Verbose, category, component);
            }
        }
    }

    public partial class Co460DeviceSO
    {
        // backing fields of the TicketRemoved, TicketInserted and DataCarrierRead events
        private EventHandler<TicketRemovedEventArgs> _ticketRemoved;
        private EventHandler<TicketInsertedEventArgs> _ticketInserted;
        private EventHandler<DataCarrierReadEventArgs> _dataCarrierRead;
    }
}
