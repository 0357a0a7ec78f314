/*
 * Creates a monitor through the monitor manager from the settings held by the base command. It
 * then adds one monitor item per queued parameter, in list order, giving each item a display color
 * chosen by its position. CreatedMonitor stays null until DoExecute has run.
 */
using System.Collections.Generic;
using System.Drawing;
using Syritia.ObjectStore;

namespace Draviria.Integration.Commands
{
    /// <summary>
    /// モニタを新規に作成する命令
    /// 参照：XXS_ADDMONITOR_REQUEST
    /// </summary>
    public class CreateNewMonitorCommand: MonitorSettingCommand
    {
        /// <summary>
        /// Null until DoExecute runs; it then holds whatever AddNewMonitor returned.
        /// </summary>
        private IMonitor mCreatedMonitor;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="objectStore"></param>
        public CreateNewMonitorCommand(IObjectStore objectStore, IMonitorManager monitorManager)
            : base(objectStore, monitorManager)
        {
        }

        /// <summary>
        /// 命令名
        /// </summary>
        public override string CommandName
        {
            get
            {
                return "CreateNewMonitor";
            }
        }

        /// <summary>
        /// Execute時にセットされる新規モニタの情報
        /// </summary>
        public IMonitor CreatedMonitor
        {
            get
            {
                return this.mCreatedMonitor;
            }
        }

        /// <summary>
        /// 実際に新規モニタを作成する
        /// </summary>
        protected override void DoExecute()
        {
            IMonitorManager monitorManager = this.MonitorManager;
            // DisplayTimeSpan goes through the base getter, so an unset span of 0 arrives here as
            // Interval * 100 (for example, 500 ms becomes 50000).
            this.mCreatedMonitor = monitorManager.AddNewMonitor(this.MonitorType, this.Interval, this.DisplayTimeSpan);

            // 初期表示項目を追加する
            IList<IMonitorParameterInfo> addMonitorParameters = this.Parameters;
            int parameterCount = addMonitorParameters.Count;

            // 初期表示色
            Color[] colors = Integration.MonitorItem.DefaultColors;

            // モニタ項目追加
            for (int index = 0; index < parameterCount; index++)
            {
                IMonitorParameterInfo addMonitorParameter = addMonitorParameters[index];
                // Parameter i takes DefaultColors[i], and every parameter past the end of that
                // array gets black. With no parameters the loop never runs and the monitor has no
                // items.
                if (index < colors.Length)
                {
                    // This writes the color onto the caller's own parameter object, so after
                    // execution the entries in Parameters carry their assigned colors.
                    addMonitorParameter.DisplayColor = colors[index];
                }
                else
                {
                    // 数が足りない場合にはブラックを設定
                    addMonitorParameter.DisplayColor = Color.Black;
                }
                // The color is set first because the parameter object is passed to the manager
                // together with its color.
                monitorManager.AddNewMonitorItem(this.mCreatedMonitor, addMonitorParameter);
            }

        }
    }
}
