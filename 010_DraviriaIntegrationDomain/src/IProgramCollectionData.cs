using System.Collections.Generic;
using Syritia.ObjectStore;

namespace Draviria.IntegrationDomain
{
	/// <summary>
	/// プログラムリストコレクション データインターフェイス
	/// </summary>
	public interface IProgramCollectionData : Syritia.ObjectStore.DomainObjects.IDomainObject
	{
		/// <summary>
		/// 表示名称を取得します。
		/// </summary>
		/// <value></value>
		[DefaultName()]
		string DisplayName { get; }
		
		///<summary>プログラムリスト</summary>
		[Syritia.ObjectStore.DomainObjects.Composition()]
		IList<IProgramData> Items{ get; }
	}
}
