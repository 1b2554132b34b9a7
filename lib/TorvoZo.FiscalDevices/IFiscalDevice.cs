using System;
using SelraLia;

namespace TorvoZo.FiscalDevices
{
    /// <summary>
    /// A fiscal device (fiscal printer or journal) driven by a plug-in. The host listens to its
    /// events and disposes it when done.
    /// </summary>
    public interface IFiscalDevice : IDisposable
    {
        event EventHandler<TraceEventArgs> Trace;
        event EventHandler DeviceStateChanged;
        event EventHandler<ErrorClearedEventArgs> ErrorCleared;
        event EventHandler<ErrorOccurredEventArgs> ErrorOccurred;
        event EventHandler<IrregularityDetectedEventArgs> IrregularityDetected;
        event EventHandler<JournalizeEventArgs> Journalize;

        /// <summary>Opens the device's own service dialog over the owner window.</summary>
        void StartServiceDialog(IntPtr owner, ServiceLevel level);

        /// <summary>Starts a receipt; items and payments follow, CloseTransaction ends it.</summary>
        MethodResult OpenTransaction(TransactionData data);
        MethodResult AddItem(SkiItem item);
        MethodResult AddPayment(Payment payment);
        MethodResult CloseTransaction();

        /// <summary>Closes the fiscal day on the device.</summary>
        MethodResult EndOfDay();
    }

    /// <summary>What the service dialog lets the user do.</summary>
    public enum ServiceLevel
    {
        Service,
        Administrator
    }

    /// <summary>
    /// Implemented by fiscal devices that keep shifts.
    /// </summary>
    public interface IShift
    {
        MethodResult OpenShift(Cashier cashier);
        MethodResult CloseShift();
    }

    /// <summary>A trace line of the device, with its level.</summary>
    public class TraceEventArgs : EventArgs
    {
        public TraceEventArgs(TraceLevel level, string message)
        {
            Level = level;
            Message = message;
        }

        public TraceLevel Level { get; }
        public string Message { get; }
    }

    /// <summary>
    /// An event of the device carrying data; ToExtendedString gives its kind and data for a log.
    /// </summary>
    public abstract class FiscalDeviceEventArgs : EventArgs
    {
        protected FiscalDeviceEventArgs(string data)
        {
            Data = data;
        }

        public string Data { get; }

        public string ToExtendedString()
        {
            return GetType().Name + ": " + Data;
        }
    }

    public class ErrorClearedEventArgs : FiscalDeviceEventArgs
    {
        public ErrorClearedEventArgs(string data) : base(data) { }
    }

    public class ErrorOccurredEventArgs : FiscalDeviceEventArgs
    {
        public ErrorOccurredEventArgs(string data) : base(data) { }
    }

    public class IrregularityDetectedEventArgs : FiscalDeviceEventArgs
    {
        public IrregularityDetectedEventArgs(string data) : base(data) { }
    }

    public class JournalizeEventArgs : FiscalDeviceEventArgs
    {
        public JournalizeEventArgs(string data) : base(data) { }
    }
}
