using System;
using System.ComponentModel;

namespace Draviria.IntegrationDomain.Converter
{
	/// <summary>
	/// MonitorTypes の型コンバータです(名前と値の変換)。
	/// </summary>
	public class MonitorTypesConverter : EnumConverter
	{
		public MonitorTypesConverter() : base(typeof(MonitorTypes)) { }

		public MonitorTypesConverter(Type type) : base(type) { }
	}
}
