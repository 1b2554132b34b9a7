using System;
using System.Collections.ObjectModel;
using TorvoZo.Common.Ticketing;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
    /// <summary>Result of a data carrier read.</summary>
    public class DataCarrierReadResult
    {
        /// <summary>Whether a data carrier was read.</summary>
        public enum ReadState
        {
            NoDataCarrier,
            DataCarrierRead
        }

        private DataCarrier _dataCarrier;

        /// <summary>The data carrier read, or null.</summary>
        public DataCarrier DataCarrier
        {
            get { return _dataCarrier; }
        }

        public ReadState State
        {
            get { return _dataCarrier == null ? ReadState.NoDataCarrier : ReadState.DataCarrierRead; }
        }

        public void AssignDataCarrier(DataCarrier dataCarrier)
        {
            _dataCarrier = dataCarrier;
        }
    }

    /// <summary>Parameters of a ticket erase; unset values take the device configuration's.</summary>
    public class TicketEraseParams : ProductionParamsBase
    {
        public float? EraseIntensity { get; set; }
        /// <summary>Part of the ticket to erase, in mm from the top edge; null erases all.</summary>
        public Range<float> EraseRange { get; set; }
        public TicketEraseMode? EraseMode { get; set; }
        public int? PrintHeadPressure { get; set; }
        /// <summary>Whether the ticket is ejected after erasing.</summary>
        public bool Eject { get; set; }
    }

    /// <summary>Parameters of a ticket eject; no position ejects to the default position.</summary>
    public class TicketEjectParams : ProductionParamsBase
    {
        public TicketPosition? EjectPosition { get; set; }
    }

    /// <summary>What a ticket printer can print: printable area in dots, resolution in dpi and the allowed settings.</summary>
    [Serializable]
    public class TicketPrinterCapabilities
    {
        public int BitsPerPixel { get; set; }
        public int Width { get; set; }
        public int Height { get; set; }
        public float HorizontalResolution { get; set; }
        public float VerticalResolution { get; set; }
        public float HorizontalOffset { get; set; }
        public float VerticalOffset { get; set; }
        public Range<float> ValidPrintIntensities { get; set; }
        public Range<float> ValidEraseIntensities { get; set; }
        public Range<int> ValidPrintHeadPressures { get; set; }
    }

    /// <summary>Event data of a removed ticket: where it was taken from.</summary>
    public class TicketRemovedEventArgs : EventArgs
    {
        public TicketRemovedEventArgs()
        {
        }

        public TicketRemovedEventArgs(TicketPosition position)
        {
            Position = position;
        }

        public TicketPosition Position { get; set; }
    }

    /// <summary>A sequence of sounds.</summary>
    [Serializable]
    public class SoundEntryCollection : System.Collections.Generic.List<SoundEntry>
    {
    }
}
