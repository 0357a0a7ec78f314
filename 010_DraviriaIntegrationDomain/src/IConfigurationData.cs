using System.Collections.Generic;
using Syritia.ObjectStore;

namespace Draviria.IntegrationDomain
{
	/// <summary>
	/// コンフィギュレーションデータインタフェースです。
	/// </summary>
	public interface IConfigurationData : Syritia.ObjectStore.DomainObjects.IDomainObject
	{  
		/// <summary>
		/// 表示名称を取得します。
		/// </summary>
		/// <value></value>
		[DefaultName()]
		string DisplayName { get; }
		
		///<summary>通信データリスト</summary>
		[Syritia.ObjectStore.DomainObjects.Composition()]
		IList<IDeviceData> Communications{ get; }
		
		///<summary>通信データを指定の位置に移動する</summary>
		void Move(IDeviceData communication , int index );
	}
}
