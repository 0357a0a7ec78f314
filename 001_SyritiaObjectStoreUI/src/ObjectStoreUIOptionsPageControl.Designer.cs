namespace Syritia.ObjectStoreUI
{
    partial class ObjectStoreUIOptionsPageControl
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ObjectStoreUIOptionsPageControl));
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.textBoxSolution = new System.Windows.Forms.TextBox();
            this.buttonSol = new System.Windows.Forms.Button();
            this.textBoxCatalogs = new System.Windows.Forms.TextBox();
            this.buttonCat = new System.Windows.Forms.Button();
            this.folderBrowser = new System.Windows.Forms.FolderBrowserDialog();
            this.checkBoxOpenLastOpenedSolutionOrNewSolution = new System.Windows.Forms.RadioButton();
            this.groupBoxSolutionStartup = new System.Windows.Forms.GroupBox();
            this.checkBoxOpenLastOpenedSolutionOrEmpty = new System.Windows.Forms.RadioButton();
            this.checkBoxEmpty = new System.Windows.Forms.RadioButton();
            this.checkBoxNewSolution = new System.Windows.Forms.RadioButton();
            this.groupBoxSolutionStartup.SuspendLayout();
            this.SuspendLayout();
            // 
            // label2
            // 
            this.label2.AccessibleDescription = null;
            this.label2.AccessibleName = null;
            resources.ApplyResources(this.label2, "label2");
            this.label2.Font = null;
            this.label2.Name = "label2";
            // 
            // label3
            // 
            this.label3.AccessibleDescription = null;
            this.label3.AccessibleName = null;
            resources.ApplyResources(this.label3, "label3");
            this.label3.Font = null;
            this.label3.Name = "label3";
            // 
            // textBoxSolution
            // 
            this.textBoxSolution.AccessibleDescription = null;
            this.textBoxSolution.AccessibleName = null;
            resources.ApplyResources(this.textBoxSolution, "textBoxSolution");
            this.textBoxSolution.BackgroundImage = null;
            this.textBoxSolution.Font = null;
            this.textBoxSolution.Name = "textBoxSolution";
            // 
            // buttonSol
            // 
            this.buttonSol.AccessibleDescription = null;
            this.buttonSol.AccessibleName = null;
            resources.ApplyResources(this.buttonSol, "buttonSol");
            this.buttonSol.BackgroundImage = null;
            this.buttonSol.Font = null;
            this.buttonSol.Name = "buttonSol";
            this.buttonSol.UseVisualStyleBackColor = true;
            this.buttonSol.Click += new System.EventHandler(this.buttonSol_Click);
            // 
            // textBoxCatalogs
            // 
            this.textBoxCatalogs.AccessibleDescription = null;
            this.textBoxCatalogs.AccessibleName = null;
            resources.ApplyResources(this.textBoxCatalogs, "textBoxCatalogs");
            this.textBoxCatalogs.BackgroundImage = null;
            this.textBoxCatalogs.Font = null;
            this.textBoxCatalogs.Name = "textBoxCatalogs";
            // 
            // buttonCat
            // 
            this.buttonCat.AccessibleDescription = null;
            this.buttonCat.AccessibleName = null;
            resources.ApplyResources(this.buttonCat, "buttonCat");
            this.buttonCat.BackgroundImage = null;
            this.buttonCat.Font = null;
            this.buttonCat.Name = "buttonCat";
            this.buttonCat.UseVisualStyleBackColor = true;
            this.buttonCat.Click += new System.EventHandler(this.buttonCat_Click);
            // 
            // folderBrowser
            // 
            resources.ApplyResources(this.folderBrowser, "folderBrowser");
            // 
            // checkBoxOpenLastOpenedSolutionOrNewSolution
            // 
            this.checkBoxOpenLastOpenedSolutionOrNewSolution.AccessibleDescription = null;
            this.checkBoxOpenLastOpenedSolutionOrNewSolution.AccessibleName = null;
            resources.ApplyResources(this.checkBoxOpenLastOpenedSolutionOrNewSolution, "checkBoxOpenLastOpenedSolutionOrNewSolution");
            this.checkBoxOpenLastOpenedSolutionOrNewSolution.BackgroundImage = null;
            this.checkBoxOpenLastOpenedSolutionOrNewSolution.Font = null;
            this.checkBoxOpenLastOpenedSolutionOrNewSolution.Name = "checkBoxOpenLastOpenedSolutionOrNewSolution";
            this.checkBoxOpenLastOpenedSolutionOrNewSolution.UseVisualStyleBackColor = true;
            // 
            // groupBoxSolutionStartup
            // 
            this.groupBoxSolutionStartup.AccessibleDescription = null;
            this.groupBoxSolutionStartup.AccessibleName = null;
            resources.ApplyResources(this.groupBoxSolutionStartup, "groupBoxSolutionStartup");
            this.groupBoxSolutionStartup.BackgroundImage = null;
            this.groupBoxSolutionStartup.Controls.Add(this.checkBoxOpenLastOpenedSolutionOrEmpty);
            this.groupBoxSolutionStartup.Controls.Add(this.checkBoxEmpty);
            this.groupBoxSolutionStartup.Controls.Add(this.checkBoxNewSolution);
            this.groupBoxSolutionStartup.Controls.Add(this.checkBoxOpenLastOpenedSolutionOrNewSolution);
            this.groupBoxSolutionStartup.Font = null;
            this.groupBoxSolutionStartup.Name = "groupBoxSolutionStartup";
            this.groupBoxSolutionStartup.TabStop = false;
            // 
            // checkBoxOpenLastOpenedSolutionOrEmpty
            // 
            this.checkBoxOpenLastOpenedSolutionOrEmpty.AccessibleDescription = null;
            this.checkBoxOpenLastOpenedSolutionOrEmpty.AccessibleName = null;
            resources.ApplyResources(this.checkBoxOpenLastOpenedSolutionOrEmpty, "checkBoxOpenLastOpenedSolutionOrEmpty");
            this.checkBoxOpenLastOpenedSolutionOrEmpty.BackgroundImage = null;
            this.checkBoxOpenLastOpenedSolutionOrEmpty.Font = null;
            this.checkBoxOpenLastOpenedSolutionOrEmpty.Name = "checkBoxOpenLastOpenedSolutionOrEmpty";
            this.checkBoxOpenLastOpenedSolutionOrEmpty.UseVisualStyleBackColor = true;
            // 
            // checkBoxEmpty
            // 
            this.checkBoxEmpty.AccessibleDescription = null;
            this.checkBoxEmpty.AccessibleName = null;
            resources.ApplyResources(this.checkBoxEmpty, "checkBoxEmpty");
            this.checkBoxEmpty.BackgroundImage = null;
            this.checkBoxEmpty.Font = null;
            this.checkBoxEmpty.Name = "checkBoxEmpty";
            this.checkBoxEmpty.UseVisualStyleBackColor = true;
            // 
            // checkBoxNewSolution
            // 
            this.checkBoxNewSolution.AccessibleDescription = null;
            this.checkBoxNewSolution.AccessibleName = null;
            resources.ApplyResources(this.checkBoxNewSolution, "checkBoxNewSolution");
            this.checkBoxNewSolution.BackgroundImage = null;
            this.checkBoxNewSolution.Font = null;
            this.checkBoxNewSolution.Name = "checkBoxNewSolution";
            this.checkBoxNewSolution.UseVisualStyleBackColor = true;
            // 
            // ObjectStoreUIOptionsPageControl
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.Controls.Add(this.groupBoxSolutionStartup);
            this.Controls.Add(this.buttonCat);
            this.Controls.Add(this.textBoxCatalogs);
            this.Controls.Add(this.buttonSol);
            this.Controls.Add(this.textBoxSolution);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Font = null;
            this.Name = "ObjectStoreUIOptionsPageControl";
            this.groupBoxSolutionStartup.ResumeLayout(false);
            this.groupBoxSolutionStartup.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox textBoxSolution;
        private System.Windows.Forms.Button buttonSol;
        private System.Windows.Forms.TextBox textBoxCatalogs;
        private System.Windows.Forms.Button buttonCat;
        private System.Windows.Forms.FolderBrowserDialog folderBrowser;
        private System.Windows.Forms.RadioButton checkBoxOpenLastOpenedSolutionOrNewSolution;
        private System.Windows.Forms.GroupBox groupBoxSolutionStartup;
        private System.Windows.Forms.RadioButton checkBoxEmpty;
        private System.Windows.Forms.RadioButton checkBoxNewSolution;
        private System.Windows.Forms.RadioButton checkBoxOpenLastOpenedSolutionOrEmpty;
    }
}
