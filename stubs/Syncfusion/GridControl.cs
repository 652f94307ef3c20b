// Stand-in for the Syncfusion grid controls (GridControlBase, GridControl): plain painting, current cell, selection, editing, events.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Syncfusion.Drawing;

namespace Syncfusion.Windows.Forms.Grid
{
    public class GridControlBase : Control, ISupportInitialize
    {
        GridModel model;
        readonly VScrollBar vbar = new VScrollBar();
        readonly HScrollBar hbar = new HScrollBar();
        int topRow = 1, leftCol = 1, updateDepth;
        Rectangle? gridBounds;

        public GridControlBase() : this(new GridModel()) { }
        public GridControlBase(GridModel model)
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.Selectable | ControlStyles.ResizeRedraw, true);
            Model = model;
            CurrentCell = new GridCurrentCell(this);
            vbar.Dock = DockStyle.Right; hbar.Dock = DockStyle.Bottom;
            vbar.Scroll += (s, e) => TopRowIndex = FirstScrollRow + vbar.Value;
            hbar.Scroll += (s, e) => LeftColIndex = FirstScrollCol + hbar.Value;
            Controls.Add(vbar); Controls.Add(hbar);
            BackColor = SystemColors.Window;
            BaseStylesMap["Standard"].StyleInfo.Font = new GridFontInfo(Control.DefaultFont);
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public GridModel Model
        {
            get { return model; }
            set { model = value ?? new GridModel(); model.control = this; Invalidate(); }
        }

        // ---- properties kept on the model ----
        public virtual int RowCount { get { return model.RowCount; } set { model.RowCount = value; } }
        public virtual int ColCount { get { return model.ColCount; } set { model.ColCount = value; } }
        public GridStyleInfo this[int row, int col] { get { return model[row, col]; } set { model[row, col] = value; } }
        public GridStyleInfo TableStyle { get { return model.TableStyle; } }
        public GridBaseStylesMap BaseStylesMap { get { return model.BaseStylesMap; } }
        public GridStyleInfoIndexer RowStyles { get { return model.RowStyles; } }
        public GridStyleInfoIndexer ColStyles { get { return model.ColStyles; } }
        public GridModelRowColOperations Rows { get { return model.Rows; } }
        public GridModelRowColOperations Cols { get { return model.Cols; } }
        public GridHiddenIndexer HideRows { get { return model.Rows.Hidden; } }
        public GridHiddenIndexer HideCols { get { return model.Cols.Hidden; } }
        public GridModelRowColSizes ColWidths { get { return model.ColWidths; } }
        public GridModelRowColSizes RowHeights { get { return model.RowHeights; } }
        public GridSelectionsBase Selections { get { return model.Selections; } }
        public GridRangeInfoList CoveredRanges { get { return model.CoveredRanges; } }
        public GridModelCutPaste CutPaste { get { return model.CutPaste; } }
        public GridCellModelCollection CellModels { get { return model.CellModels; } }
        public GridProperties Properties { get { return model.Properties; } }
        public GridCurrentCell CurrentCell { get; private set; }
        public GridCellRendererBase CurrentCellRenderer { get { return CurrentCell.Renderer; } }
        public GridCommandStack CommandStack { get { return model.CommandStack; } }
        public MouseButtons SelectCellsMouseButtonsMask { get { return model.Options.SelectCellsMouseButtonsMask; } set { model.Options.SelectCellsMouseButtonsMask = value; } }
        public bool WantTabKey { get { return model.Options.WantTabKey; } set { model.Options.WantTabKey = value; } }
        public bool IgnoreReadOnly { get { return model.Options.IgnoreReadOnly; } set { model.Options.IgnoreReadOnly = value; } }
        public ScrollBar HScrollBar { get { return hbar; } }
        public ScrollBar VScrollBar { get { return vbar; } }
        public bool EndEdit() { return CurrentCell.EndEdit(); }
        /// <summary>Empties every cell; with clearStyles the cells' own styles go too.</summary>
        public void Clear(bool clearStyles) { if (RowCount > 0) model.ClearCells(GridRangeInfo.Rows(1, RowCount), clearStyles); } // the column headers stay (with no rows, Rows(1, 0) would be the header rows)
        public GridRangeInfo GridCellsRange { get { return GridRangeInfo.Cells(0, 0, RowCount, ColCount); } }
        public GridRangeInfo ViewLayout { get { return GridRangeInfo.Cells(TopRowIndex, LeftColIndex, RowCount, ColCount); } }

