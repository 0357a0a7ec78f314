using System;
using System.Windows.Forms;
using Syritia.UIFramework;
using Syritia.Components;
using Syritia.ObjectStoreUI.Controls;
using Syritia.ObjectStore;
using Syritia.ObjectStore.Model;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// A command to perform a standard validation.
	/// </summary>
	[Obsolete]
	public class ValidateCommand : ObjectStoreUICommand
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="ValidateCommand"/> class.
		/// </summary>
		/// <param name="service">The service.</param>
		public ValidateCommand(IObjectStoreUI service)
			: base(service)
		{
			base.OriginalName = "Validate";
		}

		/// <summary>
		/// Handles the command by creating an instance of the command and executing it by calling
		/// its OnExecute method.
		/// </summary>
		/// <param name="context">Additional command specific context information to pass to the command.</param>
		/// <param name="parameters">Command specific event args to pass to the command.</param>
		protected override void OnExecute(object context, params object[] parameters)
		{
			// The state is re-checked so a call while disabled is ignored. Passing false validates
			// only; ValidateAndRepairCommand passes true.
			if (this.GetCommandState(context, parameters) == CommandStates.Enabled)
				this.ObjectStore.Validate(false);
		}

		/// <summary>
		/// Gets the state of this command.
		/// </summary>
		/// <param name="context">Additional command specific context information to pass to the command.</param>
		/// <param name="parameters"></param>
		/// <returns>A value of the CommandStates enumeration that indicates the commands state.</returns>
		public override CommandStates GetCommandState(object context, params object[] parameters)
		{
			// The null check comes first because the later conditions dereference Solution.
			// Validation needs an open solution and is never offered for clipboard solutions.
			if (this.Solution == null ||
				this.Solution.IsOpen == false ||
				this.Solution.SolutionType == SolutionType.Clipboard)
				return CommandStates.Disabled;

			return CommandStates.Enabled;
		}
	}
}
