using System.Collections.Generic;
using Draviria.IntegrationDomain.Converter;

namespace Draviria.IntegrationDomain
{
	/// <summary>
	/// MonitorTypesはモニタ表示のタイプです。
	/// </summary>
	[System.ComponentModel.TypeConverter(typeof(MonitorTypesConverter))]
	public enum MonitorTypes
	{
		/// <summary>
		/// List形式
		/// </summary>
		List,
		/// <summary>
		/// Graph形式
		/// </summary>
		Graph
	}
}