        public int DefaultRowHeight { get { return RowHeights.DefaultSize; } set { RowHeights.DefaultSize = value; } }
        public int DefaultColWidth { get { return ColWidths.DefaultSize; } set { ColWidths.DefaultSize = value; } }
        public bool ReadOnly { get { return model.ReadOnly; } set { model.ReadOnly = value; } }
        public GridSelectionFlags AllowSelection { get { return model.Options.AllowSelection; } set { model.Options.AllowSelection = value; } }
        public GridControllerOptions ControllerOptions { get { return model.Options.ControllerOptions; } set { model.Options.ControllerOptions = value; } }
        public GridCellActivateAction ActivateCurrentCellBehavior { get { return model.Options.ActivateCurrentCellBehavior; } set { model.Options.ActivateCurrentCellBehavior = value; } }
        public GridShowCurrentCellBorder ShowCurrentCellBorderBehavior { get { return model.Options.ShowCurrentCellBorderBehavior; } set { model.Options.ShowCurrentCellBorderBehavior = value; Invalidate(); } }
        public GridResizeCellsBehavior ResizeRowsBehavior { get { return model.Options.ResizeRowsBehavior; } set { model.Options.ResizeRowsBehavior = value; } }
        public GridResizeCellsBehavior ResizeColsBehavior { get { return model.Options.ResizeColsBehavior; } set { model.Options.ResizeColsBehavior = value; } }
        public GridDirectionType EnterKeyBehavior { get { return model.Options.EnterKeyBehavior; } set { model.Options.EnterKeyBehavior = value; } }
        public bool ExcelLikeCurrentCell { get { return model.Options.ExcelLikeCurrentCell; } set { model.Options.ExcelLikeCurrentCell = value; } }
        public bool ExcelLikeSelectionFrame { get { return model.Options.ExcelLikeSelectionFrame; } set { model.Options.ExcelLikeSelectionFrame = value; } }
        public bool AllowDragSelectedCols { get { return model.Options.AllowDragSelectedCols; } set { model.Options.AllowDragSelectedCols = value; } }
        public bool AllowDragSelectedRows { get { return model.Options.AllowDragSelectedRows; } set { model.Options.AllowDragSelectedRows = value; } }
        public GridFloatCellsMode FloatCellsMode { get { return model.Options.FloatCellsMode; } set { model.Options.FloatCellsMode = value; } }
        public GridRefreshCurrentCellBehavior RefreshCurrentCellBehavior { get { return model.Options.RefreshCurrentCellBehavior; } set { model.Options.RefreshCurrentCellBehavior = value; } }
        public Color AlphaBlendSelectionColor { get { return model.Options.AlphaBlendSelectionColor; } set { model.Options.AlphaBlendSelectionColor = value; } }
        public SelectionMode ListBoxSelectionMode { get { return model.Options.ListBoxSelectionMode; } set { model.Options.ListBoxSelectionMode = value; } }

        // ---- look and behaviour settings the designer files set; kept, most only for reading back ----
        public bool VerticalThumbTrack { get; set; }
        public bool HorizontalThumbTrack { get; set; }
        public bool ThemesEnabled { get; set; }
        public bool SmartSizeBox { get; set; }
        public bool AllowResizeToFit { get; set; }
        public bool UseRightToLeftCompatibleTextBox { get; set; }
        public bool DisplayHorizontalLines { get { return Properties.DisplayHorzLines; } set { Properties.DisplayHorzLines = value; } }
        public bool DisplayVerticalLines { get { return Properties.DisplayVertLines; } set { Properties.DisplayVertLines = value; } }
        public bool OptimizeInsertRemoveCells { get; set; }
        public static bool UseOldHiddenScrollLogic { get; set; }
        public bool AccelerateScrolling { get; set; }
        public GridBorderStyle DefaultGridBorderStyle { get { return model.Options.DefaultGridBorderStyle; } set { model.Options.DefaultGridBorderStyle = value; } }
        public BorderStyle BorderStyle { get; set; }
        public GridScrollbarMode VScrollBehavior { get; set; }
        public GridScrollbarMode HScrollBehavior { get; set; }
        public bool VScroll { get; set; }
        public bool HScroll { get; set; }
        public bool VScrollPixel { get; set; }
        public bool HScrollPixel { get; set; }
        public bool HorizontalScrollTips { get; set; }
        public bool VerticalScrollTips { get; set; }
        public bool ShowColumnHeaders { get { return Properties.ColHeaders; } set { Properties.ColHeaders = value; } }
        public bool ShowRowHeaders { get { return Properties.RowHeaders; } set { Properties.RowHeaders = value; } }
        public bool TransparentBackground { get; set; }
        public bool ResizeRowsToFitOnLoad { get; set; }
        public bool ShowCurrentCellBorder { get; set; }
        public bool UseListChangedEvent { get; set; }
        public bool SerializeCellsBehaviorDummy { get; set; }
        public GridSerializeCellsBehavior SerializeCellsBehavior { get; set; }
        public bool NumberedRowHeaders { get; set; }
        public bool NumberedColHeaders { get; set; }
        public bool MarkColHeader { get { return Properties.MarkColHeader; } set { Properties.MarkColHeader = value; } }
        public bool MarkRowHeader { get { return Properties.MarkRowHeader; } set { Properties.MarkRowHeader = value; } }
        public GridSortBehavior SortBehavior { get; set; }
        public Color GridLineColor { get { return Properties.GridLineColor; } set { Properties.GridLineColor = value; } }
        public Color BackgroundColor { get { return Properties.BackgroundColor; } set { Properties.BackgroundColor = value; } }
        /// <summary>The grid's BackColor is the cells' default color (the "Standard" base style).</summary>
        public override Color BackColor { get { return base.BackColor; } set { base.BackColor = value; BaseStylesMap["Standard"].StyleInfo.BackColor = value; } }
        public GridMarginsInfo Margins { get; set; }
        public Size MinResizeColSize { get; set; }
        public int MinResizeRowSize { get; set; }
        public GridRangeInfo[] RangeStyles { get; set; }
        public GridBaseStyle[] GridBaseStyles { get { var l = new List<GridBaseStyle>(); foreach (GridBaseStyle s in BaseStylesMap) l.Add(s); return l.ToArray(); } set { if (value != null) BaseStylesMap.AddRange(value); } }
        public GridColWidthEntries ColWidthEntries { get { return new GridColWidthEntries(ColWidths); } }
        public GridRowHeightEntries RowHeightEntries { get { return new GridRowHeightEntries(RowHeights); } }
        public GridBoundColumnsCollection GridBoundColumnsDummy { get { return null; } }

        public Rectangle GridBounds { get { return gridBounds ?? ClientRectangle; } set { gridBounds = value; } }
        public void ResetGridBounds() { gridBounds = null; Invalidate(); }

        int FirstScrollRow { get { return Rows.HeaderCount + Rows.FrozenCount + 1; } }
        int FirstScrollCol { get { return Cols.HeaderCount + Cols.FrozenCount + 1; } }
        public int TopRowIndex { get { return Math.Max(topRow, FirstScrollRow); } set { topRow = Math.Max(0, value); Invalidate(); } }
        public int LeftColIndex { get { return Math.Max(leftCol, FirstScrollCol); } set { leftCol = Math.Max(0, value); Invalidate(); } }

