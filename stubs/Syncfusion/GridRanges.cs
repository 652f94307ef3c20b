// Stand-in for the Syncfusion grid's cell ranges, range lists and enumerations (only what the callers use).
using System;
using System.Collections;
using System.Collections.Generic;

namespace Syncfusion.Windows.Forms.Grid
{
    public enum GridRangeInfoType { Empty, Cells, Rows, Cols, Table }

    public class GridRangeInfo
    {
        public GridRangeInfoType RangeType;
        public int Top, Left, Bottom, Right;

        public GridRangeInfo() { RangeType = GridRangeInfoType.Empty; }
        GridRangeInfo(GridRangeInfoType t, int top, int left, int bottom, int right)
        {
            RangeType = t;
            Top = Math.Min(top, bottom); Bottom = Math.Max(top, bottom);
            Left = Math.Min(left, right); Right = Math.Max(left, right);
        }

        public static GridRangeInfo Empty { get { return new GridRangeInfo(); } }
        public static GridRangeInfo Cell(int row, int col) { return Cells(row, col, row, col); }
        public static GridRangeInfo Cells(int top, int left, int bottom, int right) { return new GridRangeInfo(GridRangeInfoType.Cells, top, left, bottom, right); }
        public static GridRangeInfo Row(int row) { return Rows(row, row); }
        public static GridRangeInfo Rows(int top, int bottom) { return new GridRangeInfo(GridRangeInfoType.Rows, top, 0, bottom, int.MaxValue / 2); }
        public static GridRangeInfo Col(int col) { return Cols(col, col); }
        public static GridRangeInfo Cols(int left, int right) { return new GridRangeInfo(GridRangeInfoType.Cols, 0, left, int.MaxValue / 2, right); }
        public static GridRangeInfo Table() { return new GridRangeInfo(GridRangeInfoType.Table, 0, 0, int.MaxValue / 2, int.MaxValue / 2); }

        public bool IsEmpty { get { return RangeType == GridRangeInfoType.Empty; } }
        public bool IsCells { get { return RangeType == GridRangeInfoType.Cells; } }
        public bool IsRows { get { return RangeType == GridRangeInfoType.Rows; } }
        public bool IsCols { get { return RangeType == GridRangeInfoType.Cols; } }
        public bool IsTable { get { return RangeType == GridRangeInfoType.Table; } }
        public int Height { get { return Bottom - Top + 1; } }
        public int Width { get { return Right - Left + 1; } }

        /// <summary>The range limited to the given cells (rows, columns and table become cells).</summary>
        public GridRangeInfo ExpandRange(int top, int left, int bottom, int right)
        {
            if (IsEmpty) return this;
            return Cells(Math.Max(Top, top), Math.Max(Left, left), Math.Min(Bottom, bottom), Math.Min(Right, right));
        }

        public bool Contains(int row, int col) { return !IsEmpty && row >= Top && row <= Bottom && col >= Left && col <= Right; }
        public bool Contains(GridRangeInfo r) { return !IsEmpty && !r.IsEmpty && r.Top >= Top && r.Bottom <= Bottom && r.Left >= Left && r.Right <= Right; }
        public bool IntersectsWith(GridRangeInfo r)
        {
            return !IsEmpty && !r.IsEmpty && r.Left <= Right && r.Right >= Left && r.Top <= Bottom && r.Bottom >= Top;
        }

        public static bool operator ==(GridRangeInfo a, GridRangeInfo b) { return ReferenceEquals(a, b) || (!ReferenceEquals(a, null) && a.Equals(b)); }
        public static bool operator !=(GridRangeInfo a, GridRangeInfo b) { return !(a == b); }
        public override bool Equals(object obj)
        {
            var r = obj as GridRangeInfo;
            return r != null && r.RangeType == RangeType && r.Top == Top && r.Left == Left && r.Bottom == Bottom && r.Right == Right;
        }
        public override int GetHashCode() { return Top ^ (Left << 8) ^ (Bottom << 16) ^ (Right << 24); }
        public override string ToString() { return RangeType + "(" + Top + "," + Left + "," + Bottom + "," + Right + ")"; }
    }

    public class GridRangeInfoList : CollectionBase
    {
        public static GridRangeInfoList Empty { get { return new GridRangeInfoList(); } }
        public GridRangeInfoList() { }
        public GridRangeInfoList(GridRangeInfo[] ranges) { foreach (var r in ranges) Add(r); }

