// Stand-in for the host framework "Syritia" (not in the repo): the message window, one list of messages in named logs;
// double-clicking a message with a jump address hands it to the component that resolves it.
using System;
using System.Windows.Forms;
using Syritia.Components;

namespace Syritia.UIFramework
{
	internal class MessageWindow : ListBox, IMessageLogs2
	{
		private readonly UIFrameworkComponent framework;

		public MessageWindow(UIFrameworkComponent framework)
		{
			this.framework = framework;
			HorizontalScrollbar = true;
			DoubleClick += delegate
			{
				var entry = SelectedItem as Entry;
				if (entry == null || entry.Jump == null) return;
				foreach (SyritiaComponent c in ((SyritiaComponentFramework)framework.ComponentFramework).Components)
				{
					var resolver = c as IJumpResolver;
					if (resolver != null && resolver.CanJump(entry.Jump)) { resolver.JumpTo(entry.Jump, entry.Tag); break; }
				}
			};
		}

		public IMessageLog2 GetMessageLog(string name) { return new Log(this, name); }

		public void ClearMessageLog(string name)
		{
			for (int i = Items.Count - 1; i >= 0; i--)
				if (((Entry)Items[i]).Log == name) Items.RemoveAt(i);
		}

		public void Show(string name)
		{
			framework.ShowControlBar(this);
		}

		private class Entry
		{
			public string Log, Text; public object Tag; public Uri Jump;
			public override string ToString() { return Text; }
		}

		private class Log : IMessageLog2
		{
			private readonly MessageWindow window; private readonly string name;
			public Log(MessageWindow window, string name) { this.window = window; this.name = name; }
			public void Message(string text) { Message(text, null, null, null, MessageSeverity.None); }
			public void Message(string text, MessageSeverity severity) { Message(text, null, null, null, severity); }
			public void Message(string text, object tag) { Message(text, tag, null, null, MessageSeverity.None); }
			public void Message(string text, Uri jump) { Message(text, null, jump, null, MessageSeverity.None); }
			public void Message(string text, object tag, MessageSeverity severity) { Message(text, tag, null, null, severity); }
			public void Message(string text, object tag, Uri jump) { Message(text, tag, jump, null, MessageSeverity.None); }
			public void Message(string text, Uri jump, MessageSeverity severity) { Message(text, null, jump, null, severity); }
			public void Message(string text, object tag, Uri jump, MessageSeverity severity) { Message(text, tag, jump, null, severity); }
			public void Message(string text, object tag, Uri jump, Uri help, MessageSeverity severity)
			{
				foreach (string line in (text ?? string.Empty).Split('\n'))
					window.Items.Add(new Entry { Log = name, Text = line.TrimEnd('\r'), Tag = tag, Jump = jump });
			}
		}
	}
}
