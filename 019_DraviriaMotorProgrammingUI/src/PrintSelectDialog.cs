/*
 * Lets the user choose whether to print the program, the data, or both, and shows the current
 * printer name. The caller passes in a PrintDialog and PageSetupDialog that this form changes in
 * place. SetBtn runs page setup and copies the resulting printer settings back into the print
 * dialog. OK appends the two choices to a list that the caller reads through GetPrintSelectedList.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing.Printing;

namespace Draviria.MotorProgrammingUI
{
    public partial class PrintSelectDialog : Form
    {
        public PrintSelectDialog(PrintDialog prntDlg, PageSetupDialog pgStupDlg)
        {
            // Both dialogs are kept by reference, so printer changes made here also reach the
            // caller's objects.
            this.printDialog = prntDlg;
            this.pageSetupDialog = pgStupDlg;
            this.mPrintSelectedList = new List<bool>();
            InitializeComponent();
        }

        private void ProgramCheckBox_CheckedChanged(object sender,System.EventArgs e)
        {
            // OK stays enabled only while at least one box is ticked.
            if (false == this.ProgramCheckBox.Checked && false == this.DataCheckBox.Checked)
            {
                this.OKBtn.Enabled = false;
            }
            else
            {
                this.OKBtn.Enabled = true;
            }
        }

        private void DataCheckBox_CheckedChanged(object sender, System.EventArgs e)
        {
            if (false == this.ProgramCheckBox.Checked && false == this.DataCheckBox.Checked)
            {
                this.OKBtn.Enabled = false;
            }
            else
            {
                this.OKBtn.Enabled = true;
            }
        }

        private void PrintSelectDialog_Load(object sender, EventArgs e)
        {
            // プリンタ名をセット
            SelectPrinterLbl.Text = printDialog.PrinterSettings.PrinterName;
            // Both boxes start unticked, so OK starts disabled to match.
            this.ProgramCheckBox.Checked = false;
            this.DataCheckBox.Checked = false;
            this.OKBtn.Enabled = false;
            this.CancelBtn.Enabled = true;
            this.SetBtn.Enabled = true;
        }
        private void OKBtn_Click(object sender, EventArgs e)
        {
            // Index 0 holds the program choice and index 1 the data choice. The list is never
            // cleared, so a second OK on the same instance appends two more entries.
            mPrintSelectedList.Add(this.ProgramCheckBox.Checked);
            mPrintSelectedList.Add(this.DataCheckBox.Checked);
            this.DialogResult = DialogResult.OK;
            this.Close();
        }
        private void CancelBtn_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
        private void SetBtn_Click(object sender, EventArgs e)
        {
            // A fresh PageSettings is created here, so earlier page choices are not kept.
            pageSetupDialog.PageSettings = new PageSettings();
            pageSetupDialog.PrinterSettings = printDialog.PrinterSettings;
            pageSetupDialog.ShowNetwork = false;
            pageSetupDialog.ShowDialog();
            printDialog.PrinterSettings = pageSetupDialog.PrinterSettings;
            SelectPrinterLbl.Text = printDialog.PrinterSettings.PrinterName;
        }

        public List<bool> GetPrintSelectedList()
        {
            // The list is empty if the dialog was cancelled.
            return mPrintSelectedList;
        }
    }
}
