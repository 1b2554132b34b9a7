/*
 * Frames and exchanges messages with a key detector over a Communication channel. Each framed
 * write adds a two-byte header (0x01, 0x00) and, unless it is itself an acknowledge, waits for a
 * 0x51 acknowledge from the device. Each framed read strips the header and answers any payload not
 * starting with 0x51 with an acknowledge of its own. The Raw variants pass bytes through without
 * header or acknowledgement, and SendMessage pairs one write with one read.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Text;

using TorvoZo.Communications;
using TorvoZo.Diagnostics;

namespace TorvoZo.Devices
{
    /// <summary>
    /// The class encapsulates sending and receiving of messages from 
    /// the DUO IO Key detector. For the message format, see 
    /// Document "0_D20098_sysSpecDMF_KeyDetector_Input_V08.03" 
    /// from the 29.05.2009  
    /// </summary>
    public class KeyDetectorDuoIO : IBll4MessageCommunication 
    {
		protected class Constants
		{
			/// <summary>
			/// Single acknowledge payload; ReadMessage and ReadAck test the first payload byte
			/// against this same value 0x51.
			/// </summary>
			public static Byte[] AckMessage = { 0x51 };
		}

        private Communication _comm;
        internal Communication Communication
        {
            get { return _comm; }
        }

        public KeyDetectorDuoIO(Communication comm)
        {
            if (comm == null)
                throw new ArgumentNullException("comm", "The specified communication instance must not be null!");
                        
            _comm = comm;
        }

        #region IBll4MessageCommunication members

        public Byte[] SendMessage(Byte[] message, Int32 length, Int32 timeout)
        {
            Byte[] resp = new Byte[0];

            // The write always uses a fixed 2500 ms; the caller's timeout only applies to reading
            // the response.
            WriteMessage(message, length, 2500);
            resp = ReadMessage(timeout);

            return resp;
        } // SendMessage

        public Byte[] SendMessageRaw(Byte[] message, Int32 length, Int32 timeout)
        {
            Byte[] resp = new Byte[0];

            WriteMessageRaw(message, length, 2500);
            resp = ReadMessageRaw(timeout);

            return resp;
        } // SendMessageRaw

        public void WriteMessage(Byte[] message, Int32 length, Int32 timeout)
        {
            WriteMessage(message, length, timeout, false);
        } // WriteMessage

        private void WriteMessage(Byte[] message, Int32 length, Int32 timeout, Boolean isAckMsg)
        {
            // length must not exceed message.Length; a 3-byte payload becomes a 5-byte frame.
            Byte[] transferMsg = new Byte[ length + 2];

            transferMsg[0] = 0x01;      // Adress
            transferMsg[1] = 0x00;      // Data (always 0)
            Array.Copy(message, 0, transferMsg, 2, length);

            Int32 writeLength = 0;

            // Write the message:
            _comm.Write(transferMsg, transferMsg.Length, out writeLength, timeout);
            // A partial write throws. Acknowledge frames skip ReadAck so that sending an ack never
            // waits for an ack of the ack.
            if (writeLength != transferMsg.Length)
                throw new DeviceException(DeviceErrorCode.MessageWriteError);

            // Now proceed with the answer:
            // A 'Q' must be received, we will not go on if this cannot be assured:
            if (!isAckMsg)
                ReadAck();
        } // WriteMessage

        public Byte[] ReadMessage(Int32 timeout)
        {
            Byte[] resp = new Byte[0];
            Int32 readLength = 0;
            Byte[] buffer = new Byte[512];

            _comm.Read(ref buffer, buffer.Length, out readLength, timeout);            
            if (readLength == 0)
                throw new DeviceException(DeviceErrorCode.MessageReadError);

            // Drops the two header bytes; a read of 1 or 2 bytes yields an empty payload rather
            // than an error, e.g. 5 bytes read gives a 3-byte payload.
            if (readLength > 2)
            {
                resp = new Byte[readLength - 2];
                Array.Copy(buffer, 2, resp, 0, readLength - 2 );
            }

            // Non-ack payloads are acknowledged here, so messages read while ReadAck is waiting
            // are acknowledged and then discarded.
            if (resp.Length > 0)
                if (resp[0] != 0x51)
                    WriteAck();

            return resp;
        } // ReadMessage

        public void ReadAck()
        {
            ReadAck(3, 1000);
        }

        /// <summary>
        /// The do-while always reads at least once, even if retryMax is zero or negative. A read of
        /// zero bytes throws from ReadMessage instead of counting as a retry.
        /// </summary>
        public void ReadAck(Int32 retryMax, Int32 timeout)
        {
            Int32 retries = 0;
            Byte[] ack;

            do
            {
                ack = ReadMessage(timeout);
                if (ack.Length > 0)
                    if (ack[0] == 0x51)
                        return;
            }
            while (++retries < retryMax);

            throw new DeviceException(DeviceErrorCode.MessageNoAcknowledge);
        }

        public void WriteAck()
        {
            WriteMessage(Constants.AckMessage, Constants.AckMessage.Length, 2500, true);
        } // WriteAck

        public void WriteMessageRaw(Byte[] message, Int32 length, Int32 timeout)
        {
            Int32 writeLength = 0;

            // Write the message:
            _comm.Write(message, length, out writeLength, timeout);
            if (writeLength != length)
                throw new DeviceException(DeviceErrorCode.MessageWriteError);
        }

        /// <summary>
        /// Unlike ReadMessage, nothing read returns an empty array without throwing, and no header
        /// is removed.
        /// </summary>
        public Byte[] ReadMessageRaw(Int32 timeout)
        {
            Int32 readLength = 0;
            Byte[] buffer = new Byte[512];

            _comm.Read(ref buffer, buffer.Length, out readLength, timeout);
            Byte[] resp = new Byte[0];
            if( readLength > 0 )
            {
                resp = new Byte[readLength];
                Array.Copy(buffer, 0, resp, 0, readLength);
            }
            return resp;
        } // ReadMessageRaw

        #endregion

        /// <summary>
        /// Writes each byte as "0xNN " after a 12-hour clock timestamp with milliseconds.
        /// </summary>
        private void TraceCommOperation(Byte[] data, Int32 length)
        {
            DateTime now = DateTime.Now;

            StringBuilder sb = new StringBuilder();
            for (Int32 i = 0; i < length; i++)
                sb.AppendFormat("0x{0:X2} ", data[i]);        

            Trace.Write(
                String.Format( CultureInfo.InvariantCulture, "{0} - {1}", now.ToString("hh:mm:ss,fff", CultureInfo.InvariantCulture), sb.ToString()),
                TraceLevel.Info4,
                "CDL-Comm", "CDL");
        }

    } // class KeyDetectorDuoIO
} // namespace TorvoZo.Devices
