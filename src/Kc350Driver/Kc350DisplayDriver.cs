/*
 * Drives a serial two-line, 20-character display. Init opens the port named by the display
 * parameter, checks a 7-byte configuration and rewrites it if needed, then clears the screen and
 * turns on the backlight. Display pads both lines, converts the text to one byte per character
 * using a remap table and a translate table, and sends the frame. All output goes through Send,
 * which retries a failed write once after reconnecting, but only if more than 15 seconds have
 * passed since the last reconnect. Dispose blanks the screen, turns the backlight off and closes
 * the port; after that, Send and Read return without doing anything.
 */
using System;
using System.Reflection;
using GBasic;
using SelraLia;
using GDevice;
using TorvoZo.Communications;

namespace Kc350Driver
{
    public class Kc350DisplayDriver : GDisplayDriver
    {
        #region Fields

        private static GGBasic GB = GBGlobal.GB;

        /// <summary>
        /// Stays null until Connect runs and again after Dispose; Send, Read and Dispose check it
        /// before use.
        /// </summary>
        private Communication _comm;

        /// <summary>
        /// Set only after a full successful Initialize, so repeated Init calls skip reopening the
        /// port.
        /// </summary>
        private bool _initDone;

        private string _communicationChannel => this.m_Display.Param; //"COM3"

        /// <summary>
        /// Starting at MinValue means the first write failure always qualifies for a reconnect.
        /// </summary>
        private DateTime _lastReconnect = DateTime.MinValue;

        private static GGDevice GDev = new GDevGlobal().GDev;

        #endregion Fields

        #region Constructors

        public Kc350DisplayDriver(GDisplay display) : base(display)
        {
        }

        #endregion Constructors

        #region Methods

        public override bool Init()
        {
            // If the earlier init call fails, this returns false and the port is never opened.
            if (_initDone) return true;
            if (!GDev.Init()) return false;
            try
            {
                Initialize();
            }
            catch (Exception ex)
            {
                TraceException($"Init KC350 on <{_communicationChannel}>", ex);
                string err = "KC350 Display Init Error" + "\r\n" + ex.Message;
                GB.Error.InitWithString(ref err, GBasic.GDeclaration.EErrorLevel.EHSmallWarning, this.GetType().Name, MethodBase.GetCurrentMethod().Name, _communicationChannel);
                // Any exception from Connect, SetMode350's Read or the first sends lands here, and
                // Dispose closes whatever port was opened before returning false.
                Dispose();
                return false;
            }
            _initDone = true;
            return true;
        }

        private void Initialize()
        {
            // Connect must come first because SetMode350 calls _comm.Purge directly and would fail
            // on a null channel.
            Connect();

            Trace(TraceLevel.Info, "KC350DN: Connected on {0}", _communicationChannel);

            SetMode350();
            Clear();
            SetBackLightOn();
        }

        public override bool Clear()
        {
            byte[] data = new byte[] { 0x1A }; // 1A = Clear
            return SendData(data);
        }

        public void SetBackLightOn()
        {
            // Uses Send rather than SendData, so write failures propagate to the caller instead of
            // returning false.
            Send(new byte[] { 27, (byte)'H', (byte)'E' });
        }

        public void SetBackLightOff()
        {
            Send(new byte[] { 27, (byte)'H', (byte)'A' });
        }

        private void SetMode350()
        {
            // Purging discards stale input so the 7 bytes read next are the reply to this query.
            _comm.Purge();
            Send(new byte[] { 27, (byte)'\x06', (byte)'S' });
            byte[] config = Read(7);
            // An unexpected reply is only traced; initialization still goes on to Clear and the
            // backlight.
            if (config == null || config.Length != 7 || config[0] != 27 || config[1] != 5 || config[2] != (byte)'S')
            {
                Trace(TraceLevel.Error, "KC350DN: Get Config: invalid answer");
                return;
            }

            Trace(TraceLevel.Info, "KC350DN: Read status byte: 0x" + config[5].ToString("X"));
            // A status byte of 0x84 means the display is already in the wanted mode, so no write
            // is needed.
            if (config[5] == 0x84)
            {
                return;
            }

            Trace(TraceLevel.Info, "KC350DN: Set new display mode (mode 350)");
            // The frame reuses the reply header and takes bytes 3, 4 and 6 from the device, so
            // only byte 5 changes to 0x84; the placeholders 0x80, 0x90 and 0x85 are overwritten.
            byte[] newConfig = new byte[7] { 27, 5, (byte)'S', 0x80, 0x90, 0x84, 0x85 };
            newConfig[3] = config[3];
            newConfig[4] = config[4];
            newConfig[6] = config[6];
            Send(newConfig);
        }

