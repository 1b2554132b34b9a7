/*
 * Bit flags naming login window controls, combined in the login window manager's HiddenControls,
 * EnabledControls and FocusedControl.
 */
using System;

namespace Torvozo.CashDeskPresentationLayer
{
    [Flags]
    public enum Controls4LoginWindowEnum : int
    {
        None = 0,

        LoginMode = 0x0001,  
        
        SaleProfile = 0x0002,
        
        SaleProfilePassword = 0x0004,
        
        User = 0x0008,
        
        UserPassword = 0x0010,
        RadioButtonReportsArchiveAndCreateShift = 0x0020,
        ComboBoxServerId = 0x0040,
        RadioButtonReceiptsShiftAndContinueShift = 0x0080,
        RadioButtonReceiptsShiftAndNewShift = 0x0100,
        RadioButtonReceiptsShiftAndResumeShift = 0x0200,
        /// <summary>
        /// These three names reuse existing bits, so ModeCombo equals LoginMode and a flag test on
        /// either gives the same answer.
        /// </summary>
        ModeCombo = LoginMode,
        SaleProfileCombo = SaleProfile,
        UserTextBox = User,
    }
}
