using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;

using Syritia.ObjectStoreUI.Properties;

//
// ObjectStoreUIComponent.Designer.cs
//
// NOTE: Designer will auto-generate this file -- DO NOT MODIFY the contents
//       of this file. Any modifications may be overwritten!
//

namespace Syritia.ObjectStoreUI
{
    partial class ObjectStoreUIComponent
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary> 
        private System.ComponentModel.IContainer components = null;

        #region Windows Form Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary> 
        private void InitializeComponent() 
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ObjectStoreUIComponent));
            this.openMissingCatalog = new System.Windows.Forms.OpenFileDialog();
            resources.ApplyResources(this.openMissingCatalog, "openMissingCatalog");
            this.openMissingCatalog.FileOk += new System.ComponentModel.CancelEventHandler(this.openMissingCatalog_FileOk);
        }

        #endregion

        private System.Windows.Forms.OpenFileDialog openMissingCatalog;
    }
}
