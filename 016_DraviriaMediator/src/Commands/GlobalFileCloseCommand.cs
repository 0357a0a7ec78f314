/*
 * Adapts caller-supplied delegates into a global command that also answers close requests. The
 * execute and state delegates go to the base class, while Closing and Close invoke the two stored
 * close delegates and return their results unchanged.
 */
using Syritia.Components;
using Syritia.ObjectStoreUI;


namespace Draviria.Mediator.Commands
{
    public class GlobalFileCloseCommand : GlobalSyritiaCommand, IFileCloseCommand
    {
        public GlobalFileCloseCommand(string originalName, ExecuteCommandMethod executeMethod, CommandStateMethod stateMethod, 
            ClosingCommandMethod closingMethod, CloseCommandMethod closeMethod)
            : base(originalName, executeMethod, stateMethod)
        {
            this.mClosingMethod = closingMethod;
            this.mCloseMethod = closeMethod;
        }

        /// <summary>
        /// Does nothing beyond calling the delegate given to the constructor, so a null closing
        /// delegate makes this throw.
        /// </summary>
        public bool Closing()
        {
            return this.mClosingMethod();
        }

        public bool Close()
        {
            return this.mCloseMethod();
        }

        private ClosingCommandMethod mClosingMethod = null;
        private CloseCommandMethod mCloseMethod = null;
    }

    public delegate bool SaveCommandMethod(bool onClosing);
    public delegate bool SaveAsCommandMethod();
    public delegate bool ClosingCommandMethod();
    public delegate bool CloseCommandMethod();
}
