/*
 * A single shared form with no border and 70% opacity that stays out of the taskbar and shows a
 * 16×16 picture box with a label just to its right, plus a 32-bit image list of 16×16 images.
 * GetForm creates the form on first use and returns that same instance afterwards, so the Origin
 * and LockOrigin values carry over from one caller to the next.
 */
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Resources;

namespace Syritia.ObjectStoreUI.Views
{
    class FormDrag : Form
    {
        #region Fields

        /// <summary>Required designer variable.</summary>
        private Container components = null;

        private SyritiaTreeView origin;
        
        private static FormDrag instance;
        private bool lockOrigin;
        #endregion

        #region Properties to drag a node

        public SyritiaTreeView Origin
        {
            set
            {
                // While LockOrigin is true, assignments are dropped without notice and the current
                // origin is kept; LockOrigin must be cleared before a new origin can be set.
                if (!lockOrigin)
                    origin = value;
            }
            get { return origin; }
        }
        
        public bool LockOrigin
        {
            set { lockOrigin = value; }
            get { return lockOrigin; }
        }

        #endregion

        #region Constructor / Destructor
        
        /// <summary>
        /// Private, so GetForm is the only way to get the form.
        /// </summary>
        private FormDrag()
        {
            InitializeComponent();
        }

        public static FormDrag GetForm()
        {
            if (instance == null)
                instance = new FormDrag();
            return instance;
        }

        /// <summary>Clean up any resources being used.</summary>
        protected override void Dispose(bool disposing)         
        {
            if( disposing )
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }
        #endregion
        #region Windows Form Designer generated code
        
        /// <summary>Required method for Designer support - do not modify the contents of this method with the code editor.</summary>
        private void InitializeComponent() 
        {
            this.components = new System.ComponentModel.Container();
            this.labelText = new System.Windows.Forms.Label();
            this.pictureBox = new System.Windows.Forms.PictureBox();
            this.imageList = new System.Windows.Forms.ImageList(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
            this.SuspendLayout();

            // 
            // labelText
            // 
            this.labelText.BackColor = System.Drawing.Color.Transparent;
            this.labelText.Location = new System.Drawing.Point(16, 2);
            this.labelText.Name = "labelText";
            this.labelText.Size = new System.Drawing.Size(100, 16);
            this.labelText.TabIndex = 0;

            // 
            // pictureBox
            // 
            this.pictureBox.Location = new System.Drawing.Point(0, 0);
            this.pictureBox.Name = "pictureBox";
            this.pictureBox.Size = new System.Drawing.Size(16, 16);
            this.pictureBox.TabIndex = 1;
            this.pictureBox.TabStop = false;

            // 
            // imageList
            // 
            this.imageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            this.imageList.ImageSize = new System.Drawing.Size(16, 16);
            this.imageList.TransparentColor = System.Drawing.Color.Transparent;

            // 
            // FormDrag
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.BackColor = System.Drawing.SystemColors.Control;
            this.ClientSize = new System.Drawing.Size(292, 466);
            this.Controls.Add(this.pictureBox);
            this.Controls.Add(this.labelText);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "FormDrag";
            this.Opacity = 0.7;
            this.ShowInTaskbar = false;
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion
        #region Controls
        public System.Windows.Forms.Label labelText;
        public System.Windows.Forms.PictureBox pictureBox;
        public System.Windows.Forms.ImageList imageList;
        #endregion
    }   
}
