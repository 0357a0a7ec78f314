using Syritia.ObjectStore.Model;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// Implements the RemoveCatalog command.
	/// </summary>
	public class RemoveCatalogCommand : ObjectStoreUICommand
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="service">According service.</param>
		public RemoveCatalogCommand(IObjectStoreUI service)
			: base(service)
		{
			OriginalName = "RemoveCatalog";
		}

		/// <summary>
		/// When overridden by a derived class, implements running of this object.
		/// </summary>
		/// <param name="context">A context sensitive object.</param>
		/// <param name="parameters">A variable number of parameters.</param>
		protected override void OnExecute(object context, params object[] parameters)
		{
			// Nothing happens when no catalog is selected.
			ICatalog catalog = SelectedCatalog;
			if (catalog != null)
			{
				try
				{
					ObjectStore.Solution.RemoveCatalog(catalog);
				}
				catch (System.Exception ex)
				{
					// A failed removal is only reported; the solution keeps the catalog.
					WriteError(ex.Message);
				}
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
			ICatalog catalog = SelectedCatalog;
			// The working catalog and the two built-in catalogs named clpcat and prjcat can never
			// be removed, so the command is disabled for them.
			if (Solution == null ||
				!Solution.IsOpen ||
				catalog == null ||
				catalog == Solution.WorkingCatalog ||
				catalog.Name == "clpcat" ||
				catalog.Name == "prjcat")
				return Components.CommandStates.Disabled;
			else
				return Components.CommandStates.Enabled;
		}
	}
}
