using System;
using System.Collections.Generic;
using TorvoZo.Communications;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
    public sealed class OposIO : IBll4MessageCommunication
    {
        private Communication _comm;
        private SecuritySession _securitySession;
        private bool _useSecureComm;

        internal void EnableEncryption()
        {
            // Resetting the session forces a new key exchange that uses the key id chosen by this
            // flag.
            _useSecureComm = true;
            ResetSecuritySession();
        }

        internal void DisableEncryption()
        {
            _useSecureComm = false;
            ResetSecuritySession();
        }

        #region Constants

        private class Constants
        {
            public const byte HOST_ID = 0x00;
            public const byte DEVICE_ID = 0x01;
            public const byte US = 0x1F;
            public const byte EOT = 0x04;
            public const byte STX = 0x02;
            public const byte ETX = 0x03;
            public const byte STUFFING = 0xA0;

            // This class shouldn't be instantiated
            private Constants()
            {
            }
        }

        #endregion

        #region SecuritySession

        private class SecuritySession
        {
            public SecuritySession()
            {
            }
        }

        #endregion

        #region Constructor, IO methods

        /// <summary>
        /// Initializes a new OposIO instance.
        /// </summary>
        /// <param name="comm"></param>
        public OposIO(Communication comm)
        {
            if (comm == null)
                throw new ArgumentNullException("comm", "The specified communication instance must not be null!");

            _comm = comm;
        }

        #endregion

        #region Security

        private OposSecurity _securityModule = new OposSecurity();

        /// <summary>
        /// Starts security session, if not already started.
        /// Exchanges the session keys between host and device, sets the own session key into the HID device.
        /// For security reasons, the session key is only valid for one device operation, e.g. a print ticket, 
        /// read or erase ticket operation etc.
        /// After one of these operations, the security session (implicit session key) is ended.
        /// If an operation fails, the session is also ended.
        /// </summary>
        public void StartSecuritySession()
        {
            byte[] request = _securityModule.GetOposKey(Constants.HOST_ID);
            if (_useSecureComm)
            {
                request = _securityModule.GetOposKey(Constants.DEVICE_ID);
            }

            // Write session key
            ResetReadAheadBuffer();
            // The session is still unset during this write, so its ack is read with the shorter
            // 500 ms timeout.
            WriteMessage(request, request.Length, 2500);

            // Read session key answer
            byte[] response = ReadMessage(2500);
            if (response == null || response.Length == 0)
                throw new DeviceException(DeviceErrorCode.MessageNoResponse);
            
            // 'F' (0x46) marks an error reply from the device. 0x46 messages are also never
            // encrypted by WriteMessage.
            if (response.Length == 2 && response[0] == 'F' && response[1] != 0x80)
                throw new DeviceException(DeviceErrorCode.MessageError, "OposIO.StartSecuritySession() - error received from device!");

            // 'v' is 0x76, the key exchange code. SendMessageImpl and WriteMessage test this same
            // code to skip starting a session and to skip encryption.
            if (response[0] != 'v')
                throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse, "OposIO.StartSecuritySession() - unexpected response receive from device!");

            // Check session key
            byte[] key = new byte[response.Length - 1];
            Array.Copy(response, 1, key, 0, key.Length);
            bool valid = _securityModule.CheckOposKey(key);
            if (!valid)
                throw new DeviceException(DeviceErrorCode.MessageError, "OposIO.StartSecuritySession() - key from device is invalid!");

            // The session is set only after the device key has passed the check. Any earlier throw
            // leaves it null, so the next send repeats the exchange.
            _securitySession = new SecuritySession();
        }

        /// <summary>
        /// Resets the current security session.
        /// </summary>
        public void ResetSecuritySession()
        {
            _securitySession = null;
        }

        /// <summary>
        /// Ends the security session.
        /// </summary>
        public void EndSecuritySession()
        {
            _securitySession = null;
        }

        /// <summary>
        /// Is the security session running?
        /// </summary>
        /// <returns></returns>
        public bool SecuritySessionIsInitialized()
        {
            bool isInitialized = _securitySession != null;
            return isInitialized;
        }

        /// <summary>
        /// Encrypts partial message without start and end byte, re-marks STX and ETX and returns encrypted message.
        /// </summary>
        /// <param name="message"></param>
        /// <returns></returns>
        public byte[] EncryptMessage(byte[] message)
        {
            if (message[0] != Constants.US)
                throw new ArgumentException("message start byte is missing", "message");

            if (message[message.Length - 1] != Constants.EOT)
                throw new ArgumentException("message end byte is missing", "message");

            List<byte> encryptedMessage = new List<byte>(message.Length);

            // 1.) Replace start sequence
            encryptedMessage.Add(Constants.STX);

            // 2.) Encrypt content (without start and end byte)
            byte[] content = new byte[message.Length - 2];
            Array.Copy(message, 1, content, 0, message.Length - 2);
            byte[] encryptedContent = _securityModule.Crypt(content);

            for (int i = 0; i < encryptedContent.Length; i++)
            {
                encryptedMessage.Add(encryptedContent[i]);
            }

            // 3.) Replace end sequence
            encryptedMessage.Add(Constants.ETX);

            return encryptedMessage.ToArray();
        }

        /// <summary>
        /// Decrypts partial message without start and end byte, re-marks STX and ETX and returns decrypted message.
        /// </summary>
        /// <param name="message"></param>
        /// <returns></returns>
        public byte[] DecryptMessage(byte[] message)
        {
            if (message[0] != Constants.STX)
                throw new ArgumentException("message start byte is missing", "message");

            if (message[message.Length - 1] != Constants.ETX)
                throw new ArgumentException("message end byte is missing", "message");

            List<byte> decryptedMessage = new List<byte>(message.Length);

            // 1.) Replace start sequence
            decryptedMessage.Add(Constants.US);

            // 2.) Decrypt content (without stx, etx and checksum)
            byte[] content = new byte[message.Length - 3];
            Array.Copy(message, 1, content, 0, message.Length - 3);
            byte[] decryptedContent = _securityModule.Crypt(content);

            for (int i = 0; i < decryptedContent.Length; i++)
            {
                decryptedMessage.Add(decryptedContent[i]);
            }

            // 3.) Add checksum, replace end sequence
            decryptedMessage.Add(0xFF);
            decryptedMessage.Add(Constants.EOT);

            return decryptedMessage.ToArray();
        }

        /// <summary>
        /// Replaces reserved characters in message with stuffed characters and returns message with stuffed characters.
        /// </summary>
        /// <param name="message"></param>
        /// <returns></returns>
        private static byte[] DoStuffing(byte[] message)
        {
            // Bytewise copy, replace reserved characters...
            if (message[0] != Constants.US && message[0] != Constants.STX)
                throw new ArgumentException("message start byte is missing", "message");

            if (message[message.Length - 1] != Constants.EOT && message[message.Length - 1] != Constants.ETX)
                throw new ArgumentException("message end byte is missing", "message");

            // The capacity covers the worst case, in which every inner byte is stuffed into two.
            List<byte> stuffedMessage = new List<byte>(message.Length * 2);

            // 1.) Add first byte, unchanged
            stuffedMessage.Add(message[0]);

            // 2.) Search for reserved bytes in data and stuff them
            for (int i = 1; i < message.Length - 1; i++)
            {
                switch (message[i])
                {
                    case Constants.STX:
                    case Constants.ETX:
                    case Constants.EOT:
                    case Constants.US:
                    case Constants.STUFFING:
                        // Stuff that byte!
                        stuffedMessage.Add(Constants.STUFFING);
                        // Reserved bytes become 0xA0 followed by the byte minus 0xA0, wrapping at
                        // 256: 0x02 becomes A0 62, 0x03 becomes A0 63, 0x04 becomes A0 64, 0x1F
                        // becomes A0 7F and 0xA0 becomes A0 00. None of the second bytes is
                        // reserved, so STX, ETX, EOT and US can appear only as frame boundaries.
                        stuffedMessage.Add((byte)(message[i] - Constants.STUFFING));
                        break;
                    default:
                        stuffedMessage.Add(message[i]);
                        break;
                }
            }

            // 3.) Add last byte, unchanged
            stuffedMessage.Add(message[message.Length - 1]);

            return stuffedMessage.ToArray();
        }

        /// <summary>
        /// Replaces reserved characters in message with stuffed characters and returns message with stuffed characters.
        /// </summary>
        /// <param name="message"></param>
        /// <returns></returns>
        private static List<byte> DoStuffing(List<byte> message)
        {
            // Bytewise copy, replace reserved characters...
            if (message[0] != Constants.US && message[0] != Constants.STX)
                throw new ArgumentException("message start byte is missing", "message");

            if (message[message.Count - 1] != Constants.EOT && message[message.Count - 1] != Constants.ETX)
                throw new ArgumentException("message end byte is missing", "message");

            List<byte> stuffedMessage = new List<byte>(message.Count * 2);

            // 1.) Add first byte, unchanged
            stuffedMessage.Add(message[0]);

            // 2.) Search for reserved bytes in data and stuff them
            for (int i = 1; i < message.Count - 1; i++)
            {
                switch (message[i])
                {
                    case Constants.STX:
                    case Constants.ETX:
                    case Constants.EOT:
                    case Constants.US:
                    case Constants.STUFFING:
                        // Stuff that byte!
                        stuffedMessage.Add(Constants.STUFFING);
                        stuffedMessage.Add((byte)(message[i] - Constants.STUFFING));
                        break;
                    default:
                        stuffedMessage.Add(message[i]);
                        break;
                }
            }

            // 3.) Add last byte, unchanged
            stuffedMessage.Add(message[message.Count - 1]);

            return stuffedMessage;
        }

        /// <summary>
        /// Undoes reserved character stuffing and returns unstuffed message.
        /// </summary>
        /// <param name="message"></param>
        /// <returns></returns>
        private static byte[] DoUnstuffing(byte[] message)
        {
            // Bytewise copy, unstuff reserved characters...
            if (message[0] != Constants.US && message[0] != Constants.STX)
                throw new ArgumentException("message start byte is missing", "message");

            if (message[message.Length - 1] != Constants.EOT && message[message.Length - 1] != Constants.ETX)
                throw new ArgumentException("message end byte is missing", "message");

            List<byte> unstuffedMessage = new List<byte>(message.Length);

            // 1.) Add first byte, unchanged
            unstuffedMessage.Add(message[0]);

            // 2.) Search for stuffed bytes in data and unstuff them
            for (int i = 1; i < message.Length - 1; i++)
            {
                if (message[i] == Constants.STUFFING)
                {
                    i++;
                    // Reverses the stuffing by adding 0xA0 with wrap-around: A0 62 gives 0x02, and
                    // A0 00 gives 0xA0.
                    unstuffedMessage.Add((byte)(message[i] + Constants.STUFFING));
                }
                else
                {
                    unstuffedMessage.Add(message[i]);
                }
            }

            // 3.) Add last byte, unchanged
            unstuffedMessage.Add(message[message.Length - 1]);

            // 4.) Return unstuffed message
            return unstuffedMessage.ToArray();
        }

        /// <summary>
        /// Creates a protocol message around the actual device message.
        /// </summary>
        /// <param name="message"></param>
        /// <param name="encrypt"></param>
        /// <returns></returns>
        public static byte[] CreateProtocolMessage(byte[] message, bool encrypt)
        {
            List<byte> bll4Message = new List<byte>(message.Length + 5);

            // 1.) Fill message: US 0x01 0x00 <message> <checksum> EOT (+ stuffing of reserved bytes)
            bll4Message.Add(Constants.US);
            bll4Message.Add(Constants.DEVICE_ID);
            bll4Message.Add(Constants.HOST_ID);

            // Message
            for (int i = 0; i < message.Length; i++)
            {
                bll4Message.Add(message[i]);
            }

            // Checksum
            byte checksum = DeviceHelper.CalculateChecksum(bll4Message, 1, bll4Message.Count - 1);
            bll4Message.Add(checksum);

            // EOT 
            bll4Message.Add(Constants.EOT);

            // 2.) Do stuffing
            bll4Message = DoStuffing(bll4Message);

            return bll4Message.ToArray();
        }

        #endregion

        #region Read ahead buffer

        private List<byte> _readAheadBuffer = new List<byte>(512);
        private int _readAheadBufferIndex = -1;

        private void AddBuffer(byte[] addBuffer)
        {
            lock (_readAheadBuffer)
            {
                for (int i = 0; i < addBuffer.Length; i++)
                {
                    _readAheadBuffer.Add(addBuffer[i]);
                }
            }
        }

        private void ResetReadAheadBuffer()
        {
            lock (_readAheadBuffer)
            {
                _readAheadBufferIndex = -1;
                // The buffer is cleared only here. Bytes that arrive after a frame's end, such as
                // a reply read in the same chunk as an ack, stay buffered for the next
                // ReadMessage.
                _readAheadBuffer.Clear();
            }
        }

        private byte ReadNextByte(int timeout)
        {
            lock (_readAheadBuffer)
            {
                // Read next character
                _readAheadBufferIndex++;

                // The index runs one past the buffered bytes only when they are used up. In that
                // case one more chunk of up to 512 bytes is read and appended, and the incremented
                // index then points to its first byte.
                if (_readAheadBuffer.Count == 0 || _readAheadBufferIndex > _readAheadBuffer.Count - 1)
                {
                    byte[] read = ReadCommunication(timeout);
                    if (read.Length == 0)
                    {
                        _readAheadBufferIndex--;
                        throw new DeviceException(DeviceErrorCode.MessageNoResponse);
                    }

                    // AddBuffer takes the same lock again on the same thread. This works because
                    // Monitor locks are reentrant.
                    AddBuffer(read);
                }

                byte nextByte = _readAheadBuffer[_readAheadBufferIndex];
                return nextByte;
            }
        }

        #endregion

        #region IO

        private bool IsPrintTicketMessage(byte[] message)
        {
            // Print ticket messages start with function "ProcessTicket" (0x40 0x49)
            bool printTicketMsg = message.Length >= 2
                             && message[0] == 0x40
                             && message[1] == 0x49;
            return printTicketMsg;
        }

        private bool IsEraseTicketMessage(byte[] message)
        {
            // Erase ticket messages start with 0x40 0x66
            bool eraseTicketMsg = message.Length >= 2
                               && message[0] == 0x40
                               && message[1] == 0x66;
            return eraseTicketMsg;
        }

        /// <summary>
        /// Sends a message, expects ack or response.
        /// </summary>
        /// <param name="message"></param>
        /// <param name="length"></param>
        /// <param name="timeout"></param>
        public byte[] SendMessage(byte[] message, int length, int timeout)
        {
            byte[] response = SendMessageImpl(message, length, timeout);

            // The session is ended after a print (0x40 0x49) or an erase (0x40 0x66), so the next
            // operation needs a new key exchange. If the send fails, the catch in SendMessageImpl
            // has already ended it.
            if (IsEraseTicketMessage(message) || IsPrintTicketMessage(message))
                EndSecuritySession();

            return response;
        }

        /// <summary>
        /// Sends a message, expects ack or response.
        /// </summary>
        /// <param name="message"></param>
        /// <param name="length"></param>
        /// <param name="timeout"></param>
        private byte[] SendMessageImpl(byte[] message, int length, int timeout)
        {
            byte[] response = new byte[0];
            // The session is started lazily here, outside the try. Key exchange messages (0x76)
            // are sent without one.
            if (!SecuritySessionIsInitialized() && message[0] != 0x76)
                StartSecuritySession();

            try
            {
                WriteMessage(message, length, timeout);
                response = ReadMessage(timeout);
            }
            catch
            {
                // Any failure while writing or reading ends the session, so the next send starts
                // with a fresh key exchange.
                EndSecuritySession();
                throw;
            }

            return response;
        }

        /// <summary>
        /// Writes a message.
        /// </summary>
        /// <param name="message"></param>
        /// <param name="length"></param>
        /// <param name="timeout"></param>
        public void WriteMessage(byte[] message, int length, int timeout)
        {
            // Encrypt messages only if:
            // - It is not a key exchange or 0x46 message
            // - and security session is initialized
            bool encrypt = SecuritySessionIsInitialized() && message[0] != 0x76 && message[0] != 0x46;

            // 1.) Wrap message in Osca message
            byte[] encodedMessage = new byte[3 + 2 + length];
            int iem = 0;
            encodedMessage[iem++] = Constants.US;						// Protocol control: US = 0x1F (Milestone handshake)
            encodedMessage[iem++] = Constants.DEVICE_ID;				// Protocol control: 0x01
            encodedMessage[iem++] = Constants.HOST_ID;					// Protocol control: 0x00
            // Only the first length bytes are sent. The encryption test above reads message[0]
            // regardless of length.
            Array.Copy(message, 0, encodedMessage, iem, length);		// Message...            
            iem += length;
            // The checksum is taken over the ID bytes and payload of the plain frame, before
            // encryption. When encrypting, the checksum byte is encrypted along with the content.
            encodedMessage[iem++] = DeviceHelper.CalculateChecksum(encodedMessage, 1, iem - 1);		// Checksum over ID/message
            encodedMessage[iem++] = Constants.EOT;						// Protocol control: EOT = 0x04

            // 2.) Encrypt message
            if (encrypt)
                encodedMessage = EncryptMessage(encodedMessage);

            // 3.) Stuff reserved characters with STUFFING in between
            byte[] stuffedMessage = DoStuffing(encodedMessage);

            // 4.) Write message
            WriteCommunication(stuffedMessage, stuffedMessage.Length, timeout);

            // 5.) Read ack
            System.Threading.Thread.Sleep(1);
            ReadAck();
        }

        /// <summary>
        /// Reads a message and sends ack. Returns decrypted message.
        /// </summary>
        /// <param name="timeout"></param>
        public byte[] ReadMessage(int timeout)
        {
            byte[] decodedMessage = new byte[0];

            // 1.) Wait for US = 0x1F (Milestone handshake) or STX
            List<byte> stuffedMessage = new List<byte>(512);
            bool messageStarted = false;
            bool messageStopped = false;
            while (messageStopped == false)
            {
                byte nextByte = this.ReadNextByte(timeout);

                switch (nextByte)
                {
                    case Constants.STX:
                        messageStarted = true;
                        // A new start byte discards any partial frame. Bytes that arrive before a
                        // start byte are ignored.
                        stuffedMessage.Clear();
                        stuffedMessage.Add(nextByte);
                        break;
                    case Constants.ETX:
                    case Constants.EOT:
                        #region Unstuff, check message

                        // 3.) Wait for EOT = 0x04
                        if (!messageStarted)
                            break;

                        messageStarted = false;
                        messageStopped = true;
                        stuffedMessage.Add(nextByte);

                        // 4.) Check size
                        if (stuffedMessage.Count < 6)
                            throw new DeviceException(DeviceErrorCode.MessageNotComplete);

                        // 5.) Undo stuffing
                        byte[] unstuffedMessage = stuffedMessage.ToArray();
                        byte[] decryptedMessage = DoUnstuffing(unstuffedMessage);

                        // 6.) Calculate checksum 
                        byte calculatedChecksum = DeviceHelper.CalculateChecksum(decryptedMessage, 1, decryptedMessage.Length - 3);
                        // The checksum is checked on the frame as received, so an encrypted reply
                        // is verified before it is decrypted.
                        if (calculatedChecksum != decryptedMessage[decryptedMessage.Length - 2])
                            throw new DeviceException(DeviceErrorCode.MessageError, "message checksum error");

                        // 7.) Take decrypted message if message is encrypted, remove protocol control bytes
                        if (decryptedMessage[0] == Constants.STX)
                            decryptedMessage = DecryptMessage(decryptedMessage);

                        // This drops US, the two ID bytes, the checksum and EOT. For example, a
                        // 10-byte frame yields a 5-byte payload.
                        decodedMessage = new byte[decryptedMessage.Length - 5];
                        Array.Copy(decryptedMessage, 3, decodedMessage, 0, decryptedMessage.Length - 5);
                        #endregion

                        return decodedMessage;

                    case Constants.US:
                        messageStarted = true;
                        stuffedMessage.Clear();
                        stuffedMessage.Add(nextByte);
                        break;
                    default:
                        if (messageStarted)
                        {
                            stuffedMessage.Add(nextByte);
                        }
                        break;
                }
            }

            return decodedMessage;
        }

        /// <summary>
        /// Uses a default retry value of 1 (once).
        /// Read acknowledge char from actual device message.
        /// </summary>
        public void ReadAck()
        {
            #region Set timeout with or without security session

            int timeout = 500;
            // Acks wait 2500 ms while a session is running and 500 ms otherwise.
            if (SecuritySessionIsInitialized())
                timeout = 2500;
            #endregion

            ReadAck(1, timeout);
        }

        /// <summary>
        /// Read acknowledge char from actual device message.
        /// </summary>
        public void ReadAck(int retryMax, int timeout)
        {
            int retry = 0;
            byte[] ack;
            do
            {
                ack = this.ReadMessage(timeout);
                // An ack is a frame whose payload starts with 0x51. A frame that is not an ack is
                // still consumed, and with retryMax 1 it is lost.
                if (ack.Length > 0 && ack[0] == 0x51) return;
                retry++;
            } while (retry < retryMax);

            throw new DeviceException(DeviceErrorCode.MessageNoAcknowledge);
        }

        /// <summary>
        /// Write acknowledge.
        /// </summary>
        public void WriteAck()
        {
        }

        /// <summary>
        /// Writes data to communication.
        /// </summary>
        /// <param name="message"></param>
        /// <param name="length"></param>
        /// <param name="timeout"></param>
        public void WriteCommunication(byte[] message, int length, int timeout)
        {
            int writeLength = 0;

            try
            {
                this._comm.Write(message, message.Length, out writeLength, timeout);
            }
            catch (CommunicationException e)
            {
                throw new DeviceException(DeviceErrorCode.MessageWriteError, e);
            }

            // A short write is treated as a failure, just like a CommunicationException.
            if (writeLength != message.Length)
                throw new DeviceException(DeviceErrorCode.MessageWriteError);
        }

        /// <summary>
        /// Reads data from communication.
        /// </summary>
        /// <param name="timeout"></param>
        public byte[] ReadCommunication(int timeout)
        {
            byte[] message = new byte[0];

            int readLength = 0;
            byte[] buffer = new byte[512];
            try
            {
                this._comm.Read(ref buffer, buffer.Length, out readLength, timeout);
            }
            catch (CommunicationException e)
            {
                throw new DeviceException(DeviceErrorCode.MessageReadError, e);
            }

            // The result is trimmed to the bytes actually read and may be empty. ReadNextByte
            // turns an empty read into MessageNoResponse.
            message = new byte[readLength];
            Array.Copy(buffer, message, readLength);

            return message;
        }

        #endregion
    }
}
