namespace Draviria.IntegrationUI
{
    /// <summary> モニタグラフ設定画面 </summary>
    partial class MonitorGraphSet 
    {
        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        /// <summary> 終了ボタン(Close button) </summary>
        private System.Windows.Forms.Button CloseBtn;
        /// <summary> 設定ボタン(Set button) </summary>
        private System.Windows.Forms.Button SetBtn;
        /// <summary> モニター条件(Monitor condition group) </summary>
        private System.Windows.Forms.GroupBox MonitorGrp;
        /// <summary> 表示対象(Target selection combo box) </summary>
        private System.Windows.Forms.ComboBox TargetSelectCmb;
        /// <summary> 表示対象ラベル(Target selection label) </summary>
        private System.Windows.Forms.Label TargetSelectItemLbl;
        /// <summary> 表示対象名ラベル(Target name item label) </summary>
        private System.Windows.Forms.Label TargetNameItemLbl;
        /// <summary> 最小表示値(Minimum display value text box) </summary>
        private System.Windows.Forms.TextBox MinimumValueTxt;
        /// <summary> 最小表示値の単位ラベル(Minimum display value unit label) </summary>
        private System.Windows.Forms.Label MinimumValueUnitLbl;
        /// <summary> 最小表示値ラベル(Minimum display value label) </summary>
        private System.Windows.Forms.Label MinimumValueItemLbl;
        /// <summary> 表示対象名ラベル(Target name label) </summary>
        private System.Windows.Forms.Label TargetNameLbl;
        /// <summary> 値補正値(Value offset text box) </summary>
        private System.Windows.Forms.TextBox ValueOffsetTxt;
        /// <summary> 値補正値の単位ラベル(Value offset unit label) </summary>
        private System.Windows.Forms.Label ValueOffsetUnitLbl;
        /// <summary> 値補正値ラベル(Value offset label) </summary>
        private System.Windows.Forms.Label ValueOffsetItemLbl;
        /// <summary> 最大表示値(Maximum display value text box) </summary>
        private System.Windows.Forms.TextBox MaximumValueTxt;
        /// <summary> 最大表示値の単位ラベル(Maximum display value unit label) </summary>
        private System.Windows.Forms.Label MaximumValueUnitLbl;
        /// <summary> 最大表示値ラベル(Maximum display value label) </summary>
        private System.Windows.Forms.Label MaximumValueItemLbl;
        /// <summary> 共通条件(Common condition group) </summary>
        private System.Windows.Forms.GroupBox CommonGrp;
        /// <summary> 時間軸表示領域(Time display area text box) </summary>
        private System.Windows.Forms.TextBox TimeDispAreaTxt;
        /// <summary> 時間軸表示領域の単位ラベル(Time display area unit label) </summary>
        private System.Windows.Forms.Label TimeDispAreaUnitLbl;
        /// <summary> 時間軸表示領域ラベル(Time display area label) </summary>
        private System.Windows.Forms.Label TimeDispAreaItemLbl;
        /// <summary> 目盛分割数(Value scale number text box) </summary>
        private System.Windows.Forms.TextBox ValueScaleNumTxt;
        /// <summary> 目盛分割数ラベル(Value scale number label) </summary>
        private System.Windows.Forms.Label ValueScaleNumItemLbl;
        /// <summary> 色選択ボタン(Color selection button) </summary>
        private System.Windows.Forms.Button ColorChangeBtn;
        /// <summary> 対象色(Target color label) </summary>
        private System.Windows.Forms.Label ColorImg;
        /// <summary> カーソル条件(Cursor condition group) </summary>
        private System.Windows.Forms.GroupBox CursorGrp;
        /// <summary> カーソル表示チェックボックス(Cursor display check box) </summary>
        private System.Windows.Forms.CheckBox checkBox2;
        /// <summary> カーソル表示チェックボックス(Cursor display check box) </summary>
        private System.Windows.Forms.CheckBox checkBox1;
        /// <summary> X軸カーソルA条件(X axis cursor A condition group) </summary>
        private System.Windows.Forms.GroupBox XaxisGrp;
        /// <summary> カーソル表示チェックボックス(Cursor display check box) </summary>
        private System.Windows.Forms.CheckBox checkBoxCursorX2;
        /// <summary> カーソル表示チェックボックス(Cursor display check box) </summary>
        private System.Windows.Forms.CheckBox checkBoxCursorX1;
        /// <summary> Y軸カーソル条件(Y axis cursor condition group) </summary>
        private System.Windows.Forms.GroupBox YaxisGrp;
        /// <summary> カーソル色(Cursor color) </summary>
        private System.Windows.Forms.Label ColorImgY1;
        /// <summary> 色選択ボタン(Color selection button) </summary>
        private System.Windows.Forms.Button ColorChangeBtnY1;
        /// <summary> カーソル表示チェックボックス(Cursor display check box) </summary>
        private System.Windows.Forms.CheckBox checkBoxCursorY2;
        /// <summary> カーソル表示チェックボックス(Cursor display check box) </summary>
        private System.Windows.Forms.CheckBox checkBoxCursorY1;
        /// <summary> カーソル色(Cursor color) </summary>
        private System.Windows.Forms.Label ColorImgX1;
        /// <summary> 色選択ボタン(Color selection button) </summary>
        private System.Windows.Forms.Button ColorChangeBtnX1;
        /// <summary> データ選択(Data selection combo box) </summary>
        private System.Windows.Forms.ComboBox TargetSelectCmbY;
        /// <summary> カーソル色(Cursor color) </summary>
        private System.Windows.Forms.Label ColorImgY2;
        /// <summary> データ選択ラベル(Data selection label) </summary>
        private System.Windows.Forms.Label TargetSelectItemLblY;
        /// <summary> 色選択ボタン(Color selection button) </summary>
        private System.Windows.Forms.Button ColorChangeBtnY2;
        /// <summary> カーソル色(Cursor color) </summary>
        private System.Windows.Forms.Label ColorImgX2;
        /// <summary> 色選択ボタン(Color selection button) </summary>
        private System.Windows.Forms.Button ColorChangeBtnX2;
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

