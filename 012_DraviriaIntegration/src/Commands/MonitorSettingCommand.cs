/*
 * Abstract base that gathers the settings a monitor command needs before it runs: the monitor
 * manager, the monitor type, the interval, the display time span and a list of parameters that
 * callers fill. The constructor sets the defaults to Normal type, 0 interval, 0 span and an empty
 * list. A span left at 0 is read as 100 times the interval, so subclasses reading DisplayTimeSpan
 * get a derived value unless a span was set explicitly.
 */
using System.Collections.Generic;
using Syritia.ObjectStore;

namespace Draviria.Integration.Commands
{
    /// <summary>
    /// モニタの設定を変更する命令
    /// 参照：XXS_ADDMONITOR_REQUEST
    /// </summary>
    public abstract class MonitorSettingCommand: CommandBase
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="objectStore"></param>
        public MonitorSettingCommand(IObjectStore objectStore, IMonitorManager monitorManager)
            : base(objectStore)
        {
            // The manager is stored as given, with no null check.
            this.mMonitorManager = monitorManager;
            this.mMonitorType = Draviria.IntegrationDomain.MonitorTypes.Normal;
            this.mInterval = 0;
            this.mDisplayTimeSpan = 0;
            this.mMonitorParameters = new List<IMonitorParameterInfo>(); 
        }


        private IMonitorManager mMonitorManager;

        /// <summary>
        /// モニタマネージャ
        /// </summary>
        public IMonitorManager MonitorManager
        {
            get
            {
                return this.mMonitorManager;
            }
        }

        private Draviria.IntegrationDomain.MonitorTypes mMonitorType;

        /// <summary>
        /// モニタタイプ
        /// </summary>
        public Draviria.IntegrationDomain.MonitorTypes MonitorType
        {
            get { return this.mMonitorType; }
            set { this.mMonitorType = value; }
        }

        private int mInterval;

        /// <summary>
        /// 実行周期[ms]
        /// </summary>
        public int Interval
        {
            get { return this.mInterval; }
            set { this.mInterval = value; }
        }

        private int mDisplayTimeSpan;

        /// <summary>
        /// 表示時間幅[msec]
        /// </summary>
        public int DisplayTimeSpan
        {
            get {
                int result;

                // Zero means no span was set. For example, Interval 200 with no span gives 20000,
                // and Interval 0 gives 0. Intervals above int.MaxValue / 100 would take the
                // product beyond int range.
                if (this.mDisplayTimeSpan == 0)
                {
                    // デフォルト設定（周期の100倍）
                    result = this.mInterval * 100;
                }
                else
                {
                    result = this.mDisplayTimeSpan;
                }
                return result;
            }
            // Setting 0 brings back the derived default. Any other value, including a negative
            // one, is returned unchanged.
            set { this.mDisplayTimeSpan = value; }
        }

        private List<IMonitorParameterInfo> mMonitorParameters;

        /// <summary>
        /// 表示設定のパラメータつ
        /// </summary>
        public IList<IMonitorParameterInfo> Parameters
        {
            // Returns the live list, not a copy, so callers add parameters to it directly before
            // execution.
            get { return this.mMonitorParameters; }
        }

    }
}
