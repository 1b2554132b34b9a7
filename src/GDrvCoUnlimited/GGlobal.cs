using SelraLia;

namespace GDrvCoUnlimited
{
    /// <summary>
    /// The global instances the driver and its dialog use: GBasic, GDevice, GUI, GSDControl and the
    /// driver's message catalogue.
    /// </summary>
    internal static class GGlobal
    {
        public static GBasic.GGBasic GB = GBasic.GBGlobal.GB;

        private static GDevice.GDevGlobal _GDevice_inst = new GDevice.GDevGlobal();
        public static GDevice.GGDevice GDev = _GDevice_inst.GDev;

        private static GUI.GUIGlobal _GUI_inst = new GUI.GUIGlobal();
        public static GUI.GGUI GU = _GUI_inst.GU;

        private static GSDControl.GSDGlobal _GSDControl_inst = new GSDControl.GSDGlobal();
        public static GSDControl.GGSDControl GGSDC = _GSDControl_inst.GGSDC;

        public static GBasic.GMMessage MMessage = new GBasic.GMMessage();

        private static GTrace _trace = new GTrace(TraceSourceEnum.GDrvCoUnlimited);

        public static void Trace(TraceLevel level, string msg)
        {
            _trace.Print(level, msg);
        }
    }
}
