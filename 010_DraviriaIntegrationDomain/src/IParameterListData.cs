using Syritia.ObjectStore;

namespace Draviria.IntegrationDomain 
{
	/// <summary>
	/// パラメータリストデータ
	/// </summary>
	public interface IParameterListData : Syritia.ObjectStore.DomainObjects.IDomainObject 
	{
		/// <summary>
		/// 表示名称を取得します。
		/// </summary>
		/// <value></value>
		[DefaultName()]
		string DisplayName { get; }
	}
}
