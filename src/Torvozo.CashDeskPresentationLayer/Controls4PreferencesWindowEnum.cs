/*
 * Bit flags naming the preferences window's three controls; combining all three gives 0x0007.
 */
using System;

namespace Torvozo.CashDeskPresentationLayer
{
    [Flags]
    public enum Controls4PreferencesWindowEnum : int
    {
        None = 0,

        CheckOnLineStatusInMinutes = 0x0001,
        
        DeadlineBeforeProductionInMinutes = 0x0002,

        IsDynamicPricing = 0x0004
    }
}
