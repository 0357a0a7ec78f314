/*
 * Opens a solution file, either from a path passed as the first command parameter or from a file
 * the user picks in an open dialog. When the platform rejects a file's version, the file is
 * upgraded and opened again. Open closes any current solution through the service before opening
 * the file. A SolutionVersionException sends the path to Upgrade, which picks an upgrader type
 * from the configured upgrades, creates it by reflection and runs it. OnExecute without a path
 * first asks whether to save unsaved changes, then shows a dialog filtered by the configured
 * solution type, and failures are written as messages rather than thrown.
 */
namespace Syritia.ObjectStoreUI.Commands;

using System;
using System.Windows.Forms;
using Syritia.Components;
using Syritia.ObjectStore.Model;

/// <summary>
/// Command, that opens an existing solution.
/// </summary>
public class FileOpenCommand : ObjectStoreUICommand
{
    /// <summary>
    /// Initializes a new instance of this class.
    /// </summary>
    /// <param name="service">meta controller that provides access to all child controllers</param>
    public FileOpenCommand( IObjectStoreUI service ) : base( service )
    {
        OriginalName = "File.Open";
    }

    /// <summary>
    /// Opens the solution stored in the given file, closing the current solution first.
    /// </summary>
    /// <param name="fileName">file that contains the solution</param>
    /// <returns>true if the solution has been opened, false otherwise</returns>
    public bool Open( string fileName )
    {
        try
        {
            // If the service does not manage to close the current solution, that solution stays
            // open, nothing new is opened and false is returned.
            if ( Solution.IsOpen )
            {
                if ( !Service.CloseSolution() )
                {
                    return false;
                }
            }

            Solution.Open( fileName );
            return true;
        }
        catch ( SolutionVersionException versionException )
        {
            // Only this exception, which carries the version stored in the file, leads to an
            // upgrade attempt. After a successful upgrade Open calls itself on the same path and
            // returns that call's result.
            if ( Upgrade( versionException.SolutionVersion, fileName ) )
            {
                WriteInfo( Properties.Resources.SuccessfullyUpgraded,
                           versionException.SolutionName,
                           versionException.PlatformVersion );

                return Open( fileName );
            }
            else
            {
                WriteError( Properties.Resources.UpgradeFailed,
                            versionException.SolutionName,
                            versionException.SolutionVersion,
                            versionException.PlatformVersion );

                return false;
            }
        }
        catch ( System.IO.FileNotFoundException fileException )
        {
            WriteError( fileException.Message );
            // A file that no longer exists is removed from the service's recent-file list as well
            // as being reported.
            Service.RemoveRecentFile( fileName );
            return false;
        }
        catch ( Exception )
        {
            // Any other failure is reduced to a generic message naming the file, and the original
            // exception is discarded.
            WriteError( Properties.Resources.OpenSolutionFailed, fileName );
            return false;
        }
    }