        // ---- events ----
        public event EventHandler<GridQueryCellInfoEventArgs> QueryCellInfo;
        public event EventHandler<GridPrepareViewStyleInfoEventArgs> PrepareViewStyleInfo;
        public event EventHandler<GridDrawCellEventArgs> DrawCell;
        public event EventHandler<GridDrawCellEventArgs> CellDrawn;
        public event EventHandler<GridDrawCellDisplayTextEventArgs> DrawCellDisplayText;
        public event EventHandler<GridCellClickEventArgs> CellClick;
        public event EventHandler<GridCellClickEventArgs> CellDoubleClick;
        public event EventHandler<GridCellMouseEventArgs> CellMouseDown;
        public event EventHandler<GridCellMouseEventArgs> CellMouseUp;
        public event EventHandler<CancelMouseEventArgs> GridControlMouseDown;
        public event EventHandler<CancelMouseEventArgs> GridControlMouseUp;
        public event EventHandler<GridCellButtonClickedEventArgs> CellButtonClicked;
        public event EventHandler<GridCellClickEventArgs> CheckBoxClick;
        public event EventHandler<GridCurrentCellMovingEventArgs> CurrentCellMoving;
        public event EventHandler<GridCurrentCellMovedEventArgs> CurrentCellMoved;
        public event EventHandler<GridCurrentCellActivatingEventArgs> CurrentCellActivating;
        public event EventHandler CurrentCellActivated;
        public event EventHandler CurrentCellChanged;
        public event EventHandler CurrentCellStartEditing;
        public event CancelEventHandler CurrentCellValidating;
        public event EventHandler CurrentCellValidated;
        public event EventHandler<GridCurrentCellValidateStringEventArgs> CurrentCellValidateString;
        public event CancelEventHandler CurrentCellAcceptedChanges;
        public event CancelEventHandler CurrentCellDeleting;
        public event KeyEventHandler CurrentCellKeyDown;
        public event KeyPressEventHandler CurrentCellKeyPress;
        public event EventHandler<GridCurrentCellShowingDropDownEventArgs> CurrentCellShowingDropDown;
        public event EventHandler<PopupClosedEventArgs> CurrentCellCloseDropDown;
        public event EventHandler<GridSelectionChangingEventArgs> SelectionChanging;
        public event EventHandler<GridSelectionChangedEventArgs> SelectionChanged;
        public event EventHandler<GridClearingCellsEventArgs> ClearingCells;
        public event EventHandler<GridCutPasteEventArgs> ClipboardCopy;
        public event EventHandler<GridCutPasteEventArgs> ClipboardPaste;
        public event EventHandler<GridCutPasteEventArgs> ClipboardCut;
        public event EventHandler<GridCutPasteEventArgs> ClipboardCanPaste;
        public event EventHandler<GridCutPasteEventArgs> ClipboardCanCopy;
        public event EventHandler<GridResizingColumnsEventArgs> ResizingColumns;
        public event EventHandler<GridResizingRowsEventArgs> ResizingRows;
        public event EventHandler<GridRowColHidingEventArgs> ColsHiding;
        public event EventHandler<GridRowColHidingEventArgs> RowsHiding;
        public event EventHandler TopRowChanged;
        public event EventHandler LeftColChanged;

        internal bool HasQueryCellInfo { get { return QueryCellInfo != null; } }
        internal void RaiseQueryCellInfo(GridQueryCellInfoEventArgs e) { if (QueryCellInfo != null) QueryCellInfo(this, e); }
        internal void RaiseClearingCells(GridClearingCellsEventArgs e) { if (ClearingCells != null) ClearingCells(this, e); }
        internal void RaiseSelectionChanging(GridSelectionChangingEventArgs e) { if (SelectionChanging != null) SelectionChanging(this, e); }
        internal void RaiseSelectionChanged(GridSelectionChangedEventArgs e) { if (SelectionChanged != null) SelectionChanged(this, e); }
        internal void RaiseClipboard(int kind, GridCutPasteEventArgs e)
        {
            var h = kind == 0 ? ClipboardCopy : kind == 1 ? ClipboardPaste : ClipboardCut;
            if (h != null) h(this, e);
        }
        internal bool Raise<T>(EventHandler<T> h, T e) where T : CancelEventArgs { if (h != null) h(this, e); return !e.Cancel; }
        internal bool RaiseMoving(int r, ref int c) { var e = new GridCurrentCellMovingEventArgs(r, c); bool ok = Raise(CurrentCellMoving, e); c = e.ColIndex; return ok; }
        internal bool RaiseActivating(int r, ref int c) { var e = new GridCurrentCellActivatingEventArgs(r, c); bool ok = Raise(CurrentCellActivating, e); c = e.ColIndex; return ok; }
        internal void RaiseMoved(int r, int c)
        {
            if (CurrentCellMoved != null) CurrentCellMoved(this, new GridCurrentCellMovedEventArgs(r, c));
            if (CurrentCellActivated != null) CurrentCellActivated(this, EventArgs.Empty);
        }
        internal bool RaiseValidate(string text)
        {
            if (CurrentCellValidateString != null) { var e = new GridCurrentCellValidateStringEventArgs(text); CurrentCellValidateString(this, e); if (e.Cancel) return false; }
            if (CurrentCellValidating != null) { var e = new CancelEventArgs(); CurrentCellValidating(this, e); if (e.Cancel) return false; }
            return true;
        }
        internal void RaiseAccepted()
        {
            if (CurrentCellValidated != null) CurrentCellValidated(this, EventArgs.Empty);
            if (CurrentCellAcceptedChanges != null) CurrentCellAcceptedChanges(this, new CancelEventArgs());
            if (CurrentCellChanged != null) CurrentCellChanged(this, EventArgs.Empty);
        }
        internal void RaiseStartEditing() { if (CurrentCellStartEditing != null) CurrentCellStartEditing(this, EventArgs.Empty); }

