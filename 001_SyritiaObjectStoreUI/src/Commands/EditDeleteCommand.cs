using System.Collections.Generic;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.Model;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// Implements the Edit.Delete command.
	/// </summary>
	public class EditDeleteCommand : ObjectStoreUICommand
	{
		#region Delete

		/// <summary>
		/// Implements delete command.
		/// </summary>
		public class Delete : CommandBase
		{
			private IObject[] objects;
			/// <summary>
			/// Associations are removed separately from objects, after them.
			/// </summary>
			private IAssociationRoleObject[] associations;

			/// <summary>
			/// Name of the command being performed.
			/// </summary>
			public override string CommandName
			{
				get
				{
					return Resources.DeleteCommandName;
				}
			}

			/// <summary>
			/// Description of this command.
			/// </summary>
			public override string CommandDescription
			{
				get
				{
					return Resources.DeleteCommandDescription;
				}
			}

			/// <summary>
			/// Constructor.
			/// </summary>
			/// <param name="objectStore">According objectstore service.</param>
			public Delete(IObjectStore objectStore)
				: base(objectStore)
			{
			}

			/// <summary>
			/// Objects to remove.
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
			/// Association objects to remove.
			/// </summary>
			public IAssociationRoleObject[] Associations
			{
				get
				{
					return this.associations;
				}
				set
				{
					this.associations = value;
				}
			}

			/// <summary>
			/// Create commit or rollback statements in this this method.
			/// </summary>
			protected override void DoExecute()
			{
				// Objects go first, then associations, all inside one transaction so a single undo
				// restores both.
				foreach (IObject obj in this.objects)
				{
					obj.Remove();
				}
				foreach (IAssociationRoleObject obj in this.associations)
				{
					obj.Remove();
				}
			}
		}

		#endregion

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="service">According service.</param>
		public EditDeleteCommand(IObjectStoreUI service)
			: base(service)
		{
			OriginalName = "Edit.Delete";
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
				List<IObject> objectsLs = new List<IObject>();
				List<IAssociationRoleObject> associationsLs = new List<IAssociationRoleObject>();

				// The selection is split into plain objects and association role objects.
				GetSelectedObjects(objectsLs, associationsLs);

				EditDeleteCommand.Delete delete = new EditDeleteCommand.Delete(ObjectStore);
				delete.Objects = objectsLs.ToArray();
				delete.Associations = associationsLs.ToArray();
				delete.Execute();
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
			List<IObject> objectsLs = new List<IObject>();
			List<IAssociationRoleObject> associationsLs = new List<IAssociationRoleObject>();

			GetSelectedObjects(objectsLs, associationsLs);
			// Enabled when either list is non-empty; associations alone are enough.
			if(objectsLs.Count == 0 && associationsLs.Count == 0)
				return Components.CommandStates.Disabled;
			foreach (IObject obj in objectsLs)
			{
				// Root objects can never be deleted; one root disables the whole selection.
				if (obj is IRoot)
					return Components.CommandStates.Disabled;
			}
			return Components.CommandStates.Enabled;
		}
	}
}
