/*
 * Extends the WinForms ListView into an icon canvas of device items. It keeps a private table that
 * runs parallel to Items: entry i describes list item i. The table holds a point, a type and
 * either a single IDevice or a device list. The view draws overlay lines and strings on top of the
 * native painting, shifted to follow scrolling. It also runs a native image-list drag:
 * ItemDragFunc starts it, MouseMoveFunc tracks it and MouseUpFunc ends it, and all three share the
 * dragImage handle and the itemIndex drag source.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Draviria.Integration;
using System.Drawing;
using System.Runtime.InteropServices;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// 項目移動可能なListViewコントロール。
    /// </summary>
    public class ConfigurationListview : ListView
    {
        /// <summary>
        /// ListView @ItemInfoTbl 構造体。
        /// </summary>
        public struct ItemInfoTbl
        {
            public string ItemName;                   // 項目名
            public int imgIndex;                      // image index
            public int ParentIndex;                   // 親モーター index
            public DeviceTypes ItemType;              // item type
            public Point ItemPoint;                   // item 座標
            public IList<IChannel> Channels;          // channels object
            public IList<IDevice> Devices;            // devices object
            public IDevice Device;                    // device object
            public string ShowingAddress;             // 画面表示用のアドレス
        }

        /// <summary>
        /// Line Print に於ける 点情報。
        /// </summary>
        private struct LinePoint
        {
            public Point start;       // 開始点
            public Point end;         // 終端点
        }

        /// <summary>
        /// String Print に於ける 点情報。
        /// </summary>
        private struct StringPoint
        {
            public Point pnt;         //  点
            public string str;        //  文字列
        }

        #region Member Variables

        /// <summary>
        /// Holds the image-list handle built by ItemDragFunc. A non-zero value is what marks a drag
        /// as running (DragStatus), and MouseUpFunc destroys it and resets it to zero.
        /// </summary>
        private IntPtr dragImage;       // item drag image
        /// <summary>
        /// Index of the drag source item, written by ItemDragFunc. MouseMoveFunc and MouseUpFunc
        /// pass it to MoveCheckItemOver.
        /// </summary>
        private int itemIndex;			// item index
        private Point drgOffset;		// drag offset

        /// <summary>
        /// Overlay segments given in base coordinates. OnPaint shifts them by the scroll offset
        /// each time it paints.
        /// </summary>
        private List<LinePoint> linepaints;    // paint info
        private List<StringPoint> stringpaints;  // paint info

        private Font fnt;

        /// <summary>
        /// Parallel to Items: entry i belongs to Items[i]. The lookup methods index both lists with
        /// the same i, so the two lists must grow and shrink together.
        /// </summary>
        private List<ItemInfoTbl> itemInfo = new List<ItemInfoTbl>();	// item info

        /// <summary>
        /// Reference corner of the drawing surface. OnPaint compares it with the first item's
        /// bounds to work out how far the view has scrolled.
        /// </summary>
        public Point basePoint;                     // ウインドウ下地点

        #endregion     

        /// <summary>
        /// Cursor position minus the first image's upper-left corner, taken when the drag starts.
        /// It gives the grab point inside the drag image.
        /// </summary>
        public Point DrgOffset
        {
            get { return drgOffset; }
        }

        /// <summary>
        /// Standard Win32 list-view message numbers: LVM_SCROLL scrolls the content, and
        /// LVM_SETITEMPOSITION32 places an icon at an exact point.
        /// </summary>
        private const uint LVM_FIRST = 0x1000;      // List view messages
        private const uint LVM_SCROLL = (LVM_FIRST + 20);
        private const uint LVM_SETITEMPOSITION32 = (LVM_FIRST + 49);
        private const int LVM_CREATEDRAGIMAGE = 0x1021;

        private const int WM_PAINT = 0x000F;        // WM_PAINT message

        /// <summary>
        /// ConfigurationListView 初期化処理。
        /// </summary>
        public ConfigurationListview()
        {
            this.ResizeRedraw = true;                   // フォームのサイズが変更されたときに再描画する

            linepaints = new List<LinePoint>();
            stringpaints = new List<StringPoint>();
            // Font used only for the overlay strings drawn in OnPaint.
            fnt = new Font("MS UI Gothic", 9, FontStyle.Regular);

            itemInfo = new List<ItemInfoTbl>();         // 項目管理部の初期化
            basePoint = new Point(0, 0);                // 下地開始点の初期化
        }

        /// <summary>
        /// 描画処理を行う Override Function。
        /// </summary>
        /// 
        protected override void OnPaint(PaintEventArgs e)
        {
            // Raises the Paint event with the given graphics before the overlay is drawn, so Paint
            // handlers run underneath the lines and strings.
            base.OnPaint(e);

            // 下地起点との差分を求める
            int xOff, yOff;

            // The offset tracks scrolling. Example: basePoint (0,0) with the first item's left
            // edge at -30 gives xOff = 30, so a line stored at x=100 is drawn at x=70. With no
            // items the overlay is drawn unshifted.
            if (Items != null && 0 < Items.Count)
            {
                xOff = basePoint.X - Items[0].Bounds.Left;
                yOff = basePoint.Y - Items[0].Bounds.Top;
            }
            else
            {
                xOff = 0;
                yOff = 0;
            }


            // draw line
            if (0 < linepaints.Count || 0 < stringpaints.Count)
            {
                // Draws on a fresh client-area Graphics rather than e.Graphics, then disposes it
                // once both lists have been drawn.
                Graphics graphics = this.CreateGraphics();

                if (0 < linepaints.Count)
                {
                    for (int i = 0; i < linepaints.Count; i++)
                    {
                        graphics.DrawLine(Pens.Black,
                                          linepaints[i].start.X - xOff, linepaints[i].start.Y - yOff,
                                          linepaints[i].end.X - xOff, linepaints[i].end.Y - yOff);
                    }
                }

                // draw string
                if (0 < stringpaints.Count)
                {
                    for (int i = 0; i < stringpaints.Count; i++)
                    {
                        graphics.DrawString(stringpaints[i].str, fnt, Brushes.Black,
                                            stringpaints[i].pnt.X - xOff, stringpaints[i].pnt.Y - yOff);
                    }
                }

                graphics.Dispose();
            }
        }


        /// <summary>
        /// WndProc メッセージプロシージャ。
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            // The native list view paints its items while handling WM_PAINT. Calling OnPaint
            // afterwards puts the overlay on top of the freshly painted icons.
            base.WndProc(ref m);

            // WM_PAINT メッセージによる描画
            if (m.Msg == WM_PAINT)
            {
                IntPtr hdc = IntPtr.Zero;
                Graphics graphics = null;
                try
                {
                    // Builds a Graphics over the whole window DC for the PaintEventArgs passed to
                    // OnPaint. The finally block releases the DC on every path.
                    hdc = NativeMethods.GetWindowDC(this.Handle);
                    graphics = Graphics.FromHdc(hdc);
                    this.OnPaint(new PaintEventArgs(graphics, this.Bounds));
                }
                finally
                {
                    graphics.Dispose();
                    NativeMethods.ReleaseDC(this.Handle, hdc);
                }
            }
        }




        #region メンバ関数

        /// <summary>
        /// ウインドウ開始点マーカを取得、設定する。
        /// </summary>
        public int basePointX
        {
            get { return basePoint.X; }
            set { basePoint.X = value; }
        }

        public int basePointY
        {
            get { return basePoint.Y; }
            set { basePoint.Y = value; }
        }

        public Point BasePoint
        {
            get { return basePoint; }
            set { basePoint = value; }
        }

        /// <summary>
        /// ドラッグ中		:-> true
        /// ドラッグしていない		:-> false
        /// </summary>
        public bool DragStatus
        {
            // True from ItemDragFunc until MouseUpFunc clears the handle.
            get { return (dragImage != IntPtr.Zero) ? true : false; }
        }

        /// <summary>
        /// デバイスからindex取得。
        /// </summary>
        public int GetDeviceIndex(IDevice dev)
        {
            // Compares by reference, because an interface type cannot overload ==. It returns the
            // first matching table index, or -1 when nothing matches or the table is empty.
            if (0 < itemInfo.Count)
            {
                for (int i = 0; i < itemInfo.Count; i++)
                {
                    if (itemInfo[i].Device == dev)
                    {
                        return i;
                    }
                }
            }
            return -1;      // invalid
        }

        /// <summary>
        /// Print描画クリア。
        /// </summary>
        public void LinePrintClear()
        {
            // Only empties the list. The lines stay visible until the control repaints.
            linepaints.Clear();
        }

        /// <summary>
        /// Line Printの要素を追加する。
        /// </summary>
        public void LinePrint(int x1, int y1, int x2, int y2)
        {
            // Coordinates are in base space, not scrolled client space. OnPaint subtracts the
            // scroll offset when it draws, and the new line appears at the next repaint.
            LinePoint dat = new LinePoint();

            dat.start.X = x1;
            dat.start.Y = y1;
            dat.end.X = x2;
            dat.end.Y = y2;

            linepaints.Add(dat);
        }

        /// <summary>
        /// string描画クリア。
        /// </summary>
        public void StringPrintClear()
        {
            stringpaints.Clear();
        }

        /// <summary>
        /// string Printの要素を追加する。
        /// </summary>
        public void StringPrint(string str, int x, int y)
        {
            // Same base-space convention as LinePrint. The text is drawn black in fnt at the next
            // repaint.
            StringPoint dat = new StringPoint();

            dat.pnt.X = x;
            dat.pnt.Y = y;
            dat.str = str;

            stringpaints.Add(dat);
        }
                
        /// <summary>
        /// アイテム座標の設定。
        /// </summary>
        public void SetItemPoint(int itemIndex, int x, int y)
        {
            Point point = new Point(x, y);
            // Moves only the on-screen icon. The table's ItemPoint for that index is not updated
            // here.
            NativeMethods.SendMessage(this.Handle, LVM_SETITEMPOSITION32, itemIndex, ref point);
        }

        /// <summary>
        /// アイテムクリア。
        /// </summary>
        public void ItemClear()
        {
            // Clears only the table, not Items. Callers must clear Items as well, or later indices
            // will point at the wrong entries.
            itemInfo.Clear();
        }

        /// <summary>
        /// アイテム追加Fnc。
        /// </summary>
        public void AddItem(string name, DeviceTypes type, int imgIndex, int x, int y, IDevice device)
        {
            int idx;

            // 指定座標
            Point pnt = new Point(x, y);

            // アイテム情報テーブル
            ItemInfoTbl itf = new ItemInfoTbl();

            // アイテム情報登録
            base.Items.Add(name, imgIndex);

            // The new item is always last, so idx is both its list index and its table slot.
            // Insert at idx appends only while the two lists have equal length.
            idx = base.Items.Count - 1;

            // Auto point
            if ((x == 0) && (y == 0))
            {
                pnt.X = base.Items[idx].Position.X;
                pnt.Y = base.Items[idx].Position.Y;

                // ItemInfo tbl entry
                itf.ItemPoint = pnt;
                // imgIndex in the table receives the list index idx, not the imgIndex argument
                // passed to Items.Add.
                itf.imgIndex = idx;
                itf.ItemName = name;
                itf.ItemType = type;
                itf.Channels = device.Channels;     // あり得ない
                itf.Devices = null;                                   // あり得ない
                itf.Device = device;                                    // パラメータのデバイス情報
                // Single-device entries store the device's channels and its SlaveAddress for
                // display, and leave Devices null.
                itf.ShowingAddress = device.SlaveAddress;               // 画面表示用のアドレス

                itemInfo.Insert(idx, itf);
                return;
            }

            // manual point

            // ItemInfo tbl entry
            itf.ItemPoint = pnt;
            itf.imgIndex = idx;
            itf.ItemName = name;
            itf.ItemType = type;
            itf.Channels = device.Channels;     // あり得ない
            itf.Devices = null;                                   // あり得ない
            itf.Device = device;                                    // パラメータのデバイス情報
            itf.ShowingAddress = device.SlaveAddress;               // 画面表示用のアドレス

            itemInfo.Insert(idx, itf);

            // Manual placement: the requested point is recorded in the table first and then
            // applied to the icon.
            NativeMethods.SendMessage(this.Handle, LVM_SETITEMPOSITION32, idx, ref pnt);
        }

        /// <summary>
        /// アイテム追加Fnc。
        /// </summary>
        public void AddItem(string name, DeviceTypes type, int imgIndex, int x, int y, IList<IDevice> devices)
        {
            int idx;

            // 指定座標
            Point pnt = new Point(x, y);

            // アイテム情報テーブル
            ItemInfoTbl itf = new ItemInfoTbl();

            // アイテム情報登録
            base.Items.Add(name, imgIndex);
            
            idx = base.Items.Count - 1;

            // Auto point
            if ((x == 0) && (y == 0))
            {
                // Unlike the single-device overload, the auto point is read back and still sent
                // with LVM_SETITEMPOSITION32 below, which re-applies the same position.
                pnt.X = base.Items[idx].Position.X;
                pnt.Y = base.Items[idx].Position.Y;
            }

            // ItemInfo tbl entry
            itf.ItemPoint = pnt;
            itf.imgIndex = idx;
            itf.ItemName = name;
            itf.ItemType = type;
            // Group entries carry only the device list. Device stays null, and lookups such as
            // MoveCheckItemOver and GetDeviceToPoint rely on that null to treat the item as a
            // group. ShowingAddress is left null.
            itf.Channels = null;                        // あり得ない
            itf.Devices = devices;
            itf.Device = null;                          // あり得ない
 
            itemInfo.Insert(idx, itf);

            NativeMethods.SendMessage(this.Handle, LVM_SETITEMPOSITION32, idx, ref pnt);
        }

        /// <summary>
        /// アイテム移動。
        /// </summary>
        public bool MoveItem(int moveIndex1,
                             int moveIndex2)
        {
            bool bMoved = false;

            // Both indices must lie inside the table, otherwise nothing moves and false is
            // returned. Equal indices pass the checks and leave everything unchanged.
            if (0 <= moveIndex1 && moveIndex1 < itemInfo.Count)
            {
                if (0 <= moveIndex2 && moveIndex2 < itemInfo.Count)
                {
                    Point tmpPoint;
                    ItemInfoTbl itfw1 = new ItemInfoTbl();
                    ItemInfoTbl itfw2 = new ItemInfoTbl();

                    // 情報保持
                    itfw1 = itemInfo[moveIndex1];
                    itfw2 = itemInfo[moveIndex2];

                    // 座標移動
                    tmpPoint = itemInfo[moveIndex2].ItemPoint;
                    NativeMethods.SendMessage(this.Handle, LVM_SETITEMPOSITION32, moveIndex1, ref tmpPoint);

                    tmpPoint = itemInfo[moveIndex1].ItemPoint;
                    NativeMethods.SendMessage(this.Handle, LVM_SETITEMPOSITION32, moveIndex2, ref tmpPoint);

                    // tbl 入れ替え
                    tmpPoint = itfw1.ItemPoint;
                    // Only the points trade places: each index keeps its own name, type and
                    // device, so the table matches the icons' new positions.
                    itfw1.ItemPoint = itfw2.ItemPoint;
                    itfw2.ItemPoint = tmpPoint;

                    // 項目情報新規
                    itemInfo.RemoveAt(moveIndex1);
                    itemInfo.Insert(moveIndex1, itfw1);

                    itemInfo.RemoveAt(moveIndex2);
                    itemInfo.Insert(moveIndex2, itfw2);

                    bMoved = true;
                }
            }
            return bMoved;
        }

        /// <summary>
        /// 指定座標の項目Get。
        /// </summary>
        public int CheckItemOver(Point p, DeviceTypes dtmType)
        {
            // Hit-tests each item's bounds with inclusive edges. The table type is read with the
            // same index i.
            for (int i = 0; i < Items.Count; i++)
            {
                if (Items[i].Bounds.Left <= p.X && p.X <= Items[i].Bounds.Right &&
                    Items[i].Bounds.Top <= p.Y && p.Y <= Items[i].Bounds.Bottom)
                {
                    switch (dtmType)
                    {
                        // A Motor query accepts any item under the point. A SimuMotor or Driver
                        // query accepts only Motor or SimuMotor items. Other query types never
                        // match, and -1 is returned.
                        case DeviceTypes.Motor:
                            return i;
                        case DeviceTypes.SimuMotor:
                        case DeviceTypes.Driver:
                            if (itemInfo[i].ItemType == DeviceTypes.Motor ||
                                itemInfo[i].ItemType == DeviceTypes.SimuMotor)
                            {
                                return i;
                            }
                            break;
                        default:
                            break;
                    }
                }
            }
            return -1;
        }

        /// <summary>
        /// 移動check：指定座標の項目Get。
        /// </summary>
        public int MoveCheckItemOver(Point p, int index)
        {
            // index must be a valid table index, because it is read without a range check.
            int ret = -1;

            // A group or stop item has no Device and is not moved.
            if (itemInfo[index].Device == null)
            {
                return ret;
            }

            // move source parent object
            IChannel srcChn = itemInfo[index].Device.Parent;
            IDevice srcDev;
            if (srcChn != null)
            {
                srcDev = itemInfo[index].Device.Parent.Parent;
            }
            else
            {
                srcDev = null;
            }

            // 先頭アイテムはUrgent Stop, Emergency Stopでありデバイスではないので参照除外
            if ((Items.Count > 2))
            {
                // Starts at 2 so the two stop items are never drop targets. With two or fewer
                // items the result is always -1.
                for (int i = 2; i < Items.Count; i++)
                {
                    if (Items[i].Bounds.Left <= p.X && p.X <= Items[i].Bounds.Right &&
                        Items[i].Bounds.Top <= p.Y && p.Y <= Items[i].Bounds.Bottom)
                    {
                        // destination parent object
                        IDevice dstDev = null;
                        IChannel dstChn = null;
                        // A target with no Device, such as a group item, keeps both parents null.
                        // It therefore matches only a source whose channel is also null.
                        if (itemInfo[Items[i].Index].Device != null)
                        {
                            dstChn = itemInfo[Items[i].Index].Device.Parent;
                            if (dstChn != null)
                            {
                                dstDev = itemInfo[Items[i].Index].Device.Parent.Parent;
                            }
                            else
                            {
                                dstDev = null;
                            }
                        }

                        // 同じ親であること (dispertive mode) or (only one device exists)
                        if ((Items[i].Index != index) &&
                            (dstDev == srcDev) &&
                            (dstChn == srcChn))
                        {
                            // sorce index != destination index, and same parent
                            ret = Items[i].Index;
                            break;
                        }
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// ListView Bitmap project for icon.
        /// </summary>
        public void ItemDragFunc()
        {
            Point startOffset = Point.Empty;

            // Each selected item contributes one drag image. itemIndex ends as the index of the
            // last selected item, and later hit checks use that index as the source.
            foreach (ListViewItem item in base.SelectedItems)
            {
                itemIndex = item.Index;

                // LVM_CREATEDRAGIMAGE writes the image's upper-left point into this unmanaged
                // buffer and returns the image-list handle in m.Result. The buffer is freed right
                // after it is read.
                IntPtr pi = Marshal.AllocCoTaskMem(Marshal.SizeOf(typeof(Point)));

                Message m = Message.Create(this.Handle, LVM_CREATEDRAGIMAGE,
                                            (IntPtr)item.Index, pi);
                // Calls WndProc directly, so the message reaches the native list view without a
                // round trip through SendMessage.
                this.WndProc(ref m);
                Point tmpOffset = (Point)Marshal.PtrToStructure(pi, typeof(Point));
                Marshal.FreeCoTaskMem(pi);

                // The first image becomes the base. Later images are merged at their offset from
                // it. Example: first corner (10,20), next (10,60) gives a merge offset of (0,40).
                // Both source lists are destroyed after each merge.
                if (dragImage.Equals(IntPtr.Zero))
                {
                    dragImage = m.Result;
                    startOffset = tmpOffset;
                }
                else
                {
                    IntPtr result = dragImage;
                    dragImage = NativeMethods.ImageList_Merge(result, 0,
                                                              m.Result, 0,
                                                              tmpOffset.X - startOffset.X,
                                                              tmpOffset.Y - startOffset.Y);
                    NativeMethods.ImageList_Destroy(result);
                    NativeMethods.ImageList_Destroy(m.Result);
                }
            }

            Point pt = base.PointToClient(Control.MousePosition);
            // The hotspot is the cursor position minus the first image's corner, so the image
            // keeps its grab point under the cursor. DragEnter locks this window and shows the
            // image at the cursor.
            NativeMethods.ImageList_BeginDrag(dragImage, 0, pt.X - startOffset.X,
                                              pt.Y - startOffset.Y);
            NativeMethods.ImageList_DragEnter(this.Handle, pt.X, pt.Y);
            drgOffset.X = pt.X - startOffset.X;
            drgOffset.Y = pt.Y - startOffset.Y;
        }

        /// <summary>
        /// Item Drag Mouse move func.
        /// </summary>
        public void MouseMoveFunc(int x, int y)
        {
            // While a drag runs, the image follows the cursor. The cursor shows Default over a
            // valid drop target and No everywhere else. It is set both as the current cursor and
            // on the control.
            if (dragImage != IntPtr.Zero)
            {
                Cursor tmpCursor;

                NativeMethods.ImageList_DragMove(x, y);

                Point point = new Point(x, y);

                this.PointToClient(point);

                // Tests (x, y) against item bounds as passed in, using the drag source stored in
                // itemIndex.
                int chkID = MoveCheckItemOver(point, itemIndex);
                if (chkID != -1)
                {
                    tmpCursor = Cursors.Default;
                    System.Windows.Forms.Cursor.Current = Cursors.Default;
                }
                else
                {
                    tmpCursor = Cursors.No;
                    System.Windows.Forms.Cursor.Current = Cursors.No;
                }
                base.Cursor = tmpCursor;
            }
            else
            {
                // Outside a drag, the cursor always returns to Default.
                Cursor tmpCursor = Cursors.Default;

                base.Cursor = tmpCursor;
                System.Windows.Forms.Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// Item Drag Mouse up func.
        /// </summary>
        public bool MouseUpFunc(int x, int y)
        {
            // Returns true only while a drag runs and (x, y) lies over a valid target for
            // itemIndex. The caller must then locate the target itself, for example with
            // MoveCheckItemOver or MoveItem.
            bool ret = false;

            if (dragImage != IntPtr.Zero)
            {
                Point pt = new Point(x, y);

                int chkID = MoveCheckItemOver(pt, itemIndex);

                if (chkID != -1)
                {
                    ret = true;
                }

                // Ends the drag whether or not the drop is valid. It releases the window lock,
                // destroys the merged image and zeroes the handle, so DragStatus becomes false.
                NativeMethods.ImageList_DragLeave(this.Handle);
                NativeMethods.ImageList_EndDrag();
                NativeMethods.ImageList_Destroy(dragImage);
                dragImage = IntPtr.Zero;
            }
            return ret;
        }

        /// <summary>
        /// 指定座標のデバイスGet。
        /// </summary>
        public IDevice GetDeviceToPoint(int x, int y)
        {
            Point p = new Point(x, y);

            // Skips the two stop items like MoveCheckItemOver. It returns the first hit item's
            // Device, which is null for group items, or null when no item is hit.
            if ((Items.Count > 2))
            {
                for (int i = 2; i < Items.Count; i++)
                {
                    if (Items[i].Bounds.Left <= p.X && p.X <= Items[i].Bounds.Right &&
                        Items[i].Bounds.Top <= p.Y && p.Y <= Items[i].Bounds.Bottom)
                    {
                        return itemInfo[Items[i].Index].Device;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// item information Access methode.
        /// </summary>
        public IList<ItemInfoTbl> ItemInfo
        {
            // Read-only wrapper over the live table. ItemInfoTbl is a struct, so each element read
            // is a copy and cannot change the table.
            get { return itemInfo.AsReadOnly(); }
        }

        /// <summary>
        /// スクロール位置の取得、設定。
        /// </summary>
        public Point ScrollPoint
        {
            get
            {
                Point pnt = new Point();

                // Bar value 0 selects the horizontal scroll bar and 1 the vertical, following the
                // Win32 SB_HORZ and SB_VERT values.
                pnt.X = NativeMethods.GetScrollPos(this.Handle, 0);
                pnt.Y = NativeMethods.GetScrollPos(this.Handle, 1);

                return pnt;
            }
            set
            {
                Point pnt = value;

                // Moves only the scroll-bar thumbs, with redraw off. The content itself scrolls
                // only through the LVM_SCROLL methods below.
                NativeMethods.SetScrollPos(this.Handle, 0, pnt.X, false);
                NativeMethods.SetScrollPos(this.Handle, 1, pnt.Y, false);
            }
        }

        /// <summary>
        /// 縦横スクロール。
        /// </summary>
        public void VScroll(int sftx)
        {
            // Passes the value as the LVM_SCROLL wParam, which is the horizontal amount, with zero
            // as the lParam.
            NativeMethods.SendMessage(this.Handle, LVM_SCROLL, sftx, 0);
        }

        public void HScroll(int sfty)
        {
            // Passes the value as the LVM_SCROLL lParam, which is the vertical amount, with zero
            // as the wParam.
            NativeMethods.SendMessage(this.Handle, LVM_SCROLL, 0, sfty);
        }

        public void Scroll(int sftx, int sfty)
        {
            // Scrolls the content by both amounts at once. In icon view the amounts are in pixels.
            NativeMethods.SendMessage(this.Handle, LVM_SCROLL, sftx, sfty);
        }

        #endregion

        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // ConfigurationListview
            // 
            this.ResumeLayout(false);
        }

    }
}