        // ---- update, refresh ----
        public void BeginUpdate() { updateDepth++; model.BeginUpdate(); }
        public void BeginUpdate(BeginUpdateOptions options) { BeginUpdate(); }
        public void EndUpdate() { if (updateDepth > 0) updateDepth--; model.EndUpdate(); }
        public void EndUpdate(bool refresh) { EndUpdate(); if (refresh) Refresh(); }
        public void BeginInit() { }
        public void EndInit() { }
        public void ResetVolatileData() { model.ResetVolatileData(); }
        public void RefreshRange(GridRangeInfo range) { Invalidate(); }
        public void RefreshRange(GridRangeInfo range, bool flag) { Invalidate(); }
        public void InvalidateRange(GridRangeInfo range) { Invalidate(); }
        public void UpdateScrollBars() { LayoutBars(); }
        public bool ClearCells(GridRangeInfoList ranges, bool clearStyle) { return model.ClearCells(ranges, clearStyle); }
        public bool ClearCells(GridRangeInfo range, bool clearStyle) { return model.ClearCells(range, clearStyle); }
        public void ScrollCellInView(int row, int col)
        {
            if (row >= FirstScrollRow && (row < TopRowIndex || row > LastVisible(true))) TopRowIndex = row;
            if (col >= FirstScrollCol && (col < LeftColIndex || col > LastVisible(false))) LeftColIndex = col;
        }
        public void ScrollCellInView(GridRangeInfo range) { ScrollCellInView(range.Top, range.Left); }

        // ---- layout ----
        /// <summary>The visible lines (fixed ones first) with their start positions.</summary>
        internal List<KeyValuePair<int, int>> Lines(bool rows)
        {
            var list = new List<KeyValuePair<int, int>>();
            var sizes = rows ? RowHeights : ColWidths;
            var ops = rows ? Rows : Cols;
            int count = rows ? RowCount : ColCount;
            int limit = rows ? GridBounds.Bottom : GridBounds.Right;
            int pos = rows ? GridBounds.Top : GridBounds.Left;
            int first = rows ? FirstScrollRow : FirstScrollCol;
            int start = rows ? TopRowIndex : LeftColIndex;
            for (int i = 0; i <= count && pos < limit; i++)
            {
                if (i >= first && i < start) continue;
                if (ops.IsHidden(i)) continue;
                int s = sizes[i];
                if (s <= 0) continue;
                list.Add(new KeyValuePair<int, int>(i, pos));
                pos += s;
            }
            return list;
        }
        int LastVisible(bool rows) { var l = Lines(rows); return l.Count > 0 ? l[l.Count - 1].Key : 0; }

        public Rectangle RangeInfoToRectangle(GridRangeInfo range)
        {
            int x = -1, y = -1, w = 0, h = 0;
            foreach (var c in Lines(false)) if (c.Key >= range.Left && c.Key <= range.Right) { if (x < 0) x = c.Value; w += ColWidths[c.Key]; }
            foreach (var r in Lines(true)) if (r.Key >= range.Top && r.Key <= range.Bottom) { if (y < 0) y = r.Value; h += RowHeights[r.Key]; }
            return x < 0 || y < 0 ? Rectangle.Empty : new Rectangle(x, y, w, h);
        }

        public bool PointToRowCol(Point pt, out int row, out int col) { return PointToRowCol(pt, out row, out col, 0); }
        public bool PointToRowCol(Point pt, out int row, out int col, int allowOutside)
        {
            row = col = -1;
            foreach (var r in Lines(true)) if (pt.Y >= r.Value && pt.Y < r.Value + RowHeights[r.Key]) row = r.Key;
            foreach (var c in Lines(false)) if (pt.X >= c.Value && pt.X < c.Value + ColWidths[c.Key]) col = c.Key;
            bool inside = row >= 0 && col >= 0;
            if (!inside) { row = Math.Max(row, 0); col = Math.Max(col, 0); }
            return inside;
        }

        void LayoutBars()
        {
            int rows = Math.Max(0, RowCount - FirstScrollRow + 1), cols = Math.Max(0, ColCount - FirstScrollCol + 1);
            vbar.Maximum = Math.Max(0, rows - 1); vbar.LargeChange = 1; vbar.Value = Math.Min(vbar.Maximum, Math.Max(0, TopRowIndex - FirstScrollRow));
            hbar.Maximum = Math.Max(0, cols - 1); hbar.LargeChange = 1; hbar.Value = Math.Min(hbar.Maximum, Math.Max(0, LeftColIndex - FirstScrollCol));
            vbar.Visible = VScrollBehavior != GridScrollbarMode.Disabled && RowHeights.GetTotal(0, RowCount) > Height;
            hbar.Visible = HScrollBehavior != GridScrollbarMode.Disabled && ColWidths.GetTotal(0, ColCount) > Width;
        }

        // ---- painting ----
        /// <summary>The style a cell is drawn with, after PrepareViewStyleInfo.</summary>
        internal GridStyleInfo ViewStyle(int row, int col)
        {
            var s = new GridStyleInfo(model[row, col]);
            if (PrepareViewStyleInfo != null) PrepareViewStyleInfo(this, new GridPrepareViewStyleInfoEventArgs(row, col, s));
            return s;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            LayoutBars();
            DrawGrid(e.Graphics, ClientRectangle, true);
            base.OnPaint(e);
        }

