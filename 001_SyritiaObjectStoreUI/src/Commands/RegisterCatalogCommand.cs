using Syritia.ObjectStoreUI.Controls;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// Implements the RegisterCatalog command.
	/// </summary>
	public class RegisterCatalogCommand : ObjectStoreUICommand
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="service">According service.</param>
		public RegisterCatalogCommand(IObjectStoreUI service)
			: base(service)
		{
			OriginalName = "RegisterCatalog";
		}

		/// <summary>
		/// When overridden by a derived class, implements running of this object.
		/// </summary>
		/// <param name="context">A context sensitive object.</param>
		/// <param name="parameters">A variable number of parameters.</param>
		protected override void OnExecute(object context, params object[] parameters)
		{
			// The form edits the shared registry directly; the save below persists whatever it
			// changed.
			CatalogRegistryForm form = new CatalogRegistryForm(CatalogRegistry);
			form.InitialDirectory = GetRootedPath(Service.Configuration.DefaultCatalogDirectory);
			form.Icon = Service.UIFramework.MainForm.Icon;
			form.ShowDialog(Service.UIFramework.MainForm);
			// Save runs whatever the dialog result was, so a cancelled dialog still saves the
			// registry's current state.
			CatalogRegistry.Save();
		}
	}
}
