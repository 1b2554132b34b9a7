using System;
using System.Drawing.Printing;
using System.Runtime.InteropServices;

using Evolis;
using TorvoZo.Diagnostics;
using Properties = TorvoZo.Communications.Properties;

namespace TorvoZo.Communications
{

    /// <summary>
    /// Die Klasse implementiert eine USB-Kommunikationsschnittstelle für die Evolis-Drucker.
    /// </summary>
    public class EvolisCommunication : Communication
    {

        /// <summary>
        /// The properties must stay non-null from construction until Dispose, because Connect,
        /// Disconnect and ToString read them without checking.
        /// </summary>
        private EvolisProperties _properties;
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Reliability", "CA2006:UseSafeHandleToEncapsulateNativeResources")]
        private IntPtr _hPrinter = IntPtr.Zero;


        /// <summary>
        /// Hidden so that no instance can exist without properties.
        /// </summary>
        private EvolisCommunication() { }

        /// <summary>
        /// Der Klassenkonstruktor.
        /// </summary>
        /// <param name="properties">Die Kommunikationsattribute.</param>
        public EvolisCommunication(EvolisProperties properties)
        {
            if (properties == null)
            {
                throw new ArgumentNullException("properties");
            }
            _properties = properties;
        }


        /// <summary>
        /// Liefert die Beschreibung des Kommunikationsobjekts in String-Darstellung.
        /// </summary>
        /// <returns>Die Objektbeschreibung.</returns>
        public override string ToString()
        {
            Properties props = GetProperties();
            return props != null ? props.ToString() : base.ToString();
        }

        /// <summary>
        /// Stellt die Verbindung zum Drucker her.
        /// </summary>
        public override void Connect()
        {
            // Logs every call, including those that return early because a connection is already
            // open.
            Trace.Write(string.Format("EvolisCommunication.Connect() '{0}'", _properties.PrinterName), TraceLevel.Info, "CDL-Comm", "CDL");

            // Calling Connect again while a handle is open keeps that handle and opens no second
            // one.
            if (IsConnected())
                return;

            string printerName = _properties.PrinterName;

            // With "(auto)" the first installed printer whose name starts with "Evolis" is used,
            // in the order the installed list gives. If none matches, the literal "(auto)" is
            // passed on to OpenPebble.
            if (_properties.PrinterName.Equals("(auto)", StringComparison.OrdinalIgnoreCase))
            {
                foreach (string name in PrinterSettings.InstalledPrinters)
                {
                    if (name.StartsWith("Evolis", StringComparison.OrdinalIgnoreCase))
                    {
                        printerName = name;
                        break;
                    }
                }
            }

            // A zero handle means the open failed. The field then stays zero, so IsConnected stays
            // false.
            _hPrinter = Iomem.OpenPebble(printerName);

            if (_hPrinter == IntPtr.Zero)
            {
                Trace.Write("EvolisCommunication.Connect() failed.", TraceLevel.Info, "CDL-Comm", "CDL");
                throw new CommunicationException("Open connection to evolis printer '" + printerName + "' failed.");
            }
        }

        /// <summary>
        /// Trennt die bestehende Verbindung zum Drucker.
        /// </summary>
        public override void Disconnect()
        {
            Trace.Write(string.Format("EvolisCommunication.Disconnect() '{0}'", _properties.PrinterName), TraceLevel.Info, "CDL-Comm", "CDL");
            // Safe to call repeatedly, since ClosePrinter only closes a non-zero handle.
            ClosePrinter();
        }

        /// <summary>
        /// Bestimmt, ob eine Verbindung zwischen diesem Kommunikationsobjekt
        /// und dem Drucker besteht.
        /// </summary>
        /// <returns><see langword="true"/> wenn die Verbindung besteht, andernfalls <see langword="false"/></returns>
        public override bool IsConnected()
        {
            return _hPrinter != IntPtr.Zero;
        }

