using System;
using System.Windows.Forms;
using Draviria.MotorProgrammingUI.CustomControl;
using System.Collections.Generic;
using Draviria.MotorProgrammingUI.FindReplace;
using static Draviria.MotorProgrammingUI.ProgrammingEditor;

namespace Draviria.MotorProgrammingUI
{
    public class SearchDialog : Form
    {
        #region メンバ変数
        private const int mRadioBottomEndAndGroupBoxBottomEndPadding = 25;
        private const int mGroupBoxBottomEndAndTabPageBottomEndPadding = 15;
        private const int mCustomRadioX = 45;
        private const int mBetweenRadioPadding = 5;

        private static SearchDialog mInstance = null;
        private static SearchDialogCreateInfo mCreateInfo = null;

        /// <summary>
        /// 表示項目数によるダイアログの高さのリスト
        /// 項目数が増えるとダイアログの高さが変わる仕様の為、高さを保持しておく
        /// </summary>
        private List<int> mTabControlHeightList = null;
            
        /// <summary>
        /// 表示項目数によるダイアログの高さのリスト
        /// 項目数が増えるとダイアログの高さが変わる仕様の為、高さを保持しておく
        /// </summary>
        private List<int> mFormHeightList = null;

        #endregion
        #region 生成
        private SearchDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// ダイアログの取得（既に表示中の場合は情報を更新して再利用）
        /// </summary>
        public static SearchDialog Create(SearchDialogCreateInfo createInfo)
        {
            bool isCreated = false;

            if (mInstance == null || mInstance.IsDisposed)
            {
                mInstance = new SearchDialog();
                isCreated = true;
            }

            mCreateInfo = createInfo;

            if (!isCreated)
            {
                mInstance.SetCreateInfoOnAfterFirstTime();
                mInstance.Activate();
            }

            return mInstance;
        }
        #endregion
        #region イベント処理
        /// <summary>
        /// ロードイベント処理
        /// </summary>
        private void SearchDialog_Load(object sender, EventArgs e)
        {
            CreateDynamicRadioButton();

            SetInitializeValueOnRadioButton();

            ShowFindReplaceTabPage();

            SetEventHandlerOnRadioButton();

            SearchTabControl.SelectedIndexChanged += TabControl_SelectedIndexChanged;

            SetSearchTextBox();
            UpdateFindPageButtonEnabledByText(SearchSearchTextBox.Text);
            UpdateReplacePageButtonEnabledByText(ReplaceSearchTextBox.Text);

            int index = SearchTabControl.SelectedIndex;
            SearchTabControl.Height = mTabControlHeightList[index];
            Height = mFormHeightList[index];
        }

        private void SetCreateInfoOnAfterFirstTime()
        {
            ReleaseEventHandlerOnRadioButton();
            SearchTabControl.SelectedIndexChanged -= TabControl_SelectedIndexChanged;

            SetInitializeValueOnRadioButton();

            ShowFindReplaceTabPage();

            SetEventHandlerOnRadioButton();
            SearchTabControl.SelectedIndexChanged += TabControl_SelectedIndexChanged;


            SetSearchTextBox();
            UpdateFindPageButtonEnabledByText(SearchSearchTextBox.Text);
            UpdateReplacePageButtonEnabledByText(ReplaceSearchTextBox.Text);

            int index = SearchTabControl.SelectedIndex;
            SearchTabControl.Height = mTabControlHeightList[index];
            Height = mFormHeightList[index];
        }

        private void CreateDynamicRadioButton()
        {
            // RadioButtonの初期設定値
            int startY = SearchDataRadioButton.Location.Y;

            int bottomY = startY + SearchDataRadioButton.Height;

            // プログラムタブが2つ以上ある場合はRadioButton作成
            if (mCreateInfo.ProgramTabNameList.Count > 1)
            {
                // プログラムグループ
                int groupY = CreateGroupBox(SearchSelectGrp, ReplaceSelectGrp, 
                    SearchProgramRadioButton.Location.Y,
                    mCreateInfo.ProgramTabNameList,
                    SearchProgramRadioButton, ReplaceProgramRadioButton);

                groupY += mBetweenRadioPadding;

                // 下端計算
                if (startY < groupY)
                {
                    startY = groupY;
                }
            }
            // データセットタブが2つ以上ある場合はRadioButton作成
            if (mCreateInfo.DataTabNameList.Count > 1)
            {
                // データセットグループ
                int groupY = CreateGroupBox(SearchSelectGrp, ReplaceSelectGrp, 
                    startY,
                    mCreateInfo.DataTabNameList, 
                    SearchDataRadioButton, ReplaceDataRadioButton);

                // 下端計算
                if (bottomY < groupY)
                {
                    groupY += mRadioBottomEndAndGroupBoxBottomEndPadding;

                    SearchSelectGrp.Height = groupY;
                    ReplaceSelectGrp.Height = groupY;

                    var lastPoint = ReplaceSelectGrp.Location;
                    var replaceSelectGrpBottomPoint = lastPoint.Y + ReplaceSelectGrp.Height;

                    if (replaceSelectGrpBottomPoint > SearchTabControl.Height)
                    {
                        groupY = replaceSelectGrpBottomPoint + mGroupBoxBottomEndAndTabPageBottomEndPadding
                            + SearchTabControl.ItemSize.Height + SearchTabControl.Padding.Y;
                        
                        SearchTabControl.Height = groupY;
                    }

                    groupY -= SearchTabControl.Padding.Y;

                    foreach (TabPage tabPage in SearchTabControl.TabPages)
                    {
                        tabPage.Height = groupY;
                    }
                }
            }
                
            mTabControlHeightList = new List<int>();
            mFormHeightList = new List<int>();
                
            var temp = SearchSelectGrp.Location;
            int searchSelectGrp = temp.Y + SearchSelectGrp.Height;

            int replaceSelectGrp = ReplaceSelectGrp.Location.Y + ReplaceSelectGrp.Height;


            int tabHeightDiff = replaceSelectGrp - searchSelectGrp;

            mTabControlHeightList.Add(SearchTabControl.Height - tabHeightDiff);
            mFormHeightList.Add(Height - tabHeightDiff);

            mTabControlHeightList.Add(SearchTabControl.Height);
            mFormHeightList.Add(Height);
        }

