using Syritia.ObjectStore;

namespace Draviria.IntegrationDomain
{
	/// <summary>
	/// DTM登録対象となるプロパティデータのインタフェースです。
	/// 製品ごとに独自した定義を行う場合は、
	/// このインタフェースのサブタイプを定義してください。
	/// </summary>
	public interface IPersistPropertyData : IUserTemplateStoreData
	{
		///<summary>キーを設定する</summary>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		string Key{ get; set; }
		
		///<summary>対象となる値を設定する</summary>
		[Syritia.ObjectStore.DomainObjects.Persistent()]
		object Value{ get; set; }
	}
}
