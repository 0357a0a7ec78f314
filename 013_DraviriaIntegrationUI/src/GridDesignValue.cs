/*
 * Data holders for a grid's layout: integer position and size, plus DesignerColItem entries giving
 * each column's header, width and read-only flag. New instances start zeroed with an empty list.
 */
using System.Collections.Generic;

namespace Draviria.IntegrationUI
{
    public class DesignerColItem
    {
        public string HeaderText;
        public int    Width;
        public bool   ReadOnly;
    }

    public class GridDesignValue
    {
        public int Top;
        public int Left;
        public int Width;
        public int Height;
        public List<DesignerColItem> ColItemList;

        public GridDesignValue()
        {
            Top = 0;
            Left = 0;
            Width = 0;
            Height = 0;
            ColItemList = new List<DesignerColItem>();
        }
    }
}