        public void DrawGrid(Graphics g, Rectangle clip, bool onScreen)
        {
            g.FillRectangle(new SolidBrush(Properties.BackgroundColor), clip);
            var rows = Lines(true); var cols = Lines(false);
            var covered = new HashSet<long>();
            foreach (var r in rows)
                foreach (var c in cols)
                {
                    if (covered.Contains(((long)r.Key << 32) | (uint)c.Key)) continue;
                    var bounds = new Rectangle(c.Value, r.Value, ColWidths[c.Key], RowHeights[r.Key]);
                    foreach (GridRangeInfo cr in CoveredRanges)
                        if (cr.Top == r.Key && cr.Left == c.Key)
                        {
                            var rect = RangeInfoToRectangle(cr);
                            if (!rect.IsEmpty) bounds = rect;
                            for (int i = cr.Top; i <= cr.Bottom; i++) for (int j = cr.Left; j <= cr.Right; j++) covered.Add(((long)i << 32) | (uint)j);
                        }
                    DrawOneCell(g, bounds, r.Key, c.Key, onScreen);
                }
            if (onScreen && CurrentCell.HasCurrentCell && ShowCurrentCellBorderBehavior != GridShowCurrentCellBorder.HideAlways)
            {
                var rect = RangeInfoToRectangle(CurrentCell.RangeInfo);
                if (!rect.IsEmpty) using (var p = new Pen(Focused ? Color.Black : Color.Gray, 2)) g.DrawRectangle(p, rect.X + 1, rect.Y + 1, rect.Width - 2, rect.Height - 2);
            }
        }

        readonly Dictionary<string, GridCellRendererBase> renderers = new Dictionary<string, GridCellRendererBase>();
        internal GridCellRendererBase RendererFor(string type)
        {
            GridCellRendererBase r;
            if (renderers.TryGetValue(type, out r)) return r;
            var cm = CellModels[type] as GridCellModelBase;
            r = cm != null ? cm.CreateRenderer(this) : type == "ComboBox" ? new GridComboBoxCellRenderer(this, null) : new GridCellRendererBase(this, null);
            renderers[type] = r;
            return r;
        }

        void DrawOneCell(Graphics g, Rectangle bounds, int row, int col, bool onScreen)
        {
            var style = ViewStyle(row, col);
            var renderer = RendererFor(style.CellType);
            var de = new GridDrawCellEventArgs(g, bounds, row, col, style) { Renderer = renderer };
            if (DrawCell != null) DrawCell(this, de);
            if (!de.Handled)
            {
                renderer.Draw(g, bounds, row, col, style);
                if (onScreen && row > 0 && col > 0 && IsSelected(row, col)) using (var b = new SolidBrush(Color.FromArgb(64, SystemColors.Highlight))) g.FillRectangle(b, bounds);
            }
            if (CellDrawn != null) CellDrawn(this, de);
        }

        internal void DrawPlain(Graphics g, Rectangle bounds, int row, int col, GridStyleInfo style)
        {
            {
                var interior = style.Interior;
                using (var brush = interior.CreateBrush(bounds)) g.FillRectangle(brush, bounds);
                var textColor = style.TextColor;  // Enabled only keeps the current cell off a cell; it leaves the look alone
                var type = style.CellType;
                var inner = Rectangle.Inflate(bounds, -2, -1);
                if (type == "CheckBox")
                {
                    var box = new Rectangle(bounds.X + 3, bounds.Y + (bounds.Height - 13) / 2, 13, 13);
                    if (style.HorizontalAlignment == GridHorizontalAlignment.Center) box.X = bounds.X + (bounds.Width - 13) / 2;
                    ControlPaint.DrawCheckBox(g, box, IsChecked(style) ? ButtonState.Checked : ButtonState.Normal);
                    inner = new Rectangle(box.Right + 2, bounds.Y, Math.Max(0, bounds.Right - box.Right - 2), bounds.Height);
                    DrawText(g, style.Description ?? "", inner, style, textColor);
                }
                else if (type == "RadioButton" && row > Rows.HeaderCount)
                {
                    // One radio button per ChoiceList entry side by side (a header cell keeps its text); the cell value is the index of the chosen one (-1: none).
                    int n = Math.Max(1, style.ChoiceList != null ? style.ChoiceList.Count : 0), chosen;
                    if (!int.TryParse(Convert.ToString(style.CellValue), out chosen)) chosen = -1;
                    for (int i = 0; i < n; i++)
                        ControlPaint.DrawRadioButton(g, new Rectangle(bounds.X + (2 * i + 1) * bounds.Width / (2 * n) - 6, bounds.Y + (bounds.Height - 13) / 2, 13, 13), i == chosen ? ButtonState.Checked : ButtonState.Normal);
                }
                else if (type == "PushButton")
                {
                    ControlPaint.DrawButton(g, Rectangle.Inflate(bounds, -1, -1), ButtonState.Normal);
                    DrawText(g, style.Description ?? style.Text, inner, style, textColor, true);
                }
                else
                {
                    if (style.Image != null) g.DrawImage(style.Image, style.ImageSizeMode == GridImageSizeMode.Stretch ? bounds : new Rectangle(bounds.Location, style.Image.Size));
                    var text = style.FormattedText;
                    if (type == "ComboBox") text = ComboDisplay(style, text);
                    var te = new GridDrawCellDisplayTextEventArgs(g, text, inner, style, row, col);
                    if (DrawCellDisplayText != null) DrawCellDisplayText(this, te);
                    if (!te.Handled) DrawText(g, te.DisplayText, inner, style, textColor);
                    if (type == "ComboBox" && style.ShowButtons != GridShowButtons.Hide && CurrentCell.RowIndex == row && CurrentCell.ColIndex == col)
                        ControlPaint.DrawComboButton(g, new Rectangle(bounds.Right - 16, bounds.Y + 1, 15, bounds.Height - 2), ButtonState.Normal);
                }
                using (var p = new Pen(Properties.GridLineColor))
                {
                    var b = style.Borders;
                    if (Properties.DisplayVertLines && (b.Right == null || !b.Right.IsEmpty)) { p.Color = b.Right != null && b.Right.Style != GridBorderStyle.Standard ? b.Right.Color : Properties.GridLineColor; g.DrawLine(p, bounds.Right - 1, bounds.Top, bounds.Right - 1, bounds.Bottom - 1); }
                    if (Properties.DisplayHorzLines && (b.Bottom == null || !b.Bottom.IsEmpty)) { p.Color = b.Bottom != null && b.Bottom.Style != GridBorderStyle.Standard ? b.Bottom.Color : Properties.GridLineColor; g.DrawLine(p, bounds.Left, bounds.Bottom - 1, bounds.Right - 1, bounds.Bottom - 1); }
                }
            }
        }

