/*
 * Frames byte messages for a communication link and parses framed replies. WriteMessage encodes a
 * message between a US and an EOT byte, with two control bytes, a hex-text payload and a
 * complemented checksum. It writes the frame behind a fixed four-byte prefix and then waits in
 * ReadAck for an acknowledge frame. ReadMessage scans received bytes for a US to EOT frame and
 * checks its size and checksum. It decodes the frame, acknowledges it unless it is itself an
 * acknowledge, and keeps any bytes after the EOT in a one-shot buffer for the next read.
 */
#region Source code

using System;
using System.Globalization;
using System.Text;
using System.Diagnostics.CodeAnalysis;
using TorvoZo.Communications;
using TorvoZo.Diagnostics;
using TorvoZo.Common.Time;

namespace TorvoZo.Devices
{
	
	// StyleCop: I don't get it why StyleCop hates to have "Tx" in the name!
	[SuppressMessage("Microsoft.Naming", "CA1706:ShortAcronymsShouldBeUppercase")]
	public class Cox70TxIO : IBll4MessageCommunication
	{
		/// <summary>
		/// Every write and read below goes through this Communication.
		/// </summary>
		public Cox70TxIO(Communication communication)
		{
			_comm = communication;
		}

		private Communication _comm;
		/// <summary>
		/// Holds bytes received after the end of the last parsed frame; null or empty means nothing
		/// is pending.
		/// </summary>
		private byte[] _buffer;

		/// <summary>
		/// Each control byte is sent as two characters at the start of every outgoing frame and
		/// counted in its checksum.
		/// </summary>
		private const byte _ctrl1 = 1;
		private const byte _ctrl2 = 0;
		/// <summary>
		/// Retry count and per-read timeout used by the parameterless ReadAck.
		/// </summary>
		private const int MaxTries = 3;
		private const int Timeout = 1000;
		
		/// <summary>
		/// Writes the high and then the low nibble of _byte as two characters from _convert at
		/// dest[index] and dest[index+1]. It adds both characters to checksum and returns 2 so the
		/// caller can advance its write index.
		/// </summary>
		private static int ToAscii(byte _byte, ref byte[] dest, int index, ref int checksum)
		{
			checksum += dest[index++] = _convert[_byte>>4];
			checksum += dest[index] = _convert[_byte%16];
			return 2;
		}
		
		private static bool IsHexDigit(byte b)
		{
			if (
				((b >= '0') && (b <= '9')) ||	// 0 - 9
				((b >= 'A') && (b <= 'F')) ||	// A - F
				((b >= 'a') && (b <= 'f')))	// a - f
				return true;

			return false;
		}
		
		/// <summary>
		/// Each character is upper-cased and offset by 0x30, so '0'-'9' index entries 0-9 and
		/// 'A'-'F' entries 17-22 of _ToHex. The first character supplies the high nibble and the
		/// second the low nibble. IsHexDigit keeps the other indices from being reached, and a pair
		/// with any non-hex character yields 0.
		/// </summary>
		private static byte ToHex(byte b0, byte b1)
		{
			if (IsHexDigit(b0) && IsHexDigit(b1))
				return (byte)((_ToHex[(byte)Char.ToUpperInvariant((char)b0)-0x30] & 0xF0) | (_ToHex[(byte)Char.ToUpperInvariant((char)b1)-0x30] & 0x0F));
			else
				return 0;
		}
		
		private void ClearBuffer()
		{
			_buffer = null;
		}

		/// <summary>
		/// Reading hands over the pending bytes and clears them, so each leftover chunk is consumed
		/// at most once.
		/// </summary>
		private byte[] Buffer
		{
			get
			{
				byte[] bak = _buffer;
                ClearBuffer();
				return bak;
			}
			set
			{
				_buffer = value;
			}
		}

		private bool IsBufferEmpty()
		{
			return (_buffer == null || _buffer.Length == 0);
		}

		/// <summary>
		/// Copies the range into a new array so the stored leftover does not share the caller's
		/// array.
		/// </summary>
		private void ToBuffer(byte[] buf, int index, int length)
		{
			byte[] _buf = new byte[length];
			Array.Copy(buf, index, _buf, 0, length);
			Buffer = _buf;
		}

