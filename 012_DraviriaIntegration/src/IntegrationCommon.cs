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
		/// 呼び出し側が別の名前で読む画面は、最も詳しい名前(…Window)の値を指します。
		/// </summary>
		public enum EnumEditorFrame
		{

			/// <summary>
			/// デバイス追加画面
			/// </summary>
			DeviceAddingWindow = 0,
			AddDevice = DeviceAddingWindow,
			DeviceAddingEditor = DeviceAddingWindow,

			/// <summary>
			/// デバイスビュー
			/// </summary>
			DeviceViewWindow = 1,
			DeviceView = DeviceViewWindow,
			Device = DeviceViewWindow,

			/// <summary>
			/// コンフィグレーション
			/// </summary>
			ConfigurationWindow = 2,
			Configuration = ConfigurationWindow,

			/// <summary>
			/// パラメータエディタ
			/// </summary>
			ParameterSetWindow = 3,
			Parameter = ParameterSetWindow,
			ParameterSet = ParameterSetWindow,
			ParameterViewerEditor = ParameterSetWindow,

			/// <summary>
			/// プログラムエディタ
			/// </summary>
			ProgramWindow = 4,
			Program = ProgramWindow,
			ProgramEditor = ProgramWindow,
			PmacViewerEditor = ProgramWindow,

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
