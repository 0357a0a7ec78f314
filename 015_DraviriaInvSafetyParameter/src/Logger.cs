using System;
using System.Diagnostics;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// Writes the tool's log through the trace source "Draviria.InvSafetyParameter", levels up to
    /// Level.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public static class Logger
    {
        private static readonly TraceSource trace = new TraceSource("Draviria.InvSafetyParameter", SourceLevels.All);

        public static LogLevel Level = LogLevel.INFO;

        private static void Write(LogLevel level, string format, object[] args)
        {
            if (level > Level) return;
            string text = (args == null || args.Length == 0) ? format : string.Format(format, args);
            TraceEventType type = level <= LogLevel.ERROR ? TraceEventType.Error
                : level == LogLevel.WARNING ? TraceEventType.Warning
                : level == LogLevel.INFO ? TraceEventType.Information : TraceEventType.Verbose;
            trace.TraceEvent(type, 0, DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fff") + " [" + level + "] " + text);
        }

        public static void Debug(string format, params object[] args)
        {
            Write(LogLevel.DEBUG, format, args);
        }

        public static void Info(string format, params object[] args)
        {
            Write(LogLevel.INFO, format, args);
        }

        public static void Error(string format, params object[] args)
        {
            Write(LogLevel.ERROR, format, args);
        }

        public static void Error(Exception ex, string message)
        {
            Write(LogLevel.ERROR, message + ": " + ex, null);
        }
    }
}
