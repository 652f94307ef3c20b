// Stand-in for the event arguments of the Syncfusion grid that the callers handle.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Syncfusion.ComponentModel;

namespace Syncfusion.ComponentModel
{
    public class SyncfusionHandledEventArgs : EventArgs
    {
        public bool Handled { get; set; }
    }
    public class SyncfusionCancelEventArgs : CancelEventArgs { }
}

namespace Syncfusion.Windows.Forms
{
    public class CancelMouseEventArgs : CancelEventArgs
    {
        public CancelMouseEventArgs(MouseEventArgs e) { MouseEventArgs = e; }
        public MouseEventArgs MouseEventArgs { get; private set; }
    }

}

namespace Syncfusion.Windows.Forms.Grid
{
    public class GridCellEventArgsBase : CancelEventArgs
    {
        public GridCellEventArgsBase(int row, int col) { RowIndex = row; ColIndex = col; }
        public int RowIndex { get; private set; }
        public int ColIndex { get; set; }
    }

    public class GridQueryCellInfoEventArgs : SyncfusionHandledEventArgs
    {
        public GridQueryCellInfoEventArgs(int row, int col, GridStyleInfo style) { RowIndex = row; ColIndex = col; Style = style; }
        public int RowIndex { get; private set; }
        public int ColIndex { get; private set; }
        public GridStyleInfo Style { get; private set; }
    }
    public class GridPrepareViewStyleInfoEventArgs : GridQueryCellInfoEventArgs
    {
        public GridPrepareViewStyleInfoEventArgs(int row, int col, GridStyleInfo style) : base(row, col, style) { }
    }

    public class GridClearingCellsEventArgs : SyncfusionHandledEventArgs
    {
        public GridClearingCellsEventArgs(GridRangeInfoList ranges, bool clearStyle) { RangeList = ranges; ClearStyle = clearStyle; }
        public GridRangeInfoList RangeList { get; private set; }
        public bool ClearStyle { get; private set; }
        public bool Result { get; set; }
    }

    public class GridCutPasteEventArgs : SyncfusionHandledEventArgs
    {
        public GridCutPasteEventArgs(GridRangeInfoList ranges) { RangeList = ranges; }
        public GridRangeInfoList RangeList { get; private set; }
        public bool Result { get; set; }
        public GridDragDropFlags ClipboardFlags { get; set; }
    }

    public class GridPasteCellTextEventArgs : GridCellEventArgsBase
    {
        public GridPasteCellTextEventArgs(int row, int col, string text) : base(row, col) { Text = text; }
        public string Text { get; set; }
    }

    public class GridSelectionChangingEventArgs : CancelEventArgs
    {
        public GridSelectionChangingEventArgs(GridRangeInfo range, GridSelectionReason reason) { Range = range; Reason = reason; }
        public GridRangeInfo Range { get; private set; }
        public GridRangeInfo ClickRange { get { return Range; } }
        public GridSelectionReason Reason { get; private set; }
    }
    public class GridSelectionChangedEventArgs : EventArgs
    {
        public GridSelectionChangedEventArgs(GridRangeInfo range, GridSelectionReason reason) { Range = range; Reason = reason; }
        public GridRangeInfo Range { get; private set; }
        public GridRangeInfo ClickRange { get { return Range; } }
        public GridSelectionReason Reason { get; private set; }
    }

    public class GridCurrentCellMovingEventArgs : GridCellEventArgsBase
    {
        public GridCurrentCellMovingEventArgs(int row, int col) : base(row, col) { }
        public GridSetCurrentCellOptions Options { get; set; }
    }
    public class GridCurrentCellActivatingEventArgs : GridCellEventArgsBase
    {
        public GridCurrentCellActivatingEventArgs(int row, int col) : base(row, col) { }
    }
    public class GridCurrentCellMovedEventArgs : EventArgs
    {
        public GridCurrentCellMovedEventArgs(int row, int col) { RowIndex = row; ColIndex = col; }
        public int RowIndex { get; private set; }
        public int ColIndex { get; private set; }
        public GridSetCurrentCellOptions Options { get; set; }
    }
    [Flags] public enum GridSetCurrentCellOptions { None = 0, SetFocus = 1, ScrollInView = 2, BeginEndUpdate = 4 }

