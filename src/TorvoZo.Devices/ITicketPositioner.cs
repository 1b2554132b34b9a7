/*
 * Moves tickets in with Feed from a source position, optionally with a manual-feed timeout or a
 * parameter object, and out with Eject to a default or given destination. Three properties expose
 * the default eject target and arrays of positions, and IsTicketInPosition checks one position or
 * a list, some overloads taking a suppressException flag.
 */
using System.Collections.Generic;

namespace TorvoZo.Devices
{
    public interface ITicketPositioner
    {
        TicketPosition DefaultEjectPosition { get; }
        TicketPosition[] AvailablePositions { get; }
        TicketPosition[] SupportedTicketPositions { get; }
        void Feed(TicketPosition source);
        void Feed(TicketFeedParams feedParams);
        void Feed(TicketPosition source, int manualFeedTimeout);
        void Eject();
        void Eject(TicketPosition destination);
        void Eject(TicketEjectParams ejectParams);
        bool IsTicketInPosition(TicketPosition position);
        bool IsTicketInPosition(TicketPosition position, bool suppressException);
        bool IsTicketInPosition(IList<TicketPosition> positionList, bool suppressException);
    }
}