        public override bool Display(string line1, string line2)
        {
            if (line1 == null) line1 = String.Empty;
            if (line2 == null) line2 = String.Empty;

            // Each line is padded and cut to exactly 20 characters, giving 41 characters in all:
            // "Hi" becomes "Hi" plus 18 spaces, and a 25-character line loses its last 5.
            String message = (char)26 + line1.PadRight(20).Substring(0, 20) + line2.PadRight(20).Substring(0, 20);
            byte[] messageBytes = Transform(message);

            return SendData(messageBytes);
        }

        struct TranslateChar
        {
            public char CharValue;
            public byte ByteValue;

            public TranslateChar(char charValue, byte byteValue)
            {
                this.CharValue = charValue;
                this.ByteValue = byteValue;
            }
        }
        
        /// <summary>
        /// Used only for characters that are still at or above 128 after remapping; any character
        /// not listed becomes '?'.
        /// </summary>
        private static TranslateChar[] _TranslateTable = new TranslateChar[]
        {
            new TranslateChar('€', 128),
            new TranslateChar('£', 156),
            new TranslateChar('¥', 157),
            new TranslateChar('ß', 226),
            new TranslateChar('ä', 225),
            new TranslateChar('ö', 239),
            new TranslateChar('ü', 245),
            new TranslateChar('Ä', 225),
            new TranslateChar('Ö', 239),
            new TranslateChar('Ü', 245),
        };

        private byte Translate(char c)
        {
            foreach (TranslateChar charpair in _TranslateTable)
            {
                if (c == charpair.CharValue)
                    return charpair.ByteValue;
            }
            // Zero means "not found" to Transform, which then substitutes '?'.
            return 0;
        }

        struct RemapChar
        {
            public string CharsToRemap;
            public char NewChar;

            public RemapChar(string charsToRemap, char remapChar)
            {
                this.CharsToRemap = charsToRemap;
                this.NewChar = remapChar;
            }
        }

        private static RemapChar[] _RemapTable = new RemapChar[]
        {
            new RemapChar("àâ", 'a'),
            new RemapChar("éêèë", 'e'),
            new RemapChar("îï", 'i'),
            new RemapChar("ô", 'o'),
            new RemapChar("ùû", 'u'),
            new RemapChar("ç", 'c'),
        };

        /// <summary>
        /// Produces exactly one byte per input character, so the 41-character frame stays 41 bytes.
        /// </summary>
        private byte[] Transform(string message)
        {
            byte[] outBuffer = new byte[message.Length];

            for (int i = 0; i < message.Length; i++)
            {
                char inChar = message[i];

                // Accented letters are first reduced to their plain form, so 'é' becomes 'e' and
                // then passes the ASCII check as 101.
                foreach (RemapChar remapchar in _RemapTable)
                {
                    if (remapchar.CharsToRemap.IndexOf(inChar) >= 0)
                    {
                        inChar = remapchar.NewChar;
                        break;
                    }
                }

                int cint = (int)inChar;

                // Characters below 128 are sent as they are, including the leading 26 clear code.
                if (cint < 128)
                {
                    outBuffer[i] = (byte)cint;
                    continue;
                }

                if (cint == 160)
                {
                    outBuffer[i] = 32;
                    continue;
                }

                if (cint == 65377)
                {
                    outBuffer[i] = 161;
                    continue;
                }

                if (cint == 65378)
                {
                    outBuffer[i] = 162;
                    continue;
                }

                // This range maps linearly: 65382 gives 166 and 65439 gives 166 + 57 = 223.
                if (cint >= 65382 && cint <= 65439)
                {
                    outBuffer[i] = (byte)(166 + cint - 65382);
                    continue;
                }

                // '€' reaches this point and is looked up as 128; an unlisted character such as
                // 'ñ' gives 0 and is sent as '?'.
                byte c = Translate(message[i]);
                if (c == 0)
                    c = (byte)'?';
                outBuffer[i] = c;
            }

            return outBuffer;
        }

