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
		Graph,
		/// <summary>List形式(別名)</summary>
		Normal = List,
		/// <summary>Graph形式(別名)</summary>
		PlotGraph = Graph,
		/// <summary>タイムチャート(List形式の別名)</summary>
		TimeChart = List,
		/// <summary>FFT(Graph形式の別名)</summary>
		FFT = Graph
	}
}
