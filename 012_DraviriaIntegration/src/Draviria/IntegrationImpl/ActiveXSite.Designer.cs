namespace Draviria.IntegrationImpl
{
    using System;
    using System.Drawing;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    using Syritia.UIFramework;
    using Integration;
    using DeviceContainer;

    /// <summary>
    /// ActiveX サイト
    /// </summary>
    public class ActiveXSite : UserControl
    {
        #region メンバ変数

        /// <summary>
        /// モジュールのアイコンを破棄するのに用いるメソッドのシグネチャ。
        /// </summary>
        /// <param name="hIcon">破棄するアイコンのハンドル。</param>
        /// <returns>成功時は「真」。</returns>
        [DllImport("User32.dll", CharSet = CharSet.Unicode)]
        protected static extern bool DestroyIcon(
            int hIcon);

        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// デバイスの情報
        /// </summary>
        private IDevice mDevice;

        /// <summary>
        /// 呼び出し ID
        /// </summary>
        private string mInvokeID;

        /// <summary>
        /// デバイス機能の制御インタフェース
        /// </summary>
        private IDeviceActiveX mDeviceActiveX;

        /// <summary>
        /// デバイスコンテナ構成情報のインタフェース
        /// </summary>
        private IDeviceContainerConfiguration mDeviceContainerConfiguration;

        // Rev16.00 変数追加 Start
        /// <summary>
        /// エディタフレームの制御インタフェース
        /// </summary>
        private IEditorFrame mEditorFrame;
        // Rev16.00 変数追加 End

        /// <summary>
        /// フレームが閉じられているかを表す。
        /// </summary>
        /// <remarks>
        /// 同じ ActiveX サイトに対して 2 回フレームを閉じようとするのを防ぐ用のフラグ。
        /// </remarks>
        private bool mFrameClosing;

        /// <summary>
        /// 当機能が作成したアイコン。
        /// </summary>
        /// <remarks>
        /// 異なる高さと幅のアイコンの作成を試みるとタイトルバーで異常表示
        /// が発生するため、当機能が作成した場合はこのオブジェクトを後で破棄する
        /// ようにしている。
        /// </remarks>
        private Icon mCreatedIcon;
        #endregion

        #region メソッド

        /// <summary>
        /// 使用されているすべてのリソースをクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
        protected override void Dispose( bool disposing )
        {
            if( disposing && ( components != null ) )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        #region コンポーネント デザイナで生成されたコード

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // ActiveXSite
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "ActiveXSite";
            this.Load += new System.EventHandler(this.ActiveXSite_Load);
            this.Resize += new System.EventHandler(this.ActiveXSite_Resize);
            this.ResumeLayout(false);

        }

        #endregion

        #endregion

        #region コンストラクタ

        // Rev23.00 コンストラクタ仕様変更 Start
        /// <summary>
        /// 初期化
        /// </summary>
        /// <param name="device">デバイス情報</param>
        /// <param name="invokeID">呼び出しID</param>
        /// <param name="activeXControl">デバイス機能の制御インタフェース</param>
        /// <param name="deviceContainerConfiguration">デバイスコンテナ構成情報のインタフェース</param>
        public ActiveXSite(
            IDevice device,
            string invokeID,
            IDeviceActiveX activeXControl,
            IDeviceContainerConfiguration deviceContainerConfiguration)
        {
            InitializeComponent();

            this.mDevice = device;
            this.mInvokeID = invokeID;
            this.mDeviceContainerConfiguration = deviceContainerConfiguration;
            this.mDeviceActiveX = activeXControl;

            // ActiveX制御を追加
            this.Controls.Add(activeXControl.Ocx);

            if (device != null)
            {
                // プロパティ変更通知のイベントハンドラ追加
                device.PropertyChanged += new EventHandler<System.ComponentModel.PropertyChangedEventArgs>(this.Device_PropertyChanged);
            }

            // デバイスのActiveX制御が閉じられた通知のイベントハンドラ追加
            deviceContainerConfiguration.ActiveXControlClosed += new EventHandler<DtmActiveXControlEventArgs>(this.DeviceContainerConfiguration_ActiveXControlClosed);

            // 解放通知のイベントハンドラ追加
            this.Disposed += new EventHandler(this.ActiveXSite_Disposed);
        }
        // Rev23.00 コンストラクタ仕様変更 End

        #endregion

        #region プロパティ

        // Rev16.00 擬似フレーム関連実装修正 Start
        /// <summary>
        /// エディタフレームの制御インタフェース
        /// </summary>
        public IEditorFrame EditorFrame
        {
            get { return mEditorFrame; }
            set
            {
                if (mEditorFrame != null)
                {
                    // エディタフレーム Closingイベントのイベントハンドラ削除
                    mEditorFrame.Closing -= new System.ComponentModel.CancelEventHandler(this.EditorFrame_Closing);
                }
                mEditorFrame = value;
                // エディタフレーム Closingイベントのイベントハンドラ追加
                mEditorFrame.Closing += new System.ComponentModel.CancelEventHandler(this.EditorFrame_Closing);

                // フレームタイトルと ToolBox アイコンを更新
                UpdateFrameTitle();
            }
        }

        /// <summary>
        /// サービスプロバイダ
        /// </summary>
        public IServiceProvider ServiceProvider
        {
            get { return mEditorFrame; }
        }
        // Rev16.00 擬似フレーム関連実装修正 End

        /// <summary>
        /// デバイスの情報
        /// </summary>
        public IDevice Device
        {
            get { return mDevice; }
        }

        /// <summary>
        /// デバイス機能の制御インタフェース
        /// </summary>
        public IDeviceActiveX ActiveXControl
        {
            get { return mDeviceActiveX; }
        }
        #endregion

        #region イベントハンドラ

        // Rev23.00 イベントハンドラ実装変更 Start
        /// <summary>
        /// フォームの読込
        /// </summary>
        /// <param name="sender">イベントソース</param>
        /// <param name="e">イベントパラメータ</param>
        private void ActiveXSite_Load(object sender, EventArgs e)
        {
            try
            {
                // Rev23.00 描画したときだけActiveXを生成するように変更 Start
                IDeviceActiveX info = this.ActiveXControl;
                // ActiveX制御があるとき
                if (info != null)
                {
                    // ハンドル取得
                    IntPtr hWnd = info.Handle;

                    // ActiveX制御を生成
                    bool activeXResult = info.ComInit();
                    if (!activeXResult)
                    {
                        // エラーメッセージ
                        string dlgTitle = CommonResources.GetApplicationName(this.ServiceProvider);
                        MessageBox.Show(
                            Integration.Properties.Messages.FunctionInitError,
                            dlgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        // ActiveX制御を表示しない
                        this.Controls.Clear();
                    }

                    // ユーザーコントロールが持つ ActiveX 制御を表示領域に合わせる
                    System.Windows.Forms.Control ocx = info.Ocx;
                    if (ocx != null)
                    {
                        ocx.Location = new System.Drawing.Point(0, 0);
                        ocx.Size = this.Size;
                    }
                }
                // Rev23.00 描画したときだけActiveXを生成するように変更 End
            }
            catch (Exception caught)
            {
                Tracing.TraceEventError(0, caught.Message);

                string dlgTitle = CommonResources.GetApplicationName(this.ServiceProvider);
                MessageBox.Show(caught.Message, dlgTitle,
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// コントロールの解放
        /// </summary>
        /// <param name="sender">イベントソース</param>
        /// <param name="e">イベントパラメータ</param>
        private void ActiveXSite_Disposed(object sender, EventArgs e)
        {
            try
            {
                // デバイスのActiveX制御が閉じられた通知のイベントハンドラを削除
                this.mDeviceContainerConfiguration.ActiveXControlClosed -= new EventHandler<DtmActiveXControlEventArgs>(this.DeviceContainerConfiguration_ActiveXControlClosed);

                // プロパティ変更通知のイベントハンドラを削除
                if (this.mDevice != null)
                {
                    this.mDevice.PropertyChanged -= new EventHandler<System.ComponentModel.PropertyChangedEventArgs>(this.Device_PropertyChanged);
                }

                // エディタフレーム Closingイベントのイベントハンドラ削除
                if (this.mEditorFrame != null)
                {
                    this.mEditorFrame.Closing -= new System.ComponentModel.CancelEventHandler(this.EditorFrame_Closing);
                }

                // 作成したアイコンの破棄
                if (this.mCreatedIcon != null)
                {
                    ActiveXSite.DestroyIcon(this.mCreatedIcon.Handle.ToInt32());
                    this.mCreatedIcon = null;
                }
            }
            catch (Exception caught)
            {
                Tracing.TraceEventError(0, caught.Message);
            }
        }
        // Rev23.00 イベントハンドラ実装変更 End

        /// <summary>
        /// リサイズ: 指定された位置およびサイズに基づいて、子コントロールの境界を設定
        /// します。
        /// </summary>
        /// <param name="sender">イベントソース</param>
        /// <param name="e">イベントパラメータ</param>
        private void ActiveXSite_Resize(object sender, EventArgs e)
        {
            try
            {
                // ユーザーコントロールが持つ ActiveX 制御の表示領域を合わせる
                System.Windows.Forms.Control ocx;
                IDeviceActiveX info = this.ActiveXControl;
                if (info == null)
                {
                    ocx = null;
                }
                else
                {
                    ocx = info.Ocx;
                }
                if (ocx != null)
                {
                    ocx.Size = this.Size;
                }
            }
            catch (Exception caught)
            {
                Tracing.TraceEventError(0, caught.Message);

                string dlgTitle = CommonResources.GetApplicationName(this.ServiceProvider);
                MessageBox.Show(caught.Message, dlgTitle,
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        #endregion

        #region イベントハンドラ (プライベート メソッド)

        // Rev23.00 イベントハンドラ実装変更 Start
        /// <summary>
        /// プロパティ変更通知イベントハンドラ
        /// </summary>
        /// <remarks>
        /// プロパティ値変更時にフレームのタイトル情報等を
        /// 更新する。
        /// </remarks>
        /// <param name="sender">イベントソース</param>
        /// <param name="e">イベントパラメータ</param>
        private void Device_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            try
            {
                if (e.PropertyName == "DisplayName")
                {
                    UpdateFrameTitle();
                }
            }
            catch (Exception caught)
            {
                Tracing.TraceEventError(0, caught.Message);
            }
        }

        /// <summary>
        /// デバイスのActiveX制御が閉じられた通知イベントハンドラ
        /// </summary>
        /// <param name="sender">イベントソース</param>
        /// <param name="e">イベントパラメータ</param>
        private void DeviceContainerConfiguration_ActiveXControlClosed(object sender, DtmActiveXControlEventArgs e)
        {
            try
            {
                // 自身が持つ呼出IDと一致する場合、ユーザーコントロールの閉じる処理を行う
                if (e.InvokeID == this.mInvokeID)
                {
                    // ActiveX制御を表示しない
                    System.Windows.Forms.Control ocx;
                    IDeviceActiveX info = this.ActiveXControl;
                    if (info == null)
                    {
                        ocx = null;
                    }
                    else
                    {
                        ocx = info.Ocx;
                    }
                    if (ocx != null)
                    {
                        this.Controls.Remove(ocx);
                    }

                    // フレームが指定されているときフレームを閉じる
                    if (this.mEditorFrame != null && !mFrameClosing)
                    {
                        mEditorFrame.Close();
                    }

                    // 呼出IDを破棄する
                    mInvokeID = null;
                }
            }
            catch (Exception caught)
            {
                Tracing.TraceEventError(0, caught.Message);

                string dlgTitle = CommonResources.GetApplicationName(this.ServiceProvider);
                MessageBox.Show(caught.Message, dlgTitle,
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// エディタフレーム Closingイベントハンドラ
        /// </summary>
        /// <param name="sender">イベントソース</param>
        /// <param name="e">イベントパラメータ</param>
        private void EditorFrame_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            mFrameClosing = true;
            try
            {
                // 最初に実行されたときのみ
                if (!string.IsNullOrEmpty(this.mInvokeID))
                {
                    // ユーザーコントロールの閉鎖
                    bool closeRet = this.mDeviceContainerConfiguration.CloseFunction(this.mInvokeID);

                    // 形式定義編集機能の終了要求が失敗した場合
                    if (!closeRet)
                    {
                        e.Cancel = true;
                    }
                }
            }
            catch (Exception caught)
            {
                Tracing.TraceEventError(0, caught.Message);

                string dlgTitle = CommonResources.GetApplicationName(this.ServiceProvider);
                MessageBox.Show(caught.Message, dlgTitle,
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                mFrameClosing = false;
            }
        }
        // Rev23.00 イベントハンドラ実装変更 End
        #endregion

        #region イベントハンドラ呼出 (プライベート メソッド)

        /// <summary>
        /// フレームのタイトルと ToolBox のアイコンを更新
        /// </summary>
        private void UpdateFrameTitle()
        {
            if (this.mEditorFrame == null)
            {
                return;
            }

            Icon bigIcon;
            if (this.mDevice == null)
            {
                bigIcon = null;
            }
            else
            {
                IDeviceInformation information = this.mDevice.Information;
                if (information == null)
                {
                    bigIcon = null;
                }
                else
                {
                    bigIcon = information.DeviceIcon;
                }
            }

            // アイコンが取得できており、かつ幅と高さが異なる場合
            if (bigIcon != null)
            {
                int width = bigIcon.Width;
                int height = bigIcon.Height;

                if (width != height)
                {
                    // 高さと幅のうち大きいほうに正方形に合わせるようにリサイズ
                    int size = Math.Max(width, height);
                    Bitmap bmpNew = new Bitmap(bigIcon.ToBitmap(), size, size);

                    // リサイズしたBitmapからアイコンハンドルを取得。失敗したときは取得しない
                    IntPtr bmpNewIcon = bmpNew.GetHicon();
                    if (bmpNewIcon == IntPtr.Zero)
                    {
                        bigIcon = null;
                    }
                    else
                    {
                        mCreatedIcon = Icon.FromHandle(bmpNewIcon);
                        bigIcon = mCreatedIcon;
                    }
                }
            }

            this.mEditorFrame.Icon = bigIcon;
        }
        #endregion
    }
}
