/*
 * Writes information, warning and error events to one shared TraceSource and appends to each
 * message a note about who called the trace method. Information and warning events name only the
 * caller's type, while errors also name the method. Both descriptions find the caller by walking
 * the stack.
 */
namespace Draviria.Mediator
{
    class Tracing
    {
        public static void TraceEventInformation(
            int id,
            string message)
        {
            string constraints = GetObjectDescription();
            mTraceSource.TraceEvent(
                System.Diagnostics.TraceEventType.Information,
                id,
                message + constraints);
        }

        public static void TraceEventWarning(
            int id,
            string message)
        {
            string constraints = GetObjectDescription();
            mTraceSource.TraceEvent(
                System.Diagnostics.TraceEventType.Warning,
                id,
                message + constraints);
        }

        /// <summary>
        /// Error traces name the calling method as well as its type, e.g. " (at
        /// Draviria.Mediator.LauncherCommand.OnExecute method)".
        /// </summary>
        public static void TraceEventError(
            int id,
            string message)
        {
            string constraints = GetMethodDescription();
            mTraceSource.TraceEvent(
                System.Diagnostics.TraceEventType.Error,
                id,
                message + constraints);
        }

        /// <summary>
        /// Frame 0 is this method and frame 1 is the public trace method, so frame 2 is the code
        /// that asked to trace. The FrameCount check avoids reading a frame that does not exist.
        /// </summary>
        private static string GetObjectDescription()
        {
            System.Diagnostics.StackTrace trace = new System.Diagnostics.StackTrace();
            string constraints = System.String.Empty;
            if (2 < trace.FrameCount)
            {
                System.Diagnostics.StackFrame frame = trace.GetFrame(2);
                System.Reflection.MethodBase method = frame.GetMethod();
                System.Type type = method.DeclaringType;
                if (type != null)
                {
                    constraints = type.FullName;
                }
            }
            // When no caller type is found, the suffix degrades to " (on )". A call made from a
            // method of WizardCommandCollection would append " (on
            // Draviria.Mediator.WizardCommandCollection)".
            string description = " (on " + constraints + ")";
            return description;
        }

        private static string GetMethodDescription()
        {
            System.Diagnostics.StackTrace trace = new System.Diagnostics.StackTrace();
            string constraints = System.String.Empty;
            if (2 < trace.FrameCount)
            {
                System.Diagnostics.StackFrame frame = trace.GetFrame(2);
                System.Reflection.MethodBase method = frame.GetMethod();
                System.Type type = method.DeclaringType;
                if (type != null)
                {
                    constraints = type.FullName + ".";
                }
                // The method name is appended even when DeclaringType is null, leaving just the
                // bare name in that case.
                constraints += method.Name;
            }
            string description = " (at " + constraints + " method)";
            return description;
        }

        /// <summary>
        /// SourceLevels.All lets every event type through the source's switch, and trace
        /// configuration matches the name "Draviria.Mediator" to attach listeners.
        /// </summary>
        private static System.Diagnostics.TraceSource mTraceSource = new System.Diagnostics.TraceSource("Draviria.Mediator", System.Diagnostics.SourceLevels.All);
    }
}
