using System.Collections.Generic;
using Syritia.ObjectStore;

namespace Draviria.IntegrationDomain
{

	/// <summary>
	/// デバイスデータインベンスです
	/// </summary>
	public interface IDeviceData : Syritia.ObjectStore.DomainObjects.IDomainObject
	{	  
		/// <summary>
		/// UUID
		/// </summary>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		string Uuid { get; set; }
		
		///<summary>デバイスとドメインを一意に特定するキー情報</summary>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		string DeviceTypeId{ get; set; }
		
		///<summary>DTM実装毎にサブクラス化してデバイスを特定するための情報</summary>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		string SubDeviceType{ get; set; }
		
		///<summary>データ設定時に使用する識別キー情報を取得する</summary>
		string DeviceKey{ get; }
		
		/// <summary>
		/// 表示名称を取得します。
		/// </summary>
		/// <value></value>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		[DefaultName()]
		string DisplayName { get; set; }
		
		///<summary>説明を設定する</summary>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		string Description{ get; set; }
		
		///<summary>DTMのプライベートデータオブジェクトを設定する</summary>
		object DtmPrivateData{ get; set; }
		
		///<summary>DTMのプライベートデータストリームを設定する</summary>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		byte [] DtmPrivateDataStream{ get; set; }
		
		///<summary>登録対象となるプロパティのリスト</summary>
		[Syritia.ObjectStore.DomainObjects.Composition()]
		IList<IPersistPropertyData> DtmPrivateDataPersist{ get; }
		
		///<summary>パラメータデータリストを設定する</summary>
		[Syritia.ObjectStore.DomainObjects.Composition(0,1)]
		IList<IParameterListData> ParameterLists{ get; }
		
		///<summary>プログラムリストを設定する</summary>
		[Syritia.ObjectStore.DomainObjects.Composition(0,1)]
		IList<IProgramCollectionData> ProgramCollection{ get; }
		
		///<summary>プログラムリストを設定する</summary>
		[Syritia.ObjectStore.DomainObjects.Composition(0,1)]
		IList<IProgramData> Program{ get; }
		
		/// <summary>
		/// 子チャンネルリストへのアクセッサです。
		/// </summary>
		[Syritia.ObjectStore.DomainObjects.Composition()]
		IList<IChannelData> Channels { get; }

		/// <summary>
		/// テンプレートデータを取得/設定します
		/// </summary>
		/// <value>テンプレートデータ</value>
		IUserTemplateStoreDataCollection UserTemplateDataCollection { get; set; }

	}
}
