using System;
using System.Collections.Generic;
using System.ComponentModel;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>permission to execute an action for several money ticket type based on exchanged currency ticket types</summary>
    /// <param name="sender">sender</param>
    /// <param name="e">an event args</param>
    public delegate void MoneyTicketTypeEventHandler(object sender, MoneyTicketTypeEventArgs e);

    /// <summary>arguments of <see cref="MoneyTicketTypeEventHandler"/></summary>
    public class MoneyTicketTypeEventArgs : EventArgs
    {
    }

    /// <summary>
    /// Groups several money capture control managers and raises a single event when any one of
    /// their values changes.
    /// </summary>
    public interface ICashFloatControlManager : INotifyPropertyChanged, IDisposable
    {
        /// <summary>gets control managers</summary>
        List<IMoneyCaptureControlManager> ControlManagers { get; }

        /// <summary>occurs when one of values was changed</summary>
        event ValueChangedEventHandler OneValueChanged;
    }
}
