namespace Syritia.ObjectStoreUI.Commands;

using System;
using System.Windows.Forms;
using Syritia.Components;
using Syritia.ObjectStore.Model;

/// <summary>
/// A command that saves the current solution.
/// </summary>
public class FileSaveCommand : ObjectStoreUICommand, IFileSaveCommand
{
    /// <summary>
    /// Initializes a new instance of this class.
    /// </summary>
    /// <param name="service">meta controller that provides access to all child controllers</param>
    public FileSaveCommand( IObjectStoreUI service ) : base( service )
    {
        OriginalName = "File.Save";
    }

    /// <summary>
    /// Saves a current solution.
    /// </summary>
    /// <param name="context">optional context data</param>
    /// <param name="parameters">optional parameters</param>
    protected override void OnExecute( object context, params object[] parameters )
    {
        Save( false );
    }

    /// <summary>
    /// Saves a current solution.
    /// </summary>
    /// <param name="onClosing">true if this function is called while closing the solution</param>
    public bool Save( bool onClosing )
    {
        // A solution without a file name is routed to Save As, so the user picks a name first.
        if ( ObjectStore.Solution.Unnamed )
        {
            return Service.SaveSolutionAs();
        }

        // show the hour glass cursor during this operation
        Cursor.Current = Cursors.WaitCursor;

        try
        {
            if ( onClosing )
            {
                // The clipboard is cleared only when saving as part of closing.
                ObjectStore.ClipboardManager.ClearClipboard();
            }

            ObjectStore.Solution.Save();
        }
        catch ( Exception )
        {
            WriteError( Properties.Resources.SaveSolutionFailed, ObjectStore.Solution.DisplayName );
            return false;
        }
        finally
        {
            // set back to the normal mouse pointer
            Cursor.Current = Cursors.Default;
        }

        // Reached only when the save succeeded; a failed save is reported and returns false, so callers
        // such as the open command can stop.
        return true;
    }

    /// <summary>
    /// Gets the state that indicates, whether the command is usable or not.
    /// </summary>
    /// <param name="context">optional execution context data</param>
    /// <param name="parameters">optional additional parameters</param>
    /// <returns>Enabled, if the command is currently usable, Disabled otherwise</returns>
    public override CommandStates GetCommandState( object context, params object[] parameters )
    {
        // Save is available only for an open solution with unsaved changes.
        if ( Solution == null || !Solution.IsOpen || !Solution.IsDirty )
        {
            return CommandStates.Disabled;
        }

        return CommandStates.Enabled;
    }
}
