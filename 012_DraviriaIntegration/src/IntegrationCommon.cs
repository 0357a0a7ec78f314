using System;
using System.Windows.Forms;

using Draviria.DeviceContainer;
using Draviria.DeviceSchema;

using UIFramework;
using Draviria.Integration.Components.GridEvent;
using Draviria.Integration.Properties;
using Draviria.IntegrationDomain;

namespace Draviria.Integration
{
	/// <summary>
	/// プログラムモード
	/// </summary>
	public enum ProgramTypes
	{
		/// <summary>
		/// Single演算プログラム（DI Library）
		/// </summary>
		Single = 0,

		/// <summary>
		/// Multi演算プログラム（PI,DP,Sequence Library）
		/// </summary>
		Multiple = 1
	}

	#region 共通クラス

	/// <summary>
	/// IntegrationSuiteで使用している共通関数群です。
	/// </summary>
	public static class IntegrationCommon
	{


		/// <summary>
		/// 区切り文字
		/// </summary>
		public const char Sep = '#';

		#region エディタ関連

		/// <summary>
		/// 起動しているエディタフレーム種類を示す定義です。
		/// </summary>
		public enum EnumEditorFrame
		{

			/// <summary>
			/// デバイス追加画面
			/// </summary>
			AddDevice = 0,

			/// <summary>
			/// デバイスビュー
			/// </summary>
			DeviceView = 1,

			/// <summary>
			/// コンフィグレーション
			/// </summary>
			Configuration = 2,

			/// <summary>
			/// パラメータエディタ
			/// </summary>
			Parameter = 3,

			/// <summary>
			/// プログラムエディタ
			/// </summary>
			Program = 4,

			/// <summary>
			/// モニタエディタ(リスト)
			/// </summary>
			MonitorList = 5,

			/// <summary>
			/// モニタエディタ(グラフ)
			/// </summary>
			MonitorGraph = 6,

			/// <summary>
			/// 運転操作エディタ
			/// </summary>
			RunStatusControl = 7,

			/// <summary>
			/// 履歴トレース
			/// </summary>
			InvTrace = 8,
		}

		#endregion
	}

	#endregion
}
