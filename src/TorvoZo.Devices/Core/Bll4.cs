using System;
using System.Collections.Generic;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Low-level BLL4 device: the chip reader/writer module behind the coders and readers, reached
    /// through an <see cref="IBll4MessageCommunication"/>. Access is serialized by the synchronizer
    /// shared with the device that owns the message channel.
    /// </summary>
    public partial class Bll4
    {
        private IBll4MessageCommunication _msgComm;
        private object _synchronizer;

        /// <summary>Only for derived classes that leave the channel unset.</summary>
        protected Bll4()
        {
        }

        public Bll4(IBll4MessageCommunication msgComm, object synchronizer)
        {
            _msgComm = msgComm;
            _synchronizer = synchronizer ?? new object();
        }

        /// <summary>Antenna or reading unit of the device.</summary>
        [Flags]
        public enum ReadUnit
        {
            None = 0x00,
            InternalAntenna = 0x01,
            ExternalAntenna = 0x02,
            Barcode = 0x04,
            Magnet = 0x08,
            InternalAntenna125kHz = 0x10,
            ExternalAntenna125kHz = 0x20,
            Internal = InternalAntenna,
            Default = InternalAntenna
        }

        /// <summary>What a chip read returns besides the layers.</summary>
        [Flags]
        public enum ReadFlags
        {
            None = 0x00,
            SerialNumberOnly = 0x01,
            ChipFlags = 0x02,
            OnCardCompatibility = 0x04
        }

        /// <summary>Options of a layer write.</summary>
        [Flags]
        public enum WriteFlags
        {
            None = 0x00,
            Verify = 0x01,
            OnCardCompatibility = 0x02
        }

        /// <summary>Data layout on the chip.</summary>
        [Flags]
        public enum Technology
        {
            TorvoZo = 0x01,
            FreeSpace = 0x02
        }

        /// <summary>Security level of a read.</summary>
        [Flags]
        public enum SecureFlags
        {
            None = 0x00,
            Convenient = 0x01,
            Secure = 0x02
        }

        /// <summary>Security level of an online id read.</summary>
        [Flags]
        public enum OnlineIdReadFlags
        {
            None = 0x00,
            Convenient = 0x01,
            Secure = 0x02,
            All = Convenient | Secure
        }
    }
}

namespace TorvoZo.Devices
{
    public partial class Bll4
    {
        /// <summary>What every chip read reports: which chip on which antenna, and its chip flags.</summary>
        public abstract class ChipData : PhysicalCardData
        {
            protected ChipData()
            {
            }

            protected ChipData(uint chipId, ulong serialNumber, ReadUnit readUnit)
            {
                ChipId = chipId;
                SerialNumber = serialNumber;
                ReadUnit = readUnit;
            }

            public uint ChipId { get; set; }
            public ulong SerialNumber { get; set; }
            public ReadUnit ReadUnit { get; set; }
            public int ChipFlagsVersion { get; set; }
            public byte[] ChipFlagsBytes { get; set; }
        }

        /// <summary>Directory of a TorvoZo chip: chip id, serial number, chip flags and layers.</summary>
        public class Directory : ChipData
        {
            private readonly List<DirectoryEntry> _directoryEntries = new List<DirectoryEntry>();

            public Directory(uint chipId, ulong serialNumber, ReadUnit readUnit)
                : base(chipId, serialNumber, readUnit)
            {
            }

            public List<DirectoryEntry> DirectoryEntries
            {
                get { return _directoryEntries; }
            }
        }

        /// <summary>An entry of a directory: one layer of the chip.</summary>
        public class DirectoryEntry
        {
            public int LayerNumber { get; set; }
            public int ApplicationNumber { get; set; }
            public int CompanyNumber { get; set; }
        }

        /// <summary>Directory of a free-space chip.</summary>
        public class FreeSpaceDirectory : ChipData
        {
            private readonly List<FreeSpaceDirectoryEntry> _directoryEntries = new List<FreeSpaceDirectoryEntry>();

            public FreeSpaceDirectory(uint chipId, ulong serialNumber, ReadUnit readUnit)
                : base(chipId, serialNumber, readUnit)
            {
            }

            public List<FreeSpaceDirectoryEntry> DirectoryEntries
            {
                get { return _directoryEntries; }
            }
        }

        /// <summary>An entry of a free-space directory.</summary>
        public class FreeSpaceDirectoryEntry
        {
            public int LayerNumber { get; set; }
            public byte DirectoryFlags { get; set; }
            public DateTime? ExpirationDate { get; set; }
        }

        /// <summary>A TorvoZo layer read from a chip.</summary>
        public class Layer : ChipData
        {
            public int LayerNumber { get; set; }
            public int ApplicationNumber { get; set; }
            public int CompanyNumber { get; set; }
            public LayerData LevelData { get; set; }

            /// <summary>Antenna the layer was read at.</summary>
            public ReadUnit Antenna
            {
                get { return ReadUnit; }
                set { ReadUnit = value; }
            }
        }

        /// <summary>The fixed and variable bits of a layer.</summary>
        public class LayerData
        {
            public LayerData(System.Collections.BitArray fixedBits)
                : this(fixedBits, new System.Collections.BitArray(0))
            {
            }

            public LayerData(System.Collections.BitArray fixedBits, System.Collections.BitArray variableBits)
            {
                FixedBits = fixedBits;
                VariableBits = variableBits;
            }

            public System.Collections.BitArray FixedBits { get; private set; }
            public System.Collections.BitArray VariableBits { get; private set; }
        }

        /// <summary>A free-space layer read from a chip.</summary>
        public class FreeSpaceLayer : ChipData
        {
            public int LayerNumber { get; set; }
            public int ErrorCode { get; set; }
            public byte LayerFlags { get; set; }
            public byte DirectoryFlags { get; set; }
            public DateTime? ExpirationDate { get; set; }
            public byte[] LevelHeaderData { get; set; }
            public byte[] LevelData { get; set; }
        }

        /// <summary>The online id of a chip.</summary>
        public class OnlineId : ChipData
        {
        }

        /// <summary>The transaction counter of a chip.</summary>
        public class TransactionCounter : ChipData
        {
        }

        /// <summary>
        /// Version record of a SIO module (GetNewVersion reply): product id, firmware type
        /// ("B" = boot kernel), version, hardware and firmware version.
        /// </summary>
        public class SioVersionInfo
        {
            public SioVersionInfo()
            {
                ProductID = String.Empty;
                FwType = String.Empty;
                Version = String.Empty;
                HWVersion = String.Empty;
                FWVersion = String.Empty;
            }

            /// <summary>
            /// Reads the record from a GetNewVersion reply: command, request, then ASCII product id
            /// (8), firmware type (1), version (6), hardware version (4) and firmware version (rest).
            /// </summary>
            public SioVersionInfo(byte[] response)
                : this()
            {
                if (response == null)
                    throw new ArgumentNullException("response");
                string text = System.Text.Encoding.ASCII.GetString(response, 2, Math.Max(0, response.Length - 2));
                ProductID = Field(text, 0, 8);
                FwType = Field(text, 8, 1);
                Version = Field(text, 9, 6);
                HWVersion = Field(text, 15, 4);
                FWVersion = Field(text, 19, text.Length);
            }

            private static string Field(string text, int start, int length)
            {
                if (start >= text.Length)
                    return String.Empty;
                return text.Substring(start, Math.Min(length, text.Length - start)).Trim();
            }

            public string ProductID { get; set; }
            public string FwType { get; set; }
            public string Version { get; set; }
            public string HWVersion { get; set; }
            public string FWVersion { get; set; }
        }
    }
}
