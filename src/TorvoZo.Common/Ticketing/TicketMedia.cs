using System;

namespace TorvoZo.Common.Ticketing
{
    /// <summary>
    /// Kind of medium a device reads, prints or encodes.
    /// </summary>
    public enum TicketMediaType
    {
        Other,
        KeyCard,
        KeyTicket,
        Swatch,
        BarCode,
        MagneticCard,
        BonCard,
        Receipt
    }

    /// <summary>
    /// The medium loaded in a tray.
    /// </summary>
    [Serializable]
    public class TicketMedia
    {
    }
}
