using System.Collections.Generic;
using Syritia.ObjectStore;

namespace Draviria.IntegrationDomain
{
	/// <summary>
	/// モニター データインタフェースです
	/// </summary>
	public interface IMonitorData : Syritia.ObjectStore.DomainObjects.IDomainObject
	{
		/// <summary>
		/// 表示名称を取得/設定します。
		/// </summary>
		/// <value></value>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		[DefaultName()]
		string DisplayName { get; set; }

		///<summary>モニターの説明</summary>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		string Description{ get; set; }
		
		///<summary>モニタータイプ</summary>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		MonitorTypes MonitorType{ get; set; }
		
		///<summary>データ収集周期</summary>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		int Interval{ get; set; }
		
		///<summary>目盛り間隔</summary>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		int ScalePartitionNumber{ get; set; }
		
		///<summary>表示時間</summary>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		int DisplayTimeSpan{ get; set; }
		
		///<summary>アイテムリスト</summary>
		[Syritia.ObjectStore.DomainObjects.Composition()]
		IList<IMonitorItemData> Items{ get; }

	}
}
