/*
 * Builds a dynamic menu of external programs from the launcher configuration. Every read of
 * SubCommandInfos reloads that configuration and produces one LauncherCommand per entry. Executing
 * one of those commands starts the configured program with its working directory and arguments.
 * The collection command does nothing itself and only its generated sub-commands act. A failed
 * start is traced and shown to the user instead of propagating.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using Syritia.Components;
using Syritia.UIFramework;
using Draviria.Integration;
using Draviria.IntegrationUI;
using Draviria.IntegrationViews.Commands;
using System.Diagnostics;

namespace Draviria.Mediator
{
    public class LauncherItemCollectionCommand : CollectionCommand 
    {
        /// <summary>
        /// May be null, in which case the menu is always empty.
        /// </summary>
        private ISyritiaConfigurationService mConfigurationService;
        
        public LauncherItemCollectionCommand(string originalName, ISyritiaConfigurationService configurationService)
        {
            OriginalName = originalName;
            mConfigurationService = configurationService;
        }

        public override IList SubCommandInfos
        {
            get
            {
                // The as cast turns a missing or differently typed configuration into null, which
                // also yields an empty list.
                LauncherConfigrationListItem[] configurationList = mConfigurationService == null ?
                    null : mConfigurationService.ReadConfiguration("Draviria.IntegrationUI.Launcher") as LauncherConfigrationListItem[];

                List<CommandInfo> commandInfoList = new List<CommandInfo>();
                if (configurationList != null)
                {
                    for (int index = 0; index < configurationList.Length; index++)
                    {

                        LauncherConfigrationListItem item = configurationList[index];
                        if (item != null)
                        {
                            CommandInfo commandInfo = new CommandInfo();
                            // Numbers follow array position, not the count of added entries: items
                            // [A, null, C] give LauncherItem1 and LauncherItem3.
                            commandInfo.SystemName = "LauncherItem" + (index + 1).ToString();
                            commandInfo.DisplayName = item.DisplayName;
                            commandInfo.Command = new LauncherCommand(commandInfo.SystemName,item);
                            commandInfoList.Add(commandInfo);
                        }
                    }
                }
                return commandInfoList;
            }
        }

        /// <summary>
        /// Executing the collection itself has no effect; choosing a sub-command runs
        /// LauncherCommand.OnExecute.
        /// </summary>
        protected override void OnExecute(object context, params object[] parameters)
        {
        }
    }

    public class LauncherCommand : Command
    {
        private LauncherConfigrationListItem mLaunchedItem;
        public LauncherCommand(string originalName, LauncherConfigrationListItem launchedItem)
            : base()
        {
            OriginalName = originalName;
            mLaunchedItem = launchedItem;
        }

        protected override void OnExecute(object context, params object[] parameters)
        {
            try
            {
                ProcessStartInfo info = new ProcessStartInfo();
                info.WorkingDirectory = mLaunchedItem.InitialDirectory;
                info.FileName = mLaunchedItem.FilePath;
                info.Arguments = mLaunchedItem.Argument;
                Process.Start(info);
            }
            catch (Exception exception)
            {
                // Any exception from starting the process, such as a missing file, is logged with
                // the calling method and reported in a message box with an empty caption. It is
                // not rethrown.
                Tracing.TraceEventError(0,
                    exception.Message);
                string caption = string.Empty;
                MessageBox.Show(exception.Message,
                    caption, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }
    }
}
