/*
 * Pairs a parameter setting value, in its plain or extended form, with the previous value as a
 * string, so one command value carries both the old and the new setting.
 */
using Syritia.ObjectStore;
using Draviria.DeviceContainer;
using System.Windows.Forms;
using Draviria.DeviceSchema;
using UIFramework;
using Syritia.ObjectStoreExtensions;

namespace Draviria.Integration.Commands
{
	/// <summary>
	/// パラメータ設定用コマンドの構造体です。
	/// </summary>
	public struct ParameterSettingValueForCommand
	{
		public string PreviousValue;
		public ParameterSettingValue SettingValue;
	}

	/// <summary>
	/// パラメータ設定用コマンドの構造体です。
	/// </summary>
	public struct ParameterSettingValueForCommandEx
	{
		public string PreviousValue;
		public ParameterSettingValueEx SettingValue;
	}
}
