/*
 * Applies edited monitor settings back to an existing monitor. The constructor copies the
 * monitor's type, interval and display time span into the inherited properties so they can be
 * edited. DoExecute writes them back onto the monitor, deletes all of its items, and re-adds one
 * item per entry in Parameters. Parameters whose colour is Transparent are given an unused default
 * colour, or Black once the defaults run out.
 */
using System.Collections.Generic;

using Syritia.ObjectStore;

using System.Drawing;


namespace Draviria.Integration.Commands
{
	/// <summary>
	/// ChangeMonitorSettingコマンドクラスです。
	/// 
	/// MonitorSettingCommandクラスから継承して実装しています。
	/// 
	/// 変更したモニタの値を取得。登録。
	/// </summary>
	public class ChangeMonitorSettingCommand : MonitorSettingCommand
	{
		//=======================================================
		// private variables.
		//=======================================================
		private IMonitor  mMonitor;


		//=======================================================
		// Constructors.
		//=======================================================

		//=======================================================
		/// <summary>
		/// ChangeMonitorSettingコマンドクラスです。
		/// 
		/// 通信データ表示設定ダイアログで、
		/// OKボタンを押したタイミングでの値を取得して、登録。
		/// IMonitor : 現在のモニタの内容でクラスのインスタンス化
		/// したものが入っています。
		/// 
		/// ChangeMonitorSettingCommandクラスのコンストラクタです。
		/// </summary>
		/// <param name="objectStore"></param>
		/// <param name="monitorManager"></param>
		/// <param name="monitor"></param>
		//=======================================================
		public ChangeMonitorSettingCommand( IObjectStore objectStore, IMonitorManager monitorManager, IMonitor monitor )
			: base( objectStore, monitorManager )
		{
			// The monitor is kept so that DoExecute can update this same instance, not a copy.
			mMonitor = monitor;
			MonitorType = monitor.MonitorType;
			Interval = monitor.Interval;
			DisplayTimeSpan = monitor.DisplayTimeSpan;			
		}


		//=======================================================
		//public properties. 
		//=======================================================
		/// <summary>
		/// Changeモニタセッティングコンドの名前を取得する
		/// </summary>
		public override string CommandName
		{
			get { return "ChangeMonitorSetting"; }
		}


		//=======================================================
		// protected override procedure. 
		//=======================================================
		/// <summary>
		/// Execute時に呼ばれるメソッド。
		/// </summary>
		protected override void DoExecute()
		{
			// Values edited on the command since construction overwrite the monitor's own values
			// here.
			mMonitor.MonitorType = this.MonitorType;
			mMonitor.Interval = this.Interval;
			mMonitor.DisplayTimeSpan = this.DisplayTimeSpan;

			IMonitorManager monitorManager = this.MonitorManager;
			// All existing items are removed first, so Parameters replaces the monitor's item list
			// rather than merging into it.
			monitorManager.DeleteAllMonitorItems( mMonitor );

			// Colours already chosen by any parameter are taken out of the pool so automatic
			// assignment does not reuse them. List.Remove drops only the first match.
			List<Color> colors = new List<Color>( MonitorItem.DefaultColors );
			foreach ( IMonitorParameterInfo info in this.Parameters )
			{
				colors.Remove( info.DisplayColor );
			}

			//設定されたモニタ情報（IMonitorParameterInfoのList）をすべてのデータに登録
			foreach ( IMonitorParameterInfo info in this.Parameters )
			{
				// Example: defaults A, B, C and parameter colours B, Transparent, Transparent,
				// Transparent leave the pool A, C, so the three get A, C and Black.
				if ( info.DisplayColor == Color.Transparent )
				{
					Color displayColor;
					if ( colors.Count > 0 )
					{
						displayColor = colors[ 0 ];
						colors.RemoveAt( 0 );
					}
					else
					{
						displayColor = Color.Black;
					}
					// The chosen colour is written into the parameter object itself, so the
					// caller's list also holds it.
					info.DisplayColor = displayColor;
				}

				monitorManager.AddNewMonitorItem( mMonitor, info );
			}
		}
	}
}
