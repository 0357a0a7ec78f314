/*
 * Wraps an IServiceProvider so callers can fetch the UI framework, object store, configuration and
 * monitor manager services, and uses them to delete a device from the project tree. DeleteDevice
 * runs a fixed sequence of gates. First the configuration must allow deleting the device and its
 * Children, and no monitor item may reference any of them. The user must then confirm, and editors
 * bound to those devices must close. The delete command runs last in the given transaction domain.
 * A failed permission, monitor or confirmation gate shows a message box and returns false.
 */
using System;
using System.Collections.Generic;
using Syritia.UIFramework;
using Syritia.ObjectStore;
using Syritia.Components;
using Draviria.Integration;
using Draviria.Integration.Commands;
using Draviria.IntegrationImpl;
using Draviria.IntegrationUI.Properties;
using Draviria.IntegrationViews;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// コンフィギュレーションでよく用いられる ServiceProvider のオブジェクトを取得できるクラスです。
    /// </summary>
    public class ConfigurationHelper
    {
        /// <summary>
        /// ServiceProvider を持っているオブジェクトを指定して、コンフィギュレーションのオブジェクト取得のお手伝いをするオブジェクトを初期化します。
        /// </summary>
        /// <param name="serviceProvider">ServiceProvider を持っているオブジェクトを指定します。</param>
        public ConfigurationHelper(IServiceProvider serviceProvider)
        {
            // A null provider is accepted, and each service property then returns null instead of
            // throwing.
            mServiceProvider = serviceProvider;
        }

        /// <summary>
        /// UIFramework を取得できます。
        /// </summary>
        public IUIFramework UIFramework
        {
            // Each of the four properties returns null when no provider was given or GetService
            // finds nothing, and the cast throws if the registered object is not of the requested
            // interface.
            get { return mServiceProvider == null ? null : (IUIFramework)mServiceProvider.GetService(typeof(IUIFramework)); }
        }
        /// <summary>
        /// IObjectStore を取得できます。
        /// </summary>
        public IObjectStore ObjectStore
        {
            get { return mServiceProvider == null ? null : (IObjectStore)mServiceProvider.GetService(typeof(IObjectStore)); }
        }
        /// <summary>
        /// IConfiguration を取得できます。
        /// </summary>
        public IConfiguration Configuration
        {
            get { return mServiceProvider == null ? null : (IConfiguration)mServiceProvider.GetService(typeof(IConfiguration)); }
        }
        /// <summary>
        /// IMonitorManager を取得できます。
        /// </summary>
        public IMonitorManager MonitorManager
        {
            get { return mServiceProvider == null ? null : (IMonitorManager)mServiceProvider.GetService(typeof(IMonitorManager)); }
        }
        /// <summary>
        /// プロジェクトツリーからデバイスを削除します。
        /// </summary>
        /// <param name="device">削除したいデバイスを指定します。</param>
        /// <param name="transactionDomain">ObjectStore のためのトランザクションドメインを指定します。</param>
        public bool DeleteDevice(IDevice device, ITransactionDomain transactionDomain)
        {
            // アプリケーションの名称を取得します。
            string applicationName = CommonResources.GetApplicationName(mServiceProvider);

            // 子デバイスを含むデバイスリストを取得します。
            // 他デバイスで参照されてるかを確認するため
            List<IDevice> allDevices = new List<IDevice>();
            allDevices.Add(device);
            // The list holds the device plus its Children entries, so every later check (delete
            // permission, monitor use, open editors) covers the parent and those children alike.
            allDevices.AddRange(device.Children);

            // Confiugrationサービスを参照を取得する
            IConfiguration Confi = this.Configuration;

            // Confiugrationサービスが存在する場合は
            // 削除可能かどうか確認する
            if (Confi != null)
            {
                // A single device refused by the configuration blocks the whole deletion; the loop
                // stops at the first refusal.
                bool flag = true;
                foreach (IDevice delDevice in allDevices)
                {
                    if (!Confi.IsAllowToDeleteDevice(delDevice))
                    {
                        flag = false;
                        break;
                    }
                }
                if (!flag)
                {
                    System.Windows.Forms.MessageBox.Show(Messages.DeviceCannotDelete,
                        applicationName,
                        System.Windows.Forms.MessageBoxButtons.OK,
                        System.Windows.Forms.MessageBoxIcon.Exclamation);
                    return false;
                }
            }

            // モニタセットで参照していないかチェックする

            // モニター登録しているデバイスを連想配列に登録
            Dictionary<IDevice, object> monitorDevices = new Dictionary<IDevice, object>();
            {
                // モニタマネージャの取得
                IMonitorManager MonMana = this.MonitorManager;
                // Without a monitor manager or a configuration the dictionary stays empty, so the
                // check below lets every device through.
                if ((MonMana != null) && (Confi != null))
                {
                    // すべてのモニターすべてのモニターアイテムの
                    // デバイス名からデバイスオブジェクトを取得して
                    // 連想配列に格納
                    foreach (IMonitor monitor in MonMana.Monitors)
                    {
                        foreach (IMonitorItem item in monitor.Items)
                        {
                            // デバイスグループを取得
                            IDevice grpDevice = Confi.GetDeviceByName(item.DeviceName);
                            // Monitor items whose device name no longer resolves are skipped, and
                            // a device used by several items is stored once because the dictionary
                            // works as a set keyed by device.
                            if (grpDevice != null)
                            {
                                // デバイス名キーでデバイスを格納
                                monitorDevices[grpDevice] = null;
                            }
                        }
                    }
                }

                // 削除可能かどうか確認する
                foreach (IDevice delDevice in allDevices)
                {
                    if (monitorDevices.ContainsKey(delDevice))
                    {
                        System.Windows.Forms.MessageBox.Show(Messages.MonitorSetDeviceCheck,
                            applicationName,
                            System.Windows.Forms.MessageBoxButtons.OK,
                            System.Windows.Forms.MessageBoxIcon.Exclamation);
                        return false;
                    }
                }
            }

            // 削除確認メッセージ
            string msg = string.Format(Strings.Msg_Del_Check, device.DisplayName);
            System.Windows.Forms.DialogResult result;
            // Cancel is the default button, so pressing Enter declines; any result other than OK
            // returns false with nothing changed.
            result = System.Windows.Forms.MessageBox.Show(
                msg,
                applicationName,
                System.Windows.Forms.MessageBoxButtons.OKCancel,
                System.Windows.Forms.MessageBoxIcon.Exclamation,
                System.Windows.Forms.MessageBoxDefaultButton.Button2);
            if (result != System.Windows.Forms.DialogResult.OK)
            {
                return false;
            }

            // 対象のデバイスを開いているエディタを閉じる
            bool cancel = false;
            IUIFramework UIFrame = this.UIFramework;
            if (UIFrame != null)
            {
                // Editors are gathered first and closed in a second loop, so the Editors
                // collection is not changed during its own enumeration.
                List<IEditorFrame> closeTargetEditors = new List<IEditorFrame>();
                foreach (IEditorFrame editor in UIFrame.Editors)
                {
                    IDevice targetDevice = null;
                    // Only these three control types expose a device; editors holding any other
                    // control stay open.
                    if (editor.Control is ParameterSet)
                    {
                        targetDevice = ((ParameterSet)editor.Control).Device;
                    }
                    else if (editor.Control is IProgramEditorControl)
                    {
                        targetDevice = ((IProgramEditorControl)editor.Control).Device;
                    }
                    else if (editor.Control is ActiveXSite)
                    {
                        targetDevice = ((ActiveXSite)editor.Control).Device;
                    }
                    if (targetDevice != null && allDevices.Contains(targetDevice))
                    {
                        closeTargetEditors.Add(editor);
                    }
                }
                foreach (IEditorFrame editor in closeTargetEditors)
                {
                    editor.Close();
                    // An editor still listed after Close means closing did not happen, so the
                    // remaining editors stay open and the delete command is skipped.
                    if (UIFrame.Editors.Contains(editor))
                    {
                        cancel = true;
                        break;
                    }
                }
            }
            if (!cancel)
            {
                // Only the top device is set on the command; the children collected in allDevices
                // are not passed to it.
                DeleteDeviceCommand deviceCommand = new DeleteDeviceCommand(this.ObjectStore, (IConfiguration)this.Configuration);
                deviceCommand.DeleteDevice = device;
                // transactionDomain is dereferenced without a null check, so callers must pass one
                // whenever this point can be reached.
                deviceCommand.Execute(transactionDomain);
                transactionDomain.ClearTransactions();
            }

            // True is returned once the user confirmed, including the case where an editor stayed
            // open and the command did not run.
            return true;
        }

        /// <summary>
        /// Set only in the constructor and read by every property and by DeleteDevice.
        /// </summary>
        private IServiceProvider mServiceProvider;
    }
}
