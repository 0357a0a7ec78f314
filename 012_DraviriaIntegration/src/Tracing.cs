namespace Draviria.Integration
{
    using System.Diagnostics;

    /// <summary>
    /// Defines a class to output a trace message.
    /// </summary>
    internal static class Tracing
    {
        /// <summary>
        /// Trace source to be output.
        /// </summary>
        private static TraceSource mTraceSource = new TraceSource("Draviria.IntegrationImpl", SourceLevels.All);

        /// <summary>
        /// Trace IDs of the classes that trace.
        /// </summary>
        internal static class TraceID
        {
            public const int Channel = 1;
            public const int CreateNewProjectCommand = 2;
        }

        #region Interface

        /// <summary>
        /// Output an information trace message.
        /// </summary>
        /// <param name="id">Trace ID</param>
        /// <param name="message">Load trace message</param>
        public static void TraceEventInformation(int id, string message)
        {
            // The caller's type is found by walking the stack, so these methods must be called
            // directly from the code being traced to name the right type.
            string description = GetObjectDescription();
            // Output a trace
            mTraceSource.TraceEvent(TraceEventType.Information, id, message + description);
        }

        /// <summary>
        /// Output an warning trace message.
        /// </summary>
        /// <param name="id">Trace ID</param>
        /// <param name="message">Load trace message</param>
        public static void TraceEventWarning(int id, string message)
        {
            string description = GetObjectDescription();
            // Output a trace
            mTraceSource.TraceEvent(TraceEventType.Warning, id, message + description);
        }

        /// <summary>
        /// Output an error trace message.
        /// </summary>
        /// <param name="id">Trace ID</param>
        /// <param name="message">Load trace message</param>
        public static void TraceEventError(int id, string message)
        {
            string description = GetMethodDescription();
            // Output a trace
            mTraceSource.TraceEvent(TraceEventType.Error, id, message + description);
        }

        /// <summary>
        /// Gets description of the object.
        /// </summary>
        /// <returns>The description of the object.</returns>
        private static string GetObjectDescription()
        {
            // Frame 0 is this method, frame 1 the public Trace method, frame 2 the caller of that;
            // with fewer frames the type stays empty and the suffix reads " (on )".
            StackTrace stackTrace = new StackTrace();
            string type = string.Empty;
            int framCount = stackTrace.FrameCount;
            if (framCount > 2)
            { 
                StackFrame stackFrame = stackTrace.GetFrame(2);
                var method = stackFrame.GetMethod();
                var declaringType = method.DeclaringType;
                // Declaring type can be null for dynamic or global methods, leaving the type part
                // empty.
                if (declaringType != null)
                {
                    type = declaringType.FullName;
                }
            }


            string objectDescription = " (on " + type + ")";
            return objectDescription;
        }

        /// <summary>
        /// Gets description of the method.
        /// </summary>
        /// <returns>The description of the method.</returns>
        private static string GetMethodDescription()
        {
            // Frame 2 is the caller of TraceEventError; wrapping the call in another helper would
            // report the helper instead.
            StackTrace stackTrace = new StackTrace();
            string methodName = string.Empty;
            int framCount = stackTrace.FrameCount;
            if (framCount > 2)
            {
                StackFrame stackFrame = stackTrace.GetFrame(2);
                var method = stackFrame.GetMethod();
                var declaringType = method.DeclaringType;
                if (declaringType != null)
                {
                    methodName = declaringType.FullName + ".";
                }
                // The method name is appended even when the declaring type is null, giving just
                // the bare name.
                methodName += method.Name;
            }

            string methodDescription = " (at " + methodName + " method)";
            return methodDescription;
        }
    #endregion
    }
}