    /// <summary>
    /// Opens a dialog box that is asking the user to specify a file to be used
    /// for loading a solution.
    /// </summary>
    /// <param name="context">optional context data</param>
    /// <param name="parameters">optional parameters</param>
    protected override void OnExecute( object context, params object[] parameters )
    {
        // get the file name from the arguments
        if ( parameters != null && parameters.Length > 0 )
        {
            // A first parameter that is not a string, or is an empty string, falls through to the
            // save prompt and dialog below, just like having no parameters.
            string fileName = parameters[0] as string;

            if ( !String.IsNullOrEmpty( fileName ) )
            {
                Open( fileName );
                return;
            }
        }

        if ( Solution.IsOpen )
        {
            var hasBeenSaved = false;

            // When the solution is not dirty, OnSaving runs here and a false result ends the
            // command. Otherwise hasBeenSaved stops it from being called a second time in the Yes
            // branch below.
            if ( !Solution.IsDirty )
            {
                if ( !Solution.OnSaving() )
                {
                    return;
                }

                hasBeenSaved = true;
            }

            if ( Solution.IsDirty )
            {
                string type;

                // The prompt text follows the open solution's type: Inventory shares the catalog
                // text, and any type other than Project, Catalog or Inventory gets the lexicon
                // text.
                if ( Solution.SolutionType == SolutionType.Project )
                {
                    type = Properties.Resources.QST_SaveSolution;
                }
                else
                {
                    if ( Solution.SolutionType == SolutionType.Catalog )
                    {
                        type = Properties.Resources.QST_SaveCatalog;
                    }
                    else
                    {
                        if ( Solution.SolutionType == SolutionType.Inventory )
                        {
                            type = Properties.Resources.QST_SaveCatalog;
                        }
                        else
                        {
                            type = Properties.Resources.QST_SaveLexicon;
                        }
                    }
                }

                // If context is not a Control, the cast gives null and the message box is shown
                // without an owner.
                Control control = context as Control;
                DialogResult result = MessageBox.Show( control,
                                                       string.Format( type, Solution.DisplayName ),
                                                       Properties.Resources.TI_Close,
                                                       MessageBoxButtons.YesNoCancel,
                                                       MessageBoxIcon.Question );

                // Yes saves through FileSaveCommand and stops if that save fails, No continues
                // without saving, and Cancel ends the command before any dialog opens.
                if ( result == DialogResult.Yes )
                {
                    if ( !hasBeenSaved )
                    {
                        if ( !Solution.OnSaving() )
                        {
                            return;
                        }
                    }

                    var command = new FileSaveCommand( Service );

                    if ( !command.Save( false ) )
                    {
                        return;
                    }
                }
                else
                {
                    if ( result == DialogResult.Cancel )
                    {
                        return;
                    }
                }
            }
        }

        var fileDialog = new OpenFileDialog();

        // The filter, default extension and start folder depend on the configured solution type,
        // not on the open solution's type. Catalog and Inventory are handled alike, Thesaurus also
        // starts in the catalog directory, and any other type ends the command without showing a
        // dialog.
        switch ( Service.Configuration.SolutionType )
        {
            case SolutionType.Project:
                fileDialog.Filter = FileTypes.FilterAllTypesProject;
                fileDialog.DefaultExt = FileTypes.Project;
                fileDialog.InitialDirectory =
                    GetRootedPath( Service.Configuration.DefaultSolutionDirectory );
                break;

            case SolutionType.Catalog:
            case SolutionType.Inventory:
                fileDialog.Filter = FileTypes.FilterAllTypesCatalog;
                fileDialog.DefaultExt = FileTypes.Catalog;
                fileDialog.InitialDirectory =
                    GetRootedPath( Service.Configuration.DefaultCatalogDirectory );
                break;

            case SolutionType.Thesaurus:
                fileDialog.Filter = FileTypes.FilterAllTypesLexicon;
                fileDialog.DefaultExt = FileTypes.Lexicon;
                fileDialog.InitialDirectory =
                    GetRootedPath( Service.Configuration.DefaultCatalogDirectory );
                break;

            default:
                return;
        }

        if ( fileDialog.ShowDialog( Service.UIFramework.MainForm ) == DialogResult.OK )
        {
            try
            {
                // The solution is closed directly here, without going through the service, because
                // the save question was already dealt with above.
                if ( Solution.IsOpen )
                {
                    Solution.Close();
                }

                Solution.Open( fileDialog.FileName );
            }
            catch ( SolutionVersionException versionException )
            {
                // The retry goes through Open; its boolean result is ignored here because Open
                // writes its own error messages.
                if ( Upgrade( versionException.SolutionVersion, fileDialog.FileName ) )
                {
                    WriteInfo( Properties.Resources.SuccessfullyUpgraded,
                               versionException.SolutionName,
                               versionException.PlatformVersion );

                    Open( fileDialog.FileName );
                }
                else
                {
                    WriteError( Properties.Resources.UpgradeFailed,
                                versionException.SolutionName,
                                versionException.SolutionVersion,
                                versionException.PlatformVersion );
                }
            }
            catch ( System.IO.InvalidDataException dataException )
            {
                WriteError( dataException.Message );
            }
            catch ( System.IO.FileNotFoundException fileException )
            {
                WriteError( fileException.Message );
            }
            catch ( Exception )
            {
                WriteError( Properties.Resources.OpenSolutionFailed, fileDialog.FileName );
            }
        }
    }

    /// <summary>
    /// Looks for an upgrade entry whose Old version equals the solution version, or else the entry
    /// with the smallest Old version above it. It then runs that entry's upgrader on the file and
    /// returns true only if the upgrader finished without throwing.
    /// </summary>
    private bool Upgrade( Version solutionVersion, string fileName )
    {
        // With no configured upgrades the method returns false, so the caller reports the upgrade
        // as failed.
        if ( Service.Configuration.Upgrades != null )
        {
            UpgradeConfiguration bestFit = null;

            foreach ( UpgradeConfiguration configuration in Service.Configuration.Upgrades )
            {
                if ( configuration.Old != null )
                {
                    // An exact match ends the search at once, even if an entry closer from above
                    // was found earlier.
                    if ( configuration.Old == solutionVersion )
                    {
                        bestFit = configuration;
                        break;
                    }

                    // Entries older than the solution are ignored. Example: with a solution at 2.1
                    // and entries for 2.0, 2.5 and 3.0, the 2.0 entry is skipped and 2.5 replaces
                    // 3.0 as the best fit.
                    if ( configuration.Old > solutionVersion )
                    {
                        if ( bestFit == null || configuration.Old < bestFit.Old )
                        {
                            bestFit = configuration;
                        }
                    }
                }
            }

            // A best fit with an empty upgrader type name counts as no upgrade and ends in false.
            if ( bestFit != null && !String.IsNullOrEmpty( bestFit.Upgrader ) )
            {
                try
                {
                    // GetType is called with throwOnError set to true, so an unknown type name
                    // throws. That exception, a failed cast and any error raised by the upgrader
                    // are all caught below and reported through the object store's message
                    // handler.
                    var upgrader = (Syritia.ObjectStore.DomainObjects.IUpgrader) Activator.CreateInstance(
                         Type.GetType( bestFit.Upgrader, true ) );

                    // The server value comes from the chosen upgrade entry and is passed to the
                    // upgrader together with the original solution version and the file path.
                    upgrader.Upgrade( ObjectStore, solutionVersion, fileName, bestFit.Server );
                    return true;
                }
                catch ( Exception e )
                {
                    ObjectStore.MessageHandler.WriteError( e.Message );
                    return false;
                }
            }
        }

        return false;
    }
}
