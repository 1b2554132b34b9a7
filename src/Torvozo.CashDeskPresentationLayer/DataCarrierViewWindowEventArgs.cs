using System;
using System.Windows.Forms;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>describes the event for data carrier view window</summary>
    public class DataCarrierViewWindowEventArgs : EventArgs
    {
        /// <summary>initializes a new instance of this class</summary>
        /// <param name="child">sender</param>
        /// <param name="dataCarrierManager">a data carrier manager</param>
        /// <param name="dataCarrierLoadingMedium">a data carrier loading medium</param>
        public DataCarrierViewWindowEventArgs(IWindowManager child, DataCarrierViewWindowManager dataCarrierManager, DataCarrierLoadingMediumEnum dataCarrierLoadingMedium)
        {
            // The sender is passed in as Child and kept; only StatusMessages can be changed after
            // construction.
            Child = child;
            // StatusMessages starts as an empty string rather than null, so a handler can append
            // to it without a null check.
            StatusMessages = "";
            DataCarrierManager = dataCarrierManager;
            DataCarrierLoadingMedium = dataCarrierLoadingMedium;
        }

        /// <summary>gets the sender</summary>
        public IWindowManager Child { get; private set; }

        /// <summary>gets or sets a status messages</summary>
        public string StatusMessages { get; set; }

        /// <summary>gets a data carrier manager</summary>
        public DataCarrierViewWindowManager DataCarrierManager { get; private set; }

        /// <summary>gets a data carrier loading medium</summary>
        public DataCarrierLoadingMediumEnum DataCarrierLoadingMedium { get; private set; }
    }
}
