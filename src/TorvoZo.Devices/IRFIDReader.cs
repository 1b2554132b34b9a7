/*
 * Declares RFID reader operations on top of IBll4Configurator in two groups: free-space access
 * keyed by chip ID and serial number with raw directory flag bytes, and directory access keyed by
 * application and company numbers with typed layer data and write flags. In each group the layer
 * read, write, create and delete calls take a directory object of the type that group's directory
 * read returns.
 */
using System;

namespace TorvoZo.Devices
{
    public interface IRFIDReader : IBll4Configurator
    {
        uint GetId();
        Bll4.TransactionCounter ReadTransactionCounter(Bll4.ReadUnit antenna);
        Bll4.OnlineId ReadOnlineId(Bll4.ReadUnit antenna, Bll4.OnlineIdReadFlags options);
        
        byte[] SendIsoCommand(byte[] isoCommand);

        Bll4.FreeSpaceDirectory ReadFreeSpaceDirectory(uint chipId, ulong serialNumber, Bll4.ReadUnit readUnit);
        Bll4.FreeSpaceLayer ReadFreeSpaceLayer(Bll4.FreeSpaceDirectory directory, Bll4.FreeSpaceDirectoryEntry dirEntry);
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
        void WriteLayer(Bll4.FreeSpaceDirectory directory, byte directoryFlags, int layerNumber, DateTime? expirationDate, byte[] layerData);
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
        int CreateLayer(Bll4.FreeSpaceDirectory directory, byte directoryFlags, DateTime? expirationDate, byte[] layerData);
        void DeleteLayer(Bll4.FreeSpaceDirectory directory, int layerNumber);

        // unified smart/virtual/free space/legacy methods
        PhysicalCardDataCollection ReadCardData(Bll4.ReadUnit antenna, Bll4.ReadFlags options);
        /// <summary>
        /// Takes card data already held by the caller instead of an antenna and read flags.
        /// </summary>
        PhysicalCardDataCollection ReadCardData(PhysicalCardDataCollection cardDatas);

        Bll4.Directory ReadDirectory(Bll4.ReadUnit antenna);
        Bll4.Layer ReadLayer(Bll4.Directory directory, int layerNumber);
        void WriteLayer(
            Bll4.Directory directory, int layerNumber,
            int applicationNumber, int companyNumber,
            Bll4.LayerData layerData, Bll4.WriteFlags writeFlags);
        int CreateLayer(
            Bll4.Directory directory,
            int applicationNumber, int companyNumber,
            Bll4.LayerData layerData, Bll4.WriteFlags writeFlags);
        void DeleteLayer(Bll4.Directory directory, int layerNumber);
    }
}
