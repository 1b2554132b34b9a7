using System;
using System.Globalization;

namespace TorvoZo.Diagnostics
{
    /// <summary>
    /// Detail level of a trace line; a line is written when its level is at most Trace.Level.
    /// Several spellings name the same level.
    /// </summary>
    public enum TraceLevel
    {
        None = 0,
        Error = 1,
        ERROR = Error,
        Warning = 2,
        API = 3,
        Info = 4,
        Information = Info,
        INFORMATION = Info,
        Info4 = Info,
        Active = 5,
        Driver = 6,
        Function = 7,
        Call = 8,
        CallTrace = Call,
        Enter = 9,
        Exiting = Enter,
        Verbose = 10,
        Detailed = Verbose,
        Debug = 11,
        DEBUG = Debug,
        CriticalDebug = Debug,
        ExtremDetail = 12,
        PedanticDebug = ExtremDetail
    }

    /// <summary>
    /// Trace output of the device layers, written to the System.Diagnostics trace listeners as
    /// "time level component/category: message".
    /// </summary>
    public static class Trace
    {
        /// <summary>Category of the chip protocol layer.</summary>
        public const string BLL4 = "BLL4";
        /// <summary>Component name of the device library.</summary>
        public const string CDL = "CDL";

        private static TraceLevel _level = TraceLevel.Info;

        /// <summary>
        /// Highest level written.
        /// </summary>
        public static TraceLevel Level
        {
            get { return _level; }
            set { _level = value; }
        }

        /// <summary>Writes a message at level Info without category.</summary>
        public static void Write(string message)
        {
            Write(message, TraceLevel.Info, string.Empty, string.Empty);
        }

        public static void Write(string message, TraceLevel level, string category, string component)
        {
            if (level > _level || level == TraceLevel.None)
                return;
            System.Diagnostics.Trace.WriteLine(string.Format(CultureInfo.InvariantCulture, "{0:HH:mm:ss.fff} {1} {2}/{3}: {4}",
                DateTime.Now, level, component, category, message));
        }

        public static void WriteException(string message, Exception exception, string category, string component)
        {
            Write(message + ": " + exception, TraceLevel.Error, category, component);
        }

        public static void Begin(string method, string category, string component)
        {
            Write(method + " begin", TraceLevel.Function, category, component);
        }

        public static void End(string method, string category, string component)
        {
            Write(method + " end", TraceLevel.Function, category, component);
        }
    }
}
