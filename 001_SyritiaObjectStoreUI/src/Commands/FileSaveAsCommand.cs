namespace Syritia.ObjectStoreUI.Commands;

using System;
using System.IO;
using System.Windows.Forms;
using Syritia.Components;
using Syritia.ObjectStore.Model;

/// <summary>
/// Command that saves the current solution under a new name.
/// </summary>
public class FileSaveAsCommand : ObjectStoreUICommand, IFileSaveAsCommand
{
    /// <summary>
    /// Initializes a new instance of this class.
    /// </summary>
    /// <param name="service">meta controller that provides access to all child controllers</param>
    public FileSaveAsCommand( IObjectStoreUI service ) : base( service )
    {
        OriginalName = "File.SaveAs";
    }

    /// <summary>
    /// Saves the current solution under a new name.
    /// </summary>
    /// <param name="context">optional context data</param>
    /// <param name="parameters">optional parameters</param>
    protected override void OnExecute( object context, params object[] parameters )
    {
        SaveAs();
    }

    /// <summary>
    /// Save the current solution under a new name.
    /// </summary>
    public bool SaveAs()
    {
        var saveDialog = new SaveFileDialog();

        string fileName = Path.GetFileName( Solution.ConnectionString );
        saveDialog.AddExtension = true;

        if ( Solution.SolutionType == SolutionType.Project )
        {
            string checkName = ( (IFolder) Solution.WorkingProject ).DisplayName;

            // The document name is only proposed when it holds no characters invalid in a file
            // name; otherwise the current file name is kept.
            if ( !String.IsNullOrEmpty( checkName ) &&
                  checkName.IndexOfAny( Path.GetInvalidFileNameChars() ) < 0 )
            {
                fileName = checkName + FileTypes.Project;
            }

            saveDialog.Filter = FileTypes.FilterProject;
            saveDialog.DefaultExt = FileTypes.Project;
            saveDialog.InitialDirectory =
                GetRootedPath( Service.Configuration.DefaultSolutionDirectory );
        }
        else if ( Solution.SolutionType == SolutionType.Catalog ||
                  Solution.SolutionType == SolutionType.Inventory )
        {
            string checkName = ( (IFolder) Solution.WorkingCatalog ).DisplayName;

            if ( !String.IsNullOrEmpty( checkName ) &&
                  checkName.IndexOfAny( Path.GetInvalidFileNameChars() ) < 0 )
            {
                fileName = checkName + FileTypes.Catalog;
            }

            saveDialog.Filter = FileTypes.FilterCatalog;
            saveDialog.DefaultExt = FileTypes.Catalog;
            saveDialog.InitialDirectory =
                GetRootedPath( Service.Configuration.DefaultCatalogDirectory );
        }
        else
        {
            saveDialog.Filter = FileTypes.FilterLexicon;
            saveDialog.DefaultExt = FileTypes.Lexicon;
            saveDialog.InitialDirectory =
                GetRootedPath( Service.Configuration.DefaultCatalogDirectory );
        }

        saveDialog.FileName = fileName;

        if ( saveDialog.ShowDialog( Service.UIFramework.MainForm ) == DialogResult.OK )
        {
            // show the hour glass cursor during this operation
            Cursor.Current = Cursors.WaitCursor;

            try
            {
                // save the solution
                if ( String.Compare( ObjectStore.Solution.ConnectionString, saveDialog.FileName, true ) == 0 )
                {
                    ObjectStore.Solution.Save();
                }

                else
                {
                    if ( File.Exists( saveDialog.FileName ) )
                    {
                        // An existing target is deleted before SaveAs, so it is written fresh
                        // instead of being merged or refused.
                        File.Delete( saveDialog.FileName );
                    }

                    ObjectStore.Solution.SaveAs( saveDialog.FileName );
                }
            }
            catch ( Exception )
            {
                WriteError( Properties.Resources.SaveSolutionFailed,
                            ObjectStore.Solution.DisplayName );
                return false;
            }
            finally
            {
                // set back to the normal mouse pointer
                Cursor.Current = Cursors.Default;
            }

            // True means the dialog was confirmed and the solution saved; a failed save is reported
            // and returns false.
            return true;
        }

        return false;
    }

    /// <summary>
    /// Gets the state that indicates, whether the command is usable or not.
    /// </summary>
    /// <param name="context">optional execution context data</param>
    /// <param name="parameters">optional additional parameters</param>
    /// <returns>Enabled, if the command is currently usable, Disabled otherwise</returns>
    public override CommandStates GetCommandState( object context, params object[] parameters )
    {
        // Save As stays available for a clean solution, unlike Save.
        if ( Solution == null || !Solution.IsOpen )
        {
            return CommandStates.Disabled;
        }

        return CommandStates.Enabled;
    }
}
