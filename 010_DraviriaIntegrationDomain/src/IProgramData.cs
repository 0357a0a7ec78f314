using Syritia.ObjectStore;

namespace Draviria.IntegrationDomain
{
	/// <summary>
	/// プログラムインターフェイス
	/// </summary>
	public interface IProgramData : Syritia.ObjectStore.DomainObjects.IDomainObject
	{
		/// <summary>
		/// 表示名称を取得/設定します。
		/// </summary>
		/// <value></value>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		[DefaultName()]
		string DisplayName { get; set; }

		///<summary>プログラムの説明</summary>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		string Description{ get; set; }
		
		///<summary>実行プログラム名</summary>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		string DataString{ get; set; }
		
		///<summary>bool値</summary>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		bool DataBool{ get; set; }
		
		///<summary>最終更新日時</summary>
		[Syritia.ObjectStore.DomainObjects.Composition()]
		string ModifiedTime{ get; set; }
		
		///<summary>チューニングブック作成元IR名</summary>
		[Syritia.ObjectStore.DomainObjects.Composition()]
		string ProgramSource{ get; set; }
		
		///<summary>チューニングブック作成時のIRバージョン</summary>
		[Syritia.ObjectStore.DomainObjects.Composition()]
		string ToolVersion{ get; set; }
		
		///<summary>プログラム名</summary>
		[Syritia.ObjectStore.DomainObjects.Composition()]
		string ProgramName{ get; set; }
		
	}
}
