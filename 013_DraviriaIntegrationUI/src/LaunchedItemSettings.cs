/*
 * Shows a modal settings dialog for one launcher entry, with a display name, an executable path,
 * an argument string and a start folder. The constructor stores the configuration item, and the
 * Load handler copies its four values into the text boxes. The Set button validates the input and
 * writes the boxes back to the item only when the user accepts or overrides every warning, then
 * sets DialogResult to Yes. The Cancel button empties all four values on the item instead. Each
 * handler catches any exception, traces it, and shows the message in a box titled with the
 * application name.
 */
#region Using...

using System;
using System.ComponentModel;
using System.Windows.Forms;

#endregion Using...

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// LaunchedItemSettings class属性
    /// </summary>
    public class LaunchedItemSettings : FormAccessingCommonResources
    {
        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// TextBox属性
        /// </summary>
        private System.Windows.Forms.TextBox textBoxDisplayName;

        /// <summary>
        /// Label属性
        /// </summary>
        private System.Windows.Forms.Label labelDisplayName;

        /// <summary>
        /// TextBox属性
        /// </summary>
        private System.Windows.Forms.TextBox textBoxFilePath;

        /// <summary>
        /// TextBox
        /// </summary>
        private System.Windows.Forms.TextBox textBoxArgument;

        /// <summary>
        /// TextBox
        /// </summary>
        private System.Windows.Forms.TextBox textBoxInitialDirectory;

        /// <summary>
        /// Label属性
        /// </summary>
        private System.Windows.Forms.Label labelFilePath;

        /// <summary>
        /// Label
        /// </summary>
        private System.Windows.Forms.Label labelArgument;

        /// <summary>
        /// Label
        /// </summary>
        private System.Windows.Forms.Label labelInitialDirectory;

        /// <summary>
        /// Button
        /// </summary>
        private System.Windows.Forms.Button buttonSelectFilePath;

        /// <summary>
        /// Button
        /// </summary>
        private System.Windows.Forms.Button DefaultDirectoryBtn;

        /// <summary>
        /// Button属性
        /// </summary>
        private System.Windows.Forms.Button buttonSet;

        /// <summary>
        /// Button
        /// </summary>
        private System.Windows.Forms.Button buttonCancel;

        /// <summary>
        /// LauncherConfigrationListItem
        /// </summary>
        private LauncherConfigrationListItem mConfigurationData;

        #region method

        /// <summary>
        /// 使用されているリソースに後処理を実行します。
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                // The child components are released only when disposing is true, meaning Dispose()
                // was called and not the finalizer.
                components.Dispose();
            }
            // This runs in both cases so that the base form can release its own handles.
            base.Dispose(disposing);
        }

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容
        /// を、コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LaunchedItemSettings));
            this.textBoxDisplayName = new System.Windows.Forms.TextBox();
            this.labelDisplayName = new System.Windows.Forms.Label();
            this.textBoxFilePath = new System.Windows.Forms.TextBox();
            this.textBoxArgument = new System.Windows.Forms.TextBox();
            this.textBoxInitialDirectory = new System.Windows.Forms.TextBox();
            this.labelFilePath = new System.Windows.Forms.Label();
            this.labelArgument = new System.Windows.Forms.Label();
            this.labelInitialDirectory = new System.Windows.Forms.Label();
            this.buttonSelectFilePath = new System.Windows.Forms.Button();
            this.DefaultDirectoryBtn = new System.Windows.Forms.Button();
            this.buttonSet = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();

            this.textBoxDisplayName.AccessibleDescription = null;
            this.textBoxDisplayName.AccessibleName = null;
            resources.ApplyResources(this.textBoxDisplayName, "textBoxDisplayName");
            this.textBoxDisplayName.BackgroundImage = null;
            this.textBoxDisplayName.Font = null;
            this.textBoxDisplayName.Name = "textBoxDisplayName";

            this.labelDisplayName.AccessibleDescription = null;
            this.labelDisplayName.AccessibleName = null;
            resources.ApplyResources(this.labelDisplayName, "labelDisplayName");
            this.labelDisplayName.AutoEllipsis = true;
            this.labelDisplayName.Font = null;
            this.labelDisplayName.Name = "labelDisplayName";

            this.textBoxFilePath.AccessibleDescription = null;
            this.textBoxFilePath.AccessibleName = null;
            resources.ApplyResources(this.textBoxFilePath, "textBoxFilePath");
            this.textBoxFilePath.BackgroundImage = null;
            this.textBoxFilePath.Font = null;
            this.textBoxFilePath.Name = "textBoxFilePath";

            this.textBoxArgument.AccessibleDescription = null;
            this.textBoxArgument.AccessibleName = null;
            resources.ApplyResources(this.textBoxArgument, "textBoxArgument");
            this.textBoxArgument.BackgroundImage = null;
            this.textBoxArgument.Font = null;
            this.textBoxArgument.Name = "textBoxArgument";

            this.textBoxInitialDirectory.AccessibleDescription = null;
            this.textBoxInitialDirectory.AccessibleName = null;
            resources.ApplyResources(this.textBoxInitialDirectory, "textBoxInitialDirectory");
            this.textBoxInitialDirectory.BackgroundImage = null;
            this.textBoxInitialDirectory.Font = null;
            this.textBoxInitialDirectory.Name = "textBoxInitialDirectory";

            this.labelFilePath.AccessibleDescription = null;
            this.labelFilePath.AccessibleName = null;
            resources.ApplyResources(this.labelFilePath, "labelFilePath");
            this.labelFilePath.AutoEllipsis = true;
            this.labelFilePath.Font = null;
            this.labelFilePath.Name = "labelFilePath";

            this.labelArgument.AccessibleDescription = null;
            this.labelArgument.AccessibleName = null;
            resources.ApplyResources(this.labelArgument, "labelArgument");
            this.labelArgument.AutoEllipsis = true;
            this.labelArgument.Font = null;
            this.labelArgument.Name = "labelArgument";

            this.labelInitialDirectory.AccessibleDescription = null;
            this.labelInitialDirectory.AccessibleName = null;
            resources.ApplyResources(this.labelInitialDirectory, "labelInitialDirectory");
            this.labelInitialDirectory.AutoEllipsis = true;
            this.labelInitialDirectory.Font = null;
            this.labelInitialDirectory.Name = "labelInitialDirectory";

            this.buttonSelectFilePath.AccessibleDescription = null;
            this.buttonSelectFilePath.AccessibleName = null;
            this.buttonSelectFilePath.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            resources.ApplyResources(this.buttonSelectFilePath, "buttonSelectFilePath");
            this.buttonSelectFilePath.AutoEllipsis = true;
            this.buttonSelectFilePath.BackgroundImage = null;
            this.buttonSelectFilePath.Font = null;
            this.buttonSelectFilePath.Name = "buttonSelectFilePath";
            this.buttonSelectFilePath.UseVisualStyleBackColor = true;
            this.buttonSelectFilePath.Click += new System.EventHandler(this.buttonSelectFilePath_Click);
            // 
            // DefaultDirectoryBtn
            // 
            this.DefaultDirectoryBtn.AccessibleDescription = null;
            this.DefaultDirectoryBtn.AccessibleName = null;
            this.DefaultDirectoryBtn.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            resources.ApplyResources(this.DefaultDirectoryBtn, "DefaultDirectoryBtn");
            this.DefaultDirectoryBtn.AutoEllipsis = true;
            this.DefaultDirectoryBtn.BackgroundImage = null;
            this.DefaultDirectoryBtn.Font = null;
            this.DefaultDirectoryBtn.Name = "DefaultDirectoryBtn";
            this.DefaultDirectoryBtn.UseVisualStyleBackColor = true;
            this.DefaultDirectoryBtn.Click += new System.EventHandler(this.buttonInitialDirectory_Click);
            // 
            // buttonSet
            // 
            this.buttonSet.AccessibleDescription = null;
            this.buttonSet.AccessibleName = null;
            this.buttonSet.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            resources.ApplyResources(this.buttonSet, "buttonSet");
            this.buttonSet.AutoEllipsis = true;
            this.buttonSet.BackgroundImage = null;
            this.buttonSet.Font = null;
            this.buttonSet.Name = "buttonSet";
            this.buttonSet.UseVisualStyleBackColor = true;
            this.buttonSet.Click += new System.EventHandler(this.buttonSet_Click);
            // 
            // buttonCancel
            // 
            this.buttonCancel.AccessibleDescription = null;
            this.buttonCancel.AccessibleName = null;
            this.buttonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.AutoEllipsis = true;
            this.buttonCancel.BackgroundImage = null;
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Font = null;
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // LaunchedItemSettings
            // 
            this.AcceptButton = this.buttonSet;
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.CancelButton = this.buttonCancel;
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.buttonSet);
            this.Controls.Add(this.DefaultDirectoryBtn);
            this.Controls.Add(this.buttonSelectFilePath);
            this.Controls.Add(this.labelInitialDirectory);
            this.Controls.Add(this.labelArgument);
            this.Controls.Add(this.labelFilePath);
            this.Controls.Add(this.textBoxInitialDirectory);
            this.Controls.Add(this.textBoxArgument);
            this.Controls.Add(this.textBoxFilePath);
            this.Controls.Add(this.labelDisplayName);
            this.Controls.Add(this.textBoxDisplayName);
            this.Font = null;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = null;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "LaunchedItemSettings";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.LaunchedItemSettings_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="LaunchedItemSettings"/> class.
        /// new class作成時のみ使用可能的
        /// </summary>
        internal LaunchedItemSettings(CommonResources commonResources,
            ref LauncherConfigrationListItem confugurationData) : base(commonResources)
        {
            //
            // Windows フォーム デザイナ サポートに必要です。
            //
            InitializeComponent();
            // The item is only stored here and is not read until Load, so both the Load handler
            // and the button handlers depend on this assignment having run.
            this.mConfigurationData = confugurationData;
        }

        /// <summary>
        /// Handles the Load event of the LaunchedItemSettings control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void LaunchedItemSettings_Load(object sender, EventArgs e)
        {
            try
            {
                // Each box is loaded straight from the item with no checks or defaults.
                this.textBoxDisplayName.Text = this.mConfigurationData.DisplayName;
                this.textBoxFilePath.Text = this.mConfigurationData.FilePath;
                this.textBoxArgument.Text = this.mConfigurationData.Argument;
                this.textBoxInitialDirectory.Text = this.mConfigurationData.InitialDirectory;
            }
            catch (Exception ex)
            {
                // A failed load only reports the error, and the dialog stays open with whatever
                // boxes were already filled.
                Tracing.TraceEventError(0, ex.Message);
                string caption = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Handles the Click event of the buttonSet control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void buttonSet_Click(object sender, EventArgs e)
        {
            try
            {
                // Trim is applied to the display name, so a name of only spaces counts as empty
                // and the dialog stays open. The stored name is the untrimmed text.
                if (this.textBoxDisplayName.Text.Trim().Length <= 0)
                {
                    //「表示名の入力が無い」メッセージを表示
                    string caption = this.CommonResources.ApplicationName;
                    MessageBox.Show(Properties.Messages.DisplayNameIsNotInput,
                        caption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }

                // The file path is not trimmed, so "   " passes this check and then fails the
                // File.Exists test below.
                if (this.textBoxFilePath.Text.Length <= 0)
                {
                    //「ファイルパスの入力が無い」メッセージを表示
                    string caption = this.CommonResources.ApplicationName;
                    MessageBox.Show(Properties.Messages.FilePathIsNotInput,
                        caption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }

                // A missing file is only a warning. For example, with C:\tools\run.exe absent,
                // answering No saves the path anyway.
                if (!System.IO.File.Exists(this.textBoxFilePath.Text))
                {
                    //「存在しないファイルパスである」メッセージを表示
                    string caption = this.CommonResources.ApplicationName;
                    DialogResult result = MessageBox.Show(Properties.Messages.InvalidFilepath,
                        caption, MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
                    // Yes returns so the dialog stays open for correction. Because buttonSet has
                    // no DialogResult of its own, returning without setting one keeps the form
                    // shown.
                    if (result == DialogResult.Yes)
                    {
                        return;
                    }
                }

                // An empty start folder is allowed and skips this check. Only a non-empty folder
                // that does not exist raises the Yes/No prompt.
                if ((this.textBoxInitialDirectory.Text.Length > 0) &&
                    !System.IO.Directory.Exists(this.textBoxInitialDirectory.Text))
                {
                    //「存在しない開始フォルダである」メッセージを表示
                    string caption = this.CommonResources.ApplicationName;
                    DialogResult result = MessageBox.Show(Properties.Messages.InvalidInitialDirectory,
                        caption, MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
                    if (result == DialogResult.Yes)
                    {
                        return;
                    }
                }

                // The item is changed only after every check has passed or been overridden, so an
                // early return leaves it untouched.
                this.mConfigurationData.DisplayName = this.textBoxDisplayName.Text;
                this.mConfigurationData.FilePath = this.textBoxFilePath.Text;
                this.mConfigurationData.Argument = this.textBoxArgument.Text;
                this.mConfigurationData.InitialDirectory = this.textBoxInitialDirectory.Text;

                // Setting DialogResult on a modal form closes it. The caller sees Yes here, not
                // OK.
                this.DialogResult = DialogResult.Yes;
            }
            catch (Exception ex)
            {
                // If the write-back throws partway through, some fields may already be updated
                // while DialogResult stays unset and the dialog stays open.
                Tracing.TraceEventError(0, ex.Message);
                string caption = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Handles the Click event of the buttonCancel control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void buttonCancel_Click(object sender, EventArgs e)
        {
            try
            {
                // Cancel blanks all four values on the held item instead of leaving them
                // unchanged. Pressing Esc also runs this handler, because the button is the form's
                // CancelButton.
                this.mConfigurationData.DisplayName = string.Empty;
                this.mConfigurationData.Argument = string.Empty;
                this.mConfigurationData.FilePath = string.Empty;
                this.mConfigurationData.InitialDirectory = string.Empty;

                // This matches the DialogResult that the designer already gave the button, so the
                // form closes with Cancel.
                this.DialogResult = DialogResult.Cancel;
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string caption = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Handles the Click event of the buttonSelectFilePath control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void buttonSelectFilePath_Click(object sender, EventArgs e)
        {
            try
            {
                // The current path text is used as the dialog's starting location.
                OpenFileDialog dialog = new OpenFileDialog();
                dialog.InitialDirectory = this.textBoxFilePath.Text;
                // The filter lists only .exe files, but any path can still be typed into the text
                // box.
                dialog.Filter = "実行ファイル(*.exe)|*.exe";

                // Only OK replaces the path. If the user cancels, the existing text is kept.
                if(dialog.ShowDialog() == DialogResult.OK)
                    this.textBoxFilePath.Text = dialog.FileName;
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string caption = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// 開始フォルダ選択
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void buttonInitialDirectory_Click(object sender, EventArgs e)
        {
            try
            {
                FolderBrowserDialog dialog = new FolderBrowserDialog();

                // The chosen folder replaces the start-folder text only on OK. Its existence is
                // checked later, when Set is clicked.
                if (dialog.ShowDialog() == DialogResult.OK)
                    this.textBoxInitialDirectory.Text = dialog.SelectedPath;
            }
            catch (Exception ex)
            {
                Tracing.TraceEventError(0, ex.Message);
                string caption = this.CommonResources.ApplicationName;
                MessageBox.Show(ex.Message, caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        #endregion method
    }
}
