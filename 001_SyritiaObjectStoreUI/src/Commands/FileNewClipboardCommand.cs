using System;
using Syritia.ObjectStore;
using Syritia.UIFramework;
using Syritia.ObjectStoreUI;
using Syritia.Components;
using Syritia.ObjectStoreUI.Properties;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// Command to create a new clipboard document.
	/// </summary>
	public class FileNewClipboardCommand : ObjectStoreUICommand
	{
		/// <summary>
		/// A command to create a new clipboard
		/// </summary>
		public class NewClipboardSolution : CommandBase
		{
			/// <summary>
			/// Human friendly name of the command.
			/// </summary>
			public override string CommandName
			{
				get { return Resources.NewClipboardCommandName; }
			}

			/// <summary>
			/// Textual description of the command.
			/// </summary>
			public override string CommandDescription
			{
				get { return Resources.NewClipboardCommandDescription; }
			}

			/// <summary>
			/// Construct a new command to create a new clipboard.
			/// </summary>
			/// <param name="objectStore">
			/// The ObjectStore this object belongs to.
			/// </param>
			public NewClipboardSolution(IObjectStore objectStore)
				: base(objectStore)
			{
			}

			/// <summary>
			/// Performs the create clipboard document command.
			/// </summary>
			protected override void DoExecute()
			{
				this.ObjectStore.Solution.NewClipboard();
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
		/// Construct a new command to create a new clipboard.
		/// </summary>
		/// <param name="service">
		/// The ObjectStore to interface with.
		/// </param>
		public FileNewClipboardCommand(IObjectStoreUI service)
			: base(service)
		{
			base.OriginalName = "File.NewClipboard";
		}

		/// <summary>
		/// Performs the create clipboard document command.
		/// </summary>
		protected override void OnExecute(object context, params object[] parameters)
		{
			// An open solution is closed first; if Close returns false, no clipboard is created
			// and the current solution stays as it is.
			try
			{
				//First if there is a project open, close it
				if (this.Solution.IsOpen)
				{
					FileCloseCommand closeCommand = new FileCloseCommand(this.Service);
					
					if (!closeCommand.Close())
						return;
				}

				NewClipboardSolution command = new NewClipboardSolution(this.ObjectStore);

				command.Execute();
			}
			catch (Exception)
			{
				// Any exception, including one raised while closing, ends here; only the fixed
				// resource text is reported and the exception itself is not passed on.
				WriteError(Resources.NewClipboardFailed);
			}
		}
	}
}
