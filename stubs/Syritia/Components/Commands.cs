// Stand-in for the host framework "Syritia" (not in the repo): commands, their states and the command manager.
using System;
using System.Collections;

namespace Syritia.Components
{
	public enum CommandStates { None, Enabled, Disabled, Inhibited, Checked, Invisible }

	public abstract class Command
	{
		public string OriginalName { get; set; }

		public void Execute()
		{
			Execute(null);
		}

		public void Execute(object context, params object[] parameters)
		{
			OnExecute(context, parameters);
		}

		public CommandStates GetCommandState()
		{
			return GetCommandState(null);
		}

		public virtual CommandStates GetCommandState(object context, params object[] parameters)
		{
			return CommandStates.Enabled;
		}

		protected virtual void OnExecute(object context, params object[] parameters) { }
	}

	/// <summary>A command that stands for a list of sub-commands, shown in its place in a menu.</summary>
	public abstract class CollectionCommand : Command
	{
		public virtual IList SubCommandInfos
		{
			get { return new CommandInfo[0]; }
		}
	}

	/// <summary>A command whose execution and state are given as methods of another object.</summary>
	public class GlobalSyritiaCommand : Command
	{
		public delegate void ExecuteCommandMethod();
		public delegate CommandStates CommandStateMethod();
		public delegate void ExecuteCommandMethodWithParams(object context, params object[] parameters);
		public delegate CommandStates CommandStateMethodWithParams(object context, params object[] parameters);

		private readonly ExecuteCommandMethodWithParams execute;
		private readonly CommandStateMethodWithParams state;

		public GlobalSyritiaCommand(string name, ExecuteCommandMethod execute, CommandStateMethod state)
			: this(name, (c, p) => execute(), (c, p) => state()) { }

		public GlobalSyritiaCommand(string name, ExecuteCommandMethodWithParams execute, CommandStateMethodWithParams state)
		{
			OriginalName = name;
			this.execute = execute;
			this.state = state;
		}

		public override CommandStates GetCommandState(object context, params object[] parameters)
		{
			return state(context, parameters);
		}

		protected override void OnExecute(object context, params object[] parameters)
		{
			execute(context, parameters);
		}
	}

	/// <summary>A command as the user sees it: its name, caption and the command behind it.</summary>
	public class CommandInfo
	{
		public CommandInfo() { }

		public CommandInfo(Command command, string displayName)
		{
			Command = command;
			SystemName = command == null ? displayName : command.OriginalName;
			DisplayName = displayName;
		}

		public Command Command { get; set; }
		public string SystemName { get; set; }
		/// <summary>The caption; "-" stands for a separator.</summary>
		public string DisplayName { get; set; }
		public bool DynamicDisplayName { get; set; }
		public string ToolTipText { get; set; }
		public string Category { get; set; }

		public void Execute(string source, object context, params object[] parameters)
		{
			Command.Execute(context, parameters);
		}
	}

	public interface ISyritiaCommandProvider
	{
		IEnumerable Commands { get; }
	}

	public interface ISyritiaCommandManager
	{
		CommandInfo GetCommandInfo(string name);
	}
}