        // グループボックスの生成
        private int CreateGroupBox(GroupBox searchGroupBox, GroupBox dataGroupBox, int y, 
            List<KeyValuePair<string, string>> tabNameList, 
            RadioButton baseSearchRadioButton, 
            RadioButton baseDataRadioButton)
        {
            int height = baseSearchRadioButton.Height;

            // プログラムタブ名リスト単位
            for (int i=0; i<tabNameList.Count; i++)
            {
                y = y + height + mBetweenRadioPadding;

                // プログラム
                CustomRadioButton searchPCustomRadio = new CustomRadioButton();

                var kvp = tabNameList[i];

                searchPCustomRadio.Name = baseSearchRadioButton.Name + i.ToString();
                searchPCustomRadio.Text = kvp.Value;
                searchPCustomRadio.Value = kvp.Key;
                searchPCustomRadio.TabStop = true;
                searchPCustomRadio.Location = new System.Drawing.Point(mCustomRadioX, y);
                searchPCustomRadio.UseVisualStyleBackColor = true;

                searchGroupBox.Controls.Add(searchPCustomRadio);

                CustomRadioButton dataPCustomRadio = new CustomRadioButton();

                dataPCustomRadio.Name = baseDataRadioButton.Name + i.ToString();
                dataPCustomRadio.Text = kvp.Value;
                dataPCustomRadio.Value = kvp.Key;
                dataPCustomRadio.TabStop = true;
                dataPCustomRadio.Location = new System.Drawing.Point(mCustomRadioX, y);
                dataPCustomRadio.UseVisualStyleBackColor = true;

                dataGroupBox.Controls.Add(dataPCustomRadio);
            }

            y += height;

            return y;
        }

        private void SetInitializeValueOnRadioButton()
        {
            string target = mCreateInfo.Target;

            if (target == "AllPrograms")
            {
                SearchProgramRadioButton.Checked = true;
                ReplaceProgramRadioButton.Checked = true;
                return;
            }

            if (target == "AllDatas")
            {
                SearchDataRadioButton.Checked = true;
                ReplaceDataRadioButton.Checked = true;
                return;
            }

            for (int i = 0; i < SearchTabControl.TabPages.Count; i++)
            {
                var tabPage = SearchTabControl.TabPages[i];

                GroupBox target_gpbox = GetGroupBox(tabPage);

                if (target_gpbox != null)
                {
                    // GroupBoxからカスタムラジオボタンのリストを抽出
                    List<CustomRadioButton> cus_radioList = GetCustomRadioButtonList(target_gpbox);

                    foreach(CustomRadioButton cus_radio in cus_radioList)
                    {
                        if(target == cus_radio.Value)
                        {
                            cus_radio.Checked = true;
                        }
                    }
                }
            }
        }

        private void ShowFindReplaceTabPage()
        {
            if (mCreateInfo.IsSearchTabSelected)
            {
                SearchTabControl.SelectedIndex = 0;
            }
            else
            {
                SearchTabControl.SelectedIndex = 1;
            }
        }

        private void SetSearchTextBox()
        {
            SearchSearchTextBox.Text = mCreateInfo.SearchStirng;
            ReplaceSearchTextBox.Text = mCreateInfo.SearchStirng;
        }

        private void SetEventHandlerOnRadioButton()
        {
            SearchProgramRadioButton.CheckedChanged += RadioButton_CheckedChanged;
            SearchDataRadioButton.CheckedChanged += RadioButton_CheckedChanged;
            ReplaceProgramRadioButton.CheckedChanged += RadioButton_CheckedChanged;
            ReplaceDataRadioButton.CheckedChanged += RadioButton_CheckedChanged;

            GroupBox gpbox = GetGroupBox(SearchTabPage);
            // GroupBoxからカスタムラジオボタンのリストを抽出
            List<CustomRadioButton> cus_radioList = GetCustomRadioButtonList(gpbox);

            gpbox = GetGroupBox(ReplaceTabPage);
            cus_radioList.AddRange(GetCustomRadioButtonList(gpbox));

            foreach (CustomRadioButton cus_radio in cus_radioList)
            {
                cus_radio.CheckedChanged += RadioButton_CheckedChanged;
            }
        }

