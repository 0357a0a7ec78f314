/*
 * Exposes one device function as a menu command. Its state follows the function's Enabled flag,
 * and executing it hands the function to the wizard.
 */
using Syritia.Components;
using Draviria.Integration;
using Draviria.IntegrationViews.Commands;

namespace Draviria.Mediator
{
    class DeviceFunctionCommand : Command
    {
        private IFunction mFunction;
        private IWizardCommand mWizard;

        public DeviceFunctionCommand(IFunction func, IWizardCommand wizard)
        {
            mFunction = func;
            mWizard = wizard;
        }

        /// <summary>
        /// A null function yields None, so the placeholder entry built by the wizard collection
        /// stays disabled.
        /// </summary>
        public override CommandStates GetCommandState(object context, params object[] parameters)
        {
            if (mFunction == null)
                return CommandStates.None;

            CommandStates state = CommandStates.None;
            if (mFunction.Enabled)
            {
                state = CommandStates.Enabled;
            }

            return state;
        }

        /// <summary>
        /// Returning here means the wizard is never touched when the function is null, even if the
        /// wizard is also null.
        /// </summary>
        protected override void OnExecute(object context, params object[] parameters)
        {
            if (mFunction == null)
                return;

            mWizard.Execute(mFunction);
        }
    }
}
