/*
 * Periodically polls every registered device tool through the device manager and reports the
 * status strings of online devices through the StatusUpdated event. StartObserving starts a
 * thread-pool timer that fires immediately and then every Period milliseconds. Each tick gathers
 * statuses into one DeviceStatusEventArgs and raises the event only if at least one status was
 * read and observing is still on. An AutoResetEvent lets only one tick run at a time, so a tick
 * that arrives while the previous one is busy is skipped. StopObseving disposes the timer and
 * drops the device manager and control references.
 */
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;

using Draviria.DeviceContainer;

namespace Draviria.Integration
{
    /// <summary>
    /// デバイス状態監視サービスの実装クラス
    /// </summary>
    public class DeviceStatusObserver : IDeviceStatusObserver
    {
        private IDeviceManager iFdt;
        private bool observing;
        private System.Threading.Timer timer;
        private Control invokeControl;
        private int period =  3000;
        private AutoResetEvent autoEvent = new AutoResetEvent(true);
		private event EventHandler<DeviceStatusEventArgs> eventStatusUpdated;


        private delegate string GetDeviceStatusDelegate(string systemTag);

        public DeviceStatusObserver(IDeviceManager fdtcontainer, Control invoke)
        {
            iFdt = fdtcontainer;
            invokeControl = invoke;
        }

		/// <summary>
		/// デバイスの現在状態データを取得完了したときに発生するイベント
		/// </summary>
        public event EventHandler<DeviceStatusEventArgs> StatusUpdated
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                eventStatusUpdated += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                eventStatusUpdated -= value;
            }
        }

		/// <summary>
		/// デバイスの現在状態データを取得する周期 [ms]
		/// </summary>
        public int Period
        {
            get
            {
                return period;
            }
            set
            {
                // Changes are ignored while observing, because the running timer was created with
                // the old period; values under 1000 are raised to 1000, so 500 becomes 1000.
                if (!observing)
                {
                    int tmp = value;
                    if (tmp < 1000)
                    {
                        tmp = 1000;
                    }
                    period = tmp;
                }
            }
        }

		/// <summary>
		/// デバイスの現在状態データの取得要求をすべての通信カードに対して発行する
		/// </summary>
        public bool StartObserving()
        {
            // A second call while already observing returns true without creating another timer.
            if (observing)
            {
                return true;
            }

            observing = true;

            TimerCallback callback = new TimerCallback(GettingDeviceStatusTimer);
            timer = new System.Threading.Timer(callback, this, 0, period);

            return (observing);
        }

		/// <summary>
		/// 現在状態の監視を停止する
		/// </summary>
        public void StopObseving()
        {
            observing = false;
            timer.Dispose();
            iFdt = null;
            invokeControl = null;
        }

        private static void GettingDeviceStatusTimer(object args)
        {
            DeviceStatusObserver observer = (DeviceStatusObserver)args;

            // WaitOne with a zero timeout does not block: it takes the signal if it is free, and
            // otherwise this tick returns at once because an earlier tick is still running.
            if (!observer.autoEvent.WaitOne(0, false))
            {
                return;
            }

            try
            {
                // 登録されている全DTMインスタンスの状態を取得
                ICollection<string> dtmlist = observer.iFdt.RegistedDtmList;
                DeviceStatusEventArgs eventArgs = new DeviceStatusEventArgs();
                foreach (string key in dtmlist)
                {
                    // Checked for each device so that StopObseving can cut a long pass short.
                    if (!observer.observing)
                    {
                        break;
                    }

                    Draviria.DeviceContainer.IDeviceTool tool = observer.iFdt.GetDtmInstance(key);
                    if (tool.OnlineStatus)
                    {
                        string statusString = string.Empty;
                        statusString = observer.iFdt.GetDeviceStatus(key);
                        if (!string.IsNullOrEmpty(statusString))
                        {
                            eventArgs.deviceStatusList.Add(key, statusString);
                        }
                    }
                }

                if ((eventArgs.deviceStatusList.Count != 0) && (observer.eventStatusUpdated != null) && (observer.observing))
                {
                    observer.eventStatusUpdated(observer, eventArgs);
                }
            }
            catch (Exception)
            {
                // バックグラウンドプロセスなので例外をスローしない（フレーム終了を防止する）
            }
            finally
            {
                // Releases the signal even after an exception, so later ticks are not skipped
                // forever.
                observer.autoEvent.Set();
            }

        }
    }
}
