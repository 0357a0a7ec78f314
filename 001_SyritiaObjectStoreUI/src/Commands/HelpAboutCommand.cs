namespace Syritia.ObjectStoreUI.Commands;

using System.Windows.Forms;
using Syritia.Components;

/// <summary>
/// Command that shows the application info.
/// </summary>
public class HelpAboutCommand : ObjectStoreUICommand
{
    /// <summary>
    /// Initializes a new instance of this class.
    /// </summary>
    /// <param name="service">meta controller that provides access to all child controllers</param>
    public HelpAboutCommand( IObjectStoreUI service ) : base( service )
    {
        OriginalName = "Help.About";
    }

    /// <summary>
    /// Shows the application info.
    /// </summary>
    /// <param name="context">optional context data</param>
    /// <param name="parameters">optional parameters</param>
    protected override void OnExecute( object context, params object[] parameters )
    {
        Controls.AboutForm dialog = new Controls.AboutForm();

        // The main form owns the dialog, so the dialog stays modal to the main window.
        dialog.ShowDialog( Service.UIFramework.MainForm );
    }

    /// <summary>
    /// Gets the state that indicates, whether the command is usable or not.
    /// </summary>
    /// <param name="context">optional execution context data</param>
    /// <param name="parameters">optional additional parameters</param>
    /// <returns>Always returns <b>Enabled</b>.</returns>
    public override CommandStates GetCommandState( object context, params object[] parameters )
    {
        // The about dialog needs no open solution, so the command is never disabled.
        return CommandStates.Enabled;
    }
}
