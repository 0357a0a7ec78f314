using System;
using Syritia.ObjectStore;
using Syritia.UIFramework;
using Syritia.ObjectStoreUI;
using System.Windows.Forms;
using Syritia.Components;
using Syritia.ObjectStore.Model;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// A command for adding a new catalog.
	/// </summary>
	[Obsolete]
	public class AddNewCatalogCommand : ObjectStoreUICommand
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="AddNewCatalogCommand"/> class.
		/// </summary>
		/// <param name="service">The service.</param>
		public AddNewCatalogCommand(IObjectStoreUI service)
			: base(service)
		{
			base.OriginalName = "AddNewCatalog";
		}

		/// <summary>
		/// Handles the command by creating an instance of the command and executing it by calling
		/// its OnExecute method.
		/// </summary>
		/// <param name="context">Additional command specific context information to pass to the command.</param>
		/// <param name="parameters">Command specific event args to pass to the command.</param>
		protected override void OnExecute(object context, params object[] parameters)
		{
			// The form is shown modally without an owner window; any dialog result other than OK
			// leaves the solution unchanged.
			Controls.NewCatalogForm form = new Controls.NewCatalogForm();

			if (form.ShowDialog() == DialogResult.OK)
			{
				try
				{
					this.ObjectStore.Solution.CreateCatalog(form.CatalogName, form.Mode);
				}
				catch (Exception exc)
				{
					// The message goes through the single-argument WriteError, so braces in it are
					// not treated as format items. Failures are reported here, not rethrown.
					this.WriteError(exc.Message);
				}
			}
		}

		/// <summary>
		/// Gets the state of this command.
		/// </summary>
		/// <param name="context">Additional command specific context information to pass to the command.</param>
		/// <param name="parameters"></param>
		/// <returns>A value of the CommandStates enumeration that indicates the commands state.</returns>
		public override CommandStates GetCommandState(object context, params object[] parameters)
		{
			// Same rule as the validation commands: an open solution is required, and clipboard
			// solutions are excluded.
			if (this.Solution == null ||
				this.Solution.IsOpen == false ||
				this.Solution.SolutionType == SolutionType.Clipboard)
				return CommandStates.Disabled;

			return CommandStates.Enabled;
		}
	}
}
