using Syritia.ObjectStore;
using Syritia.UIFramework;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// Implements the Edit.Redo command.
	/// </summary>
	public class EditRedoCommand : ObjectStoreUICommand
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="service">According service.</param>
		public EditRedoCommand(IObjectStoreUI service)
			: base(service)
		{
			OriginalName = "Edit.Redo";
		}

		/// <summary>
		/// When overridden by a derived class, implements running of this object.
		/// </summary>
		/// <param name="context">A context sensitive object.</param>
		/// <param name="parameters">A variable number of parameters.</param>
		protected override void OnExecute(object context, params object[] parameters)
		{
			// Uses the same domain GetCommandState checked, so redo applies where it was enabled.
			CurrentTransactionDomain.Redo();
		}

		/// <summary>
		/// Computes the state of this object for the given context.
		/// </summary>
		/// <param name="context">A context sensitive object (may be null).</param>
		/// <param name="parameters">A variable number of parameters.</param>
		/// <returns>A CommandStates setting.</returns>
		public override Components.CommandStates GetCommandState(object context, params object[] parameters)
		{
			ITransactionDomain domain = CurrentTransactionDomain;
			if (Solution == null || !Solution.IsOpen || domain == null || domain.NextRedo == null)
				return Components.CommandStates.Disabled;
			else
				return Components.CommandStates.Enabled;
		}

		/// <summary>
		/// A transaction domain published through the UI context takes precedence; otherwise the
		/// object store's current domain is used.
		/// </summary>
		private ITransactionDomain CurrentTransactionDomain
		{
			get
			{
				// The context value may be missing or of another type; both fall back to the
				// store's domain.
				IContext context = Service.UIFramework.GetContext("Syritia.ObjectStoreUI.SelectedTransactionDomain");
				if (context != null)
				{
					ITransactionDomain result = context.Value as ITransactionDomain;
					if (result != null)
						return result;
				}
				return ObjectStore.CurrentTransactionDomain;
			}
		}
	}
}