        /// <summary>
        /// Hat bei dieser Schnittstelle keine Wirkung.
        /// </summary>
        public override void Purge()
        {
        }

        /// <summary>
        /// Liest vom Drucker einen Datenblock.
        /// </summary>
        /// <param name="data">Empfangsspeicher</param>
        /// <param name="maxBytesToRead">Gibt die Anzahl der zu lesenden Bytes an.</param>
        /// <param name="bytesRead">Gibt die effektive Anzahl der gelesenen Bytes an.</param>
        /// <param name="timeout">Gibt die max. Wartezeit der Antwortzeichen in Millisekunden an.</param>
        public override void Read(ref byte[] data, int maxBytesToRead, out int bytesRead, int timeout)
        {
            ReadOffset(ref data, 0, maxBytesToRead, out bytesRead, timeout);
        }

        /// <summary>
        /// Liest vom Drucker einen Datenblock.
        /// </summary>
        /// <param name="data">Empfangsspeicher</param>
        /// <param name="maxBytesToRead">Gibt die Anzahl der zu lesenden Bytes an.</param>
        /// <param name="bytesRead">Gibt die effektive Anzahl der gelesenen Bytes an.</param>
        /// <param name="timeout">Gibt die max. Wartezeit der Antwortzeichen in Millisekunden an.</param>
        /// <param name="start">Startposition im Empfangsspeicher.</param>
        public override void ReadOffset(ref byte[] data, int start, int maxBytesToRead, out int bytesRead, int timeout)
        {
            // Reads need an open handle. Without one this throws instead of reporting zero bytes.
            if (!IsConnected())
                throw new CommunicationException("printer is not ready or not detected");

            // If ReadPebble returns false, no exception is thrown: bytesRead stays 0 and data is
            // left untouched.
            bytesRead = 0;
            IntPtr ptrOutputBuffer = IntPtr.Zero;

            try
            {
                // The timeout is set again before every read, so each call uses its own value.
                Iomem.SetTimeout(timeout);

                // A fresh unmanaged buffer of maxBytesToRead bytes is allocated per call and
                // always freed in the finally block.
                ptrOutputBuffer = Marshal.AllocHGlobal(maxBytesToRead);
                if (ptrOutputBuffer == IntPtr.Zero)
                    throw new CommunicationException("Allocation of unmanaged read buffer failed!");
                uint numberOfBytesRead = 0;

                bool status = Iomem.ReadPebble(_hPrinter, ptrOutputBuffer, maxBytesToRead, ref numberOfBytesRead);

                if (status)
                {
                    bytesRead = Convert.ToInt32(numberOfBytesRead);
                    // The data array must hold at least start + bytesRead bytes. Otherwise
                    // Marshal.Copy throws and the bytes already read are lost. Example: start 10
                    // and 20 bytes read need a length of at least 30.
                    Marshal.Copy(ptrOutputBuffer, data, start, bytesRead);
                }
            }
            finally
            {
                // Also reached when allocation failed. FreeHGlobal ignores IntPtr.Zero.
                Marshal.FreeHGlobal(ptrOutputBuffer);
            }
        }

        /// <summary>
        /// Schreibt auf den Drucker.
        /// </summary>
        /// <param name="data">Sendespeicher</param>
        /// <param name="bytesToWrite">Gibt die Anzahl der zu schreibenden Bytes an.</param>
        /// <param name="bytesWritten">Gibt die effektive Anzahl der geschriebenen Bytes an.</param>
        /// <param name="timeout">Gibt die max. Wartezeit der Sendezeichen in Millisekunden an.</param>
        public override void Write(byte[] data, int bytesToWrite, out int bytesWritten, int timeout)
        {
            WriteOffset(data, 0, bytesToWrite, out bytesWritten, timeout);
        }

