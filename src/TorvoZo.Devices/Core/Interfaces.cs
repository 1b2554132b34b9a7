using System;
using System.Collections.Generic;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
    /// <summary>An operation running on a worker thread, awaited like any IAsyncResult.</summary>
    public interface IAsyncOperation : IAsyncResult
    {
    }

    /// <summary>A device that reads data carriers.</summary>
    public interface IDataCarrierReader
    {
        bool IsDataCarrierPresent(DataCarrierReadWritePosition antenna);
    }

    /// <summary>A device that writes data carriers.</summary>
    public interface IDataCarrierWriter
    {
    }

    /// <summary>A device with a cleaning cycle.</summary>
    public interface ICleanable
    {
        void StartCleaningCycle();
    }

    /// <summary>A device with a cash drawer port.</summary>
    public interface IDrawer
    {
    }

    /// <summary>A device with lights.</summary>
    public interface ILight
    {
    }

    /// <summary>A device with input and output ports.</summary>
    public interface IIOPortProvider
    {
    }

    /// <summary>A device whose configuration is edited by a dialog.</summary>
    public interface IConfigurable
    {
    }

    /// <summary>A thermo rewrite printer.</summary>
    public interface IThermoPrinter
    {
    }

    /// <summary>A thermo rewrite eraser.</summary>
    public interface IThermoEraser
    {
    }

    /// <summary>The extras of a Co460 device.</summary>
    public interface ICo460Extension
    {
    }

    /// <summary>A Co460 client device.</summary>
    public interface ICo460Device
    {
    }

    /// <summary>An Evolis card printer client device.</summary>
    public interface IEvolisPrinterDevice
    {
    }

    /// <summary>A KeyDetector Duo client device.</summary>
    public interface IKeyDetectorDuoDevice
    {
    }

    /// <summary>A KeyDetector Gate client device.</summary>
    public interface IKeyDetectorGateDevice
    {
    }

    /// <summary>A MobileReader Gate client device.</summary>
    public interface IMobileReaderGateDevice
    {
    }

    /// <summary>An SD805 client device.</summary>
    public interface ISD805Device
    {
    }

    /// <summary>A device whose BLL4 permission table and chip id whitelist can be set.</summary>
    public interface IBll4PermissionTableManipulator
    {
        void ClearPermissionTable();
        void SetPermissionTable(Bll4PermissionTable table);
        void ApplyPermissionTable(Bll4PermissionTable table);
        void ClearChipIds();
        void SetChipIds(params int[] chipIds);
        void ApplyChipIds(params int[] chipIds);
    }

    /// <summary>A device whose BLL4 configuration records can be read and set.</summary>
    public interface IBll4Configurator
    {
        List<Bll4ConfigRecord> GetConfigRecords();
        void SetConfigRecords(List<Bll4ConfigRecord> configRecords);
        void ClearConfigRecords();
    }

    /// <summary>Message channel of a BLL4 device.</summary>
    public interface IBll4MessageCommunication
    {
        byte[] SendMessage(byte[] message, int length, int timeout);
        void WriteMessage(byte[] message, int length, int timeout);
        byte[] ReadMessage(int timeout);
        void ReadAck();
        void ReadAck(int retryMax, int timeout);
        void WriteAck();
    }
}
