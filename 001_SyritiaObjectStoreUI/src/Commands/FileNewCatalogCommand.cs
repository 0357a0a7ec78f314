using System;
using Syritia.ObjectStore;
using Syritia.UIFramework;
using Syritia.ObjectStoreUI;
using Syritia.Components;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// Command to create a new catalog document.
	/// </summary>
	public class FileNewCatalogCommand : ObjectStoreUICommand
	{
		/// <summary>
		/// A command to create a new catalog
		/// </summary>
		public class NewCatalogSolution : CommandBase
		{
			/// <summary>
			/// Human friendly name of the command.
			/// </summary>
			public override string CommandName
			{
				get { return Resources.NewCatalogCommandName; }
			}

			/// <summary>
			/// Textual description of the command.
			/// </summary>
			public override string CommandDescription
			{
				get { return Resources.NewCatalogCommandDescription; }
			}

			/// <summary>
			/// Construct a new command to create a new catalog.
			/// </summary>
			/// <param name="objectStore">
			/// The ObjectStore this object belongs to.
			/// </param>
			public NewCatalogSolution(IObjectStore objectStore)
				: base(objectStore)
			{
			}

			/// <summary>
			/// Performs the create catalog document command.
			/// </summary>
			protected override void DoExecute()
			{
				this.ObjectStore.Solution.NewCatalog();
			}

			/// <summary>
			/// Called once the transaction has been committed; clears the
			/// transaction history of the domain.
			/// </summary>
			/// <param name="transaction">The transaction.</param>
			public override void Committed(ITransaction transaction)
			{
				// Clearing happens in Committed rather than DoExecute, so the history is only
				// cleared once the creation has actually committed.
				transaction.Domain.ClearTransactions();
			}
		}

		/// <summary>
		/// Construct a new command to create a new catalog.
		/// </summary>
		/// <param name="service">
		/// The ObjectStore to interface with.
		/// </param>
		public FileNewCatalogCommand(IObjectStoreUI service)
			: base(service)
		{
			base.OriginalName = "File.NewCatalog";
		}

		/// <summary>
		/// Performs the create catalog document command.
		/// </summary>
		protected override void OnExecute(object context, params object[] parameters)
		{
			// An open solution is closed first; if Close returns false, no catalog is created and
			// the current solution stays as it is.
			try
			{
				//First if there is a project open, close it
				if (this.Solution.IsOpen)
				{
					FileCloseCommand closeCommand = new FileCloseCommand(this.Service);
					
					if (!closeCommand.Close())
						return;
				}

				NewCatalogSolution command = new NewCatalogSolution(this.ObjectStore);

				command.Execute();
			}
			catch (Exception)
			{
				// Any exception, including one raised while closing, ends here; only the fixed
				// resource text is reported and the exception itself is not passed on.
				WriteError(Resources.NewCatalogFailed);
			}
		}
	}
}
