using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;

namespace SelraLia
{
    /// <summary>
    /// The trace of one source: lines appended to GPath\Log\&lt;source&gt;.log (gsale.log, gmdb.log…).
    /// A line is written when its level is at most the source's level, read from
    /// GPath\Ini\GTrace.ini, [TraceLevel] &lt;Source&gt;=Off|Error|Warning|Info|Verbose|Debug (or the
    /// number); Info when not set.
    /// </summary>
    public class GTrace
    {
        // One lock for every instance: several instances of a source write to the same file.
        private static readonly object WriteLock = new object();
        private static readonly Dictionary<TraceSourceEnum, GTrace> Traces = new Dictionary<TraceSourceEnum, GTrace>();

        private readonly TraceLevel _level;
        private readonly string _fileName;

        public GTrace(TraceSourceEnum source)
        {
            string gPath = GG7.GetGPath();
            _fileName = Path.Combine(gPath, "Log", source.ToString().ToLowerInvariant() + ".log");
            string level = GG7.ReadSetting(Path.Combine(gPath, "Ini", "GTrace.ini"), "TraceLevel", source.ToString());
            if (level == null || !Enum.TryParse(level, true, out _level))
            {
                _level = TraceLevel.Info;
            }
        }

        /// <summary>
        /// The trace shared by the callers of a source, made on first use when create is set
        /// (otherwise null until then).
        /// </summary>
        public static GTrace GetTrace(TraceSourceEnum source, bool create)
        {
            lock (Traces)
            {
                GTrace trace;
                if (!Traces.TryGetValue(source, out trace) && create)
                {
                    trace = new GTrace(source);
                    Traces.Add(source, trace);
                }
                return trace;
            }
        }

        public bool IsTraceEnabled(TraceLevel level)
        {
            return level != TraceLevel.Off && level <= _level;
        }

        public void Print(TraceLevel level, string msg)
        {
            if (!IsTraceEnabled(level))
            {
                return;
            }
            string line = string.Format("{0:yyyy-MM-dd HH:mm:ss.fff} {1,-7} {2}", DateTime.Now, level, msg);
            lock (WriteLock)
            {
                Directory.CreateDirectory(Path.GetDirectoryName(_fileName));
                // Other programs may write the same file, so it is opened for each line only.
                using (var stream = new FileStream(_fileName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite))
                using (var writer = new StreamWriter(stream))
                {
                    writer.WriteLine(line);
                }
            }
        }

        public void Print(TraceLevel level, string format, params object[] args)
        {
            if (IsTraceEnabled(level))
            {
                Print(level, string.Format(format, args));
            }
        }

        /// <summary>
        /// msg followed by obj as XML; an object that XmlSerializer can't take (a type without a
        /// parameterless constructor, as GdtaSale's IntegrationTicketOrder) by its public fields and
        /// properties, one "name: value" a line, so that tracing it doesn't end the caller's run.
        /// </summary>
        public void PrintObject(TraceLevel level, string msg, object obj)
        {
            if (!IsTraceEnabled(level))
            {
                return;
            }
            var text = new StringWriter();
            try
            {
                new XmlSerializer(obj.GetType()).Serialize(text, obj);
            }
            catch (InvalidOperationException)
            {
                text = new StringWriter();
                foreach (var field in obj.GetType().GetFields())
                {
                    text.WriteLine("{0}: {1}", field.Name, field.GetValue(obj));
                }
                foreach (var property in obj.GetType().GetProperties())
                {
                    if (property.CanRead && property.GetIndexParameters().Length == 0)
                    {
                        text.WriteLine("{0}: {1}", property.Name, property.GetValue(obj, null));
                    }
                }
            }
            Print(level, msg + Environment.NewLine + text);
        }

        public void DeleteTraceFile()
        {
            lock (WriteLock)
            {
                if (File.Exists(_fileName))
                {
                    File.Delete(_fileName);
                }
            }
        }
    }
}
