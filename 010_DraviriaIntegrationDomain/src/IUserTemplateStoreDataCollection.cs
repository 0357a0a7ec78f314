using System.Collections.Generic;
using Syritia.ObjectStore;

namespace Draviria.IntegrationDomain
{
	/// <summary>
	/// データコレクション
	/// </summary>
	public interface IUserTemplateStoreDataCollection : Syritia.ObjectStore.DomainObjects.IDomainObject
	{
		#region プロパティ

		/// <summary>
		/// 所有者を取得/設定します
		/// </summary>
		/// <value>所有者</value>
		IDeviceData Owner { get; set; }

		/// <summary>
		/// 表示名称を取得します
		/// </summary>
		/// <value>表示名</value>
		[DefaultName]
		string DisplayName { get; }

		/// <summary>
		/// コレクション
		/// </summary>
		/// <value>コレクション</value>
		IList<IUserTemplateStoreData> Items { get; }

		/// <summary>
		/// 次の利用可能な連番のデフォルト値を取得します
		/// </summary>
		/// <value>デフォルト値</value>
		int NextDefaultNumber { get; }

		#endregion
	}
}
