using System;
using System.Drawing;
using System.Windows.Forms;

namespace Draviria.IntegrationUI
{
    /// <summary>A keyword box and button above a parameter grid; the grid shows the rows that hold the keyword.</summary>
    public class SearchCtrl : UserControl
    {
        public delegate void SearchEventHandler(string sKeyword);
        public event SearchEventHandler SearchDelegate = null;

        private TextBox txtKeyword = new TextBox();
        private Button btnSearch = new Button();

        public SearchCtrl()
        {
            txtKeyword.Location = new Point(0, 1);
            txtKeyword.Size = new Size(120, 20);
            btnSearch.Location = new Point(124, 0);
            btnSearch.Size = new Size(60, 22);
            btnSearch.Text = "Search";
            btnSearch.Click += delegate { OnSearch(); };
            txtKeyword.KeyDown += delegate(object sender, KeyEventArgs e) { if (e.KeyCode == Keys.Enter) OnSearch(); };
            Controls.Add(txtKeyword);
            Controls.Add(btnSearch);
            Size = new Size(186, 24);
        }

        private void OnSearch()
        {
            if (SearchDelegate != null)
            {
                SearchDelegate(txtKeyword.Text);
            }
        }
    }
}
