using System;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    /// Buttons are single bits so that a dialog can combine them; each composite value below is the
    /// OR of its parts.
    /// </summary>
    [Flags]
    public enum CashDeskButtonsEnum : int
    {
        /// <summary>OK button</summary>
        OK = 0x0001,

        /// <summary>Cancel button</summary>
        Cancel = 0x0002,

        /// <summary>Yes button</summary>
        Yes = 0x0004,

        /// <summary>No button</summary>
        No = 0x0008,

        /// <summary>Retry button</summary>
        Retry = 0x0010,

        /// <summary>Abord button</summary>
        Abord = 0x0020,

        /// <summary>Ignore button</summary>
        Ignore = 0x0040,

        /// <summary>OKCancel</summary>
        OKCancel = OK | Cancel,

        /// <summary>YesNo</summary>
        YesNo = Yes | No,

        /// <summary>YesNoCancel</summary>
        YesNoCancel = Yes | No | Cancel,

        /// <summary>RetryCancel</summary>
        RetryCancel = Retry | Cancel,

        /// <summary>AbordRetryIgnore</summary>
        AbordRetryIgnore = Abord | Retry | Ignore,
    }
}