        private void ReleaseEventHandlerOnRadioButton()
        {
            SearchProgramRadioButton.CheckedChanged -= RadioButton_CheckedChanged;
            SearchDataRadioButton.CheckedChanged -= RadioButton_CheckedChanged;
            ReplaceProgramRadioButton.CheckedChanged -= RadioButton_CheckedChanged;
            ReplaceDataRadioButton.CheckedChanged -= RadioButton_CheckedChanged;

            GroupBox gpbox = GetGroupBox(SearchTabPage);
            // GroupBoxからカスタムラジオボタンのリストを抽出
            List<CustomRadioButton> cus_radioList = GetCustomRadioButtonList(gpbox);

            gpbox = GetGroupBox(ReplaceTabPage);
            cus_radioList.AddRange(GetCustomRadioButtonList(gpbox));

            foreach (CustomRadioButton cus_radio in cus_radioList)
            {
                cus_radio.CheckedChanged -= RadioButton_CheckedChanged;
            }
        }

        private int GetBelongTabIndex(string target)
        {
            int ret = -1;

            if (target == "AllPrograms")
            {
                ret = 0;
            }
            else if(target == "AllDatas")
            {
                ret = 1;
            }
            else
            {
                bool isbreak = false;

                for (int i = 0; i < SearchTabControl.TabPages.Count; i++)
                {
                    var tabPage = SearchTabControl.TabPages[i];

                    GroupBox target_gpbox = GetGroupBox(tabPage);

                    if (target_gpbox != null)
                    {
                        // GroupBoxからカスタムラジオボタンのリストを抽出
                        List<CustomRadioButton> cus_radioList = GetCustomRadioButtonList(target_gpbox);

                        foreach (CustomRadioButton cus_radio in cus_radioList)
                        {
                            if (target == cus_radio.Value)
                            {
                                ret = i;
                                isbreak = true;
                                break;
                            }
                        }
                    }
                    if (isbreak)
                    {
                        break;
                    }
                }
            }
            return ret;
        }

        private void SearchSearchBtn_Click(object sender, EventArgs e)
        {
            FindReplaceDialogVO vo = GetVO();

            FindReplaceCallbackExcute(mCreateInfo.Callbacks[0], vo);
        }

        private void SearchAllSearchBtn_Click(object sender, EventArgs e)
        {
            FindReplaceDialogVO vo = GetVO();

            FindReplaceCallbackExcute(mCreateInfo.Callbacks[2], vo);
        }

        private void SearchCancelBtn_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void ReplaceSearchBtn_Click(object sender, EventArgs e)
        {
            FindReplaceDialogVO vo = GetVO();

            FindReplaceCallbackExcute(mCreateInfo.Callbacks[0], vo);
        }

        private void ReplaceReplaceBtn_Click(object sender, EventArgs e)
        {
            FindReplaceDialogVO vo = GetVO();

            FindReplaceCallbackExcute(mCreateInfo.Callbacks[1], vo);
        }

        private void ReplaceAllReplaceBtn_Click(object sender, EventArgs e)
        {
            FindReplaceDialogVO vo = GetVO();

            FindReplaceCallbackExcute(mCreateInfo.Callbacks[3], vo);
        }

        private void ReplaceCancelBtn_Click(object sender, EventArgs e)
        {
            Close();
        }

        private FindReplaceDialogVO GetVO()
        {
            // 検索対象
            string findTarget = GetTarget(SearchTabPage);

            FindDialogVO findVO = new FindDialogVO(SearchSearchTextBox.Text, findTarget);

            // 置換対象
            string replaceTarget = GetTarget(ReplaceTabPage);

            ReplaceDialogVO replaceVO = new ReplaceDialogVO(ReplaceSearchTextBox.Text, ReplaceReplaceTextBox.Text, replaceTarget);

            // Tabページ情報
            bool searchTabSelected = (SearchTabControl.SelectedTab.Name == SearchTabPage.Name) ? true : false;

            FindReplaceDialogVO vo = new FindReplaceDialogVO(searchTabSelected, findVO, replaceVO, Text);

            return vo;
        }

        private string GetTarget(TabPage tabPage)
        {
            string ret = "";
            int index = SearchTabControl.SelectedIndex;

            if(index == 0)
            {
                if(SearchProgramRadioButton.Checked)
                {
                    ret = "AllPrograms";
                }
                else if(SearchDataRadioButton.Checked)
                {
                    ret = "AllDatas";
                }
            }
            else
            {
                if (ReplaceProgramRadioButton.Checked)
                {
                    ret = "AllPrograms";
                }
                else if (ReplaceDataRadioButton.Checked)
                {
                    ret = "AllDatas";
                }
            }

            if (ret == "")
            {
                GroupBox target_gpbox = GetGroupBox(tabPage);

                if (target_gpbox != null)
                {
                    List<CustomRadioButton> cus_radioList = GetCustomRadioButtonList(target_gpbox);

                    for (int i = 0; i < cus_radioList.Count; i++)
                    {
                        CustomRadioButton cus_radio = cus_radioList[i];

                        if (cus_radio.Checked)
                        {
                            ret = cus_radio.Value;
                            break;
                        }
                    }
                }
            }
            return ret;
        }

