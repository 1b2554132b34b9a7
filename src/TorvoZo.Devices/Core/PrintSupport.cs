using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Buffer of a compressed print data command: the command text as header, then the
    /// compressed bytes, then the terminator.
    /// </summary>
    public abstract class PrintdataCompressionBase
    {
        private byte[] _buffer;
        private int _currentIndex;
        private int _headerSize;
        private bool _compress;

        protected PrintdataCompressionBase(int size, string cmd)
        {
            _buffer = new byte[size + (cmd == null ? 0 : cmd.Length) + 1];
        }

        /// <summary>Starts over with the given command text as header.</summary>
        public abstract void Reset(string cmd);

        /// <summary>Writes out what is still held back.</summary>
        protected abstract void Finish();

        protected void Init(string cmd)
        {
            _currentIndex = 0;
            _headerSize = 0;
            if (!string.IsNullOrEmpty(cmd))
            {
                foreach (byte b in Encoding.Default.GetBytes(cmd))
                    AddCompressed(b);
                _headerSize = _currentIndex;
            }
        }

        protected byte[] Buffer
        {
            get { return _buffer; }
        }

        protected int CurrentIndex
        {
            get { return _currentIndex; }
        }

        protected int HeaderSize
        {
            get { return _headerSize; }
        }

        protected bool Compress
        {
            get { return _compress; }
            set { _compress = value; }
        }

        protected void AddCompressed(byte b)
        {
            if (_currentIndex >= _buffer.Length)
                Array.Resize(ref _buffer, _buffer.Length * 2);
            _buffer[_currentIndex++] = b;
        }

        /// <summary>Ends the data and appends the command terminator (e.g. 0x0D).</summary>
        public void AddCommandTerminator(byte terminator)
        {
            Finish();
            AddCompressed(terminator);
        }

        /// <summary>The command bytes; the first <see cref="Length"/> are valid.</summary>
        public byte[] Data
        {
            get { return _buffer; }
        }

        public int Length
        {
            get { return _currentIndex; }
        }
    }

    /// <summary>Black/white print data compression of the Cox70Tx.</summary>
    public class Cox70TxDataCompression : BWPrintdataCompression
    {
        public Cox70TxDataCompression(int width, int height, string cmd)
            : base(width, height, cmd)
        {
        }

        /// <summary>True when no bit of the given print line is set.</summary>
        public static bool IsBWLineEmpty(int line, int bytesPerLine, byte[] bitArray)
        {
            int offset = line * bytesPerLine;
            for (int i = 0; i < bytesPerLine; i++)
            {
                if (bitArray[offset + i] != 0)
                    return false;
            }
            return true;
        }
    }

    /// <summary>A barcode the OPOS coder prints.</summary>
    public class OposBarcodeBlock
    {
        public byte[] BlockData { get; set; }
        public int PositionX { get; set; }
        public int PositionY { get; set; }
        public int Height { get; set; }
        public Opos.BarcodeDirection PrintDirection { get; set; }
    }

    /// <summary>A barcode the Evolis printer prints (interleaved 2 of 5 unless set otherwise).</summary>
    public class EvolisBarcodeBlock
    {
        public EvolisBarcodeBlock()
        {
            RecordingType = EvolisPrinter.BarcodeType.I2of5;
        }

        public string Data { get; set; }
        public Point Position { get; set; }
        public EvolisPrinter.Rotation Direction { get; set; }
        public EvolisPrinter.BarcodeRatio Ratio { get; set; }
        public int RatioMultiplier { get; set; }
        public int Height { get; set; }
        public EvolisPrinter.BarcodeType RecordingType { get; set; }
    }

    /// <summary>What a Cox70Tx production does when it runs.</summary>
    internal class Cox70TxProductionContext
    {
        public bool Eject { get; set; }
        public bool EraseBeforePrint { get; set; }
        public bool Metamorphosis { get; set; }
        public float EraseIntensity { get; set; }
        public float PrintIntensity { get; set; }
        public bool MultiTicketFeeding { get; set; }
        public bool ManualFeeding { get; set; }
        public Cox70Tx.FeedPosition? FeedPositon { get; set; }
        public bool ClearPrintBuffer { get; set; }
        public bool VerifyBarcode { get; set; }
        public Cox70Tx.BarcodeVerificationData BarcodeData { get; set; }
    }

    /// <summary>What an Evolis production does when it runs, taken from its parameters.</summary>
    internal class EvolisPrinterProductionContext
    {
        private readonly List<EvolisBarcodeBlock> _evolisBarcodeDatas = new List<EvolisBarcodeBlock>();
        private readonly EvolisPrinterStatusInfo _statusAtStart;

        public EvolisPrinterProductionContext(EvolisPrinterConfig config, EvolisPrinterStatusInfo statusAtStart, ProductionParamsBase[] prodParamsList)
        {
            _statusAtStart = statusAtStart;
            ProductionParams prodParams = DeviceHelper.ExtractParams<ProductionParams>(prodParamsList);
            FeedParams = DeviceHelper.ExtractParams<TicketFeedParams>(prodParamsList);
            ReadParams = DeviceHelper.ExtractParams<DataCarrierReadParams>(prodParamsList);
            WriteParams = DeviceHelper.ExtractParams<DataCarrierWriteParams>(prodParamsList);
            PrintParams = DeviceHelper.ExtractParams<TicketPrintParams>(prodParamsList);
            // A ticket fed at the external position stays at the encoder's external antenna and
            // never enters the printer.
            EvolisUsesExternalAntenna = FeedParams != null && FeedParams.FeedPosition == TicketPosition.External;
            EvolisEjectTicket = prodParams == null || prodParams.Eject;
            float printIntensity = config.PrintIntensityPercent;
            if (PrintParams != null && PrintParams.PrintIntensity != null)
                printIntensity = PrintParams.PrintIntensity.Value;
            EvolisPrintContrast = EvolisPrinterDeviceSO.GetEvolisPrintContrast(printIntensity);
        }

        public TicketFeedParams FeedParams { get; set; }
        public DataCarrierReadParams ReadParams { get; set; }
        public DataCarrierWriteParams WriteParams { get; private set; }
        public TicketPrintParams PrintParams { get; private set; }
        public bool EvolisUsesExternalAntenna { get; private set; }
        public bool EvolisEjectTicket { get; private set; }
        public int EvolisPrintContrast { get; private set; }
        public bool StartCommandDone { get; set; }

        public List<EvolisBarcodeBlock> EvolisBarcodeDatas
        {
            get { return _evolisBarcodeDatas; }
        }
    }

    /// <summary>
    /// Session key module of the OPOS coders. Its key exchange and cipher are not part of this
    /// build, so no secure session can be opened.
    /// </summary>
    internal class OposSecurity
    {
        public byte[] GetOposKey(byte id)
        {
            throw new NotSupportedException("OPOS security module not available");
        }

        public bool CheckOposKey(byte[] key)
        {
            return false;
        }

        public byte[] Crypt(byte[] content)
        {
            throw new NotSupportedException("OPOS security module not available");
        }
    }
}
