/*
 * Builds the wizard menu from whichever focused control offers wizard functions. Each read of
 * SubCommandInfos finds that control, filters its functions and wraps each remaining function in a
 * DeviceFunctionCommand bound to the same wizard. When nothing qualifies, a single placeholder
 * entry is returned, so the list is never empty. The collection's own execute does nothing.
 */
using System;
using System.Windows.Forms;
using Syritia.Components;
using Draviria.Integration;
using Draviria.IntegrationViews.Commands;
using Syritia.UIFramework;
using System.Collections;
using System.Collections.Generic;

namespace Draviria.Mediator
{
    class WizardCommandCollection : CollectionCommand
    {
        private ISyritiaConfigurationService mConfigurationService;
        /// <summary>
        /// Supplies the focused window's controls each time the sub-command list is built.
        /// </summary>
        private CommandManager parent;

        public WizardCommandCollection(string originalName, CommandManager p, ISyritiaConfigurationService configurationService)
        {
            OriginalName = originalName;
            parent = p;
            mConfigurationService = configurationService;
        }
        public override IList SubCommandInfos
        {
            get
            {
                IWizardCommand wizardCommand = null;
                // Only the first control implementing IWizardCommand is used; any later ones are
                // ignored.
                foreach (Control ctrl in parent.FocusedWindowControlsForCommand)
                {
                    wizardCommand = ctrl as IWizardCommand;
                    if (wizardCommand != null)
                    {
                        break;
                    }
                }

                List<CommandInfo> list = new List<CommandInfo>();
                if (wizardCommand != null)
                {
                    // ウィザードコマンドを取得する
                    IFunction[] functions = wizardCommand.GetCommands();
                    // Rechecking functions for null in the loop condition makes a null array
                    // behave like an empty one.
                    for (int index = 0; (functions != null) && (index < functions.Length); index++)
                    {
                        // An entry qualifies only if its name begins with "Wizard", it is not
                        // hidden and it is not a Config function; for example, a hidden
                        // "WizardSetup" is skipped.
                        if ((functions[index] != null)
                            && (functions[index].Name.StartsWith("Wizard"))
                            && (functions[index].Hidden == false)
                            && (functions[index].Type != FunctionTypes.Config)
                            )
                        {
                            CommandInfo commandInfo = new CommandInfo();
                            commandInfo.SystemName = functions[index].Name;
                            commandInfo.DisplayName = functions[index].Label;
                            commandInfo.DynamicDisplayName = true;
                            commandInfo.ToolTipText = functions[index].Help;
                            commandInfo.Category = "Wizard";
                            commandInfo.Command = new DeviceFunctionCommand(functions[index], wizardCommand);

                            // コマンドを追加する
                            list.Add(commandInfo);
                        }
                    }
                }

                // The placeholder has no display name and a null function, so
                // DeviceFunctionCommand reports it as None and ignores execution. This holds even
                // when wizardCommand is null here.
                if (list.Count == 0)
                {
                    CommandInfo commandInfo = new CommandInfo();
                    commandInfo.SystemName = "no function";
                    commandInfo.DynamicDisplayName = true;
                    commandInfo.Command = new DeviceFunctionCommand(null, wizardCommand);

                    list.Add(commandInfo);
                }

                return list;
            }
        }

        protected override void OnExecute(object context, params object[] parameters)
        {
        }
    }
}
