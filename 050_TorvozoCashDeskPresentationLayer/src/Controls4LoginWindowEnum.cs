using System;

namespace Torvozo.CashDeskPresentationLayer
{
    [Flags]
    public enum Controls4LoginWindowEnum : int
    {
        None = 0,

        /// <summary>
        /// One bit per control, so the hidden, enabled and focused masks can each name any set of
        /// them.
        /// </summary>
        LoginMode = 0x0001,  
        
        SaleProfile = 0x0002,
        
        SaleProfilePassword = 0x0004,
        
        User = 0x0008,
        
        UserPassword = 0x0010
    }
}
