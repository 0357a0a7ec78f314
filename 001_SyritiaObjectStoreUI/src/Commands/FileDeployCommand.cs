using System.Windows.Forms;
using Syritia.ObjectStore.Model;
using Syritia.ObjectStoreUI.Properties;
using System.IO;
using System;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// Implements the File.Deploy command.
	/// </summary>
	public class FileDeployCommand : ObjectStoreUICommand
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="service">According service.</param>
		public FileDeployCommand(IObjectStoreUI service)
			: base(service)
		{
			OriginalName = "File.Deploy";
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
				// Deploy works from the saved file, so unsaved changes must be saved first;
				// answering No or a failed save cancels the deploy.
				if (Solution.IsDirty)
				{
					DialogResult result = MessageBox.Show(Service.UIFramework.MainForm,
						Resources.QST_SaveBeforeDeploy,
						Resources.TI_Deploy,
						MessageBoxButtons.YesNo,
						MessageBoxIcon.Question);

					if (result == DialogResult.No)
						return;
					else if (!Service.SaveSolution(false))
						return;
				}

				FolderBrowserDialog fbd = new FolderBrowserDialog();
				fbd.ShowNewFolderButton = true;

				if (fbd.ShowDialog(Service.UIFramework.MainForm) == DialogResult.OK)
				{
					// The output name keeps the solution file's base name; a catalog source gets
					// the deployed-catalog extension, anything else the deployed-project one.
					// String.Compare with true ignores case.
					string ext = Path.GetExtension(Solution.ConnectionString);
					string filePath = Path.GetFileNameWithoutExtension(Solution.ConnectionString);
					if (String.Compare(ext, FileTypes.Catalog, true) == 0)
						filePath = Path.Combine(fbd.SelectedPath, filePath + FileTypes.DeployedCatalog);
					else
						filePath = Path.Combine(fbd.SelectedPath, filePath + FileTypes.DeployedProject);

					// Example: C:\work\Model plus the catalog extension deploys to the chosen
					// folder as Model plus the deployed-catalog extension.
					Solution.Deploy(filePath);
				}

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
				return Components.CommandStates.Enabled;
		}
	}
}
