/*
 * Can be activated and deactivated, reports ticket positions as a list, and raises TicketDetected.
 */
using System;
using System.Collections.Generic;

namespace TorvoZo.Devices
{
    public interface ITicketDetector
    {
        event EventHandler<TicketDetectedEventArgs> TicketDetected;

        void Activate();
        void Deactivate();

        bool IsActivated();
        List<TicketPosition> GetInsertedTickets();
    }
}