        static void DrawText(Graphics g, string text, Rectangle r, GridStyleInfo style, Color color, bool center = false)
        {
            if (string.IsNullOrEmpty(text)) return;
            var flags = TextFormatFlags.NoPrefix | TextFormatFlags.EndEllipsis;
            var h = center ? GridHorizontalAlignment.Center : style.HorizontalAlignment;
            flags |= h == GridHorizontalAlignment.Center ? TextFormatFlags.HorizontalCenter : h == GridHorizontalAlignment.Right ? TextFormatFlags.Right : TextFormatFlags.Left;
            var v = style.VerticalAlignment;
            flags |= center || v == GridVerticalAlignment.Middle ? TextFormatFlags.VerticalCenter : v == GridVerticalAlignment.Bottom ? TextFormatFlags.Bottom : TextFormatFlags.Top;
            if (style.WrapText) flags |= TextFormatFlags.WordBreak;
            using (var f = style.GdipFont) TextRenderer.DrawText(g, text, f, r, color, flags);
        }

        /// <summary>A combo box cell shows the display member of the entry whose value member it holds.</summary>
        internal static string ComboDisplay(GridStyleInfo style, string text)
        {
            var list = style.DataSource as System.Collections.IList ?? (style.DataSource as IListSource)?.GetList();
            if (list == null || string.IsNullOrEmpty(style.DisplayMember) || string.IsNullOrEmpty(style.ValueMember)) return text;
            foreach (var item in list)
            {
                var props = TypeDescriptor.GetProperties(item);
                var vp = props[style.ValueMember]; var dp = props[style.DisplayMember];
                if (vp != null && dp != null && Convert.ToString(vp.GetValue(item)) == text) return Convert.ToString(dp.GetValue(item));
            }
            return text;
        }

        internal static bool IsChecked(GridStyleInfo style)
        {
            var v = style.CellValue;
            if (v is bool) return (bool)v;
            var s = Convert.ToString(v);
            return s == style.CheckBoxOptions.CheckedValue || string.Equals(s, "True", StringComparison.OrdinalIgnoreCase);
        }

        internal bool IsSelected(int row, int col)
        {
            foreach (GridRangeInfo r in Selections) if (r.Contains(row, col)) return true;
            return false;
        }

        // ---- mouse and keys ----
        int resizeCol = -1, resizeRow = -1, resizeStart, selAnchorRow = -1, selAnchorCol = -1;
        GridRangeInfoType selKind = GridRangeInfoType.Empty; // what a drag with the left button selects from the anchor (none when Empty)
        GridRangeInfo dragRange; // the range the mouse down or the last drag step put in

        /// <summary>The rows, columns or cells from the anchor to (row, col).</summary>
        GridRangeInfo AnchorRange(GridRangeInfoType kind, int row, int col)
        {
            if (kind == GridRangeInfoType.Rows) return GridRangeInfo.Rows(selAnchorRow, row);
            if (kind == GridRangeInfoType.Cols) return GridRangeInfo.Cols(selAnchorCol, col);
            return kind == GridRangeInfoType.Table ? GridRangeInfo.Table() : GridRangeInfo.Cells(selAnchorRow, selAnchorCol, row, col);
        }

