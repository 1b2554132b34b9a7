using SelraLia;

namespace GDrvPF4USB
{
	/// <summary>
	/// This class can be used to access global Singleton instance of the driver's main class.
	/// It defines global accessors to be used by Driver itself
	/// and by any additional UI classes 
	/// </summary>
    internal static class GGlobal
    {
        #region Visible Global Singletons

        // Import 'GBasic' main class accessor
        private static GBasic.GBGlobal _GBasic_inst = new GBasic.GBGlobal();
        /// <summary>
        /// Static initialisers run in textual order, so each instance field must stay above the
        /// accessor that reads it, or that accessor initialiser meets a null instance.
        /// </summary>
        public static GBasic.GGBasic GB = GBasic.GBGlobal.GB;

        // Import 'GDevice' main class accessor
        private static GDevice.GDevGlobal _GDevice_inst = new GDevice.GDevGlobal();
        public static GDevice.GGDevice GDev = _GDevice_inst.GDev;

        // Import 'GUI' main class accessor
        private static GUI.GUIGlobal _GUI_inst = new GUI.GUIGlobal();
        public static GUI.GGUI GU = _GUI_inst.GU;

        // Import 'GSDControl' main class accessor
        private static GSDControl.GSDGlobal _GSDControl_inst = new GSDControl.GSDGlobal();
        public static GSDControl.GGSDControl GGSDC = _GSDControl_inst.GGSDC;
        public static GSDControl.GGSDHS2 GGSDHS2 = _GSDControl_inst.GGSDHS2;	// HS2 driver

        // Messages
        public static GBasic.GMMessage MMessage = new GBasic.GMMessage();

        #endregion

        #region Trace

        /// <summary>
        /// Driver's trace and debugging fascility
        /// </summary>
        private static GTrace _trace = new GTrace(TraceSourceEnum.GDrvPF4USB);
        /// <summary>
        /// Both overloads forward to the one tracer tagged GDRVPF4USB.
        /// </summary>
        public static void Trace(TraceLevel level, string format, params object[] args)
        {
            _trace.Print(level, format, args);
        }
        public static void Trace(TraceLevel level, string msg)
        {
            _trace.Print(level, msg);
        }

        // ^ Trace

        #endregion
    }
}