        #region Windows Form Designer generated code

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            System.Windows.Forms.Label ColorItemLbl;
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MonitorGraphSet));
            System.Windows.Forms.Label ColorItemLblX1;
            System.Windows.Forms.Label ColorItemLblX3;
            System.Windows.Forms.Label ColorItemLblX2;
            System.Windows.Forms.Label ColorItemLblX4;
            this.CloseBtn = new System.Windows.Forms.Button();
            this.SetBtn = new System.Windows.Forms.Button();
            this.MonitorGrp = new System.Windows.Forms.GroupBox();
            this.ColorImg = new System.Windows.Forms.Label();
            this.ColorChangeBtn = new System.Windows.Forms.Button();
            this.ValueOffsetTxt = new System.Windows.Forms.TextBox();
            this.ValueOffsetUnitLbl = new System.Windows.Forms.Label();
            this.ValueOffsetItemLbl = new System.Windows.Forms.Label();
            this.MaximumValueTxt = new System.Windows.Forms.TextBox();
            this.MaximumValueUnitLbl = new System.Windows.Forms.Label();
            this.MaximumValueItemLbl = new System.Windows.Forms.Label();
            this.MinimumValueTxt = new System.Windows.Forms.TextBox();
            this.MinimumValueUnitLbl = new System.Windows.Forms.Label();
            this.MinimumValueItemLbl = new System.Windows.Forms.Label();
            this.TargetNameLbl = new System.Windows.Forms.Label();
            this.TargetNameItemLbl = new System.Windows.Forms.Label();
            this.TargetSelectCmb = new System.Windows.Forms.ComboBox();
            this.TargetSelectItemLbl = new System.Windows.Forms.Label();
            this.CommonGrp = new System.Windows.Forms.GroupBox();
            this.TimeDispAreaTxt = new System.Windows.Forms.TextBox();
            this.TimeDispAreaUnitLbl = new System.Windows.Forms.Label();
            this.TimeDispAreaItemLbl = new System.Windows.Forms.Label();
            this.ValueScaleNumTxt = new System.Windows.Forms.TextBox();
            this.ValueScaleNumItemLbl = new System.Windows.Forms.Label();
            this.CursorGrp = new System.Windows.Forms.GroupBox();
            this.YaxisGrp = new System.Windows.Forms.GroupBox();
            this.TargetSelectCmbY = new System.Windows.Forms.ComboBox();
            this.ColorImgY2 = new System.Windows.Forms.Label();
            this.TargetSelectItemLblY = new System.Windows.Forms.Label();
            this.ColorChangeBtnY2 = new System.Windows.Forms.Button();
            this.ColorImgY1 = new System.Windows.Forms.Label();
            this.ColorChangeBtnY1 = new System.Windows.Forms.Button();
            this.checkBoxCursorY2 = new System.Windows.Forms.CheckBox();
            this.checkBoxCursorY1 = new System.Windows.Forms.CheckBox();
            this.XaxisGrp = new System.Windows.Forms.GroupBox();
            this.ColorImgX2 = new System.Windows.Forms.Label();
            this.ColorChangeBtnX2 = new System.Windows.Forms.Button();
            this.ColorImgX1 = new System.Windows.Forms.Label();
            this.ColorChangeBtnX1 = new System.Windows.Forms.Button();
            this.checkBoxCursorX2 = new System.Windows.Forms.CheckBox();
            this.checkBoxCursorX1 = new System.Windows.Forms.CheckBox();
            this.checkBox2 = new System.Windows.Forms.CheckBox();
            this.checkBox1 = new System.Windows.Forms.CheckBox();
            ColorItemLbl = new System.Windows.Forms.Label();
            ColorItemLblX1 = new System.Windows.Forms.Label();
            ColorItemLblX3 = new System.Windows.Forms.Label();
            ColorItemLblX2 = new System.Windows.Forms.Label();
            ColorItemLblX4 = new System.Windows.Forms.Label();
            this.MonitorGrp.SuspendLayout();
            this.CommonGrp.SuspendLayout();
            this.CursorGrp.SuspendLayout();
            this.YaxisGrp.SuspendLayout();
            this.XaxisGrp.SuspendLayout();
            this.SuspendLayout();
            // 
            // ColorItemLbl
            // 
            resources.ApplyResources(ColorItemLbl, "ColorItemLbl");
            ColorItemLbl.AutoEllipsis = true;
            ColorItemLbl.Name = "ColorItemLbl";
            // 
            // ColorItemLblX1
            // 
            resources.ApplyResources(ColorItemLblX1, "ColorItemLblX1");
            ColorItemLblX1.AutoEllipsis = true;
            ColorItemLblX1.Name = "ColorItemLblX1";
            // 
            // ColorItemLblX3
            // 
            resources.ApplyResources(ColorItemLblX3, "ColorItemLblX3");
            ColorItemLblX3.AutoEllipsis = true;
            ColorItemLblX3.Name = "ColorItemLblX3";
            // 
            // ColorItemLblX2
            // 
            resources.ApplyResources(ColorItemLblX2, "ColorItemLblX2");
            ColorItemLblX2.AutoEllipsis = true;
            ColorItemLblX2.Name = "ColorItemLblX2";
            // 
            // ColorItemLblX4
            // 
            resources.ApplyResources(ColorItemLblX4, "ColorItemLblX4");
            ColorItemLblX4.AutoEllipsis = true;
            ColorItemLblX4.Name = "ColorItemLblX4";
            // 
            // CloseBtn
            // 
            resources.ApplyResources(this.CloseBtn, "CloseBtn");
            this.CloseBtn.AutoEllipsis = true;
            this.CloseBtn.Name = "CloseBtn";
            this.CloseBtn.UseVisualStyleBackColor = true;
            this.CloseBtn.Click += new System.EventHandler(this.CloseBtn_Click);
            // 
            // SetBtn
            // 
            resources.ApplyResources(this.SetBtn, "SetBtn");
            this.SetBtn.AutoEllipsis = true;
            this.SetBtn.Name = "SetBtn";
            this.SetBtn.UseVisualStyleBackColor = true;
            this.SetBtn.Click += new System.EventHandler(this.SetBtn_Click);
            // 
            // MonitorGrp
            // 
            resources.ApplyResources(this.MonitorGrp, "MonitorGrp");
            this.MonitorGrp.Controls.Add(this.ColorImg);
            this.MonitorGrp.Controls.Add(this.ColorChangeBtn);
            this.MonitorGrp.Controls.Add(this.ValueOffsetTxt);
            this.MonitorGrp.Controls.Add(this.ValueOffsetUnitLbl);
            this.MonitorGrp.Controls.Add(this.ValueOffsetItemLbl);
            this.MonitorGrp.Controls.Add(this.MaximumValueTxt);
            this.MonitorGrp.Controls.Add(this.MaximumValueUnitLbl);
            this.MonitorGrp.Controls.Add(this.MaximumValueItemLbl);
            this.MonitorGrp.Controls.Add(this.MinimumValueTxt);
            this.MonitorGrp.Controls.Add(this.MinimumValueUnitLbl);
            this.MonitorGrp.Controls.Add(this.MinimumValueItemLbl);
            this.MonitorGrp.Controls.Add(this.TargetNameLbl);
            this.MonitorGrp.Controls.Add(ColorItemLbl);
            this.MonitorGrp.Controls.Add(this.TargetNameItemLbl);
            this.MonitorGrp.Controls.Add(this.TargetSelectCmb);
            this.MonitorGrp.Controls.Add(this.TargetSelectItemLbl);
            this.MonitorGrp.Name = "MonitorGrp";
            this.MonitorGrp.TabStop = false;
            // 
            // ColorImg
            // 
            resources.ApplyResources(this.ColorImg, "ColorImg");
            this.ColorImg.BackColor = System.Drawing.Color.Red;
            this.ColorImg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ColorImg.Name = "ColorImg";
            // 
            // ColorChangeBtn
            // 
            resources.ApplyResources(this.ColorChangeBtn, "ColorChangeBtn");
            this.ColorChangeBtn.AutoEllipsis = true;
            this.ColorChangeBtn.Name = "ColorChangeBtn";
            this.ColorChangeBtn.UseVisualStyleBackColor = true;
            this.ColorChangeBtn.Click += new System.EventHandler(this.ColorChangeBtn_Click);
            // 
            // ValueOffsetTxt
            // 
            resources.ApplyResources(this.ValueOffsetTxt, "ValueOffsetTxt");
            this.ValueOffsetTxt.Name = "ValueOffsetTxt";
            this.ValueOffsetTxt.TextChanged += new System.EventHandler(this.ValueOffsetTxt_TextChanged);
            // 
            // ValueOffsetUnitLbl
            // 
            resources.ApplyResources(this.ValueOffsetUnitLbl, "ValueOffsetUnitLbl");
            this.ValueOffsetUnitLbl.AutoEllipsis = true;
            this.ValueOffsetUnitLbl.Name = "ValueOffsetUnitLbl";
            // 
            // ValueOffsetItemLbl
            // 
            resources.ApplyResources(this.ValueOffsetItemLbl, "ValueOffsetItemLbl");
            this.ValueOffsetItemLbl.AutoEllipsis = true;
            this.ValueOffsetItemLbl.Name = "ValueOffsetItemLbl";
            // 
            // MaximumValueTxt
            // 
            resources.ApplyResources(this.MaximumValueTxt, "MaximumValueTxt");
            this.MaximumValueTxt.Name = "MaximumValueTxt";
            this.MaximumValueTxt.TextChanged += new System.EventHandler(this.MaximumValueTxt_TextChanged);
            // 
            // MaximumValueUnitLbl
            // 
            resources.ApplyResources(this.MaximumValueUnitLbl, "MaximumValueUnitLbl");
            this.MaximumValueUnitLbl.AutoEllipsis = true;
            this.MaximumValueUnitLbl.Name = "MaximumValueUnitLbl";
            // 
            // MaximumValueItemLbl
            // 
            resources.ApplyResources(this.MaximumValueItemLbl, "MaximumValueItemLbl");
            this.MaximumValueItemLbl.AutoEllipsis = true;
            this.MaximumValueItemLbl.Name = "MaximumValueItemLbl";
            // 
            // MinimumValueTxt
            // 
            resources.ApplyResources(this.MinimumValueTxt, "MinimumValueTxt");
            this.MinimumValueTxt.Name = "MinimumValueTxt";
            this.MinimumValueTxt.TextChanged += new System.EventHandler(this.MinimumValueTxt_TextChanged);
            // 
            // MinimumValueUnitLbl
            // 
            resources.ApplyResources(this.MinimumValueUnitLbl, "MinimumValueUnitLbl");
            this.MinimumValueUnitLbl.AutoEllipsis = true;
            this.MinimumValueUnitLbl.Name = "MinimumValueUnitLbl";
            // 
            // MinimumValueItemLbl
            // 
            resources.ApplyResources(this.MinimumValueItemLbl, "MinimumValueItemLbl");
            this.MinimumValueItemLbl.AutoEllipsis = true;
            this.MinimumValueItemLbl.Name = "MinimumValueItemLbl";
            // 
            // TargetNameLbl
            // 
            resources.ApplyResources(this.TargetNameLbl, "TargetNameLbl");
            this.TargetNameLbl.Name = "TargetNameLbl";
            // 
            // TargetNameItemLbl
            // 
            resources.ApplyResources(this.TargetNameItemLbl, "TargetNameItemLbl");
            this.TargetNameItemLbl.AutoEllipsis = true;
            this.TargetNameItemLbl.Name = "TargetNameItemLbl";
            // 
            // TargetSelectCmb
            // 
            resources.ApplyResources(this.TargetSelectCmb, "TargetSelectCmb");
            this.TargetSelectCmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.TargetSelectCmb.FormattingEnabled = true;
            this.TargetSelectCmb.Name = "TargetSelectCmb";
            this.TargetSelectCmb.SelectedIndexChanged += new System.EventHandler(this.TargetSelectCmb_SelectedIndexChanged);
            // 
            // TargetSelectItemLbl
            // 
            resources.ApplyResources(this.TargetSelectItemLbl, "TargetSelectItemLbl");
            this.TargetSelectItemLbl.AutoEllipsis = true;
            this.TargetSelectItemLbl.Name = "TargetSelectItemLbl";
            // 
            // CommonGrp
            // 
            resources.ApplyResources(this.CommonGrp, "CommonGrp");
            this.CommonGrp.Controls.Add(this.TimeDispAreaTxt);
            this.CommonGrp.Controls.Add(this.TimeDispAreaUnitLbl);
            this.CommonGrp.Controls.Add(this.TimeDispAreaItemLbl);
            this.CommonGrp.Controls.Add(this.ValueScaleNumTxt);
            this.CommonGrp.Controls.Add(this.ValueScaleNumItemLbl);
            this.CommonGrp.Name = "CommonGrp";
            this.CommonGrp.TabStop = false;
            // 
            // TimeDispAreaTxt
            // 
            resources.ApplyResources(this.TimeDispAreaTxt, "TimeDispAreaTxt");
            this.TimeDispAreaTxt.Name = "TimeDispAreaTxt";
            this.TimeDispAreaTxt.TextChanged += new System.EventHandler(this.TimeDispAreaTxt_TextChanged);
            // 
            // TimeDispAreaUnitLbl
            // 
            resources.ApplyResources(this.TimeDispAreaUnitLbl, "TimeDispAreaUnitLbl");
            this.TimeDispAreaUnitLbl.AutoEllipsis = true;
            this.TimeDispAreaUnitLbl.Name = "TimeDispAreaUnitLbl";
            // 
            // TimeDispAreaItemLbl
            // 
            resources.ApplyResources(this.TimeDispAreaItemLbl, "TimeDispAreaItemLbl");
            this.TimeDispAreaItemLbl.AutoEllipsis = true;
            this.TimeDispAreaItemLbl.Name = "TimeDispAreaItemLbl";
            // 
            // ValueScaleNumTxt
            // 
            resources.ApplyResources(this.ValueScaleNumTxt, "ValueScaleNumTxt");
            this.ValueScaleNumTxt.Name = "ValueScaleNumTxt";
            this.ValueScaleNumTxt.TextChanged += new System.EventHandler(this.ValueScaleNumTxt_TextChanged);
            // 
            // ValueScaleNumItemLbl
            // 
            resources.ApplyResources(this.ValueScaleNumItemLbl, "ValueScaleNumItemLbl");
            this.ValueScaleNumItemLbl.AutoEllipsis = true;
            this.ValueScaleNumItemLbl.Name = "ValueScaleNumItemLbl";
            // 
            // CursorGrp
            // 
            resources.ApplyResources(this.CursorGrp, "CursorGrp");
            this.CursorGrp.Controls.Add(this.YaxisGrp);
            this.CursorGrp.Controls.Add(this.XaxisGrp);
            this.CursorGrp.Controls.Add(this.checkBox2);
            this.CursorGrp.Controls.Add(this.checkBox1);
            this.CursorGrp.Name = "CursorGrp";
            this.CursorGrp.TabStop = false;
            // 
            // YaxisGrp
            // 
            resources.ApplyResources(this.YaxisGrp, "YaxisGrp");
            this.YaxisGrp.Controls.Add(this.TargetSelectCmbY);
            this.YaxisGrp.Controls.Add(this.ColorImgY2);
            this.YaxisGrp.Controls.Add(this.TargetSelectItemLblY);
            this.YaxisGrp.Controls.Add(this.ColorChangeBtnY2);
            this.YaxisGrp.Controls.Add(ColorItemLblX4);
            this.YaxisGrp.Controls.Add(this.ColorImgY1);
            this.YaxisGrp.Controls.Add(this.ColorChangeBtnY1);
            this.YaxisGrp.Controls.Add(ColorItemLblX3);
            this.YaxisGrp.Controls.Add(this.checkBoxCursorY2);
            this.YaxisGrp.Controls.Add(this.checkBoxCursorY1);
            this.YaxisGrp.Name = "YaxisGrp";
            this.YaxisGrp.TabStop = false;
            // 
            // TargetSelectCmbY
            // 
            resources.ApplyResources(this.TargetSelectCmbY, "TargetSelectCmbY");
            this.TargetSelectCmbY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.TargetSelectCmbY.FormattingEnabled = true;
            this.TargetSelectCmbY.Name = "TargetSelectCmbY";
            // 
            // ColorImgY2
            // 
            resources.ApplyResources(this.ColorImgY2, "ColorImgY2");
            this.ColorImgY2.BackColor = System.Drawing.Color.Black;
            this.ColorImgY2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ColorImgY2.Name = "ColorImgY2";
            // 
            // TargetSelectItemLblY
            // 
            resources.ApplyResources(this.TargetSelectItemLblY, "TargetSelectItemLblY");
            this.TargetSelectItemLblY.AutoEllipsis = true;
            this.TargetSelectItemLblY.Name = "TargetSelectItemLblY";
            // 
            // ColorChangeBtnY2
            // 
            resources.ApplyResources(this.ColorChangeBtnY2, "ColorChangeBtnY2");
            this.ColorChangeBtnY2.AutoEllipsis = true;
            this.ColorChangeBtnY2.Name = "ColorChangeBtnY2";
            this.ColorChangeBtnY2.UseVisualStyleBackColor = true;
            this.ColorChangeBtnY2.Click += new System.EventHandler(this.ColorChangeBtnY2_Click);
            // 
            // ColorImgY1
            // 
            resources.ApplyResources(this.ColorImgY1, "ColorImgY1");
            this.ColorImgY1.BackColor = System.Drawing.Color.Green;
            this.ColorImgY1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ColorImgY1.Name = "ColorImgY1";
            // 
            // ColorChangeBtnY1
            // 
            resources.ApplyResources(this.ColorChangeBtnY1, "ColorChangeBtnY1");
            this.ColorChangeBtnY1.AutoEllipsis = true;
            this.ColorChangeBtnY1.Name = "ColorChangeBtnY1";
            this.ColorChangeBtnY1.UseVisualStyleBackColor = true;
            this.ColorChangeBtnY1.Click += new System.EventHandler(this.ColorChangeBtnY1_Click);
            // 
            // checkBoxCursorY2
            // 
            resources.ApplyResources(this.checkBoxCursorY2, "checkBoxCursorY2");
            this.checkBoxCursorY2.Name = "checkBoxCursorY2";
            this.checkBoxCursorY2.UseVisualStyleBackColor = true;
            // 
            // checkBoxCursorY1
            // 
            resources.ApplyResources(this.checkBoxCursorY1, "checkBoxCursorY1");
            this.checkBoxCursorY1.Name = "checkBoxCursorY1";
            this.checkBoxCursorY1.UseVisualStyleBackColor = true;
            // 
            // XaxisGrp
            // 
            resources.ApplyResources(this.XaxisGrp, "XaxisGrp");
            this.XaxisGrp.Controls.Add(this.ColorImgX2);
            this.XaxisGrp.Controls.Add(this.ColorChangeBtnX2);
            this.XaxisGrp.Controls.Add(ColorItemLblX2);
            this.XaxisGrp.Controls.Add(this.ColorImgX1);
            this.XaxisGrp.Controls.Add(this.ColorChangeBtnX1);
            this.XaxisGrp.Controls.Add(ColorItemLblX1);
            this.XaxisGrp.Controls.Add(this.checkBoxCursorX2);
            this.XaxisGrp.Controls.Add(this.checkBoxCursorX1);
            this.XaxisGrp.Name = "XaxisGrp";
            this.XaxisGrp.TabStop = false;
            // 
            // ColorImgX2
            // 
            resources.ApplyResources(this.ColorImgX2, "ColorImgX2");
            this.ColorImgX2.BackColor = System.Drawing.Color.Blue;
            this.ColorImgX2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ColorImgX2.Name = "ColorImgX2";
            // 
            // ColorChangeBtnX2
            // 
            resources.ApplyResources(this.ColorChangeBtnX2, "ColorChangeBtnX2");
            this.ColorChangeBtnX2.AutoEllipsis = true;
            this.ColorChangeBtnX2.Name = "ColorChangeBtnX2";
            this.ColorChangeBtnX2.UseVisualStyleBackColor = true;
            this.ColorChangeBtnX2.Click += new System.EventHandler(this.ColorChangeBtnX2_Click);
            // 
            // ColorImgX1
            // 
            resources.ApplyResources(this.ColorImgX1, "ColorImgX1");
            this.ColorImgX1.BackColor = System.Drawing.Color.Red;
            this.ColorImgX1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ColorImgX1.Name = "ColorImgX1";
            // 
            // ColorChangeBtnX1
            // 
            resources.ApplyResources(this.ColorChangeBtnX1, "ColorChangeBtnX1");
            this.ColorChangeBtnX1.AutoEllipsis = true;
            this.ColorChangeBtnX1.Name = "ColorChangeBtnX1";
            this.ColorChangeBtnX1.UseVisualStyleBackColor = true;
            this.ColorChangeBtnX1.Click += new System.EventHandler(this.ColorChangeBtnX1_Click);
            // 
            // checkBoxCursorX2
            // 
            resources.ApplyResources(this.checkBoxCursorX2, "checkBoxCursorX2");
            this.checkBoxCursorX2.Name = "checkBoxCursorX2";
            this.checkBoxCursorX2.UseVisualStyleBackColor = true;
            // 
            // checkBoxCursorX1
            // 
            resources.ApplyResources(this.checkBoxCursorX1, "checkBoxCursorX1");
            this.checkBoxCursorX1.Name = "checkBoxCursorX1";
            this.checkBoxCursorX1.UseVisualStyleBackColor = true;
            // 
            // checkBox2
            // 
            resources.ApplyResources(this.checkBox2, "checkBox2");
            this.checkBox2.Name = "checkBox2";
            this.checkBox2.UseVisualStyleBackColor = true;
            // 
            // checkBox1
            // 
            resources.ApplyResources(this.checkBox1, "checkBox1");
            this.checkBox1.Name = "checkBox1";
            this.checkBox1.UseVisualStyleBackColor = true;
            // 
            // MonitorGraphSet
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.CursorGrp);
            this.Controls.Add(this.CommonGrp);
            this.Controls.Add(this.MonitorGrp);
            this.Controls.Add(this.SetBtn);
            this.Controls.Add(this.CloseBtn);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "MonitorGraphSet";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.MonitorGraphSet_Load);
            this.MonitorGrp.ResumeLayout(false);
            this.MonitorGrp.PerformLayout();
            this.CommonGrp.ResumeLayout(false);
            this.CommonGrp.PerformLayout();
            this.CursorGrp.ResumeLayout(false);
            this.CursorGrp.PerformLayout();
            this.YaxisGrp.ResumeLayout(false);
            this.YaxisGrp.PerformLayout();
            this.XaxisGrp.ResumeLayout(false);
            this.XaxisGrp.PerformLayout();
            this.ResumeLayout(false);

		}

		#endregion
    }
}