        /// <summary>
        /// Schreibt auf den Drucker.
        /// </summary>
        /// <param name="data">Sendespeicher</param>
        /// <param name="bytesToWrite">Gibt die Anzahl der zu schreibenden Bytes an.</param>
        /// <param name="bytesWritten">Gibt die effektive Anzahl der geschriebenen Bytes an.</param>
        /// <param name="timeout">Gibt die max. Wartezeit der Sendezeichen in Millisekunden an.</param>
        /// <param name="start">Startposition im Sendespeicher.</param>
        public override void WriteOffset(byte[] data, int start, int bytesToWrite, out int bytesWritten, int timeout)
        {
            if (!IsConnected())
                throw new CommunicationException("printer is not ready or not detected");

            bytesWritten = 0;
            IntPtr ptrInputBuffer = IntPtr.Zero;

            try
            {
                ptrInputBuffer = Marshal.AllocHGlobal(bytesToWrite);
                if (ptrInputBuffer == IntPtr.Zero)
                    throw new CommunicationException("Allocation of unmanaged write buffer failed!");

                // Throws if data has fewer than start + bytesToWrite bytes, before anything is
                // sent.
                Marshal.Copy(data, start, ptrInputBuffer, bytesToWrite);
                bool status = Iomem.WritePebble(_hPrinter, ptrInputBuffer, bytesToWrite);

                if (!status)
                {
                    throw new CommunicationException("Evolis.Iomem.WritePebble failed");
                }

                // All or nothing: either every requested byte counts as written or an exception
                // has been thrown.
                bytesWritten = bytesToWrite;
            }
            finally
            {
                Marshal.FreeHGlobal(ptrInputBuffer);
            }
        }

        /// <summary>
        /// Liefert eine Internal-ID des Kommunikationsobjekts.
        /// </summary>
        public override int InternalID => GetHashCode();

        /// <summary>
        /// Liefert ggf. eine innere (untergeordnete) Kommunikationsebene;
        /// hier keine, daher <see langword="null"/>.
        /// </summary>
        public override Communication InnerCommunication => null;

        /// <summary>
        /// Liefert die Eigenschaften dieser Kommunikationsinstanz.
        /// </summary>
        /// <returns>Eigenschaftsobjekt dieser Kommunikationsinstanz.</returns>
        public override Properties GetProperties()
        {
            return _properties;
        }

        /// <summary>
        /// Setzt die Eigenschaften in die Kommunikationsinstanz.
        /// </summary>
        /// <param name="props">Eigenschaftsobjekt für diese Kommunikationsinstanz.</param>
        public override void ApplyProperties(Properties props)
        {
            if (props == null)
            {
                throw new ArgumentNullException("props");
            }
            // Only EvolisProperties are accepted. Other Properties types raise ArgumentException.
            var p = props as EvolisProperties;
            if (p == null)
            {
                throw new ArgumentException("props");
            }

            // An open handle is not reopened. A changed PrinterName only takes effect after
            // Disconnect and a new Connect.
            _properties = p;
        }

        /// <summary>
        /// Gibt die verwendeten Ressourcen des Objekts frei.
        /// </summary>
        /// <param name="disposing">Gibt <see langword="true"/> an, um verwaltete sowie nicht verwaltete
        /// Ressourcen freizugeben; <see langword="false"/> um nur nicht verwaltete Ressourcen freizugeben.</param>
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (!Disposed)
                {

                    // The native handle is closed whether or not disposing is true.
                    ClosePrinter();

                    if (_properties != null)
                    {
                        _properties.Dispose();
                        _properties = null;
                    }

                    Disposed = true;
                }
            }
            finally
            {
                // Runs even if closing the printer throws, so the base class still finishes its
                // cleanup.
                base.Dispose(disposing);
            }
        }

        private void ClosePrinter()
        {
            if (_hPrinter != IntPtr.Zero)
            {
                Iomem.ClosePebble(_hPrinter);
                // Reset to zero so that IsConnected reports false and a second close never reaches
                // ClosePebble.
                _hPrinter = IntPtr.Zero;
            }
        }
    }
}
