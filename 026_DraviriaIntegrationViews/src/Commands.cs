using Draviria.Integration;
using Syritia.Components;

// The commands that the menus route to the focused window: a window takes a command by implementing its interface.
namespace Draviria.IntegrationViews.Commands
{
    // Groups: a window that takes commands of a menu.
    public interface IEditCommand { }
    public interface IConfigurationCommand { }
    public interface IParameterCommand { }
    public interface IMonitorCommand { }
    public interface IProgramCommand { }
    public interface IUserTemplateCommands { }

    public interface IFilePrintCommand { CommandStates GetCommandState(); void Execute(); }

    public interface IEditCutCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IEditCopyCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IEditPasteCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IEditInsertCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IEditDeleteCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IEditFindCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IEditReplaceCommand { CommandStates GetCommandState(); void Execute(); }

    public interface IConfigurationConnectCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IConfigurationDisconnectCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IConfigurationScanCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IConfigurationDeleteCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IConfigurationSettingsCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IConfigurationNewUserTemplateCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IConfigurationImportUserTemplateCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IConfigurationOpenUserTemplateCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IConfigurationDeleteUserTemplateCommand { CommandStates GetCommandState(); void Execute(); }

    public interface IParameterCompareToCurrentValueCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IParameterCompareToDefaultValueCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IParameterCompareToFileValueCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IParameterDownloadCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IParameterDownloadAllCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IParameterDownloadChangedCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IParameterUploadCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IParameterUploadAllCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IParameterImportCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IParameterExportCommand { CommandStates GetCommandState(); void Execute(); }

    public interface IMonitorDeleteCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IMonitorSettingsCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IMonitorGraphSettingsCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IMonitorStartCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IMonitorStopCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IMonitorZoomInCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IMonitorZoomOutCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IMonitorImportCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IMonitorExportCommand { CommandStates GetCommandState(); void Execute(); }

    public interface IProgramNewCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IProgramAddCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IProgramDelCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IProgramCompileCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IProgramDownloadCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IProgramUploadCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IProgramCompileDownloadCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IProgramPasswordSetCommand { CommandStates GetCommandState(); void Execute(); }
    /// <summary>Saves the program to its file; the menu passes true, clearing all programs passes false.</summary>
    public interface IProgramSaveCommand { CommandStates GetCommandState(); void Execute(bool menu); }
    public interface IProgramLoadCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IProgramClearCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IProgramRunCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IProgramContinueCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IProgramStopCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IProgramImportCommand { CommandStates GetCommandState(); void Execute(); }
    public interface IProgramExportCommand { CommandStates GetCommandState(); void Execute(); }

    /// <summary>The device functions a window offers in the Wizard menu.</summary>
    public interface IWizardCommand
    {
        IFunction[] GetCommands();
        CommandStates GetCommandState(IFunction function);
        void Execute(IFunction function);
    }
}
