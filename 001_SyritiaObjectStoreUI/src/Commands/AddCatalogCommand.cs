using System.Windows.Forms;
using Syritia.ObjectStore.Model;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// Implements the AddCatalog command.
	/// </summary>
	public class AddCatalogCommand : ObjectStoreUICommand
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="service">According service.</param>
		public AddCatalogCommand(IObjectStoreUI service)
			: base(service)
		{
			// OriginalName is the key the command is registered under, so it must match the
			// command name used elsewhere in the UI.
			OriginalName = "AddCatalog";
		}

		/// <summary>
		/// When overridden by a derived class, implements running of this object.
		/// </summary>
		/// <param name="context">A context sensitive object.</param>
		/// <param name="parameters">A variable number of parameters.</param>
		protected override void OnExecute(object context, params object[] parameters)
		{
			OpenFileDialog ofd = new OpenFileDialog();
			ofd.Filter = FileTypes.FilterAllTypesCatalog;
			ofd.DefaultExt = FileTypes.Catalog;
			ofd.InitialDirectory = GetRootedPath(Service.Configuration.DefaultCatalogDirectory);
			// Several catalogs can be chosen at once; each file is added on its own below.
			ofd.Multiselect = true;

			if (ofd.ShowDialog(Service.UIFramework.MainForm) == DialogResult.OK)
			{
				foreach (string s in ofd.FileNames)
				{
					// Each file is tried separately, so one bad catalog is reported and the rest
					// are still added.
					try
					{
						ObjectStore.Solution.AddCatalog(s);
					}
					catch (System.Exception ex)
					{
						WriteError(Resources.AddCatalogFailed, s, ex.Message);
					}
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
			// Catalogs cannot be added to a lexicon solution, nor when no solution is open.
			if (Solution == null || !Solution.IsOpen || Solution.SolutionType == SolutionType.Lexicon)
				return Components.CommandStates.Disabled;
			else
				return Components.CommandStates.Enabled;
		}
	}
}
