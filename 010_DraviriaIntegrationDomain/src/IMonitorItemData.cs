using Syritia.ObjectStore;
using System.Drawing;

namespace Draviria.IntegrationDomain
{
	/// <summary>
	/// モニタアイテム データ インタフェースです。
	/// </summary>
	public interface IMonitorItemData : Syritia.ObjectStore.DomainObjects.IDomainObject
	{ 
		///<summary>デバイス名</summary>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		string DeviceName{ get; set; }

		/// <summary>
		/// パラメータ ID を取得/設定します
		/// </summary>
		/// <value>パラメータ ID</value>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		string ParameterId { get; set; }

		/// <summary>
		/// 表示単位変換用係数を取得/設定します
		/// </summary>
		/// <value>表示単位変換用係数</value>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		decimal TransformCoefficient { get; set; }
		
		/// <summary>
		/// 表示用単位を取得/設定します
		/// </summary>
		/// <value>表示用単位</value>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		string DisplayUnit { get; set; }
		
		/// <summary>
		/// 表示色を取得/設定します
		/// </summary>
		/// <value>表示色</value>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		Color DisplayColor { get; set; }
		
		/// <summary>
		/// 最小値を取得/設定します
		/// </summary>
		/// <value>最小値</value>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		decimal MinValue { get; set; }
		
		/// <summary>
		/// 最大値を取得/設定します
		/// </summary>
		/// <value>最大値</value>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		decimal MaxValue { get; set; }
		
		/// <summary>
		/// オフセットを取得/設定します
		/// </summary>
		/// <value>オフセット</value>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		decimal Offset { get; set; }
		
	}
}
