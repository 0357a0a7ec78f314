using Syritia.ObjectStore;
using Syritia.ObjectStore.Model;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// Implements the Edit.Cut command.
	/// </summary>
	public class EditCutCommand : ObjectStoreUICommand
	{
		#region Cut

		/// <summary>
		/// Implements cut command.
		/// </summary>
		public class Cut : CommandBase
		{
			/// <summary>
			/// Objects handed to the clipboard manager when the command runs.
			/// </summary>
			private IObject[] objects;

			/// <summary>
			/// Name of the command being performed.
			/// </summary>
			public override string CommandName
			{
				get
				{
					return Resources.CutCommandName;
				}
			}

			/// <summary>
			/// Description of this command.
			/// </summary>
			public override string CommandDescription
			{
				get
				{
					return Resources.CutCommandDescription;
				}
			}

			/// <summary>
			/// Constructor.
			/// </summary>
			/// <param name="objectStore">According objectstore service.</param>
			public Cut(IObjectStore objectStore)
				: base(objectStore)
			{
			}

			/// <summary>
			/// Objects to cut.
			/// </summary>
			public IObject[] Objects
			{
				get
				{
					return this.objects;
				}
				set
				{
					this.objects = value;
				}
			}

			/// <summary>
			/// Create commit or rollback statements in this this method.
			/// </summary>
			protected override void DoExecute()
			{
				// Runs inside the CommandBase transaction, so the cut can be undone and redone.
				ObjectStore.ClipboardManager.Cut(this.objects);
			}
		}

		#endregion

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="service">According service.</param>
		public EditCutCommand(IObjectStoreUI service)
			: base(service)
		{
			OriginalName = "Edit.Cut";
		}

		/// <summary>
		/// When overridden by a derived class, implements running of this object.
		/// </summary>
		/// <param name="context">A context sensitive object.</param>
		/// <param name="parameters">A variable number of parameters.</param>
		protected override void OnExecute(object context, params object[] parameters)
		{
			try
			{
				EditCutCommand.Cut cut = new EditCutCommand.Cut(ObjectStore);
				cut.Objects = GetSelectedObjects();
				// An empty or null selection is skipped, so no transaction is recorded for it.
				if (cut.Objects != null && cut.Objects.Length > 0)
				{
					cut.Execute();
				}
			}
			catch (System.Exception ex)
			{
				WriteError(ex.Message);
			}
		}

		/// <summary>
		/// Computes the state of this object for the given context.
		/// </summary>
		/// <param name="context">A context sensitive object (may be null).</param>
		/// <param name="parameters">A variable number of parameters.</param>
		/// <returns>A CommandStates setting.</returns>
		public override Components.CommandStates GetCommandState(object context, params object[] parameters)
		{
			if (Solution == null || !Solution.IsOpen)
				return Components.CommandStates.Disabled;
			IObject[] objects = GetSelectedObjects();
			// GetSelectedObjects is expected to return an empty array rather than null here.
			if (objects.Length == 0)
				return Components.CommandStates.Disabled;
			foreach (IObject obj in objects)
			{
				// A root object or anything under a read-only root cannot be cut, and one such
				// object disables the whole selection.
				if (obj is IRoot || obj.Root.IsReadOnly)
					return Components.CommandStates.Disabled;
			}
			return Components.CommandStates.Enabled;
		}
	}
}
