using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace TorvoZo.Devices
{
    /// <summary>One configuration record of a BLL4 module.</summary>
    public class Bll4ConfigRecord
    {
        public Bll4ConfigRecord(byte[] data)
        {
            Data = data;
        }

        /// <summary>The record as the module stores it.</summary>
        public byte[] Data { get; private set; }
    }

    /// <summary>The configuration records of a BLL4 module.</summary>
    public class Bll4ConfigRecordCollection : List<Bll4ConfigRecord>
    {
    }

    /// <summary>
    /// The permission table of a BLL4 module: the records the module checks a chip against,
    /// kept as the raw records the module stores.
    /// </summary>
    [Serializable]
    public class Bll4PermissionTable
    {
        private Collection<byte[]> _entries = new Collection<byte[]>();

        /// <summary>The records; public for XML serialization.</summary>
        public Collection<byte[]> Entries
        {
            get { return _entries; }
        }

        public Collection<byte[]> GetEntries()
        {
            return _entries;
        }

        /// <summary>The table for traces, e.g. "(3 entries)".</summary>
        public string ToExtendedString()
        {
            return "(" + _entries.Count + " entries)";
        }
    }

    /// <summary>A BLL4 module with firmware update support.</summary>
    public abstract class Bll4BaseDevice : Bll4
    {
        protected Bll4BaseDevice()
        {
        }

        protected Bll4BaseDevice(IBll4MessageCommunication msgComm, object synchronizer)
            : base(msgComm, synchronizer)
        {
        }

        /// <summary>Prefix of the firmware file names of this module type.</summary>
        public abstract override string CreateFirmwareFilePrefix(ExtendedVersionInfo extVersionInfo);
    }
}
