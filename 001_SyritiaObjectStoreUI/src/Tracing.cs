/*
 * Routes the library's diagnostic messages through one shared TraceSource, grouped into error,
 * warning and information methods. Every method first asks the source's switch whether that
 * severity is enabled and only then formats and emits the event, always with event id 0. The
 * exception overloads append the exception text after the formatted message. No call order is
 * needed, since the source is created once with the class.
 */
using System.Diagnostics;

namespace Syritia.ObjectStoreUI {
	internal static class Tracing {
		/// <summary>
		/// Listeners and level come from the application's configuration for a source of this name;
		/// with no configuration, a TraceSource's switch is Off and every method here emits
		/// nothing.
		/// </summary>
		static TraceSource source = new TraceSource("Syritia.ObjectStoreUI");

		/// <summary>
		/// Checking ShouldTrace before building the text means a disabled level never pays for
		/// string.Format, and a bad format string only throws when the level is on.
		/// </summary>
		internal static void TraceError(string message) {
			if (source.Switch.ShouldTrace(TraceEventType.Error))
				source.TraceEvent(TraceEventType.Error, 0, message);
		}

		internal static void TraceError(string format, object arg0) {
			if (source.Switch.ShouldTrace(TraceEventType.Error))
				source.TraceEvent(TraceEventType.Error, 0, string.Format(format, arg0));
		}

		internal static void TraceError(string format, object arg0, object arg1) {
			if (source.Switch.ShouldTrace(TraceEventType.Error))
				source.TraceEvent(TraceEventType.Error, 0, string.Format(format, arg0, arg1));
		}

		internal static void TraceError(string format, object arg0, object arg1, object arg2) {
			if (source.Switch.ShouldTrace(TraceEventType.Error))
				source.TraceEvent(TraceEventType.Error, 0, string.Format(format, arg0, arg1, arg2));
		}

		/// <summary>
		/// Covers four or more arguments; the one to three argument overloads above let callers
		/// skip building an object array.
		/// </summary>
		internal static void TraceError(string format, params object[] args) {
			if (source.Switch.ShouldTrace(TraceEventType.Error))
				source.TraceEvent(TraceEventType.Error, 0, string.Format(format, args));
		}

		/// <summary>
		/// Produces "message Exception: exc", where exc is written with Exception.ToString, so the
		/// type, message and stack trace follow. For example, message "Load failed" gives "Load
		/// failed Exception: " followed by that text. A null exc formats as empty text.
		/// </summary>
		internal static void TraceError(System.Exception exc, string message) {
			if (source.Switch.ShouldTrace(TraceEventType.Error))
				source.TraceEvent(TraceEventType.Error, 0, string.Format("{0} Exception: {1}", message, exc));
		}

		/// <summary>
		/// The caller's format is expanded first, then wrapped in the same "Exception:" pattern, so
		/// braces inside the exception text are never parsed as placeholders.
		/// </summary>
		internal static void TraceError(System.Exception exc, string format, object arg0) {
			if (source.Switch.ShouldTrace(TraceEventType.Error))
				source.TraceEvent(TraceEventType.Error, 0, string.Format("{0} Exception: {1}", string.Format(format, arg0), exc));
		}

		internal static void TraceError(System.Exception exc, string format, object arg0, object arg1) {
			if (source.Switch.ShouldTrace(TraceEventType.Error))
				source.TraceEvent(TraceEventType.Error, 0, string.Format("{0} Exception: {1}", string.Format(format, arg0, arg1), exc));
		}

		internal static void TraceError(System.Exception exc, string format, object arg0, object arg1, object arg2) {
			if (source.Switch.ShouldTrace(TraceEventType.Error))
				source.TraceEvent(TraceEventType.Error, 0, string.Format("{0} Exception: {1}", string.Format(format, arg0, arg1, arg2), exc));
		}

		internal static void TraceError(System.Exception exc, string format, params object[] args) {
			if (source.Switch.ShouldTrace(TraceEventType.Error))
				source.TraceEvent(TraceEventType.Error, 0, string.Format("{0} Exception: {1}", string.Format(format, args), exc));
		}

		/// <summary>
		/// Warnings follow the same pattern as errors, but with no exception overloads, so a caller
		/// must format an exception into the message itself.
		/// </summary>
		internal static void TraceWarning(string message) {
			if (source.Switch.ShouldTrace(TraceEventType.Warning))
				source.TraceEvent(TraceEventType.Warning, 0, message);
		}

		internal static void TraceWarning(string format, object arg0) {
			if (source.Switch.ShouldTrace(TraceEventType.Warning))
				source.TraceEvent(TraceEventType.Warning, 0, string.Format(format, arg0));
		}

		internal static void TraceWarning(string format, object arg0, object arg1) {
			if (source.Switch.ShouldTrace(TraceEventType.Warning))
				source.TraceEvent(TraceEventType.Warning, 0, string.Format(format, arg0, arg1));
		}

		internal static void TraceWarning(string format, object arg0, object arg1, object arg2) {
			if (source.Switch.ShouldTrace(TraceEventType.Warning))
				source.TraceEvent(TraceEventType.Warning, 0, string.Format(format, arg0, arg1, arg2));
		}

		internal static void TraceWarning(string format, params object[] args) {
			if (source.Switch.ShouldTrace(TraceEventType.Warning))
				source.TraceEvent(TraceEventType.Warning, 0, string.Format(format, args));
		}

		/// <summary>
		/// Information is emitted only when the switch allows Information or a more verbose level.
		/// </summary>
		internal static void TraceInformation(string message) {
			if (source.Switch.ShouldTrace(TraceEventType.Information))
				source.TraceEvent(TraceEventType.Information, 0, message);
		}

		internal static void TraceInformation(string format, object arg0) {
			if (source.Switch.ShouldTrace(TraceEventType.Information))
				source.TraceEvent(TraceEventType.Information, 0, string.Format(format, arg0));
		}

		internal static void TraceInformation(string format, object arg0, object arg1) {
			if (source.Switch.ShouldTrace(TraceEventType.Information))
				source.TraceEvent(TraceEventType.Information, 0, string.Format(format, arg0, arg1));
		}

		internal static void TraceInformation(string format, object arg0, object arg1, object arg2) {
			if (source.Switch.ShouldTrace(TraceEventType.Information))
				source.TraceEvent(TraceEventType.Information, 0, string.Format(format, arg0, arg1, arg2));
		}

		/// <summary>
		/// As with the other params overloads, args is passed to string.Format unchanged, so too
		/// few values for the placeholders throws a FormatException.
		/// </summary>
		internal static void TraceInformation(string format, params object[] args) {
			if (source.Switch.ShouldTrace(TraceEventType.Information))
				source.TraceEvent(TraceEventType.Information, 0, string.Format(format, args));
		}
	}
}
