using System.Collections.Generic;
using Syritia.ObjectStore;

namespace Draviria.IntegrationDomain
{
	/// <summary>
	/// モニタリスト データインターフェイス
	/// </summary>
	public interface IMonitorCollectionData : Syritia.ObjectStore.DomainObjects.IDomainObject
	{
		/// <summary>
		/// 表示名称を取得します。
		/// </summary>
		/// <value></value>
		[DefaultName()]
		string DisplayName { get; }
		
		///<summary>モニタリスト</summary>
		[Syritia.ObjectStore.DomainObjects.Composition()]
		IList<IMonitorData> Items{ get; }
	}
}