        private GroupBox GetGroupBox(TabPage tabPage)
        {
            GroupBox ret = null;

            // Control処理用
            foreach (Control obj in tabPage.Controls)
            {
                ret = obj as GroupBox;

                if (ret != null)
                {
                    break;
                }
            }
            return ret;
        }

        private List<CustomRadioButton> GetCustomRadioButtonList(GroupBox groupBox)
        {
            List<CustomRadioButton> ret = new List<CustomRadioButton>();

            // Control処理用
            CustomRadioButton radioButton;
            foreach (Control obj in groupBox.Controls)
            {
                radioButton = obj as CustomRadioButton;

                if (radioButton != null)
                {
                    ret.Add(radioButton);
                }
            }

            return ret;
        }

        private void FindReplaceCallbackExcute(FindReplaceCallback callback, FindReplaceDialogVO vo)
        {
            callback(vo);

            Activate();
        }

        private void RadioButton_CheckedChanged(object sender, EventArgs e)
        {
            RadioButton radioBtn = sender as RadioButton;

            if(radioBtn.Checked)
            {
                FindReplaceDialogVO vo = GetVO();

                mCreateInfo.Callbacks[4](vo);

                Activate();
            }
        }

        private void TabControl_SelectedIndexChanged(object sender, EventArgs e)
        {
            TabControl tabControl = (TabControl)sender;
            int index = tabControl.SelectedIndex;

            SearchTabControl.Height = mTabControlHeightList[index];
            Height = mFormHeightList[index];

            // 見つける
            if (index == 0)
            {
                SynchronousContentsOnFindeActivate();
            }
            // 置換
            else
            {
                SynchronousContentsOnReplaceActivate();
            }
        }

        private void SynchronousContentsOnFindeActivate()
        {
            // コントロールの値を同期
            SearchSearchTextBox.Text = ReplaceSearchTextBox.Text;

            ReleaseEventHandlerOnRadioButton();
            SearchProgramRadioButton.Checked = ReplaceProgramRadioButton.Checked;
            SearchDataRadioButton.Checked = ReplaceDataRadioButton.Checked;

            GroupBox gpbox = GetGroupBox(SearchTabPage);
            // GroupBoxからカスタムラジオボタンのリストを抽出
            List<CustomRadioButton> srcRadioButtons = GetCustomRadioButtonList(gpbox);

            gpbox = GetGroupBox(ReplaceTabPage);
            List<CustomRadioButton> dstRadioButtons = GetCustomRadioButtonList(gpbox);

            UpdateCustomRadioButtonChecked(dstRadioButtons, srcRadioButtons);

            SetEventHandlerOnRadioButton();
        }

        private void SynchronousContentsOnReplaceActivate()
        {
            // コントロールの値を同期
            ReplaceSearchTextBox.Text = SearchSearchTextBox.Text;

            ReleaseEventHandlerOnRadioButton();
            ReplaceProgramRadioButton.Checked = SearchProgramRadioButton.Checked;
            ReplaceDataRadioButton.Checked = SearchDataRadioButton.Checked;

            GroupBox gpbox = GetGroupBox(SearchTabPage);
            // GroupBoxからカスタムラジオボタンのリストを抽出
            List<CustomRadioButton> srcRadioButtons = GetCustomRadioButtonList(gpbox);

            gpbox = GetGroupBox(ReplaceTabPage);
            List<CustomRadioButton> dstRadioButtons = GetCustomRadioButtonList(gpbox);

            UpdateCustomRadioButtonChecked(srcRadioButtons, dstRadioButtons);

            SetEventHandlerOnRadioButton();
        }

        // カスタムラジオの状態を更新
        private void UpdateCustomRadioButtonChecked(List<CustomRadioButton> srcRadioButtons , List<CustomRadioButton> dstRadioButtons)
        {
            CustomRadioButton dstRadioButton;

            foreach(CustomRadioButton srcRadioButton in srcRadioButtons)
            {
                dstRadioButton = dstRadioButtons.Find(radioButton => { return srcRadioButton.Value == radioButton.Value; });

                if (dstRadioButton != null)
                {
                    dstRadioButton.Checked = srcRadioButton.Checked;
                }
            }
        }

        private void SearchSearchTextBox_TextChanged(object sender, EventArgs e)
        {
            TextBox textBox = (TextBox)sender;

            UpdateFindPageButtonEnabledByText(textBox.Text);
        }

        private void ReplaceSearchTextBox_TextChanged(object sender, EventArgs e)
        {
            TextBox textBox = (TextBox)sender;

            UpdateReplacePageButtonEnabledByText(textBox.Text);
        }

