using System;
using TorvoZo.Windows.Forms;
namespace Torvozo.CashDeskPresentationLayer
{
    public class CashDeskControl : CashDeskPanelBase
    {
        public ICashDeskWindowManager Manager { get; set; }
        public bool UseTouchScreenExtension { get; set; }
        public void UpdateAfterOnShown() { }
    }
}
