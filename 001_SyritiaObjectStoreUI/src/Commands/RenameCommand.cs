using Syritia.UIFramework;
using Syritia.Components;
using Syritia.ObjectStoreUI.Controls;
using Syritia.ObjectStoreUI.Views;

namespace Syritia.ObjectStoreUI.Commands
{
	/// <summary>
	/// A command to rename an already existing object.
	/// </summary>
	public class RenameCommand : ObjectStoreUICommand
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="RenameCommand"/> class.
		/// </summary>
		/// <param name="service">The service.</param>
		public RenameCommand(IObjectStoreUI service)
			: base(service)
		{
			base.OriginalName = "Edit.Rename";
		}

		/// <summary>
		/// Handles the command by creating an instance of the command and executing it by calling
		/// its OnExecute method.
		/// </summary>
		/// <param name="context">Additional command specific context information to pass to the command.</param>
		/// <param name="parameters">Command specific event args to pass to the command.</param>
		protected override void OnExecute(object context, params object[] parameters)
		{
			// Any context other than a SolutionView with a structure view does nothing, so the
			// command has no effect when raised from other views.
			SolutionView view = context as SolutionView;
			if (view != null && view.StructureViewControl != null)
				view.StructureViewControl.BeginLabelEdit();
		}

		/// <summary>
		/// Gets the state of this command.
		/// </summary>
		/// <param name="context">Additional command specific context information to pass to the command.</param>
		/// <param name="parameters"></param>
		/// <returns>A value of the CommandStates enumeration that indicates the commands state.</returns>
		public override CommandStates GetCommandState(object context, params object[] parameters)
		{
			SolutionView view = context as SolutionView;
			// Enabled only when the structure view has a selected object to edit; this covers the
			// same checks OnExecute makes, plus the selection.
			if (view == null ||
				view.StructureViewControl == null ||
				view.StructureViewControl.SelectedObject == null)
				return CommandStates.Disabled;

			return CommandStates.Enabled;
		}
	}
}
