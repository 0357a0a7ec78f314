using System.Windows.Forms;
using Syritia.ObjectStore.Model;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// Implements the AddLexicon command.
	/// </summary>
	public class AddLexiconCommand : ObjectStoreUICommand
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="service">According service.</param>
		public AddLexiconCommand(IObjectStoreUI service)
			: base(service)
		{
			OriginalName = "AddLexicon";
		}

		/// <summary>
		/// When overridden by a derived class, implements running of this object.
		/// </summary>
		/// <param name="context">A context sensitive object.</param>
		/// <param name="parameters">A variable number of parameters.</param>
		protected override void OnExecute(object context, params object[] parameters)
		{
			// Lexicon files are picked from the default catalog directory as well.
			OpenFileDialog ofd = new OpenFileDialog();
			ofd.Filter = FileTypes.FilterAllTypesLexicon;
			ofd.DefaultExt = FileTypes.Lexicon;
			ofd.InitialDirectory = GetRootedPath(Service.Configuration.DefaultCatalogDirectory);
			ofd.Multiselect = true;

			if (ofd.ShowDialog(Service.UIFramework.MainForm) == DialogResult.OK)
			{
				foreach (string s in ofd.FileNames)
				{
					// Each lexicon is added separately, so one failure does not stop the others.
					try
					{
						ObjectStore.Solution.AddLexicon(s);
					}
					catch (System.Exception ex)
					{
						WriteError(Resources.AddLexiconFailed, s, ex.Message);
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
			// Lexicons cannot be added to a lexicon solution, nor when no solution is open.
			if (Solution == null || !Solution.IsOpen || Solution.SolutionType == SolutionType.Lexicon)
				return Components.CommandStates.Disabled;
			else
				return Components.CommandStates.Enabled;
		}
	}
}
