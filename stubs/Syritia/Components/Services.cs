// Stand-in for the host framework "Syritia" (not in the repo): the service interfaces that components ask for.
using System;
using System.Drawing;
using System.Globalization;

namespace Syritia.Components
{
	public interface ICommonResourceService2
	{
		string GetString(string id, CultureInfo culture);
		string GetString(string id, string defaultValue);
		Icon GetIcon(string id);
		Image GetImage(string id);
	}

	public interface IProgress
	{
		void Begin(string name, int total);
		void Progress(int value);
		void Progress(int value, string text);
		void End();
		IProgress CreateSubProgress();
	}

	public enum MessageSeverity { None, Debug, Information, Warning, Error, FatalError, InternalError }

	public interface IMessageLog2
	{
		void Message(string text);
		void Message(string text, MessageSeverity severity);
		void Message(string text, object tag);
		void Message(string text, Uri jump);
		void Message(string text, object tag, MessageSeverity severity);
		void Message(string text, object tag, Uri jump);
		void Message(string text, Uri jump, MessageSeverity severity);
		void Message(string text, object tag, Uri jump, MessageSeverity severity);
		void Message(string text, object tag, Uri jump, Uri help, MessageSeverity severity);
	}

	public interface IMessageLogs2
	{
		IMessageLog2 GetMessageLog(string name);
		void ClearMessageLog(string name);
		/// <summary>Brings the message log of that name to view.</summary>
		void Show(string name);
	}

	public interface IJumpResolver
	{
		bool CanJump(Uri destination);
		void JumpTo(Uri destination, object tag);
	}
}