        private void Connect()
        {
            SerialProperties kc350ComprPortConfig = new SerialProperties();
            kc350ComprPortConfig.PortName = _communicationChannel;
            kc350ComprPortConfig.Baudrate = EBaudrate.x9600;
            kc350ComprPortConfig.Parity = EParity.None;
            kc350ComprPortConfig.DataBits = EDataBits.x8;
            kc350ComprPortConfig.StopBits = EStopBits.One;
            kc350ComprPortConfig.FlowControl = EFlowControl.RS232;
            kc350ComprPortConfig.InputBufferSize = 64;

            _comm = new SerialCommunication(kc350ComprPortConfig);
            _comm.Connect();
        }

        /// <summary>
        /// Turns any exception from Send, including one from a failed reconnect, into a logged
        /// warning and a false result for Clear and Display.
        /// </summary>
        private bool SendData(byte[] data)
        {
            try
            {
                Send(data);
                return true;
            }
            catch (Exception ex)
            {
                TraceException($"SendData on <{_communicationChannel}>", ex);
                string err = "KC350 Display SendData Error" + "\r\n" + ex.Message;
                GB.Error.InitWithString(ref err, GBasic.GDeclaration.EErrorLevel.EHSmallWarning, this.GetType().Name, MethodBase.GetCurrentMethod().Name, _communicationChannel);
                return false;
            }
        }

        public void Send(byte[] data)
        {
            // Before Connect or after Dispose, writes are dropped silently.
            if (_comm == null) return;

            bool reconnectOnFailure = false;
            while (true)
            {
                try
                {
                    int bytesResult;
                    _comm.Write(data, data.Length, out bytesResult, 100);
                    break;
                }
                catch (CommunicationException ex)
                {
                    // Only the first failure in a call may reconnect, and only if more than 15
                    // seconds have passed since the last reconnect: a failure 10 seconds after one
                    // rethrows immediately, while one 20 seconds after disconnects, reconnects and
                    // retries the same data once.
                    if (!reconnectOnFailure && DateTime.Now.Subtract(_lastReconnect).TotalSeconds > 15)
                    {
                        _lastReconnect = DateTime.Now;
                        reconnectOnFailure = true;
                        // Errors while closing the broken channel are ignored so that the
                        // reconnect is still attempted; an exception from Connect propagates out
                        // of Send.
                        try { _comm.Disconnect(); } catch { }
                        Connect();
                    }
                    else
                    {
                        throw ex;
                    }
                }
            }
        }

        private byte[] Read(int count)
        {
            if (_comm == null) return null;

            byte[] readBuffer = new byte[count];
            int bytesResult;
            // A short read within the 500 timeout throws, which aborts SetMode350 and in turn
            // fails Init.
            _comm.Read(ref readBuffer, count, out bytesResult, 500);
            if (bytesResult != count)
                throw new Exception("Insufficient bytes read");
            return readBuffer;
        }

        public override void Dispose()
        {
            // The null check makes a second Dispose call harmless.
            if (_comm == null) return;

            Trace(TraceLevel.Info, "KC350 was disposed on {0}", _communicationChannel);
            // Clear already reports its own errors, but SetBackLightOff can throw; this is
            // swallowed so the port is still closed.
            try
            {
                Clear();
                SetBackLightOff();
            }
            catch { }
            _comm.Disconnect();
            _comm = null;
        }

        private void Trace(TraceLevel level, string format, params object[] args)
        {
            GTrace.GetTrace(TraceSourceEnum.Display, true).Print(level, format, args);
        }

        /// <summary>
        /// Used for prebuilt text such as exception dumps, which are passed without format
        /// arguments.
        /// </summary>
        private void Trace(TraceLevel level, string message)
        {
            GTrace.GetTrace(TraceSourceEnum.Display, true).Print(level, message);
        }

        private void TraceException(string msg, Exception ex)
        {
            Trace(TraceLevel.Error, msg + " " + ex.ToString());
        }

        #endregion Methods
    }
}
