using Syritia.ObjectStore;
using Syritia.ObjectStore.Model;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// Implements the Edit.Paste command.
	/// </summary>
	public class EditPasteCommand : ObjectStoreUICommand
	{
		#region Paste

		/// <summary>
		/// Implements paste command.
		/// </summary>
		public class Paste : CommandBase
		{
			/// <summary>
			/// Composite that receives the clipboard contents.
			/// </summary>
			private IComposite target;

			/// <summary>
			/// Name of the command being performed.
			/// </summary>
			public override string CommandName
			{
				get
				{
					return Resources.PasteCommandName;
				}
			}

			/// <summary>
			/// Description of this command.
			/// </summary>
			public override string CommandDescription
			{
				get
				{
					return Resources.PasteCommandDescription;
				}
			}

			/// <summary>
			/// Target to paste to.
			/// </summary>
			public IComposite Target
			{
				get
				{
					return this.target;
				}
				set
				{
					this.target = value;
				}
			}


			/// <summary>
			/// Constructor.
			/// </summary>
			/// <param name="objectStore">According objectstore service.</param>
			public Paste(IObjectStore objectStore)
				: base(objectStore)
			{
			}

			/// <summary>
			/// Create commit or rollback statements in this this method.
			/// </summary>
			protected override void DoExecute()
			{
				// Runs inside the CommandBase transaction, so a paste can be undone.
				ObjectStore.ClipboardManager.Paste(Target);
			}
		}

		#endregion

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="service">According service.</param>
		public EditPasteCommand(IObjectStoreUI service)
			: base(service)
		{
			OriginalName = "Edit.Paste";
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
				// Only a composite can receive pasted objects; anything else is ignored.
				IComposite composite = SelectedObject as IComposite;
				if (composite == null)
					return;

				EditPasteCommand.Paste paste = new EditPasteCommand.Paste(ObjectStore);
				paste.Target = composite;
				paste.Execute();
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
			IComposite composite = SelectedObject as IComposite;
			// CanPaste checks the clipboard content against this particular target.
			if (Solution == null || !Solution.IsOpen || composite == null || !ObjectStore.ClipboardManager.CanPaste(composite))
				return Components.CommandStates.Disabled;
			else
				return Components.CommandStates.Enabled;
		}
	}
}
