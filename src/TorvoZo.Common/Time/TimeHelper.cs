using System;

namespace TorvoZo.Common.Time
{
    /// <summary>Timeout arithmetic on DateTime.Now.</summary>
    public static class TimeHelper
    {
        /// <summary>True when more than <paramref name="timeout"/> ms have passed since <paramref name="start"/>.</summary>
        public static bool IsTimeExpired(DateTime start, int timeout)
        {
            return GetElapsedTime(start) > timeout;
        }

        /// <summary>True when more than <paramref name="timeout"/> ms lie between <paramref name="start"/> and <paramref name="now"/>.</summary>
        public static bool IsTimeExpired(DateTime start, DateTime now, int timeout)
        {
            return (now - start).TotalMilliseconds > timeout;
        }

        /// <summary>Milliseconds left of <paramref name="timeout"/> since <paramref name="start"/>, at least 0.</summary>
        public static int GetRemainingTime(DateTime start, int timeout)
        {
            return Math.Max(0, timeout - GetElapsedTime(start));
        }

        /// <summary>Milliseconds passed since <paramref name="start"/>.</summary>
        public static int GetElapsedTime(DateTime start)
        {
            return (int)(DateTime.Now - start).TotalMilliseconds;
        }
    }
}