		#region IBll4MessageCommunication Members

		/// <summary>
		/// WriteMessage already waits for the device's acknowledge using ReadAck's default timeout,
		/// not this one. ReadMessage then waits for the actual reply with the given timeout.
		/// </summary>
		public byte[] SendMessage(byte[] message, int length, int timeout)
		{
			WriteMessage(message, length, timeout);
			return ReadMessage(timeout);
		}

		#endregion

		public void WriteMessage(byte[] message, int length, int timeout)
		{			
			WriteMessage(message, length, timeout, false);
		}

		private void WriteMessage(byte[] message, int length, int timeout, bool isAckMsg)
		{
			// Sized for the worst case: US, four control characters, up to two raw command bytes,
			// two characters per remaining byte, two checksum characters and EOT. For a one-byte
			// message the frame is 1+4+1+2+1 = 9 bytes.
			byte[] mes = new byte[length * 2 + 16];
			// Unless this is an acknowledgement, leftover received bytes are dropped so that an
			// earlier reply is not taken as the answer to this message.
			if (!isAckMsg)
				ClearBuffer();
			int targetIndex = 0;
			int sourceIndex = 0;
			int checksum = 0;
			mes[targetIndex++] = Constants.US;
			targetIndex += ToAscii(_ctrl1, ref mes, targetIndex,ref checksum);
			targetIndex += ToAscii(_ctrl2, ref mes, targetIndex, ref checksum);
			// The first byte goes out raw, not hex-encoded; ReadMessage reads it back from the
			// fifth position after US.
			mes[targetIndex++] = message[0];
			checksum += message[0];
			// A command starting with '@' also sends a nonzero second byte raw; in every case
			// sourceIndex then moves past the bytes already sent.
			if (length > 1)
				if (message[0]==(byte)'@' && message[1]!=0)
				{
					mes[targetIndex++] = message[++sourceIndex];
					checksum += message[sourceIndex];
				}
			++sourceIndex;
			
			for(; sourceIndex < length; sourceIndex++)
			{
				targetIndex += ToAscii(message[sourceIndex], ref mes, targetIndex, ref checksum);
			}
			
			int dummy = 0;
			// The checksum's bitwise complement is truncated to one byte and appended as two
			// characters. It goes into a separate dummy sum so the checksum characters are not
			// added to the checksum itself.
			targetIndex += ToAscii((byte)(~checksum), ref mes, targetIndex,ref dummy);
			mes[targetIndex++] = Constants.EOT;
			WriteCommunication(mes, targetIndex, timeout);
			// Only ordinary messages wait in ReadAck. Acknowledges are not acknowledged, so
			// WriteAck, called from inside ReadMessage, does not start another read.
			if (!isAckMsg)
			{
				ReadAck();
			}
		}