    public class GridCellClickEventArgs : GridCellEventArgsBase
    {
        public GridCellClickEventArgs(int row, int col, MouseEventArgs e) : base(row, col) { MouseEventArgs = e; }
        public MouseEventArgs MouseEventArgs { get; private set; }
    }
    public class GridCellMouseEventArgs : GridCellClickEventArgs
    {
        public GridCellMouseEventArgs(int row, int col, MouseEventArgs e) : base(row, col, e) { }
    }
    public class GridCellButtonClickedEventArgs : CancelEventArgs
    {
        public GridCellButtonClickedEventArgs(int row, int col, int buttonIndex) { RowIndex = row; ColIndex = col; ButtonIndex = buttonIndex; }
        public int RowIndex { get; private set; }
        public int ColIndex { get; private set; }
        public int ButtonIndex { get; private set; }
    }

    public class GridDrawCellEventArgs : SyncfusionHandledEventArgs
    {
        public GridDrawCellEventArgs(Graphics g, Rectangle bounds, int row, int col, GridStyleInfo style) { Graphics = g; Bounds = bounds; RowIndex = row; ColIndex = col; Style = style; }
        public Graphics Graphics { get; private set; }
        public Rectangle Bounds { get; private set; }
        public int RowIndex { get; private set; }
        public int ColIndex { get; private set; }
        public GridStyleInfo Style { get; private set; }
        public bool Cancel { get { return Handled; } set { Handled = value; } }
        public GridCellRendererBase Renderer { get; internal set; }
    }
    public class GridDrawCellDisplayTextEventArgs : SyncfusionHandledEventArgs
    {
        public GridDrawCellDisplayTextEventArgs(Graphics g, string text, Rectangle rect, GridStyleInfo style, int row, int col) { Graphics = g; DisplayText = text; TextRectangle = rect; Style = style; RowIndex = row; ColIndex = col; }
        public int RowIndex { get; private set; }
        public int ColIndex { get; private set; }
        public Graphics Graphics { get; private set; }
        public string DisplayText { get; set; }
        public Rectangle TextRectangle { get; private set; }
        public GridStyleInfo Style { get; private set; }
        public bool Cancel { get { return Handled; } set { Handled = value; } }
    }

    public class GridResizingColumnsEventArgs : CancelEventArgs
    {
        public GridResizingColumnsEventArgs(GridRangeInfo cols, int width, GridResizeCellsReason reason) { Columns = cols; Width = width; Reason = reason; }
        public GridRangeInfo Columns { get; private set; }
        public int Width { get; set; }
        public GridResizeCellsReason Reason { get; private set; }
    }
    public class GridResizingRowsEventArgs : CancelEventArgs
    {
        public GridResizingRowsEventArgs(GridRangeInfo rows, int height, GridResizeCellsReason reason) { Rows = rows; Height = height; Reason = reason; }
        public GridRangeInfo Rows { get; private set; }
        public int Height { get; set; }
        public GridResizeCellsReason Reason { get; private set; }
    }

    public class GridRowColHidingEventArgs : CancelEventArgs
    {
        public GridRowColHidingEventArgs(int from, int to, bool[] values) { From = from; To = to; Values = values; }
        public int From { get; private set; }
        public int To { get; private set; }
        public bool[] Values { get; private set; }
    }

    public class GridCurrentCellValidateStringEventArgs : CancelEventArgs
    {
        public GridCurrentCellValidateStringEventArgs(string text) { Text = text; }
        public string Text { get; private set; }
    }

    public class GridCurrentCellShowingDropDownEventArgs : CancelEventArgs
    {
        public GridCurrentCellShowingDropDownEventArgs(Size size) { Size = size; }
        public Size Size { get; set; }
    }

    public class GridFilterBarTextChangedEventArgs : EventArgs
    {
        public GridFilterBarTextChangedEventArgs(int col, string text) { ColIndex = col; Text = text; }
        public int ColIndex { get; private set; }
        public string Text { get; private set; }
    }
}
