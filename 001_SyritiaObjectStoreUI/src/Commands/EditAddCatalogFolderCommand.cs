using Syritia.ObjectStore;
using Syritia.ObjectStore.Model;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// Implements the Edit.AddCatalogFolder command.
	/// </summary>
	public class EditAddCatalogFolderCommand : ObjectStoreUICommand
	{
		#region AddCatalogFolder

		/// <summary>
		/// Implements add catalog folder command.
		/// </summary>
		public class AddCatalogFolder : CommandBase
		{
			/// <summary>
			/// Folder the new subfolder is created under.
			/// </summary>
			private IFolder folder;

			/// <summary>
			/// Name of the command being performed.
			/// </summary>
			public override string CommandName
			{
				get
				{
					return Resources.AddCatalogFolderCommandName;
				}
			}

			/// <summary>
			/// Description of this command.
			/// </summary>
			public override string CommandDescription
			{
				get
				{
					return Resources.AddCatalogFolderCommandDescription;
				}
			}

			/// <summary>
			/// Constructor.
			/// </summary>
			/// <param name="objectStore">According objectstore service.</param>
			public AddCatalogFolder(IObjectStore objectStore)
				: base(objectStore)
			{
			}

			/// <summary>
			/// The Folder to be added.
			/// </summary>
			public IFolder Folder
			{
				get
				{
					return this.folder;
				}
				set
				{
					this.folder = value;
				}
			}

			/// <summary>
			/// Create commit or rollback statements in this this method.
			/// </summary>
			protected override void DoExecute()
			{
				// Runs inside the CommandBase transaction, so the new folder can be undone.
				this.folder.AddFolder();
			}
		}

		#endregion

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="service">According service.</param>
		public EditAddCatalogFolderCommand(IObjectStoreUI service)
			: base(service)
		{
			OriginalName = "Edit.AddCatalogFolder";
		}

		/// <summary>
		/// When overridden by a derived class, implements running of this object.
		/// </summary>
		/// <param name="context">A context sensitive object.</param>
		/// <param name="parameters">A variable number of parameters.</param>
		protected override void OnExecute(object context, params object[] parameters)
		{
			// A selection that is not a folder, or is a project, is ignored even if the command
			// was enabled.
			IFolder folder = SelectedObject as IFolder;
			if (folder == null || folder is IProject)
				return;
			try
			{
				EditAddCatalogFolderCommand.AddCatalogFolder cmd = new EditAddCatalogFolderCommand.AddCatalogFolder(ObjectStore);
				cmd.Folder = folder;
				cmd.Execute();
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
			object obj = SelectedObject;

			// Enabled only when a catalog or catalog folder is selected; the execute path is still
			// guarded by its own checks.
			if (Solution == null ||
				!Solution.IsOpen ||
				(!(obj is ICatalog) &&
				!(obj is ICatalogFolder)))
				return Components.CommandStates.Disabled;
			else
				return Components.CommandStates.Enabled;
		}
	}
}
