using System;
using System.Diagnostics;
using System.Reflection;

namespace Torvozo.Helpers
{
    /// <summary>
    /// Writes the suite's trace: method entries and exits (when method call tracking is on),
    /// messages with a level, and exceptions.
    /// </summary>
    public static class TraceHelper
    {
        /// <summary>
        /// True when method entries and exits are to be traced.
        /// </summary>
        public static bool UseMethodCallTracking { get; set; }

        public static void TraceMethodEntered(MethodBase method)
        {
            TraceMethodEntered(method, (string)null);
        }

        public static void TraceMethodEntered(MethodBase method, string details)
        {
            Write(FormatMethod("Entered", method, details), TraceLevel.Verbose);
        }

        /// <summary>
        /// As above, the details being the values given, separated by commas.
        /// </summary>
        public static void TraceMethodEntered(MethodBase method, object[] parameters)
        {
            TraceMethodEntered(method, JoinParameters(parameters));
        }

        public static void TraceMethodLeft(MethodBase method)
        {
            TraceMethodLeft(method, (string)null);
        }

        public static void TraceMethodLeft(MethodBase method, string details)
        {
            Write(FormatMethod("Left", method, details), TraceLevel.Verbose);
        }

        public static void TraceMethodLeft(MethodBase method, object[] parameters)
        {
            TraceMethodLeft(method, JoinParameters(parameters));
        }

        private static string JoinParameters(object[] parameters)
        {
            return parameters == null ? null : string.Join(", ", parameters);
        }

        public static void Write(string message, TraceLevel level)
        {
            Trace.WriteLine(string.Format("{0:yyyy-MM-dd HH:mm:ss.fff} {1}: {2}", DateTime.Now, level, message));
        }

        public static void WriteException(Exception exception)
        {
            Write(exception.ToString(), TraceLevel.Error);
        }

        private static string FormatMethod(string what, MethodBase method, string details)
        {
            string name = (method.DeclaringType == null) ? method.Name : method.DeclaringType.FullName + "." + method.Name;
            return string.IsNullOrEmpty(details) ? string.Format("{0} {1}", what, name) : string.Format("{0} {1} ({2})", what, name, details);
        }
    }

    public static class EnumHelper
    {
        /// <summary>
        /// Parses the name of an enum value, whatever its case (the user tag tables of the action
        /// buttons keep their keys in lower case); false (and the default value) when the text is none.
        /// </summary>
        public static bool EnumTryParse<T>(string text, out T value) where T : struct
        {
            return Enum.TryParse<T>(text, true, out value);
        }
    }

    /// <summary>
    /// Tells about an exception that was caught, e.g. while sending a mail.
    /// </summary>
    public class ExceptionEventArgs : EventArgs
    {
        public ExceptionEventArgs(Exception exception)
        {
            Exception = exception;
        }

        public Exception Exception { get; private set; }
    }

    public static class EMailHelper
    {
        private static readonly System.Text.RegularExpressions.Regex EmailAddressRegex =
            new System.Text.RegularExpressions.Regex(@"^[^@\s;,<>]+@[^@\s;,<>]+\.[^@\s;,<>.]+$");

        /// <summary>
        /// True for one address of the form name@domain.tld (no spaces, no list); false for null.
        /// </summary>
        public static bool IsEmailAddress(string text)
        {
            return text != null && EmailAddressRegex.IsMatch(text.Trim());
        }
    }
}