        int BorderAt(Point p, bool rows)
        {
            foreach (var l in Lines(rows))
            {
                if (l.Key > 0 && !(rows ? l.Key <= Rows.HeaderCount : l.Key <= Cols.HeaderCount) && false) continue;
                int end = l.Value + (rows ? RowHeights[l.Key] : ColWidths[l.Key]);
                if (Math.Abs((rows ? p.Y : p.X) - end) <= 2) return l.Key;
            }
            return -1;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            Focus();
            var ce = new CancelMouseEventArgs(e);
            if (GridControlMouseDown != null) GridControlMouseDown(this, ce);
            base.OnMouseDown(e);
            if (ce.Cancel) return;
            int row, col;
            if (!PointToRowCol(e.Location, out row, out col)) return;
            if (row <= Rows.HeaderCount && (col = col) >= 0)
            {
                int b = BorderAt(e.Location, false);
                if (b >= 0 && e.Button == MouseButtons.Left) { resizeCol = b; resizeStart = e.X - ColWidths[b]; return; }
            }
            if (col <= Cols.HeaderCount)
            {
                int b = BorderAt(e.Location, true);
                if (b >= 0 && e.Button == MouseButtons.Left) { resizeRow = b; resizeStart = e.Y - RowHeights[b]; return; }
            }
            if (CellMouseDown != null) CellMouseDown(this, new GridCellMouseEventArgs(row, col, e));
            if ((e.Button & model.Options.SelectCellsMouseButtonsMask) == 0) return;
            var flags = AllowSelection;
            var mode = model.Options.ListBoxSelectionMode;
            var kind = GridRangeInfoType.Empty;
            if (row <= Rows.HeaderCount && col <= Cols.HeaderCount) { if ((flags & GridSelectionFlags.Table) != 0) kind = GridRangeInfoType.Table; }
            else if (row <= Rows.HeaderCount) { if ((flags & GridSelectionFlags.Column) != 0) kind = GridRangeInfoType.Cols; }
            else if (col <= Cols.HeaderCount) { if ((flags & GridSelectionFlags.Row) != 0) kind = GridRangeInfoType.Rows; }
            else
            {
                CurrentCell.MoveTo(row, col);
                if (flags != GridSelectionFlags.None) kind = mode != SelectionMode.None ? GridRangeInfoType.Rows : (flags & GridSelectionFlags.Cell) != 0 ? GridRangeInfoType.Cells : GridRangeInfoType.Empty; // a list box selects whole rows
            }
            // Shift extends from the anchor, Ctrl adds: as the flags allow, or a list box that takes several rows; a list box of one row takes neither.
            bool multiList = mode == SelectionMode.MultiSimple || mode == SelectionMode.MultiExtended, oneList = mode == SelectionMode.One;
            bool shift = (ModifierKeys & Keys.Shift) != 0 && !oneList && (multiList || (flags & GridSelectionFlags.Shift) != 0) && selAnchorRow >= 0 && kind != GridRangeInfoType.Empty;
            bool add = (ModifierKeys & Keys.Control) != 0 && !oneList && (multiList || (flags & GridSelectionFlags.Multiple) != 0);
            if (!shift) { selAnchorRow = row; selAnchorCol = col; }
            selKind = kind; dragRange = null;
            // a plain click into a cell only moves the current cell; a drag from there selects
            var range = kind == GridRangeInfoType.Empty || (kind == GridRangeInfoType.Cells && !shift && !add) ? null : AnchorRange(kind, row, col);
            if (range == null) { if (!add) Selections.Clear(); return; }
            if (add && !shift) // Ctrl on a selected range (or rows of a selected block) takes it out
                foreach (GridRangeInfo r in Selections.Ranges)
                    if (r.Equals(range) || (r.IsRows && range.IsRows && r.Contains(range))) { Selections.Select(range, false, r, false, GridSelectionReason.MouseDown); selKind = GridRangeInfoType.Empty; return; }
            if (Selections.Select(range, true, null, !add, GridSelectionReason.MouseDown) || Selections.Ranges.Contains(range)) dragRange = range; // a click that selects anew reports only the new range (no Clear, as the grid's Escape does)
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (resizeCol >= 0) { Cursor = Cursors.VSplit; return; }
            if (resizeRow >= 0) { Cursor = Cursors.HSplit; return; }
            int row, col;
            bool inside = PointToRowCol(e.Location, out row, out col);
            Cursor = row <= Rows.HeaderCount && BorderAt(e.Location, false) >= 0 ? Cursors.VSplit : col <= Cols.HeaderCount && BorderAt(e.Location, true) >= 0 ? Cursors.HSplit : Cursors.Default;
            if (e.Button == MouseButtons.Left && selKind != GridRangeInfoType.Empty && selKind != GridRangeInfoType.Table && inside)
            {
                // dragging puts the range from the anchor to the mouse in place of the one the mouse down (or last step) put in
                row = Math.Max(row, Rows.HeaderCount + 1); col = Math.Max(col, Cols.HeaderCount + 1);
                var range = model.Options.ListBoxSelectionMode == SelectionMode.One ? GridRangeInfo.Row(row) : AnchorRange(selKind, row, col);
                if (dragRange == null && selKind == GridRangeInfoType.Cells && range.Height == 1 && range.Width == 1) return; // still in the clicked cell
                if (!range.Equals(dragRange) && Selections.Select(range, true, dragRange, false, GridSelectionReason.MouseMove)) dragRange = range;
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            selKind = GridRangeInfoType.Empty; dragRange = null;
            if (resizeCol >= 0)
            {
                var re = new GridResizingColumnsEventArgs(GridRangeInfo.Col(resizeCol), Math.Max(0, e.X - resizeStart), GridResizeCellsReason.MouseUp);
                if (Raise(ResizingColumns, re)) ColWidths[resizeCol] = re.Width;
                resizeCol = -1; base.OnMouseUp(e); return;
            }
            if (resizeRow >= 0)
            {
                var re = new GridResizingRowsEventArgs(GridRangeInfo.Row(resizeRow), Math.Max(0, e.Y - resizeStart), GridResizeCellsReason.MouseUp);
                if (Raise(ResizingRows, re)) RowHeights[resizeRow] = re.Height;
                resizeRow = -1; base.OnMouseUp(e); return;
            }
            if (GridControlMouseUp != null) GridControlMouseUp(this, new CancelMouseEventArgs(e));
            base.OnMouseUp(e);
            int row, col;
            if (!PointToRowCol(e.Location, out row, out col)) return;
            if (CellMouseUp != null) CellMouseUp(this, new GridCellMouseEventArgs(row, col, e));
            var ce = new GridCellClickEventArgs(row, col, e);
            if (!Raise(CellClick, ce)) return;
            var style = model[row, col];
            if (row > Rows.HeaderCount && col > Cols.HeaderCount && style.Enabled && !ReadOnly && !style.ReadOnly)
            {
                if (style.CellType == "CheckBox" && e.Button == MouseButtons.Left)
                {
                    if (!Raise(CheckBoxClick, new GridCellClickEventArgs(row, col, e))) return;
                    var o = style.CheckBoxOptions;
                    object v = style.CellValue;
                    bool isBool = v is bool || style.CellValueType == typeof(bool);
                    bool now = IsChecked(style);
                    style.CellValue = isBool ? (object)!now : (now ? o.UncheckedValue : o.CheckedValue);
                    RaiseAccepted();
                }
                else if (style.CellType == "PushButton")
                    Raise(CellButtonClicked, new GridCellButtonClickedEventArgs(row, col, 0));
                else if (style.CellType == "ComboBox" && e.X > RangeInfoToRectangle(GridRangeInfo.Cell(row, col)).Right - 16)
                    CurrentCell.BeginEdit();
            }
            else if (row <= Rows.HeaderCount && col > Cols.HeaderCount && style.CellType == "ComboBox" && style.Enabled && e.X > RangeInfoToRectangle(GridRangeInfo.Cell(row, col)).Right - 16 && CurrentCell.MoveTo(row, col))
                CurrentCell.BeginEdit();  // a combo box in a column header (a unit choice) opens the same way
            if (e.Button == MouseButtons.Left && SortBehavior == GridSortBehavior.SingleClick && row <= Rows.HeaderCount && col > Cols.HeaderCount) SortColumn(col);
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            int b = BorderAt(e.Location, false), row, col;
            PointToRowCol(e.Location, out row, out col);
            if (row <= Rows.HeaderCount && b >= 0)
            {
                var re = new GridResizingColumnsEventArgs(GridRangeInfo.Col(b), ColWidths[b], GridResizeCellsReason.DoubleClick);
                if (Raise(ResizingColumns, re)) ColWidths.ResizeToFit(GridRangeInfo.Col(b), GridResizeToFitOptions.IncludeHeaders);
                return;
            }
            if (!Raise(CellDoubleClick, new GridCellClickEventArgs(row, col, e))) return;
            if (row <= Rows.HeaderCount && col > Cols.HeaderCount && SortBehavior == GridSortBehavior.DoubleClick) { SortColumn(col); return; }
            if (row > Rows.HeaderCount && col > Cols.HeaderCount) CurrentCell.BeginEdit();
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            TopRowIndex = Math.Max(FirstScrollRow, Math.Min(RowCount, TopRowIndex - Math.Sign(e.Delta) * 3));
        }

        /// <summary>Sorting a plain grid is left to the callers; the data-bound grid sorts its view.</summary>
        public virtual void SortColumn(int col) { }

        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode) { case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right: case Keys.Tab: case Keys.Enter: return true; }
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (CurrentCellKeyDown != null) CurrentCellKeyDown(this, e);
            if (e.Handled) return;
            int r = CurrentCell.RowIndex, c = CurrentCell.ColIndex;
            if (e.Control && e.KeyCode == Keys.C) { CutPaste.Copy(); e.Handled = true; return; }
            if (e.Control && e.KeyCode == Keys.X) { CutPaste.Cut(); e.Handled = true; return; }
            if (e.Control && e.KeyCode == Keys.V) { CutPaste.Paste(); e.Handled = true; return; }
            if (e.KeyCode == Keys.Delete)
            {
                var de = new CancelEventArgs();
                if (CurrentCellDeleting != null) CurrentCellDeleting(this, de);
                if (!de.Cancel) { GridRangeInfoList l; Selections.GetSelectedRanges(out l, true); ClearCells(l, false); }
                return;
            }
            if (e.KeyCode == Keys.F2) { CurrentCell.BeginEdit(); return; }
            switch (e.KeyCode)
            {
                case Keys.Up: r--; break;
                case Keys.Down: r++; break;
                case Keys.Left: c--; break;
                case Keys.Right: case Keys.Tab: c++; break;
                case Keys.Enter: if (EnterKeyBehavior == GridDirectionType.Right) c++; else if (EnterKeyBehavior != GridDirectionType.None) r++; break;
                default: return;
            }
            if (c > ColCount && model.Options.WrapCellBehavior == GridWrapCellBehavior.WrapRow) { c = Cols.HeaderCount + 1; r++; }
            r = Math.Max(Rows.HeaderCount + 1, Math.Min(RowCount, r)); c = Math.Max(Cols.HeaderCount + 1, Math.Min(ColCount, c));
            if (CurrentCell.MoveTo(r, c)) { Selections.Clear(); ScrollCellInView(r, c); }
            e.Handled = true;
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (CurrentCellKeyPress != null) CurrentCellKeyPress(this, e);
            if (e.Handled || char.IsControl(e.KeyChar) || !CurrentCell.HasCurrentCell) return;
            if (CurrentCell.BeginEdit() && CurrentCell.Renderer.Control is TextBox)
            {
                var tb = (TextBox)CurrentCell.Renderer.Control;
                tb.Text = e.KeyChar.ToString(); tb.SelectionStart = 1;
            }
        }

        internal bool RaiseShowingDropDown()
        {
            var e = new GridCurrentCellShowingDropDownEventArgs(new Size(150, 120));
            return Raise(CurrentCellShowingDropDown, e);
        }
        internal void RaiseCloseDropDown(PopupCloseType type) { if (CurrentCellCloseDropDown != null) CurrentCellCloseDropDown(this, new PopupClosedEventArgs(type)); }

        /// <summary>Asks ColsHiding (RowsHiding) before a line is hidden or shown.</summary>
        internal bool AskHiding(bool rows, int index, bool hide)
        {
            return Raise(rows ? RowsHiding : ColsHiding, new GridRowColHidingEventArgs(index, index, new[] { hide }));
        }
    }

    public class GridControl : GridControlBase
    {
        public GridControl() { }
        public GridControl(GridModel model) : base(model) { }
        public GridData Data { get { return Model.Data; } }
    }

    public class GridColWidthEntries
    {
        readonly GridModelRowColSizes sizes;
        internal GridColWidthEntries(GridModelRowColSizes sizes) { this.sizes = sizes; }
        public void AddRange(GridColWidth[] widths) { foreach (var w in widths) sizes[w.Index] = w.Width; }
    }
    public class GridRowHeightEntries
    {
        readonly GridModelRowColSizes sizes;
        internal GridRowHeightEntries(GridModelRowColSizes sizes) { this.sizes = sizes; }
        public void AddRange(GridRowHeight[] heights) { foreach (var h in heights) sizes[h.Index] = h.Height; }
    }

    public class GridColWidth
    {
        public GridColWidth() { }
        public GridColWidth(int index, int width) { Index = index; Width = width; }
        public int Index { get; set; }
        public int Width { get; set; }
    }
    public class GridRowHeight
    {
        public GridRowHeight() { }
        public GridRowHeight(int index, int height) { Index = index; Height = height; }
        public int Index { get; set; }
        public int Height { get; set; }
    }
}
