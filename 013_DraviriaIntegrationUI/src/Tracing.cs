using System.Diagnostics;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// Traces of the integration windows, a TraceSource named "Draviria.IntegrationUI", in the shape of the
    /// Mediator's Tracing.
    /// </summary>
    internal static class Tracing
    {
        private static TraceSource mTraceSource = new TraceSource("Draviria.IntegrationUI", SourceLevels.All);

        public static void TraceEventInformation(int id, string message)
        {
            mTraceSource.TraceEvent(TraceEventType.Information, id, message + GetDescription());
        }

        public static void TraceEventError(int id, string message)
        {
            mTraceSource.TraceEvent(TraceEventType.Error, id, message + GetDescription());
        }

        private static string GetDescription()
        {
            // Frame 2 is the caller of the TraceEvent* wrapper.
            StackTrace trace = new StackTrace();
            if (trace.FrameCount <= 2)
            {
                return " (at  method)";
            }
            System.Reflection.MethodBase method = trace.GetFrame(2).GetMethod();
            string type = method.DeclaringType == null ? string.Empty : method.DeclaringType.FullName + ".";
            return " (at " + type + method.Name + " method)";
        }
    }

    /// <summary>Trace ids of this assembly.</summary>
    internal static class Traces
    {
        public const int IntegrationUI = 0;
    }

    internal static class TraceEventId
    {
        public const int ExceptionError = 1;
    }
}
