using Syritia.ObjectStore.Model;
using Syritia.ObjectStoreUI.Controls;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// Implements the ImportAssembly command.
	/// </summary>
	public class ImportAssemblyCommand : ObjectStoreUICommand
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="service">According service.</param>
		public ImportAssemblyCommand(IObjectStoreUI service)
			: base(service)
		{
			OriginalName = "ImportAssembly";
		}

		/// <summary>
		/// When overridden by a derived class, implements running of this object.
		/// </summary>
		/// <param name="context">A context sensitive object.</param>
		/// <param name="parameters">A variable number of parameters.</param>
		protected override void OnExecute(object context, params object[] parameters)
		{
			// The import form is only opened when the solution has a working catalog.
			ICatalog catalog = Solution.WorkingCatalog;
			if (catalog != null)
			{
				ImportAssemblyForm form = new ImportAssemblyForm(ObjectStore);
				// Show is modeless, so the user can keep working while the import form is open.
				form.Show(Service.UIFramework.MainForm);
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
			// Enabled only for project and clipboard solutions; && binds before ||, so the type
			// test applies only when a solution is open.
			if (Solution == null || !Solution.IsOpen || Solution.SolutionType != SolutionType.Project && Solution.SolutionType != SolutionType.Clipboard)
				return Components.CommandStates.Disabled;
			else
				return Components.CommandStates.Enabled;
		}
	}
}
