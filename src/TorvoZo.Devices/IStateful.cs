/*
 * Exposes current faults and warnings as collections, plus four events, one per incident kind and
 * direction, whose arguments are typed to Fault or Warning.
 */
using System;
using System.Collections.Generic;

namespace TorvoZo.Devices
{
    public interface IStateful
    {
        ICollection<Fault> Faults        { get; }
        ICollection<Warning> Warnings    { get; }

        event EventHandler<IncidentEventArgs<Fault>> FaultAppeared;
        event EventHandler<IncidentEventArgs<Fault>> FaultDisappeared;
        event EventHandler<IncidentEventArgs<Warning>> WarningAppeared;
        event EventHandler<IncidentEventArgs<Warning>> WarningDisappeared;
    }
}
