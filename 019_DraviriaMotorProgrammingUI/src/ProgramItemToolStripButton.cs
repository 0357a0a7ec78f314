/*
 * A toolbar button that accepts drops, owns its own component container and image list, and keeps
 * the UI framework reference passed to its constructor. The mouse handlers record where a left
 * press happened, offset by the item's Bounds origin, and reset that point to empty on release.
 * During a drag the default cursors are turned off.
 */
using System.Windows.Forms;
using System.Drawing;
using Syritia.UIFramework;

namespace Draviria.MotorProgrammingUI
{
    internal class ProgramItemToolStripButton : ToolStripButton
    {
        private System.Windows.Forms.ImageList imageList1;
        private System.ComponentModel.IContainer components;
        private IUIFramework uiFramework;
        private Point mouseDownPoint = Point.Empty;

        public ProgramItemToolStripButton(IUIFramework uifwork)
        {
            this.AllowDrop = true;
            components = new System.ComponentModel.Container();
            imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.uiFramework = uifwork;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            // The owning strip is redrawn on every press, before the button check.
            this.Parent.Refresh();

            if (e.Button == System.Windows.Forms.MouseButtons.Left)
            {
                mouseDownPoint = new Point(e.X - this.Bounds.X, e.Y - this.Bounds.Y);
            }
        }
        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            mouseDownPoint = Point.Empty;
        }

        protected override void OnDragEnter(DragEventArgs e)
        {
            base.OnDragEnter(e);
        }

        protected override void OnGiveFeedback(GiveFeedbackEventArgs e)
        {
            base.OnGiveFeedback(e);
            // Set after the base call, so the system's default drag cursors are not used while a
            // drag from this item is in progress.
            e.UseDefaultCursors = false;
        }

        protected override void OnQueryContinueDrag(QueryContinueDragEventArgs e)
        {
            base.OnQueryContinueDrag(e);
        }
        #region Component Designer generated code
        /// <summary> 
        /// コントロールの生成
        /// </summary> 
        private void InitializeComponent()
        {
        }
        #endregion
    }
}
