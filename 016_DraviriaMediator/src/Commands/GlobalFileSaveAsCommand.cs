/*
 * Wraps a save-as delegate as a global command: the name, execute and state delegates go to the
 * base class, and SaveAs returns whatever the stored delegate returns.
 */
using Syritia.Components;
using Syritia.ObjectStoreUI;

namespace Draviria.Mediator.Commands
{
    public class GlobalFileSaveAsCommand : GlobalSyritiaCommand , IFileSaveAsCommand
    {
        private SaveAsCommandMethod mSaveAsMethod;

        public GlobalFileSaveAsCommand(string originalName, ExecuteCommandMethod executeMethod, CommandStateMethod stateMethod, SaveAsCommandMethod saveAsMethod)
            : base(originalName, executeMethod, stateMethod)
        {
            this.mSaveAsMethod = saveAsMethod;
        }

        public bool SaveAs()
        {
            return mSaveAsMethod();
        }
    }
}