		public byte[] ReadMessage(int timeout)
		{	
			// One deadline from this start time covers every read, including those that extend a
			// partial frame; if it passes without a valid frame, MessageNoResponse is thrown.
			DateTime start = DateTime.Now;
			byte[] dataRead = null;

			do
			{	
				// Leftover bytes from the previous frame are parsed before anything new is read
				// from the link.
				if (IsBufferEmpty())
				{
					dataRead = ReadCommunication(timeout);
				}
				else
				{
					dataRead = Buffer;
				}

				bool messageExists = false;
				int msgIndex = 0;
				int index = 0;
				byte[] result = null;
				do
				{
					// When an open frame runs past the end of the data, more bytes are read and
					// appended, and the scan continues at the same index.
					if (index >= dataRead.Length)
					{
						ClearBuffer();
						byte[] more = ReadCommunication(timeout);
						byte[] joined = new byte[dataRead.Length + more.Length];
						Array.Copy(dataRead, joined, dataRead.Length);
						Array.Copy(more, 0, joined, dataRead.Length, more.Length);
						dataRead = joined;
					}
					while (index < dataRead.Length)
					{
						byte actValue = dataRead[index];
						switch (actValue)
						{
							// A later US restarts the frame, discarding whatever was collected
							// since the previous one.
							case Constants.US:
								messageExists = true;
								msgIndex = index + 1;
								break;
							case Constants.EOT:
								if (messageExists)
								{
									int dataLength = index - msgIndex;
									int restlength = dataRead.Length - (index + 1);
									// Bytes after this EOT are kept for the next ReadMessage call,
									// whether or not this frame proves valid.
									if (restlength > 0)
									{
										ToBuffer(dataRead, (index + 1), restlength);
									}
									
									// The body between US and EOT is four control characters, one
									// raw command byte and two checksum characters (7), plus two
									// characters per data byte. Its length must therefore be odd
									// and at least 7; for example, a body of 11 decodes to
									// (11-7)/2+1 = 3 bytes.
									if (dataLength >= 7 && ((dataLength & 1) != 0))
									{
										byte checkSumComputed = 0;
										// Sums the body without its two checksum characters,
										// complements the sum and compares it as two _convert
										// characters, mirroring WriteMessage.
										for (int i = msgIndex; i < (index-2); i++)
											checkSumComputed += dataRead[i];
										checkSumComputed = (byte)~checkSumComputed;
										
										int resindex = 0;
										result = new byte[(index - msgIndex - 7) / 2 + 1];

										if (dataRead[index-2] != _convert[checkSumComputed>>4] || 
											dataRead[index-1] != _convert[checkSumComputed%16])
										{
											Trace.Write
												("Cox70TxIO.ReadMessage: Checksum error, message ignored.");
											// This break leaves only the switch, so scanning
											// resumes after this EOT in search of another frame.
											messageExists = false;
											break;
										}
										
										// msgIndex moves to the raw command byte, so the loop
										// below starts at the first hex pair after it.
										result[resindex++] = dataRead[msgIndex += 4];
										for (int i = msgIndex + 1; i < index - 2; i += 2)
										{						
											result[resindex++] = ToHex(dataRead[i], dataRead[i+1]);
										}
										// Every decoded frame except an acknowledge is answered
										// with an acknowledge before it is returned.
										if (dataRead[msgIndex] != Constants.AckMessage[0])
											WriteAck();
										return result;
									}
										
									messageExists = false;
									Trace.Write(
										string.Format(
										CultureInfo.InvariantCulture,
										"Cox70TxIO.ReadMessage: message size error: size = {0}. Message ignored.",
										dataLength), 
										TraceLevel.Error,
										"Cox70Tx",
										"CDL");
								}
								break;
							default:
								// Inside a frame only letters and digits are accepted; any other
								// byte drops the frame, and the scan waits for the next US.
								if ((messageExists) && (!Char.IsLetterOrDigit((char)actValue)))
								{
								    Trace.Write
								        (
								            string.Format
								            (
								                CultureInfo.InvariantCulture,
								                "Cox70TxIO.ReadMessage: Invalid char {0} (0x{1:X2}) in message. Message ignored!",
								                Char.IsControl((char)actValue) ? '.' : (char)actValue, 
								                actValue), 
								            TraceLevel.Error,
								            "Cox70Tx",
								            "CDL");
									messageExists = false;
								}
								break;
						}
						index++;
					}
				} while (!TimeHelper.IsTimeExpired(start, timeout) && messageExists);
			} while (!TimeHelper.IsTimeExpired(start, timeout));
			
			throw new DeviceException(DeviceErrorCode.MessageNoResponse);
		}

		public void ReadAck()
		{
			ReadAck(MaxTries, Timeout);
		}
		
		/// <summary>
		/// Reads up to retryMax frames and returns on the first whose leading byte matches the
		/// acknowledge; other frames are discarded. A timeout inside ReadMessage throws instead of
		/// counting as a retry. After retryMax frames that are not acknowledges,
		/// MessageNoAcknowledge is thrown.
		/// </summary>
		public void ReadAck(int retryMax, int timeout)
		{
			int retryCount = 0;
			byte[] response;
			do
			{	
				response = ReadMessage(timeout);
				if(response[0] == Constants.AckMessage[0])
					return;
			} while (++retryCount < retryMax);
			throw new DeviceException(DeviceErrorCode.MessageNoAcknowledge);
		}
		
