/*
 * Shows a modal choice between a new item and an existing *.afs file taken from a "\Template"
 * folder under a caller-supplied path. CheckSolutionFolder lets a caller test beforehand whether
 * that folder, or one suffixed with the current UI culture tag, holds at least one matching file.
 * On Load the dialog prefers the culture-suffixed folder, fills the combo box, and widens itself
 * to fit the longest file name. OK stores the outcome in SelectCheckFlag, FormFilePath and
 * FormFileName; Cancel leaves them unchanged.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using System.Globalization;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// The base class supplies CommonResources, whose ApplicationName titles the error box in
    /// OK_Btn_Click.
    /// </summary>
    public class FormSelectDialog : FormAccessingCommonResources
    {
        #region Members

        /// <summary>
        /// ソリューションフォルダ
        /// </summary>
        private const string solutionFolder = @"\Template";

        /// <summary>
        /// 拡張子
        /// </summary>
        private const string extension = @"*.afs";

        /// <summary>
        /// 画面自動作成のコンポーネントをフォームに直接描画・統合するために使用する
        /// Container は IComponent 実装オブジェクトのコレクションを保持する。
        /// </summary>
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.Button OK_Btn;
        private System.Windows.Forms.Button Cancel_Btn;
        private System.Windows.Forms.Label FormSelectComment;
        private System.Windows.Forms.GroupBox FormSelectGrp;
        /// <summary>
        /// Both radio buttons sit in FormSelectGrp, so checking one unchecks the other.
        /// </summary>
        private System.Windows.Forms.RadioButton SelectRdobtn;
        private System.Windows.Forms.RadioButton NewRdobtn;
        /// <summary>
        /// DropDownList style limits the user to listed items, whose indices match formFiles.
        /// </summary>
        private System.Windows.Forms.ComboBox FormSelectComboBox;
        private System.Windows.Forms.SaveFileDialog saveFileDialog1;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox textBox1;

        #endregion

        #region Constructors

        #endregion

        #region -- .NET, Events, InitializeComponent --
        /// <summary>
        ///  Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">Indicates whether the operation calls the Dispose method.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        ///  Initializes this instance.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSelectDialog));
            OK_Btn = new System.Windows.Forms.Button();
            Cancel_Btn = new System.Windows.Forms.Button();
            FormSelectComment = new System.Windows.Forms.Label();
            FormSelectGrp = new System.Windows.Forms.GroupBox();
            FormSelectComboBox = new System.Windows.Forms.ComboBox();
            SelectRdobtn = new System.Windows.Forms.RadioButton();
            NewRdobtn = new System.Windows.Forms.RadioButton();
            label1 = new System.Windows.Forms.Label();
            saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
            textBox1 = new System.Windows.Forms.TextBox();
            FormSelectGrp.SuspendLayout();
            SuspendLayout();
            // 
            // OK_Btn
            // 
            OK_Btn.AccessibleDescription = null;
            OK_Btn.AccessibleName = null;
            resources.ApplyResources(OK_Btn, "OK_Btn");
            OK_Btn.BackgroundImage = null;
            OK_Btn.Font = null;
            OK_Btn.Name = "OK_Btn";
            OK_Btn.UseVisualStyleBackColor = true;
            OK_Btn.Click += new System.EventHandler(OK_Btn_Click);
            // 
            // Cancel_Btn
            // 
            Cancel_Btn.AccessibleDescription = null;
            Cancel_Btn.AccessibleName = null;
            resources.ApplyResources(Cancel_Btn, "Cancel_Btn");
            Cancel_Btn.BackgroundImage = null;
            Cancel_Btn.Font = null;
            Cancel_Btn.Name = "Cancel_Btn";
            Cancel_Btn.UseVisualStyleBackColor = true;
            Cancel_Btn.Click += new System.EventHandler(Cancel_Btn_Click);
            // 
            // FormSelectComment
            // 
            FormSelectComment.AccessibleDescription = null;
            FormSelectComment.AccessibleName = null;
            resources.ApplyResources(FormSelectComment, "FormSelectComment");
            FormSelectComment.AutoEllipsis = true;
            FormSelectComment.Font = null;
            FormSelectComment.Name = "FormSelectComment";
            // 
            // FormSelectGrp
            // 
            FormSelectGrp.AccessibleDescription = null;
            FormSelectGrp.AccessibleName = null;
            resources.ApplyResources(FormSelectGrp, "FormSelectGrp");
            FormSelectGrp.BackgroundImage = null;
            FormSelectGrp.Controls.Add(FormSelectComboBox);
            FormSelectGrp.Controls.Add(SelectRdobtn);
            FormSelectGrp.Controls.Add(NewRdobtn);
            FormSelectGrp.Controls.Add(label1);
            FormSelectGrp.Font = null;
            FormSelectGrp.Name = "FormSelectGrp";
            FormSelectGrp.TabStop = false;
            // 
            // FormSelectComboBox
            // 
            FormSelectComboBox.AccessibleDescription = null;
            FormSelectComboBox.AccessibleName = null;
            resources.ApplyResources(FormSelectComboBox, "FormSelectComboBox");
            FormSelectComboBox.BackgroundImage = null;
            FormSelectComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            FormSelectComboBox.Font = null;
            FormSelectComboBox.FormattingEnabled = true;
            FormSelectComboBox.Name = "FormSelectComboBox";
            // 
            // SelectRdobtn
            // 
            SelectRdobtn.AccessibleDescription = null;
            SelectRdobtn.AccessibleName = null;
            resources.ApplyResources(SelectRdobtn, "SelectRdobtn");
            SelectRdobtn.BackgroundImage = null;
            SelectRdobtn.Font = null;
            SelectRdobtn.Name = "SelectRdobtn";
            SelectRdobtn.TabStop = true;
            SelectRdobtn.UseVisualStyleBackColor = true;
            SelectRdobtn.CheckedChanged += new System.EventHandler(SelectRdobtn_CheckedChanged);
            // 
            // NewRdobtn
            // 
            NewRdobtn.AccessibleDescription = null;
            NewRdobtn.AccessibleName = null;
            resources.ApplyResources(NewRdobtn, "NewRdobtn");
            NewRdobtn.BackgroundImage = null;
            NewRdobtn.Font = null;
            NewRdobtn.Name = "NewRdobtn";
            NewRdobtn.TabStop = true;
            NewRdobtn.UseVisualStyleBackColor = true;
            // 
            // label1
            // 
            label1.AccessibleDescription = null;
            label1.AccessibleName = null;
            resources.ApplyResources(label1, "label1");
            label1.AutoEllipsis = true;
            label1.Font = null;
            label1.Name = "label1";
            // 
            // saveFileDialog1
            // 
            resources.ApplyResources(saveFileDialog1, "saveFileDialog1");
            // 
            // textBox1
            // 
            textBox1.AccessibleDescription = null;
            textBox1.AccessibleName = null;
            resources.ApplyResources(textBox1, "textBox1");
            textBox1.BackColor = System.Drawing.SystemColors.Control;
            textBox1.BackgroundImage = null;
            textBox1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            textBox1.Font = null;
            textBox1.Name = "textBox1";
            // 
            // FormSelectDialog
            // 
            AccessibleDescription = null;
            AccessibleName = null;
            resources.ApplyResources(this, "$this");
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            BackgroundImage = null;
            Controls.Add(textBox1);
            Controls.Add(FormSelectGrp);
            Controls.Add(FormSelectComment);
            Controls.Add(Cancel_Btn);
            Controls.Add(OK_Btn);
            Font = null;
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            Icon = null;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "FormSelectDialog";
            ShowInTaskbar = false;
            Load += new System.EventHandler(FormSelectDialog_Load);
            FormSelectGrp.ResumeLayout(false);
            FormSelectGrp.PerformLayout();
            ResumeLayout(false);
            PerformLayout();

        }

        #endregion

        #region -- Control Use C#Codes(Abbreviation:Cd) --

        #region - Cd Properties -

        /// <summary>
        /// True only after OK was pressed with SelectRdobtn checked; false after OK with the new
        /// option.
        /// </summary>
        public bool SelectCheckFlag
        {
            get { return selectCheckFlag; }
            set { selectCheckFlag = value; }
        }

        /// <summary>
        /// Null until OK is pressed, empty after OK with the new option, otherwise the folder
        /// actually listed plus a backslash plus the file name with its extension.
        /// </summary>
        public string FormFilePath
        {
            get { return formFilePath; }
        }

        /// <summary>
        /// The name without extension as shown in the combo box; empty after OK with the new
        /// option.
        /// </summary>
        public string FormFileName
        {
            get { return formFileName; }
        }

        /// <summary>
        /// Starts as path + "\Template"; Load may replace it with the culture-suffixed folder, so
        /// FormFilePath points into whichever folder was listed.
        /// </summary>
        private string solutionpath;
        private bool selectCheckFlag;
        #endregion

        #region - Methods(Cd) -
        /// <summary>
        /// Initializes a new instance of the <see cref="FormSelectDialog"/> class.
        /// </summary>
        /// <param name="path">The path.</param>
        public FormSelectDialog(string path) 
        {
            formFiles = new List<String>();
            formFilePath = null;
            // For example, "C:\App" becomes "C:\App\Template"; no separator is added, since the
            // constant starts with a backslash.
            solutionpath = path + solutionFolder;
            selectCheckFlag = false;
            InitializeComponent();
        }

        /// <summary>
        /// ソリューション格納フォルダが存在するかの判定を行う。
        /// </summary>
        /// <returns>処理結果</returns>
        public bool CheckSolutionFolder()
        {
            // Unlike Load, this never changes solutionpath; it only reports whether either folder
            // holds a file.
            bool bRtnCode = false;           // 判定結果

            // 例外処理
            try
            {
                // 端末の言語選択を取得
                CultureInfo ci = CultureInfo.CurrentUICulture;
                // 取得した言語をIETF言語タグで取得
                String language = ci.IetfLanguageTag;

                // 端末の言語フォルダが存在する場合は、言語フォルダ優先
                string folderPath = this.solutionpath;

                // ソリューションフォルダの判定
                if (CheckFolder(folderPath + "_" + language) == true)
                {
                    // 成功（端末の言語フォルダ格納）
                    bRtnCode = true;    
                }
                else if (CheckFolder(folderPath) == true)
                {
                    // そうでない場合は、ソリューションフォルダを参照
                    // 成功（ソリューションフォルダ格納）
                    bRtnCode = true;
                }
            }
            // 例外が生じた場合
            catch (System.Exception)
            {
                // 失敗
                return (false);
            }

            return (bRtnCode);
        }

        /// <summary>
        /// 対象フォルダ存在判定
        /// </summary>
        /// <param name="path">対象の指定フォルダパス</param>
        /// <returns>正常：true、不正常：false</returns>
        private bool CheckFolder(string path)
        {
            // 処理結果
            bool bRtnValue = false;

            // 例外処理開始
            try
            {
                // ソリューションフォルダが存在する場合
                if (System.IO.Directory.Exists(path))
                {
                    // ソリューションフォルダ取得
                    DirectoryInfo directory = new DirectoryInfo(path);

                    // フォルダが存在する場合
                    if (directory.Exists) 
                    {
                        // Returns true on the first match, so an existing but empty folder counts
                        // as false.
                        foreach (FileSystemInfo formfile in directory.GetFileSystemInfos(extension))
                        {
                            bRtnValue = true;
                            break;  //1つでもあればいいので、処理は抜ける
                        }
                    }
                    // 成功（ソリューションフォルダが格納されている）
                    return (bRtnValue);
                }

                // 成功（ソリューションフォルダが格納されていない）
                return (bRtnValue);
            }
            // 例外が生じた場合
            catch (System.Exception)
            {
                // 失敗
                return (bRtnValue);
            }

        }

        #endregion
        #region - Cd Events -
        /// <summary>
        /// フォームの読み込み処理を行う。
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント発生時のデータを格納しているオブジェクト</param>
        private void FormSelectDialog_Load(object sender, EventArgs e)
        {
            // クリア
            FormSelectComboBox.Items.Clear();
            // Both lists are cleared together so combo indices stay aligned with formFiles.
            formFiles.Clear();

            // 端末の言語選択を取得
            CultureInfo ci = CultureInfo.CurrentUICulture;
            // 取得した言語をIETF言語タグで取得
            String language = ci.IetfLanguageTag;

            // 端末の言語フォルダが存在する場合は、言語フォルダ優先
            string folderPath = this.solutionpath;

            // ソリューションフォルダの判定
            if (CheckFolder(folderPath + "_" + language) == true)
            {
                // 成功（端末の言語フォルダ格納）
                this.solutionpath = folderPath + "_" + language;
            }
            else if (CheckFolder(folderPath) == false)
            {
                // そうでない場合は、ソリューションフォルダを参照
                // 失敗（規定フォルダの中身が存在しない）
                return;
            }

            // Starts from the combo width less a 5-pixel margin and grows to the widest measured
            // name.
            int width = FormSelectComboBox.Width - 5 ;
            // ソリューションフォルダ取得
            DirectoryInfo directory = new DirectoryInfo(this.solutionpath);

            // フォルダが存在する場合
            if (directory.Exists)
            {
                // 指定したソリューションフォルダ内の指定した拡張子のファイルを取得
                foreach (FileSystemInfo formfile in directory.GetFileSystemInfos(extension))
                {
                    // 画面作成ファイル名(拡張子なし)を取得
                    string formFilename = Path.GetFileNameWithoutExtension(formfile.Name);

                    // コンボボックスのリスト名に追加
                    FormSelectComboBox.Items.Add(formFilename);
                    // リストに保持
                    formFiles.Add(formfile.Name);

                    // The 1x1 bitmap exists only to obtain a Graphics object for MeasureString;
                    // the measured text includes the extension, so it is a little wider than the
                    // shown item.
                    Bitmap image = new Bitmap(1, 1);
                    string fn = formfile.Name;
                    Graphics g = Graphics.FromImage(image);
                    int strWidth = (int)g.MeasureString(fn, FormSelectComboBox.Font).Width;
                    if (width < strWidth)
                    {
                        width = strWidth;
                    }
                }
            }

            // For example, a 200-pixel combo gives 195; a longest name measuring 250 widens the
            // form by 55 pixels.
            if (FormSelectComboBox.Width - 5 < width)
            {
                int plusWidth = width - (FormSelectComboBox.Width - 5);
                this.Width += plusWidth;
            }
            // The dialog always opens on the new option with the combo box disabled until
            // SelectRdobtn is checked.
            NewRdobtn.Checked = true;
            SelectRdobtn.Checked = false;
            FormSelectComboBox.Enabled = false;

            if (FormSelectComboBox.Items != null && 0 < FormSelectComboBox.Items.Count)
            {
                // Picks index 1 when there are two or more items, otherwise index 0; with 3 items
                // the second is selected, with 1 item the only one.
                FormSelectComboBox.SelectedIndex = Math.Min(1, FormSelectComboBox.Items.Count - 1);
            }
        }

        /// <summary>
        /// ラジオボタンCheckChagned時処理
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント発生時のデータを格納しているオブジェクト</param>
        private void SelectRdobtn_CheckedChanged(object sender, EventArgs e)
        {
            // Also runs when NewRdobtn is checked, because SelectRdobtn then becomes unchecked,
            // which disables the combo box.
            FormSelectComboBox.Enabled = SelectRdobtn.Checked;
        }

        /// <summary>
        /// OKボタンクリック時処理
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント発生時のデータを格納しているオブジェクト</param>
        private void OK_Btn_Click(object sender, EventArgs e)
        {
            // Any exception is logged through Tracing and shown in an error box; DialogResult is
            // not set then, so the dialog stays open.
            try
            {
                if (SelectRdobtn.Checked)
                {
                    selectCheckFlag = true;
                    // Relies on formFiles and the combo box sharing indices; an empty combo gives
                    // SelectedIndex -1, which throws and lands in the catch below.
                    this.formFilePath = solutionpath + "\\" + formFiles[FormSelectComboBox.SelectedIndex];
                    this.formFileName = FormSelectComboBox.SelectedItem.ToString();
                }
                else
                {
                    selectCheckFlag = false;
                    // Empty strings rather than null mark the new option for callers.
                    this.formFilePath = "";
                    this.formFileName = "";
                }

                // ダイアログの終了コードを設定
                DialogResult = System.Windows.Forms.DialogResult.OK;

                // ダイアログを閉じる
                Close();
            }
            catch (Exception ex)
            {
                // エラーメッセージを記録
                Tracing.TraceEventError(0, ex.Message);
                // 確認ダイアログタイトルを設定
                string title = this.CommonResources.ApplicationName;

                // エラーダイアログを表示
                System.Windows.Forms.MessageBox.Show(
                    ex.Message,
                    title,
                    System.Windows.Forms.MessageBoxButtons.OK,
                    System.Windows.Forms.MessageBoxIcon.Error
                );
            }
        }

        /// <summary>
        /// Cancelボタンクリック時処理
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント発生時のデータを格納しているオブジェクト</param>
        private void Cancel_Btn_Click(object sender, EventArgs e)
        {
            // ダイアログの終了コードを設定
            DialogResult = System.Windows.Forms.DialogResult.Cancel;

            // ダイアログを閉じる
            Close();
        }

        #endregion
        #endregion
        /// <summary>
        /// File names with extension, appended in the same loop as the combo items so each index
        /// refers to the same file.
        /// </summary>
        private List<String> formFiles;
        private string formFilePath;
        private string formFileName;
    }
}
