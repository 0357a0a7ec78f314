using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;

namespace Draviria.IntegrationDomain
{
	/// <summary>
	/// テンプレートデータに関するインターフェースです。
	/// </summary>
	public interface IUserTemplateStoreData : IDomainObject
	{
		/// <summary>
		/// 所有者を取得/設定します
		/// </summary>
		/// <value>所有者</value>
		IUserTemplateStoreDataCollection Owner { get; set; }

		/// <summary>
		/// 連番を取得/設定します
		/// </summary>
		/// <value>連番</value>
		int SuffixNum { get; set; }

		/// <summary>
		/// 表示名称を取得/設定します。
		/// </summary>
		/// <value>表示名称</value>
		[DefaultName]
		string DisplayName { get; set; }

		/// <summary>
		/// 詳細情報を取得/設定します
		/// </summary>
		/// <value>詳細情報</value>
		string Description { get; set; }

		/// <summary>
		/// テンプレID を取得/設定します
		/// </summary>
		/// <value>テンプレID</value>
		string TemplateId { get; set; }

		/// <summary>
		/// 適用日時を取得/設定します
		/// </summary>
		/// <value>適用日時</value>
		string AppliedTime { get; set; }

		/// <summary>
		/// モデル型式を取得/設定します
		/// </summary>
		/// <value>モデル型式</value>
		string ModelCode { get; set; }

		/// <summary>
		/// 有効フラグを取得/設定します
		/// </summary>
		/// <value>有効フラグ</value>
		bool Enabled { get; set; }
	}
}
