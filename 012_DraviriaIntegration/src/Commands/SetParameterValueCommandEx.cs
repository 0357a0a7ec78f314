/*
 * Collects parameter/value/unit triples for one device and, when the command is executed, writes
 * them all to that device in one SetParameterEx call together with an optional semantic version
 * and device type name. Each entry also records the parameter's value string as it was when the
 * entry was added. The version and type name are held in write-only properties and are only read
 * at execution.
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
    public class SetParameterValueCommandEx : Syritia.ObjectStore.CommandBase
    {
        /// <summary>
        /// Construct
        /// </summary>
        /// <param name="objectStore"></param>
        /// <param name="device"></param>
        public SetParameterValueCommandEx(IObjectStore objectStore, IDevice device)
            : base(objectStore)
        {
            mDevice = device;
            mParameterSettingValues = new List<ParameterSettingValueForCommandEx>();
            // Both stay null unless their setters are used, and are then passed to SetParameterEx
            // exactly as stored, null included.
            mSemanticVersion = null;
            mDeviceTypeName = null;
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
        public IList<ParameterSettingValueForCommandEx>
                                            ParameterSettingValues
        {
            // A read-only wrapper over the live list: callers see entries added later but must use
            // AddParameterSettingValue to add one.
            get { return mParameterSettingValues.AsReadOnly(); }
        }

        /// <summary>
        /// SemanticVersion
        /// </summary>
        public string SemanticVersion
        {
            set
            {
                mSemanticVersion = value;
            }
        }

        /// <summary>
        /// DeviceTypeName
        /// </summary>
        public string DeviceTypeName
        {
            set
            {
                mDeviceTypeName = value;
            }
        }

        /// <summary>
        /// Add Parameter and its setting value for command.
        /// </summary>
        public void AddParameterSettingValue(
                                        IParameter parameter, string valueString, string unit)
        {
            ParameterSettingValueForCommandEx settingValue;
            settingValue = new ParameterSettingValueForCommandEx();

            // Captured when the entry is added, not at execution, so changes to the parameter in
            // between are not reflected in PreviousValue.
            settingValue.PreviousValue = parameter.ValueString;
            settingValue.SettingValue.Parameter = parameter;
            settingValue.SettingValue.Value = valueString;
            // Unlike the plain SetParameterValueCommand, each entry also carries a unit string,
            // stored exactly as given.
            settingValue.SettingValue.Unit = unit;

            mParameterSettingValues.Add(settingValue);
        }

        /// <summary>
        /// Executes the Command.
        /// </summary>
        protected override void DoExecute()
        {
            List<ParameterSettingValueEx> settingValues =
                                    new List<ParameterSettingValueEx>();

            // Entries keep the order in which they were added, and the same SettingValue objects
            // are handed on rather than copies.
            foreach (ParameterSettingValueForCommandEx val in mParameterSettingValues)
            {
                settingValues.Add(val.SettingValue);
            }

            // SemanticVersion and DeviceTypeName are read here, so setting them at any time before
            // execution takes effect.
            mDevice.SetParameterEx(settingValues, true, mSemanticVersion, mDeviceTypeName);
        }

        #region members

        IDevice mDevice;
        List<ParameterSettingValueForCommandEx> mParameterSettingValues;
        string mSemanticVersion;
        string mDeviceTypeName;

        #endregion
    }
}