        public GridRangeInfo this[int index] { get { return (GridRangeInfo)List[index]; } set { List[index] = value; } }
        public int Add(GridRangeInfo range) { return List.Add(range); }
        public void AddRange(GridRangeInfoList ranges) { foreach (GridRangeInfo r in ranges) Add(r); }
        public void Remove(GridRangeInfo range)
        {
            for (int i = Count - 1; i >= 0; i--) if (this[i].Equals(range)) { RemoveAt(i); return; }
        }
        public bool Contains(GridRangeInfo range) { foreach (GridRangeInfo r in this) if (r.Equals(range)) return true; return false; }
        public int IndexOf(GridRangeInfo range) { for (int i = 0; i < Count; i++) if (this[i].Equals(range)) return i; return -1; }
        public bool AnyRangeIntersects(GridRangeInfo range) { foreach (GridRangeInfo r in this) if (r.IntersectsWith(range)) return true; return false; }
        public bool AnyRangeContains(GridRangeInfo range) { foreach (GridRangeInfo r in this) if (r.Contains(range)) return true; return false; }
        /// <summary>The last range added is the active one.</summary>
        public GridRangeInfo ActiveRange { get { return Count > 0 ? this[Count - 1] : GridRangeInfo.Empty; } }
        public GridRangeInfoList Clone() { var l = new GridRangeInfoList(); l.AddRange(this); return l; }
    }

    [Flags] public enum GridSelectionFlags { None = 0, Row = 1, Column = 2, Table = 4, Cell = 8, Multiple = 16, Shift = 32, Keyboard = 64, AlphaBlend = 128, Alt = 256, Any = 511 }
    public enum GridSelectionReason { Other, MouseDown, MouseMove, MouseUp, SetCurrentCell, SelectRange, Clear, KeyPressed }
    public enum GridHorizontalAlignment { Left = 0, Right = 1, Center = 2 }
    public enum GridVerticalAlignment { Top = 0, Bottom = 1, Middle = 2 }
    public enum GridTextAlign { Default, Left, Right, Center }
    public enum GridBorderStyle { None, Solid, Dash, DashDot, DashDotDot, Dotted, Standard, Custom, Solid3D }
    public enum GridBorderWeight { Thin = 1, Medium = 2, Thick = 3 }
    [Flags] public enum GridClipboardFlags { None = 0, CopyText = 1, CopyStyles = 2, PasteText = 8, NoAppendRows = 512, NoAppendCols = 1024 }
    [Flags] public enum GridCutPasteFlags { None = 0, NoClear = 1 }
    [Flags] public enum GridResizeToFitOptions { None = 0, IncludeCoveredCells = 1, ResizeCoveredCells = 2, IncludeHeaders = 4, NoShrinkSize = 8 }
    public enum GridResizeCellsReason { None = 0, MouseDown = 1, MouseMove = 2, MouseUp = 3, HideCells = 4, DoubleClick = 5 }
    [Flags] public enum GridResizeCellsBehavior { None = 0, ResizeSingle = 1, OutlineHeaders = 2, InsideGrid = 4, ResizeAll = 7 }
    [Flags] public enum GridControllerOptions { None = 0, ClickCells = 1, SelectCells = 2, OleDataSource = 4, OleDropTarget = 8, ResizeCells = 16, PageKeys = 32, MouseOver = 64, All = 127 }
    public enum GridShowCurrentCellBorder { AlwaysVisible = 0, HideAlways = 1, GrayWhenLostFocus = 2, GotFocus = 3, WhenGridActive = 4, VisibleWhenGridFocused = 5, VisibleWhenFocused = 6 }
    [Flags] public enum GridCellActivateAction { None = 0, SetCurrent = 1, ClickOnCell = 2, DblClickOnCell = 4, SelectAll = 8 }
    public enum GridWrapCellBehavior { None = 0, WrapRow = 1 }
    public enum GridDirectionType { None, Left, Right, Top, Bottom, Up, Down }
    public enum GridShowButtons { Hide = 0, ShowCurrentRow = 1, ShowCurrentCell = 2, Show = 4 }
    public enum GridDropDownStyle { Editable, Exclusive, AutoComplete }
    public enum GridSortBehavior { None, SingleClick, DoubleClick }
    public enum GridSerializeCellsBehavior { DoNotSerializeCells, SerializeIntoCode, SerializeAsRangeStylesIntoCode }
    public enum GridScrollbarMode { Automatic, Enabled, Disabled, Shared }
    public enum GridRefreshCurrentCellBehavior { None, RefreshCell, RefreshRow }
    public enum GridFloatCellsMode { None, OnDemandCalculation, BeforeDisplayCalculation }
    public enum GridImageSizeMode { Normal, Stretch }
    [Flags] public enum GridDragDropFlags { Disabled = 0, Text = 1, Styles = 2, TextOnly = 8, NoAppendRows = 512, NoAppendCols = 1024 }
    public enum GridCellAppearance { Flat, Raised, Sunken }
    public enum GridCheckBoxState { Unchecked, Checked, Indeterminate }

    public static class GridCellTypeName
    {
        public const string CheckBox = "CheckBox", ComboBox = "ComboBox", Static = "Static", TextBox = "TextBox", PushButton = "PushButton", Header = "Header";
    }
}