        // 見つけるタブページのボタン状態を更新
        private void UpdateFindPageButtonEnabledByText(string text)
        {
            // テキストが空か
            if (string.IsNullOrEmpty(text))
            {
                SearchSearchBtn.Enabled = false;
                SearchAllSearchBtn.Enabled = false;
            }
            else
            {
                SearchSearchBtn.Enabled = true;
                SearchAllSearchBtn.Enabled = true;
            }
        }
        // 置換タブページのボタン状態を更新
        private void UpdateReplacePageButtonEnabledByText(string text)
        {
            // テキストが空か
            if (string.IsNullOrEmpty(text))
            {
                ReplaceSearchBtn.Enabled = false;
                ReplaceReplaceBtn.Enabled = false;
                ReplaceAllReplaceBtn.Enabled = false;
            }
            else
            {
                ReplaceSearchBtn.Enabled = true;
                ReplaceReplaceBtn.Enabled = true;
                ReplaceAllReplaceBtn.Enabled = true;
            }
        }
        #endregion
        #region デザイナーで定義されているメソッド・変数

        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースを破棄する場合は true を指定し、その他の場合は false を指定します。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows フォーム デザイナで生成されたコード
        /// <summary>
        /// デザイナ サポートに必要なメソッドです。
        /// このメソッドの内容をコード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SearchDialog));
            this.SearchTabControl = new System.Windows.Forms.TabControl();
            this.SearchTabPage = new System.Windows.Forms.TabPage();
            this.SearchAllSearchBtn = new System.Windows.Forms.Button();
            this.SearchSearchTextBox = new System.Windows.Forms.TextBox();
            this.SearchCancelBtn = new System.Windows.Forms.Button();
            this.SearchSearchBtn = new System.Windows.Forms.Button();
            this.SearchSelectGrp = new System.Windows.Forms.GroupBox();
            this.SearchDataRadioButton = new System.Windows.Forms.RadioButton();
            this.SearchProgramRadioButton = new System.Windows.Forms.RadioButton();
            this.SearchSearchItemLbl = new System.Windows.Forms.Label();
            this.ReplaceTabPage = new System.Windows.Forms.TabPage();
            this.ReplaceCancelBtn = new System.Windows.Forms.Button();
            this.ReplaceAllReplaceBtn = new System.Windows.Forms.Button();
            this.ReplaceReplaceTextBox = new System.Windows.Forms.TextBox();
            this.ReplaceReplaceItemLbl = new System.Windows.Forms.Label();
            this.ReplaceSearchTextBox = new System.Windows.Forms.TextBox();
            this.ReplaceReplaceBtn = new System.Windows.Forms.Button();
            this.ReplaceSearchBtn = new System.Windows.Forms.Button();
            this.ReplaceSelectGrp = new System.Windows.Forms.GroupBox();
            this.ReplaceDataRadioButton = new System.Windows.Forms.RadioButton();
            this.ReplaceProgramRadioButton = new System.Windows.Forms.RadioButton();
            this.ReplaceSearchItemLbl = new System.Windows.Forms.Label();
            this.SearchTabControl.SuspendLayout();
            this.SearchTabPage.SuspendLayout();
            this.SearchSelectGrp.SuspendLayout();
            this.ReplaceTabPage.SuspendLayout();
            this.ReplaceSelectGrp.SuspendLayout();
            this.SuspendLayout();
            // 
            // SearchTabControl
            // 
            this.SearchTabControl.AccessibleDescription = null;
            this.SearchTabControl.AccessibleName = null;
            resources.ApplyResources(this.SearchTabControl, "SearchTabControl");
            this.SearchTabControl.BackgroundImage = null;
            this.SearchTabControl.Controls.Add(this.SearchTabPage);
            this.SearchTabControl.Controls.Add(this.ReplaceTabPage);
            this.SearchTabControl.Font = null;
            this.SearchTabControl.Name = "SearchTabControl";
            this.SearchTabControl.SelectedIndex = 0;
            // 
            // SearchTabPage
            // 
            this.SearchTabPage.AccessibleDescription = null;
            this.SearchTabPage.AccessibleName = null;
            resources.ApplyResources(this.SearchTabPage, "SearchTabPage");
            this.SearchTabPage.BackgroundImage = null;
            this.SearchTabPage.Controls.Add(this.SearchAllSearchBtn);
            this.SearchTabPage.Controls.Add(this.SearchSearchTextBox);
            this.SearchTabPage.Controls.Add(this.SearchCancelBtn);
            this.SearchTabPage.Controls.Add(this.SearchSearchBtn);
            this.SearchTabPage.Controls.Add(this.SearchSelectGrp);
            this.SearchTabPage.Controls.Add(this.SearchSearchItemLbl);
            this.SearchTabPage.Font = null;
            this.SearchTabPage.Name = "SearchTabPage";
            this.SearchTabPage.UseVisualStyleBackColor = true;
            // 
            // SearchAllSearchBtn
            // 
            this.SearchAllSearchBtn.AccessibleDescription = null;
            this.SearchAllSearchBtn.AccessibleName = null;
            resources.ApplyResources(this.SearchAllSearchBtn, "SearchAllSearchBtn");
            this.SearchAllSearchBtn.AutoEllipsis = true;
            this.SearchAllSearchBtn.BackgroundImage = null;
            this.SearchAllSearchBtn.Font = null;
            this.SearchAllSearchBtn.Name = "SearchAllSearchBtn";
            this.SearchAllSearchBtn.UseVisualStyleBackColor = true;
            this.SearchAllSearchBtn.Click += new System.EventHandler(this.SearchAllSearchBtn_Click);
            // 
            // SearchSearchTextBox
            // 
            this.SearchSearchTextBox.AccessibleDescription = null;
            this.SearchSearchTextBox.AccessibleName = null;
            resources.ApplyResources(this.SearchSearchTextBox, "SearchSearchTextBox");
            this.SearchSearchTextBox.BackgroundImage = null;
            this.SearchSearchTextBox.Font = null;
            this.SearchSearchTextBox.Name = "SearchSearchTextBox";
            this.SearchSearchTextBox.TextChanged += new System.EventHandler(this.SearchSearchTextBox_TextChanged);
            // 
            // SearchCancelBtn
            // 
            this.SearchCancelBtn.AccessibleDescription = null;
            this.SearchCancelBtn.AccessibleName = null;
            resources.ApplyResources(this.SearchCancelBtn, "SearchCancelBtn");
            this.SearchCancelBtn.AutoEllipsis = true;
            this.SearchCancelBtn.BackgroundImage = null;
            this.SearchCancelBtn.Font = null;
            this.SearchCancelBtn.Name = "SearchCancelBtn";
            this.SearchCancelBtn.UseVisualStyleBackColor = true;
            this.SearchCancelBtn.Click += new System.EventHandler(this.SearchCancelBtn_Click);
            // 
            // SearchSearchBtn
            // 
            this.SearchSearchBtn.AccessibleDescription = null;
            this.SearchSearchBtn.AccessibleName = null;
            resources.ApplyResources(this.SearchSearchBtn, "SearchSearchBtn");
            this.SearchSearchBtn.AutoEllipsis = true;
            this.SearchSearchBtn.BackgroundImage = null;
            this.SearchSearchBtn.Font = null;
            this.SearchSearchBtn.Name = "SearchSearchBtn";
            this.SearchSearchBtn.UseVisualStyleBackColor = true;
            this.SearchSearchBtn.Click += new System.EventHandler(this.SearchSearchBtn_Click);
            // 
            // SearchSelectGrp
            // 
            this.SearchSelectGrp.AccessibleDescription = null;
            this.SearchSelectGrp.AccessibleName = null;
            resources.ApplyResources(this.SearchSelectGrp, "SearchSelectGrp");
            this.SearchSelectGrp.BackgroundImage = null;
            this.SearchSelectGrp.Controls.Add(this.SearchDataRadioButton);
            this.SearchSelectGrp.Controls.Add(this.SearchProgramRadioButton);
            this.SearchSelectGrp.Font = null;
            this.SearchSelectGrp.Name = "SearchSelectGrp";
            this.SearchSelectGrp.TabStop = false;
            // 
            // SearchDataRadioButton
            // 
            this.SearchDataRadioButton.AccessibleDescription = null;
            this.SearchDataRadioButton.AccessibleName = null;
            resources.ApplyResources(this.SearchDataRadioButton, "SearchDataRadioButton");
            this.SearchDataRadioButton.BackgroundImage = null;
            this.SearchDataRadioButton.Font = null;
            this.SearchDataRadioButton.Name = "SearchDataRadioButton";
            this.SearchDataRadioButton.UseVisualStyleBackColor = true;
            // 
            // SearchProgramRadioButton
            // 
            this.SearchProgramRadioButton.AccessibleDescription = null;
            this.SearchProgramRadioButton.AccessibleName = null;
            resources.ApplyResources(this.SearchProgramRadioButton, "SearchProgramRadioButton");
            this.SearchProgramRadioButton.BackgroundImage = null;
            this.SearchProgramRadioButton.Font = null;
            this.SearchProgramRadioButton.Name = "SearchProgramRadioButton";
            this.SearchProgramRadioButton.UseVisualStyleBackColor = true;
            // 
            // SearchSearchItemLbl
            // 
            this.SearchSearchItemLbl.AccessibleDescription = null;
            this.SearchSearchItemLbl.AccessibleName = null;
            resources.ApplyResources(this.SearchSearchItemLbl, "SearchSearchItemLbl");
            this.SearchSearchItemLbl.AutoEllipsis = true;
            this.SearchSearchItemLbl.Font = null;
            this.SearchSearchItemLbl.Name = "SearchSearchItemLbl";
            // 
            // ReplaceTabPage
            // 
            this.ReplaceTabPage.AccessibleDescription = null;
            this.ReplaceTabPage.AccessibleName = null;
            resources.ApplyResources(this.ReplaceTabPage, "ReplaceTabPage");
            this.ReplaceTabPage.BackgroundImage = null;
            this.ReplaceTabPage.Controls.Add(this.ReplaceCancelBtn);
            this.ReplaceTabPage.Controls.Add(this.ReplaceAllReplaceBtn);
            this.ReplaceTabPage.Controls.Add(this.ReplaceReplaceTextBox);
            this.ReplaceTabPage.Controls.Add(this.ReplaceReplaceItemLbl);
            this.ReplaceTabPage.Controls.Add(this.ReplaceSearchTextBox);
            this.ReplaceTabPage.Controls.Add(this.ReplaceReplaceBtn);
            this.ReplaceTabPage.Controls.Add(this.ReplaceSearchBtn);
            this.ReplaceTabPage.Controls.Add(this.ReplaceSelectGrp);
            this.ReplaceTabPage.Controls.Add(this.ReplaceSearchItemLbl);
            this.ReplaceTabPage.Font = null;
            this.ReplaceTabPage.Name = "ReplaceTabPage";
            this.ReplaceTabPage.UseVisualStyleBackColor = true;
            // 
            // ReplaceCancelBtn
            // 
            this.ReplaceCancelBtn.AccessibleDescription = null;
            this.ReplaceCancelBtn.AccessibleName = null;
            resources.ApplyResources(this.ReplaceCancelBtn, "ReplaceCancelBtn");
            this.ReplaceCancelBtn.AutoEllipsis = true;
            this.ReplaceCancelBtn.BackgroundImage = null;
            this.ReplaceCancelBtn.Font = null;
            this.ReplaceCancelBtn.Name = "ReplaceCancelBtn";
            this.ReplaceCancelBtn.UseVisualStyleBackColor = true;
            this.ReplaceCancelBtn.Click += new System.EventHandler(this.ReplaceCancelBtn_Click);
            // 
            // ReplaceAllReplaceBtn
            // 
            this.ReplaceAllReplaceBtn.AccessibleDescription = null;
            this.ReplaceAllReplaceBtn.AccessibleName = null;
            resources.ApplyResources(this.ReplaceAllReplaceBtn, "ReplaceAllReplaceBtn");
            this.ReplaceAllReplaceBtn.AutoEllipsis = true;
            this.ReplaceAllReplaceBtn.BackgroundImage = null;
            this.ReplaceAllReplaceBtn.Font = null;
            this.ReplaceAllReplaceBtn.Name = "ReplaceAllReplaceBtn";
            this.ReplaceAllReplaceBtn.UseVisualStyleBackColor = true;
            this.ReplaceAllReplaceBtn.Click += new System.EventHandler(this.ReplaceAllReplaceBtn_Click);
            // 
            // ReplaceReplaceTextBox
            // 
            this.ReplaceReplaceTextBox.AccessibleDescription = null;
            this.ReplaceReplaceTextBox.AccessibleName = null;
            resources.ApplyResources(this.ReplaceReplaceTextBox, "ReplaceReplaceTextBox");
            this.ReplaceReplaceTextBox.BackgroundImage = null;
            this.ReplaceReplaceTextBox.Font = null;
            this.ReplaceReplaceTextBox.Name = "ReplaceReplaceTextBox";
            // 
            // ReplaceReplaceItemLbl
            // 
            this.ReplaceReplaceItemLbl.AccessibleDescription = null;
            this.ReplaceReplaceItemLbl.AccessibleName = null;
            resources.ApplyResources(this.ReplaceReplaceItemLbl, "ReplaceReplaceItemLbl");
            this.ReplaceReplaceItemLbl.AutoEllipsis = true;
            this.ReplaceReplaceItemLbl.Font = null;
            this.ReplaceReplaceItemLbl.Name = "ReplaceReplaceItemLbl";
            // 
            // ReplaceSearchTextBox
            // 
            this.ReplaceSearchTextBox.AccessibleDescription = null;
            this.ReplaceSearchTextBox.AccessibleName = null;
            resources.ApplyResources(this.ReplaceSearchTextBox, "ReplaceSearchTextBox");
            this.ReplaceSearchTextBox.BackgroundImage = null;
            this.ReplaceSearchTextBox.Font = null;
            this.ReplaceSearchTextBox.Name = "ReplaceSearchTextBox";
            this.ReplaceSearchTextBox.TextChanged += new System.EventHandler(this.ReplaceSearchTextBox_TextChanged);
            // 
            // ReplaceReplaceBtn
            // 
            this.ReplaceReplaceBtn.AccessibleDescription = null;
            this.ReplaceReplaceBtn.AccessibleName = null;
            resources.ApplyResources(this.ReplaceReplaceBtn, "ReplaceReplaceBtn");
            this.ReplaceReplaceBtn.AutoEllipsis = true;
            this.ReplaceReplaceBtn.BackgroundImage = null;
            this.ReplaceReplaceBtn.Font = null;
            this.ReplaceReplaceBtn.Name = "ReplaceReplaceBtn";
            this.ReplaceReplaceBtn.UseVisualStyleBackColor = true;
            this.ReplaceReplaceBtn.Click += new System.EventHandler(this.ReplaceReplaceBtn_Click);
            // 
            // ReplaceSearchBtn
            // 
            this.ReplaceSearchBtn.AccessibleDescription = null;
            this.ReplaceSearchBtn.AccessibleName = null;
            resources.ApplyResources(this.ReplaceSearchBtn, "ReplaceSearchBtn");
            this.ReplaceSearchBtn.AutoEllipsis = true;
            this.ReplaceSearchBtn.BackgroundImage = null;
            this.ReplaceSearchBtn.Font = null;
            this.ReplaceSearchBtn.Name = "ReplaceSearchBtn";
            this.ReplaceSearchBtn.UseVisualStyleBackColor = true;
            this.ReplaceSearchBtn.Click += new System.EventHandler(this.ReplaceSearchBtn_Click);
            // 
            // ReplaceSelectGrp
            // 
            this.ReplaceSelectGrp.AccessibleDescription = null;
            this.ReplaceSelectGrp.AccessibleName = null;
            resources.ApplyResources(this.ReplaceSelectGrp, "ReplaceSelectGrp");
            this.ReplaceSelectGrp.BackgroundImage = null;
            this.ReplaceSelectGrp.Controls.Add(this.ReplaceDataRadioButton);
            this.ReplaceSelectGrp.Controls.Add(this.ReplaceProgramRadioButton);
            this.ReplaceSelectGrp.Font = null;
            this.ReplaceSelectGrp.Name = "ReplaceSelectGrp";
            this.ReplaceSelectGrp.TabStop = false;
            // 
            // ReplaceDataRadioButton
            // 
            this.ReplaceDataRadioButton.AccessibleDescription = null;
            this.ReplaceDataRadioButton.AccessibleName = null;
            resources.ApplyResources(this.ReplaceDataRadioButton, "ReplaceDataRadioButton");
            this.ReplaceDataRadioButton.BackgroundImage = null;
            this.ReplaceDataRadioButton.Font = null;
            this.ReplaceDataRadioButton.Name = "ReplaceDataRadioButton";
            this.ReplaceDataRadioButton.UseVisualStyleBackColor = true;
            // 
            // ReplaceProgramRadioButton
            // 
            this.ReplaceProgramRadioButton.AccessibleDescription = null;
            this.ReplaceProgramRadioButton.AccessibleName = null;
            resources.ApplyResources(this.ReplaceProgramRadioButton, "ReplaceProgramRadioButton");
            this.ReplaceProgramRadioButton.BackgroundImage = null;
            this.ReplaceProgramRadioButton.Font = null;
            this.ReplaceProgramRadioButton.Name = "ReplaceProgramRadioButton";
            this.ReplaceProgramRadioButton.UseVisualStyleBackColor = true;
            // 
            // ReplaceSearchItemLbl
            // 
            this.ReplaceSearchItemLbl.AccessibleDescription = null;
            this.ReplaceSearchItemLbl.AccessibleName = null;
            resources.ApplyResources(this.ReplaceSearchItemLbl, "ReplaceSearchItemLbl");
            this.ReplaceSearchItemLbl.AutoEllipsis = true;
            this.ReplaceSearchItemLbl.Font = null;
            this.ReplaceSearchItemLbl.Name = "ReplaceSearchItemLbl";
            // 
            // SearchDialog
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.Controls.Add(this.SearchTabControl);
            this.Font = null;
            this.Icon = null;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SearchDialog";
            this.Load += new System.EventHandler(this.SearchDialog_Load);
            this.SearchTabControl.ResumeLayout(false);
            this.SearchTabPage.ResumeLayout(false);
            this.SearchTabPage.PerformLayout();
            this.SearchSelectGrp.ResumeLayout(false);
            this.SearchSelectGrp.PerformLayout();
            this.ReplaceTabPage.ResumeLayout(false);
            this.ReplaceTabPage.PerformLayout();
            this.ReplaceSelectGrp.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        private TabControl SearchTabControl;
        private TabPage SearchTabPage;
        private TabPage ReplaceTabPage;
        private Button SearchCancelBtn;
        private Button SearchSearchBtn;
        private GroupBox SearchSelectGrp;
        private RadioButton SearchDataRadioButton;
        private RadioButton SearchProgramRadioButton;
        private Label SearchSearchItemLbl;
        private TextBox SearchSearchTextBox;
        private TextBox ReplaceReplaceTextBox;
        private Label ReplaceReplaceItemLbl;
        private TextBox ReplaceSearchTextBox;
        private Button ReplaceReplaceBtn;
        private Button ReplaceSearchBtn;
        private GroupBox ReplaceSelectGrp;
        private RadioButton ReplaceDataRadioButton;
        private RadioButton ReplaceProgramRadioButton;
        private Label ReplaceSearchItemLbl;
        private Button ReplaceCancelBtn;
        private Button ReplaceAllReplaceBtn;
        private Button SearchAllSearchBtn;

        #endregion
    }
}
