/*
 * Collects parameter/value pairs for one device and, when the command is executed, writes them all
 * to that device in one SetParameter call. Each entry also records the parameter's value string as
 * it was when the entry was added.
 */
using System.Collections.Generic;

using Syritia.ObjectStore;

using Draviria.DeviceContainer;
using Draviria.Integration.Properties;

namespace Draviria.Integration.Commands
{
    /// <summary>
    /// Command for SetParameterValue.
    /// </summary>
    public class SetParameterValueCommand : Syritia.ObjectStore.CommandBase
    {
        /// <summary>
        /// Construct
        /// </summary>
        /// <param name="objectStore"></param>
        /// <param name="device"></param>
        public SetParameterValueCommand(IObjectStore objectStore, IDevice device)
            : base(objectStore)
        {
            mDevice = device;
            // The list starts empty and grows only through AddParameterSettingValue, so executing
            // without any additions hands the device an empty list.
            mParameterSettingValues = new List<ParameterSettingValueForCommand>();
        }

        /// <summary>
        /// CommandName
        /// </summary>
        public override string CommandName
        {
            get { return "SetParameter"; }
        }

        /// <summary>
        /// Getting List of Parameter and its setting value.
        /// </summary>
        public IList<ParameterSettingValueForCommand>
                                            ParameterSettingValues
        {
            // A read-only wrapper over the live list: callers see entries added later but cannot
            // add or remove entries through it.
            get { return mParameterSettingValues.AsReadOnly(); }
        }

        /// <summary>
        /// Add Parameter and its setting value for command.
        /// </summary>
        public void AddParameterSettingValue(
                                        IParameter parameter, string valueString)
        {
            ParameterSettingValueForCommand settingValue;
            settingValue = new ParameterSettingValueForCommand();

            // Captured when the entry is added, not when the command runs, so changes to the
            // parameter between adding and executing are not reflected here.
            settingValue.PreviousValue = parameter.ValueString;
            settingValue.SettingValue.Parameter = parameter;
            settingValue.SettingValue.Value = valueString;

            mParameterSettingValues.Add(settingValue);
        }

        /// <summary>
        /// Executes the Command.
        /// </summary>
        protected override void DoExecute()
        {
            List<ParameterSettingValue> settingValues =
                                    new List<ParameterSettingValue>();

            // Entries are passed on in the order they were added, and the same SettingValue
            // objects are handed over rather than copies.
            foreach (ParameterSettingValueForCommand val in mParameterSettingValues)
            {
                settingValues.Add(val.SettingValue);
            }

            mDevice.SetParameter(settingValues, true);
        }

        #region members

        IDevice mDevice;
        List<ParameterSettingValueForCommand> mParameterSettingValues;

        #endregion
    }
}
