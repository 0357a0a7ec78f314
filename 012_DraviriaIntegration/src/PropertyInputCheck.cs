using System;
using System.Collections.Generic;
using System.ComponentModel;
using Draviria.Integration.Properties;

namespace Draviria.Integration
{
    /// <summary>
    /// Defines a check function for property input
    /// </summary>
    public static class PropertyInputCheck
    {
        /// <summary>
        /// Check the device display name.
        /// </summary>
        /// <param name="inputValue">The input value.</param>
        /// <param name="device">The device.</param>
        /// <param name="configuration">The configuration.</param>
        /// <param name="propertyDescriptor">The property name.</param>
        public static void CheckDeviceDisplayName(string inputValue, IDevice device, IConfiguration configuration, PropertyDescriptor propertyDescriptor)
        {
            // A null descriptor yields an empty parameter name, so the error message is still
            // formatted, just without a name.
            string parameterName = GetParameterName(propertyDescriptor);

            CheckDeviceDisplayName(inputValue, device, configuration, parameterName);
        }

        /// <summary>
        /// Check the device display name.
        /// </summary>
        /// <param name="inputValue">The input value.</param>
        /// <param name="device">The device.</param>
        /// <param name="configuration">The configuration.</param>
        /// <param name="parameterName">The incorrect parameter name.</param>
        public static void CheckDeviceDisplayName(string inputValue, IDevice device, IConfiguration configuration, string parameterName)
        {
            // Null and empty input are rejected before any duplicate scan, so a blank name never
            // reaches the comparison below.
            if (string.IsNullOrEmpty(inputValue))
            {
                string message = string.Format(Messages.NoInputValueError, parameterName);
                
                throw new ArgumentException(message);
            }
            
            // With no configuration only the empty check applies and any non-empty name is
            // accepted.
            if (configuration != null)
            {
                // Communications and devices share one name space: a name used by either kind
                // counts as a duplicate.
                List<IDevice> devices = new List<IDevice>();
                devices.AddRange(configuration.Communications);
                devices.AddRange(configuration.Devices);

                foreach (IDevice tempDevice in devices)
                {
                    // Reference comparison skips the device being renamed, so keeping its own name
                    // is allowed. Comparison is ordinal and case-sensitive, so "Pump" and "pump"
                    // are both accepted.
                    if (tempDevice != device && tempDevice.DisplayName == inputValue)
                    {
                        string message = string.Format(Messages.DeviceDisplayNameDuplicateError, parameterName);

                        throw new ArgumentException(message);
                    }
                }
            }
        }

        /// <summary>
        /// Check the monitor display name.
        /// </summary>
        /// <param name="inputValue">The input value.</param>
        /// <param name="monitor">The monitor.</param>
        /// <param name="monitorManager">The monitor manager.</param>
        /// <param name="propertyDescriptor">The incorrect parameter name.</param>
        public static void CheckMonitorDisplayName(string inputValue, IMonitor monitor, IMonitorManager monitorManager, PropertyDescriptor propertyDescriptor)
        {
            string parameterName = GetParameterName(propertyDescriptor);

            CheckMonitorDisplayName(inputValue, monitor, monitorManager, parameterName);
        }

        /// <summary>
        /// Check the monitor display name.
        /// </summary>
        /// <param name="inputValue">The input value.</param>
        /// <param name="monitor">The monitor.</param>
        /// <param name="monitorManager">The monitor manager.</param>
        /// <param name="parameterName">The incorrect parameter name.</param>
        public static void CheckMonitorDisplayName(string inputValue, IMonitor monitor, IMonitorManager monitorManager, string parameterName)
        {
            // Same rule as for devices: null or empty input fails before duplicates are checked.
            if (string.IsNullOrEmpty(inputValue))
            {
                string message = string.Format(Messages.NoInputValueError, parameterName);

                throw new ArgumentException(message);
            }
            
            if (monitorManager != null)
            {
                foreach (IMonitor tempMonitor in monitorManager.Monitors)
                {
                    // The monitor being edited is excluded by reference; names differing only in
                    // case do not collide.
                    if (tempMonitor != monitor && tempMonitor.DisplayName == inputValue)
                    {
                        string message = string.Format(Messages.MonitorDisplayNameDuplicateError, parameterName);

                        throw new ArgumentException(message);
                    }
                }
            }
        }

        /// <summary>
        /// Get parameter name of the specified property
        /// </summary>
        /// <param name="propertyDescriptor">Proper</param>
        /// <returns>Parameter name</returns>
        public static string GetParameterName(PropertyDescriptor propertyDescriptor)
        {
            // Property display name used in error messages; empty when no descriptor is given.
            return (propertyDescriptor == null) ? string.Empty : propertyDescriptor.DisplayName;
        }
    }
}
