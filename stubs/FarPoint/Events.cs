// Stand-in for FarPoint Spread for Windows Forms (see FpSpread.cs): the grid's event arguments and
// handlers, with the members that the project's handlers read.
using System;

namespace FarPoint.Win.Spread
{
    /// <summary>
    /// Carries only the cell in this stub. Spread's CellClickEventArgs also gives the mouse button
    /// and position and says whether a header was clicked, so handlers that read those do not build
    /// here.
    /// </summary>
    public class CellClickEventArgs : EventArgs
    {
        internal CellClickEventArgs(int row, int column) { Row = row; Column = column; }
        public int Row { get; }
        public int Column { get; }
    }

    public class EnterCellEventArgs : EventArgs
    {
        internal EnterCellEventArgs(int row, int column) { Row = row; Column = column; }
        public int Row { get; }
        public int Column { get; }
    }

    public class LeaveCellEventArgs : EventArgs
    {
        internal LeaveCellEventArgs(int row, int column, int newRow, int newColumn) { Row = row; Column = column; NewRow = newRow; NewColumn = newColumn; }
        public int Row { get; }
        public int Column { get; }
        public int NewRow { get; }
        public int NewColumn { get; }
        /// <summary>Set by a handler to keep the active cell where it is.</summary>
        public bool Cancel { get; set; }
    }

    /// <summary>Arguments of ButtonClicked: the cell whose check box was clicked.</summary>
    public class EditorNotifyEventArgs : EventArgs
    {
        internal EditorNotifyEventArgs(int row, int column) { Row = row; Column = column; }
        public int Row { get; }
        public int Column { get; }
    }

    /// <summary>
    /// Empty in this stub, while Spread's TopChangeEventArgs reports the old and new top row.
    /// </summary>
    public class TopChangeEventArgs : EventArgs { internal TopChangeEventArgs() { } }

    public class LeftChangeEventArgs : EventArgs { internal LeftChangeEventArgs() { } }

    /// <summary>A run of columns whose width changed.</summary>
    public class ColumnWidthChangeExtents
    {
        internal ColumnWidthChangeExtents(int firstColumn, int lastColumn) { FirstColumn = firstColumn; LastColumn = lastColumn; }
        public int FirstColumn { get; }
        public int LastColumn { get; }
    }

    public class ColumnWidthChangedEventArgs : EventArgs
    {
        internal ColumnWidthChangedEventArgs(ColumnWidthChangeExtents[] columnList) { ColumnList = columnList; }
        public ColumnWidthChangeExtents[] ColumnList { get; }
    }

    public class RowHeightChangedEventArgs : EventArgs { internal RowHeightChangedEventArgs() { } }

    public delegate void CellClickEventHandler(object sender, CellClickEventArgs e);
    public delegate void EnterCellEventHandler(object sender, EnterCellEventArgs e);
    public delegate void LeaveCellEventHandler(object sender, LeaveCellEventArgs e);
    public delegate void EditorNotifyEventHandler(object sender, EditorNotifyEventArgs e);
    public delegate void TopChangeEventHandler(object sender, TopChangeEventArgs e);
    public delegate void LeftChangeEventHandler(object sender, LeftChangeEventArgs e);
    public delegate void ColumnWidthChangedEventHandler(object sender, ColumnWidthChangedEventArgs e);
    public delegate void RowHeightChangedEventHandler(object sender, RowHeightChangedEventArgs e);
}
