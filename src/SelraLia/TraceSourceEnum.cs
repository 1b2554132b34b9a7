using System.Diagnostics;

namespace SelraLia
{
    /// <summary>
    /// Enumeration of all traces
    /// </summary>
    // ReSharper disable InconsistentNaming
    public enum TraceSourceEnum
    {
        /// <summary>
        /// Values are implicit and follow declaration order, so new sources belong at the end;
        /// inserting one shifts every later value.
        /// </summary>
        GKDLibCs,
        GACDTA,
        GMDB,
        GICRide,
        GICSector,
        GICSectorIndiv,
        GDTAPublish,
        GDTASale,
        GSale,
        GHandshake,
        GAutomat,
        GDrvCoUnlimited,
        GDrvKDGate,
        GSD360,
        GDrvKeyDuo,
        GEvoSB,
        GDrvPF4USB,
        GTSKPrinting,
        GAdmin,
        GDTAImport,
        Crash,
        Template,
        GuiCheckUpdate,
        GBasicError,
        GInvoicing,
        FiscalDevice,
        CashDeskServices,
        GTSKPhoto,
        GUiDta,
        PaymentTerminal,
        TransferDatabase,
        GuiKDReader,
        Display,
        GTSKOrder,
        GDrvWinPrinter,
        GWSDTA
    }

    /// <summary>
    /// enum TraceLevel
    /// </summary>
    public enum TraceLevel
    {
        /// <summary>
        /// Ordered from quiet to verbose (Off = 0), so a higher value means more output and levels
        /// can be compared numerically.
        /// </summary>
        Off,
        Error,
        Warning,
        Info,
        Verbose,
        Debug
    }
    // ReSharper restore InconsistentNaming
}
