using System.Windows.Forms;
using Syritia.ObjectStore;
using Syritia.ObjectStore.Model;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// Implements the File.New command.
	/// </summary>
	public class FileNewCommand : ObjectStoreUICommand
	{
		#region NewSolution

		/// <summary>
		/// Implements new solution command.
		/// </summary>
		public class NewSolution : CommandBase
		{
			private SolutionType solutionType;

			/// <summary>
			/// Name of the command being performed.
			/// </summary>
			public override string CommandName
			{
				get
				{
					return Resources.NewSolutionCommandName;
				}
			}

			/// <summary>
			/// Description of this command.
			/// </summary>
			public override string CommandDescription
			{
				get
				{
					return Resources.NewSolutionCommandDescription;
				}
			}

			/// <summary>
			/// SolutionType to create new solution.
			/// </summary>
			public SolutionType SolutionType
			{
				get
				{
					return this.solutionType;
				}
				set
				{
					this.solutionType = value;
				}
			}

			/// <summary>
			/// Constructor.
			/// </summary>
			/// <param name="objectStore">According objectstore service.</param>
			public NewSolution(IObjectStore objectStore)
				: base(objectStore)
			{
			}

			/// <summary>
			/// Create commit or rollback statements in this this method.
			/// </summary>
			protected override void DoExecute()
			{
				// Any other solution type creates nothing.
				switch (this.solutionType)
				{
					case SolutionType.Solution:
						ObjectStore.Solution.New();
						break;
					case SolutionType.Catalog:
						ObjectStore.Solution.NewCatalog();
						break;
					case SolutionType.Clipboard:
						ObjectStore.Solution.NewClipboard();
						break;
					case SolutionType.Lexicon:
						ObjectStore.Solution.NewLexicon();
						break;
				}
			}

			/// <summary>
			/// The event occurs when this transaction is committed.
			/// </summary>
			/// <param name="transaction">ITransaction instance.</param>
			public override void Committed(ITransaction transaction)
			{
				// A new solution starts with an empty undo history, so the creating step cannot be
				// undone.
				transaction.Domain.ClearTransactions();
			}
		}

		#endregion

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="service">According service.</param>
		public FileNewCommand(IObjectStoreUI service)
			: base(service)
		{
			OriginalName = "File.New";
		}

		/// <summary>
		/// Executes 'New' command on given control.
		/// </summary>
		/// <param name="activeWindow">Context sensitive control.</param>
		/// <param name="solutionType">The type of the solution to create.</param>
		public void Execute(Control activeWindow, SolutionType solutionType)
		{
			// An open solution must close first; if the user cancels closing, no new solution is
			// made.
			if (Solution.IsOpen && !Service.CloseSolution())
				return;

			try
			{
				FileNewCommand.NewSolution cmd = new FileNewCommand.NewSolution(ObjectStore);
				cmd.SolutionType = solutionType;
				cmd.Execute();
			}
			catch (System.Exception)
			{
				// The exception message is dropped; a type-specific message is shown instead, and
				// unknown types show nothing.
				switch (solutionType)
				{
					case SolutionType.Solution:
						WriteError(Resources.NewProjectFailed);
						break;
					case SolutionType.Catalog:
						WriteError(Resources.NewCatalogFailed);
						break;
					case SolutionType.Clipboard:
						WriteError(Resources.NewClipboardFailed);
						break;
					case SolutionType.Lexicon:
						WriteError(Resources.NewLexiconFailed);
						break;
				}
			}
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
				Control contextControl = context as Control;
				// The configured type is the default; a SolutionType as the first parameter
				// overrides it.
				SolutionType solutionType = Service.Configuration.SolutionType;
				if (parameters != null && parameters.Length > 0 && parameters[0] is SolutionType)
					solutionType = (SolutionType)parameters[0];

				Execute(contextControl, solutionType);
			}
			catch (System.Exception ex)
			{
				WriteError(ex.Message);
			}
		}
	}
}
