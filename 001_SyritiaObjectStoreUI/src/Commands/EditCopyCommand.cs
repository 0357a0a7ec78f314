using Syritia.ObjectStore;
using Syritia.ObjectStore.Model;
using Syritia.ObjectStoreUI.Properties;
using Syritia.UIFramework;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// Implements the Edit.Copy command.
	/// </summary>
	public class EditCopyCommand : ObjectStoreUICommand
	{
		/// <summary>
		/// Implements copy command.
		/// </summary>
		public class Copy : CommandBase
		{
			/// <summary>
			/// A single object or a collection of selected objects, whichever the selection
			/// provides.
			/// </summary>
			private object data;

			/// <summary>
			/// Name of the command being performed.
			/// </summary>
			public override string CommandName
			{
				get
				{
					return Resources.CopyCommandName;
				}
			}

			/// <summary>
			/// Description of this command.
			/// </summary>
			public override string CommandDescription
			{
				get
				{
					return Resources.CopyCommandDescription;
				}
			}

			/// <summary>
			/// Constructor.
			/// </summary>
			/// <param name="objectStore">According objectstore service.</param>
			public Copy(IObjectStore objectStore)
				: base(objectStore)
			{
			}

			/// <summary>
			/// Data to paste.
			/// </summary>
			public object Data
			{
				get
				{
					return this.data;
				}
				set
				{
					this.data = value;
				}
			}

			/// <summary>
			/// Create commit or rollback statements in this this method.
			/// </summary>
			protected override void DoExecute()
			{
				// Goes through a transaction like the other edit commands.
				ObjectStore.ClipboardManager.Copy(this.data);
			}
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="service">According service.</param>
		public EditCopyCommand(IObjectStoreUI service)
			: base(service)
		{
			OriginalName = "Edit.Copy";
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
				EditCopyCommand.Copy copy = new EditCopyCommand.Copy(ObjectStore);
				// A selection wrapper supplies either one object or, when none is single, the
				// whole set; otherwise the selection itself is copied.
				ISelectedObject sel = SelectedObject as ISelectedObject;
				if (sel != null)
				{
					if (sel.SelectedObject != null)
						copy.Data = sel.SelectedObject;
					else
						copy.Data = sel.SelectedObjects;
				}
				else
				{
					copy.Data = SelectedObject;
				}
				copy.Execute();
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
			else
			{
				// This mirrors how OnExecute picks the data, so the command is only enabled for
				// data the clipboard manager will accept.
				object data = SelectedObject;
				ISelectedObject sel = data as ISelectedObject;
				if (sel != null)
				{
					if (sel.SelectedObject != null)
						data = sel.SelectedObject;
					else
						data = sel.SelectedObjects;
				}
				// IsSupported decides per data kind, including a collection of objects.
				if (!ObjectStore.ClipboardManager.IsSupported(data))
					return Components.CommandStates.Disabled;
				else
					return Components.CommandStates.Enabled;
			}
		}
	}
}
