using System.Windows.Forms;
using Syritia.ObjectStore.Model;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// Implements the File.Close command.
	/// </summary>
	public class FileCloseCommand : ObjectStoreUICommand, IFileCloseCommand
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="service">According service.</param>
		public FileCloseCommand(IObjectStoreUI service)
			: base(service)
		{
			OriginalName = "File.Close";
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
				Close();
			}
			catch (System.Exception ex)
			{
				WriteError(ex.Message);
			}
		}

		/// <summary>
		/// Close the current solution. This asks for saving if necessary.
		/// </summary>
		public bool Close()
		{
			// Closing an already closed solution counts as success.
			if (Solution.IsOpen)
			{
				// Closing decides about saving; false means the user cancelled or a save failed,
				// and the solution stays open.
				if (Closing())
				{
					Solution.Close();
					return true;
				}
				else
					return false;
			}
			return true;
		}

		/// <summary>
		/// This method checks if it is safe to close the current solution.
		/// Call this method before closing the solution if you have called
		/// some processes that may alter the current solution.
		/// </summary>
		public bool Closing()
		{
			if (Solution.IsOpen)
			{
				bool saved = false;
				// OnSaving runs first on a clean solution because it can make the solution dirty;
				// saved records that it has already run.
				if (!Solution.IsDirty)
				{
					if (!Solution.OnSaving())
						return false;
					saved = true;
				}
				// Checked again, since OnSaving above may have changed the dirty state.
				if (Solution.IsDirty)
				{
					string message;
					// Catalog and clipboard solutions share the catalog question; any other type
					// gets the lexicon one.
					if (Solution.SolutionType == SolutionType.Solution)
						message = Resources.QST_SaveSolution;
					else if (Solution.SolutionType == SolutionType.Catalog)
						message = Resources.QST_SaveCatalog;
					else if (Solution.SolutionType == SolutionType.Clipboard)
						message = Resources.QST_SaveCatalog;
					else
						message = Resources.QST_SaveLexicon;
					DialogResult result = MessageBox.Show(Service.UIFramework.MainForm,
						string.Format(message, Solution.DisplayName),
						Resources.TI_Close,
						MessageBoxButtons.YesNoCancel,
						MessageBoxIcon.Question);

					// No closes without saving; Cancel or a failed save keeps the solution open.
					if (result == DialogResult.Yes)
					{
						// OnSaving is not run twice when it already ran above.
						if (!saved && !Solution.OnSaving())
							return false;
						if (!Service.SaveSolution(true))
							return false;
					}
					else if (result == DialogResult.Cancel)
						return false;
				}
			}
			return true;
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
				return Components.CommandStates.Enabled;
		}
	}
}