		public void WriteAck()
		{
			// Sent with isAckMsg set, so pending received bytes are kept and no acknowledge is
			// awaited.
			WriteMessage(Constants.AckMessage, Constants.AckMessage.Length, 1500, true);
		}

		private void WriteCommunication(byte[] message, int length, int timeout)
		{

			// A fixed four-byte sequence is put in front of every frame.
			byte[] mess = new byte[length + 4];
			mess[0] = 0x1B;
			mess[1] = (byte)'K';
			mess[2] = (byte)'D';
			mess[3] = 0x0D;
			Array.Copy(message, 0, mess, 4, length);
			int bytesWritten = 0;
			
			try 
			{
				_comm.Write(mess, mess.Length, out bytesWritten, timeout);
				// a pause of 1 ms after each write
				System.Threading.Thread.Sleep(1);
				
				// A partial write counts as a write error; a CommunicationException is wrapped
				// with the same error code.
				if(bytesWritten != mess.Length)
					throw new DeviceException(DeviceErrorCode.MessageWriteError);
			} 
			catch(CommunicationException exComm)
			{
				// Catch, wrap and re-throw exception
				throw new DeviceException(DeviceErrorCode.MessageWriteError, exComm);
			}
		}

		private byte[] ReadCommunication(int timeout)
		{	
			byte[] retMsg;
			int bytesRead = 0;
			// Reads at most 256 bytes per call; longer input arrives over later calls and
			// ReadMessage joins it.
			byte[] readBuffer = new byte[256];

			try
			{
				_comm.Read(ref readBuffer, readBuffer.Length, out bytesRead, timeout);
				// An empty read throws MessageReadError, which ends ReadMessage's loop at once
				// instead of waiting for its deadline.
				if(bytesRead ==0)
				{
					throw new DeviceException(DeviceErrorCode.MessageReadError);
				}
				retMsg = new byte[bytesRead];
				Array.Copy(readBuffer, retMsg, bytesRead);
			}
			catch(CommunicationException exComm)
			{
				// Catch, wrap and re-throw exception
				throw new DeviceException(DeviceErrorCode.MessageReadError, exComm);
			}
			return retMsg;
		}

        /// <summary>
        /// Formats the bytes as a hex list behind a 12-hour clock time with milliseconds and writes
        /// it at debug level.
        /// </summary>
        private void TraceCommOperation(byte[] data, int length)
        {
            DateTime myTime = DateTime.Now;
            StringBuilder sbMsg = new StringBuilder();
            for (int i = 0; i < length; i++)
            {
                sbMsg.AppendFormat("0x{0:X2} ", data[i]);
            }
            Trace.Write(
                string.Format(
                    CultureInfo.InvariantCulture,
                    "{0} - {1}",
                    myTime.ToString("hh:mm:ss,fff", CultureInfo.InvariantCulture),
                    sbMsg.ToString()),
                    TraceLevel.Debug,
                    "CDL-Comm",
                    "CDL");
        }

		#region Constants and Conversion

		private static byte[] _convert = new byte[] 
													  {
														  0x30, 0x31, 0x32, 0x33, 0x34, 0x35, 0x36, 0x37, 
														  0x38, 0x39, 0x41, 0x42, 0x43, 0x44, 0x45, 0x46
													  };

		private static byte[] _ToHex = new byte[] 
												   {
													   0x00, 0x11, 0x22, 0x33, 0x44, 0x55, 0x66, 0x77,
													   0x88, 0x99, 0xAA, 0xBB, 0xCC, 0xDD, 0xEE, 0xFF,
													   0x00, 0xAA, 0xBB, 0xCC, 0xDD, 0xEE, 0xFF
												   };

		/// <summary>
		/// The private constructor leaves this class as a holder of constants only.
		/// </summary>
		private class Constants
		{
			private Constants()
			{}

			public const byte US = 0x1F;
			public const byte EOT = 0x04;

			public static readonly byte[] AckMessage = new byte[] { 0x51 };
			public static readonly byte[] KeyDetectorEnable = new byte[] { 0x4B, 0x44 };
		}

        #endregion    
    }
}

#endregion
