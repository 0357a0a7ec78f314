/*
 * Adapts a save delegate to the file-save command interface: construction passes the name, execute
 * and state delegates to the base, and Save forwards its onClosing flag to the stored delegate and
 * returns its result.
 */
using Syritia.Components;
using Syritia.ObjectStoreUI;

namespace Draviria.Mediator.Commands
{
    public class GlobalFileSaveCommand : GlobalSyritiaCommand , IFileSaveCommand
    {
        private SaveCommandMethod mSaveMethod;

        public GlobalFileSaveCommand(string originalName, ExecuteCommandMethod executeMethod, CommandStateMethod stateMethod, SaveCommandMethod saveMethod)
            :base(originalName,executeMethod,stateMethod)
        {
            this.mSaveMethod = saveMethod;
        }

        public bool Save(bool onClosing)
        {
            return mSaveMethod(onClosing);
        }
    }
}
