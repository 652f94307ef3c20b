// Stand-in for the Syncfusion grid model: cell store, row/column counts and sizes, selections, cut/paste (only what the callers use).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

namespace Syncfusion.Windows.Forms.Grid
{
    /// <summary>Where a data-bound grid takes its values from.</summary>
    internal interface IGridBoundData
    {
        bool TryGetValue(int row, int col, out object value);
        bool TrySetValue(int row, int col, object value);
        int RowCount { get; }
        int ColCount { get; }
        GridStyleInfo ColumnStyle(int row, int col);
    }

    public class GridModel : IDisposable
    {
        readonly Dictionary<long, Dictionary<string, object>> cells = new Dictionary<long, Dictionary<string, object>>();
        int rowCount, colCount;
        internal IGridBoundData bound;
        internal GridControlBase control;
        int updateDepth;
        bool querying;

        public GridModel()
        {
            BaseStylesMap = new GridBaseStylesMap();
            TableStyle = new GridStyleInfo();
            RowStyles = new GridStyleInfoIndexer(this);
            ColStyles = new GridStyleInfoIndexer(this);
            Rows = new GridModelRowColOperations(this, true);
            Cols = new GridModelRowColOperations(this, false);
            RowHeights = new GridModelRowColSizes(this, true, 20);
            ColWidths = new GridModelRowColSizes(this, false, 65);
            Selections = new GridSelectionsBase(this);
            CoveredRanges = new GridRangeInfoList();
            SelectedRanges = Selections.Ranges;
            CutPaste = new GridModelCutPaste(this);
            Options = new GridModelOptions();
            Properties = new GridProperties();
            CommandStack = new GridCommandStack();
            Data = new GridData(this);
            CellModels = new GridCellModelCollection();
            rowCount = 10; colCount = 5;
        }

        static long Key(int r, int c) { return ((long)r << 32) | (uint)c; }

        public int RowCount
        {
            get { return bound != null ? bound.RowCount + Rows.HeaderCount : rowCount; }
            set
            {
                rowCount = Math.Max(0, value);
                var dropped = new List<long>(); // as the grid's data, the rows past the count are gone with their cells
                foreach (var k in cells.Keys) if ((int)(k >> 32) > rowCount) dropped.Add(k);
                foreach (var k in dropped) cells.Remove(k);
                RowStyles.DropPast(rowCount); RowHeights.DropPast(rowCount);
                Changed(-1, -1);
            }
        }
        public int ColCount
        {
            get { return bound != null ? bound.ColCount + Cols.HeaderCount : colCount; }
            set { colCount = Math.Max(0, value); Changed(-1, -1); }
        }

        public GridData Data { get; private set; }
        public GridStyleInfo TableStyle { get; private set; }
        public GridBaseStylesMap BaseStylesMap { get; private set; }
        public GridStyleInfoIndexer RowStyles { get; private set; }
        public GridStyleInfoIndexer ColStyles { get; private set; }
        public GridModelRowColOperations Rows { get; private set; }
        public GridModelRowColOperations Cols { get; private set; }
        public GridModelRowColSizes RowHeights { get; private set; }
        public GridModelRowColSizes ColWidths { get; private set; }
        public GridSelectionsBase Selections { get; private set; }
        public GridRangeInfoList SelectedRanges { get; private set; }
        public GridRangeInfoList CoveredRanges { get; private set; }
        public GridModelCutPaste CutPaste { get; private set; }
        public GridModelOptions Options { get; private set; }
        public GridProperties Properties { get; private set; }
        public GridCommandStack CommandStack { get; private set; }
        public GridCellModelCollection CellModels { get; private set; }
        public bool ReadOnly { get; set; }
        public object ColorModel { get; set; }

        public event EventHandler<GridQueryCellInfoEventArgs> QueryCellInfo;
        public event EventHandler<GridClearingCellsEventArgs> ClearingCells;
        public event EventHandler<GridPasteCellTextEventArgs> PasteCellText;
        public event EventHandler<GridCutPasteEventArgs> ClipboardPaste;
        public event EventHandler<GridCutPasteEventArgs> ClipboardCopy;
        public event EventHandler<GridCutPasteEventArgs> ClipboardCut;
        public event EventHandler<GridSelectionChangingEventArgs> SelectionChanging;
        public event EventHandler<GridSelectionChangedEventArgs> SelectionChanged;

        internal Dictionary<string, object> CellStore(int r, int c, bool create)
        {
            Dictionary<string, object> d;
            if (!cells.TryGetValue(Key(r, c), out d) && create) { d = new Dictionary<string, object>(); cells[Key(r, c)] = d; }
            return d;
        }

        /// <summary>The style of one cell; values set on it are kept in the grid.</summary>
        public GridStyleInfo this[int row, int col]
        {
            get
            {
                var s = new GridStyleInfo(create => CellStore(row, col, create), key => Inherited(row, col, key));
                s.model = this; s.row = row; s.col = col;
                // QueryCellInfo sees the stored style and may override values for this look-up;
                // cells read inside a handler are not queried again.
                if (!querying && (QueryCellInfo != null || (control != null && control.HasQueryCellInfo)))
                {
                    var queried = new GridStyleInfo(s);
                    var e = new GridQueryCellInfoEventArgs(row, col, queried);
                    querying = true;
                    try
                    {
                        if (QueryCellInfo != null) QueryCellInfo(this, e);
                        if (control != null) control.RaiseQueryCellInfo(e);
                    }
                    finally { querying = false; }
                    s.overrides = queried;
                }
                return s;
            }
            set { var s = this[row, col]; if (value != null) s.ModifyStyle(value, StyleModifyType.Override); }
        }

        internal bool TryGetBound(int row, int col, out object value)
        {
            value = null;
            return bound != null && bound.TryGetValue(row, col, out value);
        }
        internal bool TrySetBound(int row, int col, object value) { return bound != null && bound.TrySetValue(row, col, value); }

        internal object Inherited(int row, int col, string key)
        {
            object v;
            var own = CellStore(row, col, false);
            string bs = own != null && own.TryGetValue("BaseStyle", out v) ? v as string : null;
            GridStyleInfo rs = RowStyles.Find(row), cs = ColStyles.Find(col);
            if (bs == null && rs != null && rs.HasValue("BaseStyle")) bs = rs.BaseStyle;
            if (bs == null && cs != null && cs.HasValue("BaseStyle")) bs = cs.BaseStyle;
            var b = BaseStylesMap.Find(bs);
            if (b != null && b.StyleInfo.HasValue(key)) return b.StyleInfo.Get(key);
            var bc = bound != null ? bound.ColumnStyle(row, col) : null;
            if (bc != null && bc.HasValue(key)) return bc.Get(key);
            if (rs != null && rs.HasValue(key)) return rs.Get(key);
            if (cs != null && cs.HasValue(key)) return cs.Get(key);
            bool colHeader = row <= Rows.HeaderCount, rowHeader = col <= Cols.HeaderCount;
            if (colHeader || rowHeader)
            {
                var h = BaseStylesMap.Find(colHeader ? "Column Header" : "Row Header");
                if (h != null && h.StyleInfo.HasValue(key)) return h.StyleInfo.Get(key);
                h = BaseStylesMap.Find("Header");
                if (h != null && h.StyleInfo.HasValue(key)) return h.StyleInfo.Get(key);
            }
            if (TableStyle.HasValue(key)) return TableStyle.Get(key);
            var st = BaseStylesMap.Find("Standard");
            return st != null && st.StyleInfo.HasValue(key) ? st.StyleInfo.Get(key) : null;
        }

        internal bool IsUpdating { get { return updateDepth > 0; } }
        internal void Changed(int row, int col) { if (control != null && updateDepth == 0) control.Invalidate(); }

        public void BeginUpdate() { updateDepth++; }
        public void EndUpdate() { if (updateDepth > 0) updateDepth--; Changed(-1, -1); }
        /// <summary>
        /// The options are ignored in this stub and EndUpdate just invalidates the whole control
        /// once the depth reaches zero, unlike Syncfusion, where the options choose how the grid
        /// repaints after the update ends.
        /// </summary>
        public void BeginUpdate(BeginUpdateOptions options) { BeginUpdate(); }
        public void SuspendChangeEvents() { updateDepth++; }
        public void ResumeChangeEvents() { EndUpdate(); }
        public void ResetVolatileData() { Changed(-1, -1); }
        public void Refresh() { Changed(-1, -1); }
        public GridModel Clone()
        {
            var m = new GridModel { rowCount = RowCount, colCount = ColCount };
            foreach (var kv in cells) m.cells[kv.Key] = new Dictionary<string, object>(kv.Value);
            return m;
        }
        public void Dispose() { }

        public bool ClearCells(GridRangeInfoList ranges, bool clearStyle)
        {
            var e = new GridClearingCellsEventArgs(ranges, clearStyle);
            if (ClearingCells != null) ClearingCells(this, e);
            if (control != null) control.RaiseClearingCells(e);
            if (e.Handled) return e.Result;
            foreach (GridRangeInfo r in ranges)
            {
                var c = r.ExpandRange(0, 0, RowCount, ColCount);
                for (int i = c.Top; i <= c.Bottom; i++)
                    for (int j = c.Left; j <= c.Right; j++)
                    {
                        if (clearStyle) cells.Remove(Key(i, j));
                        else if (!this[i, j].ReadOnly) this[i, j].CellValue = null;
                    }
            }
            Changed(-1, -1);
            return true;
        }
        public bool ClearCells(GridRangeInfo range, bool clearStyle) { return ClearCells(new GridRangeInfoList(new[] { range }), clearStyle); }

        internal GridStyleInfoStoreTable GetCells(int top, int bottom)
        {
            var t = new GridStyleInfoStoreTable { rowCount = bottom - top + 1 };
            foreach (var kv in cells)
            {
                int r = (int)(kv.Key >> 32), c = (int)(uint)kv.Key;
                if (r >= top && r <= bottom) t.cells[Key(r - top, c)] = new Dictionary<string, object>(kv.Value);
            }
            return t;
        }
        internal void SetCells(int top, GridStyleInfoStoreTable t)
        {
            var old = new List<long>();
            foreach (var k in cells.Keys) { int r = (int)(k >> 32); if (r >= top && r < top + t.rowCount) old.Add(k); }
            foreach (var k in old) cells.Remove(k);
            foreach (var kv in t.cells) cells[kv.Key + ((long)top << 32)] = new Dictionary<string, object>(kv.Value);
            Changed(-1, -1);
        }
        internal void MoveLines(bool rows, int from, int count, int delta)
        {
            var moved = new Dictionary<long, Dictionary<string, object>>();
            foreach (var kv in cells)
            {
                int r = (int)(kv.Key >> 32), c = (int)(uint)kv.Key;
                int i = rows ? r : c;
                if (i >= from && i < from + count) continue; // removed lines
                if (i >= from + count) i += delta;
                moved[rows ? Key(i, c) : Key(r, i)] = kv.Value;
            }
            cells.Clear();
            foreach (var kv in moved) cells[kv.Key] = kv.Value;
        }

        internal bool RaiseSelectionChanging(GridSelectionChangingEventArgs e)
        {
            if (SelectionChanging != null) SelectionChanging(this, e);
            if (control != null) control.RaiseSelectionChanging(e);
            return !e.Cancel;
        }
        internal void RaiseSelectionChanged(GridSelectionChangedEventArgs e)
        {
            if (SelectionChanged != null) SelectionChanged(this, e);
            if (control != null) control.RaiseSelectionChanged(e);
            Changed(-1, -1);
        }
        internal bool RaisePasteCellText(GridPasteCellTextEventArgs e)
        {
            if (PasteCellText != null) PasteCellText(this, e);
            return !e.Cancel;
        }
        internal bool RaiseClipboard(int kind, GridCutPasteEventArgs e)
        {
            var h = kind == 0 ? ClipboardCopy : kind == 1 ? ClipboardPaste : ClipboardCut;
            if (h != null) h(this, e);
            if (!e.Handled && control != null) control.RaiseClipboard(kind, e);
            return e.Handled;
        }

        /// <summary>The cells of the range as tab separated text lines.</summary>
        internal string RangeText(GridRangeInfo range)
        {
            var sb = new StringBuilder();
            var r = range.ExpandRange(0, 0, RowCount, ColCount);
            for (int i = r.Top; i <= r.Bottom; i++)
            {
                for (int j = r.Left; j <= r.Right; j++) { if (j > r.Left) sb.Append('\t'); sb.Append(this[i, j].FormattedText); }
                sb.Append("\r\n");
            }
            return sb.ToString();
        }
    }

    public enum BeginUpdateOptions { None, Invalidate }

    public class GridData
    {
        readonly GridModel m;
        internal GridData(GridModel m) { this.m = m; }
        public int RowCount { get { return m.RowCount; } set { m.RowCount = value; } }
        public int ColCount { get { return m.ColCount; } set { m.ColCount = value; } }
        /// <summary>Orders the rows below the headers by the values of one column (numbers before text, empty last).</summary>
        public void SortByColumn(int col, System.ComponentModel.ListSortDirection direction)
        {
            int first = m.Rows.HeaderCount + 1, last = m.RowCount;
            if (last <= first) return;
            var rows = new List<KeyValuePair<object, GridStyleInfoStoreTable>>();
            for (int r = first; r <= last; r++) rows.Add(new KeyValuePair<object, GridStyleInfoStoreTable>(m[r, col].Get("CellValue"), m.GetCells(r, r)));
            Comparison<object> cmp = (a, b) =>
            {
                if (a == null || b == null) return a == null ? (b == null ? 0 : 1) : -1;
                double x, y;
                bool nx = double.TryParse(Convert.ToString(a), out x), ny = double.TryParse(Convert.ToString(b), out y);
                if (nx && ny) return x.CompareTo(y);
                if (nx != ny) return nx ? -1 : 1;
                return string.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.CurrentCulture);
            };
            var sorted = new List<KeyValuePair<object, GridStyleInfoStoreTable>>(rows);
            var order = new List<int>(); for (int i = 0; i < rows.Count; i++) order.Add(i);
            order.Sort((i, j) => { int c = cmp(rows[i].Key, rows[j].Key); if (direction == System.ComponentModel.ListSortDirection.Descending) c = -c; return c != 0 ? c : i.CompareTo(j); });
            for (int i = 0; i < order.Count; i++) m.SetCells(first + i, rows[order[i]].Value);
        }
    }

    public class GridStyleInfoIndexer
    {
        readonly GridModel m;
        readonly Dictionary<int, GridStyleInfo> styles = new Dictionary<int, GridStyleInfo>();
        internal GridStyleInfoIndexer(GridModel m) { this.m = m; }
        public GridStyleInfo this[int index]
        {
            get { GridStyleInfo s; if (!styles.TryGetValue(index, out s)) { s = new GridStyleInfo { model = m }; styles[index] = s; } return s; }
            set { styles[index] = value; }
        }
        internal GridStyleInfo Find(int index) { GridStyleInfo s; return styles.TryGetValue(index, out s) ? s : null; }
        /// <summary>Rows past the row count are gone with their styles.</summary>
        internal void DropPast(int index) { foreach (var k in new List<int>(styles.Keys)) if (k > index) styles.Remove(k); }
    }

    public class GridModelRowColOperations
    {
        readonly GridModel m; readonly bool rows;
        readonly HashSet<int> hidden = new HashSet<int>();
        int headerCount;
        internal GridModelRowColOperations(GridModel m, bool rows) { this.m = m; this.rows = rows; Hidden = new GridHiddenIndexer(this); }
        public int HeaderCount { get { return headerCount; } set { headerCount = value; m.Changed(-1, -1); } }
        public int FrozenCount { get; set; }
        public int FooterCount { get; set; }
        public int Count { get { return rows ? m.RowCount : m.ColCount; } }
        public GridHiddenIndexer Hidden { get; private set; }
        internal bool IsHidden(int i) { return hidden.Contains(i); }
        internal void SetHidden(int i, bool value) { if (m.control != null && IsHidden(i) != value && !m.control.AskHiding(rows, i, value)) return; if (value) hidden.Add(i); else hidden.Remove(i); m.Changed(-1, -1); }
        public void SetHidden(int from, int to, bool value) { for (int i = from; i <= to; i++) SetHidden(i, value); }

        public bool RemoveRange(int from, int to)
        {
            int n = to - from + 1;
            if (n <= 0) return false;
            m.MoveLines(rows, from, n, -n);
            if (rows) m.RowCount -= n; else m.ColCount -= n;
            return true;
        }
        public bool InsertRange(int at, int count)
        {
            m.MoveLines(rows, at, 0, count);
            if (rows) m.RowCount += count; else m.ColCount += count;
            return true;
        }
        public GridStyleInfoStoreTable GetCells(int from, int to) { return m.GetCells(from, to); }
        public void SetCells(int at, GridStyleInfoStoreTable table) { m.SetCells(at, table); }
    }

    public class GridHiddenIndexer
    {
        readonly GridModelRowColOperations o;
        internal GridHiddenIndexer(GridModelRowColOperations o) { this.o = o; }
        public bool this[int index] { get { return o.IsHidden(index); } set { o.SetHidden(index, value); } }
        public void SetRange(int from, int to, bool value) { o.SetHidden(from, to, value); }
    }

    public class GridModelRowColSizes
    {
        readonly GridModel m; readonly bool rows;
        readonly Dictionary<int, int> sizes = new Dictionary<int, int>();
        int defaultSize;
        internal GridModelRowColSizes(GridModel m, bool rows, int def) { this.m = m; this.rows = rows; defaultSize = def; }
        public int DefaultSize { get { return defaultSize; } set { defaultSize = value; m.Changed(-1, -1); } }
        public int this[int index]
        {
            get { int s; return sizes.TryGetValue(index, out s) ? s : defaultSize; }
            set { sizes[index] = Math.Max(0, value); m.Changed(-1, -1); }
        }
        internal int Visible(int i) { return (rows ? m.Rows : m.Cols).IsHidden(i) ? 0 : this[i]; }
        internal void DropPast(int index) { foreach (var k in new List<int>(sizes.Keys)) if (k > index) sizes.Remove(k); }
        /// <summary>Sum of the visible sizes from..to.</summary>
        public int GetTotal(int from, int to) { int t = 0; for (int i = from; i <= to; i++) t += Visible(i); return t; }
        public void SetSize(int index, int size) { this[index] = size; }
        public void SetRange(int from, int to, int size) { for (int i = from; i <= to; i++) this[i] = size; }
        public void ResizeToFit(GridRangeInfo range) { ResizeToFit(range, GridResizeToFitOptions.None); }
        /// <summary>Fits each line to the widest (highest) text of its cells in the range.</summary>
        public void ResizeToFit(GridRangeInfo range, GridResizeToFitOptions options)
        {
            var r = range.ExpandRange(0, 0, m.RowCount, m.ColCount);
            using (var bmp = new Bitmap(1, 1))
            using (var g = Graphics.FromImage(bmp))
            {
                int from = rows ? r.Top : r.Left, to = rows ? r.Bottom : r.Right;
                for (int i = from; i <= to; i++)
                {
                    int best = 0;
                    int oFrom = rows ? r.Left : r.Top, oTo = rows ? r.Right : r.Bottom;
                    for (int j = oFrom; j <= oTo; j++)
                    {
                        int row = rows ? i : j, col = rows ? j : i;
                        bool header = row <= m.Rows.HeaderCount || col <= m.Cols.HeaderCount;
                        if (header && (options & GridResizeToFitOptions.IncludeHeaders) == 0) continue;
                        var st = m[row, col];
                        var sz = TextRenderer.MeasureText(g, rows && st.FormattedText == "" ? " " : st.FormattedText, st.GdipFont);  // as the cells draw it (an empty row keeps one line)
                        best = Math.Max(best, (rows ? sz.Height : sz.Width) + 6);
                    }
                    if (best > 0 && ((options & GridResizeToFitOptions.NoShrinkSize) == 0 || best > this[i])) this[i] = best;
                }
            }
        }
    }

    public class GridSelectionsBase : IEnumerable
    {
        readonly GridModel m;
        internal GridSelectionsBase(GridModel m) { this.m = m; Ranges = new GridRangeInfoList(); }
        public GridRangeInfoList Ranges { get; private set; }
        public int Count { get { return Ranges.Count; } }
        public IEnumerator GetEnumerator() { return Ranges.GetEnumerator(); }

        public void Add(GridRangeInfo range) { SelectRange(range, true); }
        public void Remove(GridRangeInfo range) { SelectRange(range, false); }
        public void SelectRange(GridRangeInfo range, bool select) { Select(range, select, null, false, GridSelectionReason.SelectRange); }
        /// <summary>Asks SelectionChanging for range with the reason; then takes out old (or every range when clear) and puts range in (or takes it out).</summary>
        internal bool Select(GridRangeInfo range, bool select, GridRangeInfo old, bool clear, GridSelectionReason reason)
        {
            if (!m.RaiseSelectionChanging(new GridSelectionChangingEventArgs(range, reason))) return false;
            if (clear) Ranges.Clear(); else if (old != null) Ranges.Remove(old);
            if (select) { if (!Ranges.Contains(range)) Ranges.Add(range); }
            else if (old != null && old.IsRows && range.IsRows) // rows taken out of a block of rows leave the rest of it
            {
                if (old.Top < range.Top) Ranges.Add(GridRangeInfo.Rows(old.Top, range.Top - 1));
                if (old.Bottom > range.Bottom) Ranges.Add(GridRangeInfo.Rows(range.Bottom + 1, old.Bottom));
            }
            else Ranges.Remove(range);
            m.RaiseSelectionChanged(new GridSelectionChangedEventArgs(range, reason));
            return true;
        }
        public void ChangeSelection(GridRangeInfo oldRange, GridRangeInfo newRange) { ChangeSelection(oldRange, newRange, false); }
        public void ChangeSelection(GridRangeInfo oldRange, GridRangeInfo newRange, bool clear)
        {
            if (clear) Ranges.Clear(); else Ranges.Remove(oldRange);
            SelectRange(newRange, true);
        }
        public void Clear() { Clear(true); }
        public void Clear(bool raiseEvents)
        {
            if (Ranges.Count == 0) return;
            var all = Ranges[Ranges.Count - 1]; // the range that is cleared last
            if (raiseEvents && !m.RaiseSelectionChanging(new GridSelectionChangingEventArgs(all, GridSelectionReason.Clear))) return;
            Ranges.Clear();
            if (raiseEvents) m.RaiseSelectionChanged(new GridSelectionChangedEventArgs(all, GridSelectionReason.Clear));
        }
        public bool GetSelectedRanges(out GridRangeInfoList ranges, bool range)
        {
            ranges = Ranges.Clone();
            if (ranges.Count == 0 && range && m.control != null && m.control.CurrentCell.HasCurrentCell)
                ranges.Add(m.control.CurrentCell.RangeInfo);
            return ranges.Count > 0;
        }
        /// <summary>Every selected row as a range of whole rows, merged where they touch.</summary>
        public GridRangeInfoList GetSelectedRows(bool bEntireRowsOnly, bool bConsiderCurrentCell)
        {
            var set = new SortedSet<int>();
            foreach (GridRangeInfo r in Ranges)
                if (!bEntireRowsOnly || r.IsRows || r.IsTable)
                    for (int i = r.Top; i <= Math.Min(r.Bottom, m.RowCount); i++) set.Add(i);
            if (set.Count == 0 && bConsiderCurrentCell && m.control != null && m.control.CurrentCell.HasCurrentCell) set.Add(m.control.CurrentCell.RowIndex);
            var list = new GridRangeInfoList();
            int start = -1, prev = -2;
            foreach (var i in set)
            {
                if (i != prev + 1) { if (start >= 0) list.Add(GridRangeInfo.Rows(start, prev)); start = i; }
                prev = i;
            }
            if (start >= 0) list.Add(GridRangeInfo.Rows(start, prev));
            return list;
        }
        public GridRangeInfoList GetSelectedCols(bool bEntireColsOnly, bool bConsiderCurrentCell)
        {
            var list = new GridRangeInfoList();
            foreach (GridRangeInfo r in Ranges) if (!bEntireColsOnly || r.IsCols || r.IsTable) list.Add(GridRangeInfo.Cols(r.Left, Math.Min(r.Right, m.ColCount)));
            return list;
        }
    }

    public class GridModelCutPaste
    {
        readonly GridModel m;
        internal GridModelCutPaste(GridModel m) { this.m = m; }
        public GridDragDropFlags ClipboardFlags { get; set; }
        public GridDragDropFlags DragDropFlags { get; set; }

        GridRangeInfoList Selected() { GridRangeInfoList l; m.Selections.GetSelectedRanges(out l, true); return l; }

        public bool CanCopy() { return Selected().Count > 0; }
        public bool CanPaste() { return Clipboard.ContainsText(); }
        public bool CanCut() { return CanCopy(); }

        /// <summary>
        /// Copy and Cut put only the formatted text of the active range on the clipboard, and
        /// ClipboardFlags is read only by PasteText for its no-append flags; in Syncfusion,
        /// ClipboardFlags can also put cell styles on the clipboard.
        /// </summary>
        public bool Copy()
        {
            var l = Selected();
            var e = new GridCutPasteEventArgs(l);
            if (m.RaiseClipboard(0, e)) return e.Result;
            if (l.Count == 0) return false;
            Clipboard.SetDataObject(m.RangeText(l.ActiveRange), true);
            return true;
        }
        public bool Cut()
        {
            var l = Selected();
            var e = new GridCutPasteEventArgs(l);
            if (m.RaiseClipboard(2, e)) return e.Result;
            if (l.Count == 0) return false;
            Clipboard.SetDataObject(m.RangeText(l.ActiveRange), true);
            m.ClearCells(l, false);
            return true;
        }
        /// <summary>Pastes tab separated clipboard text at the top left of the selection.</summary>
        public bool Paste()
        {
            var l = Selected();
            var e = new GridCutPasteEventArgs(l);
            if (m.RaiseClipboard(1, e)) return e.Result;
            if (l.Count == 0 || !Clipboard.ContainsText()) return false;
            return PasteText(Clipboard.GetText(), l.ActiveRange.Top, l.ActiveRange.Left);
        }
        internal bool PasteText(string text, int top, int left)
        {
            var lines = text.Replace("\r\n", "\n").TrimEnd('\n').Split('\n');
            for (int i = 0; i < lines.Length; i++)
            {
                var parts = lines[i].Split('\t');
                int row = top + i;
                if (row > m.RowCount)
                {
                    if ((ClipboardFlags & GridDragDropFlags.NoAppendRows) != 0) break;
                    m.RowCount = row;
                }
                for (int j = 0; j < parts.Length; j++)
                {
                    int col = left + j;
                    if (col > m.ColCount)
                    {
                        if ((ClipboardFlags & GridDragDropFlags.NoAppendCols) != 0) break;
                        m.ColCount = col;
                    }
                    var pe = new GridPasteCellTextEventArgs(row, col, parts[j]);
                    if (!m.RaisePasteCellText(pe)) continue;
                    var st = m[row, col];
                    if (!st.ReadOnly) st.Text = pe.Text;
                }
            }
            return true;
        }
    }

    public class GridModelOptions
    {
        public GridModelOptions() { AllowSelection = GridSelectionFlags.Any; SelectCellsMouseButtonsMask = MouseButtons.Left; ControllerOptions = GridControllerOptions.All; ActivateCurrentCellBehavior = GridCellActivateAction.DblClickOnCell | GridCellActivateAction.ClickOnCell; }
        public GridSelectionFlags AllowSelection { get; set; }
        public MouseButtons SelectCellsMouseButtonsMask { get; set; }
        public GridWrapCellBehavior WrapCellBehavior { get; set; }
        public GridDirectionType EnterKeyBehavior { get; set; }
        public GridControllerOptions ControllerOptions { get; set; }
        public GridCellActivateAction ActivateCurrentCellBehavior { get; set; }
        public GridShowCurrentCellBorder ShowCurrentCellBorderBehavior { get; set; }
        public GridResizeCellsBehavior ResizeRowsBehavior { get; set; }
        public GridResizeCellsBehavior ResizeColsBehavior { get; set; }
        public bool ExcelLikeCurrentCell { get; set; }
        public bool ExcelLikeSelectionFrame { get; set; }
        public bool AllowDragSelectedCols { get; set; }
        public bool AllowDragSelectedRows { get; set; }
        public GridFloatCellsMode FloatCellsMode { get; set; }
        public GridRefreshCurrentCellBehavior RefreshCurrentCellBehavior { get; set; }
        public SelectionMode ListBoxSelectionMode { get; set; }
        public GridBorderStyle DefaultGridBorderStyle { get; set; }
        public bool WantTabKey { get; set; }
        public bool IgnoreReadOnly { get; set; }
        public Color AlphaBlendSelectionColor { get; set; }
    }

    public class GridProperties
    {
        public GridProperties() { DisplayHorzLines = DisplayVertLines = RowHeaders = ColHeaders = true; BackgroundColor = SystemColors.AppWorkspace; GridLineColor = SystemColors.ControlDark; }
        public Color BackgroundColor { get; set; }
        public Color GridLineColor { get; set; }
        public bool DisplayHorzLines { get; set; }
        public bool DisplayVertLines { get; set; }
        public bool RowHeaders { get; set; }
        public bool ColHeaders { get; set; }
        public bool MarkColHeader { get; set; }
        public bool MarkRowHeader { get; set; }
        public bool Buttons3D { get; set; }
        public bool ForceImmediateRepaint { get; set; }
        public bool PrintHorzLines { get; set; }
        public bool PrintVertLines { get; set; }
        public bool PrintFrame { get; set; }
        public bool PrintRowHeader { get; set; }
        public bool PrintColHeader { get; set; }
        public bool CenterHorizontal { get; set; }
        public bool CenterVertical { get; set; }
        public bool BlackWhite { get; set; }
        public bool Printing { get; set; }
        public bool FixedLinesFrame { get; set; }
        public Color FixedLinesColor { get; set; }
        public bool SmoothControlResize { get; set; }
    }

    /// <summary>
    /// Enabled and InTransaction are plain flags here, and BeginTrans and CommitTrans have empty
    /// bodies, so no change is ever recorded or grouped, unlike Syncfusion, where the command stack
    /// records changes for undo and redo and groups those made between BeginTrans and CommitTrans
    /// into one step.
    /// </summary>
    public class GridCommandStack { public bool Enabled { get; set; } public bool InTransaction { get; set; } public void BeginTrans(string s) { } public void CommitTrans() { } }

    public class GridCellModelCollection
    {
        readonly Dictionary<string, object> models = new Dictionary<string, object>();
        public void Add(string name, object model) { models[name] = model; }
        public void Remove(string name) { models.Remove(name); }
        public bool ContainsKey(string name) { return models.ContainsKey(name); }
        public object this[string name] { get { object o; models.TryGetValue(name, out o); return o; } }
    }

    public class GridCellModelBase
    {
        public GridCellModelBase(GridModel grid) { Model = grid; }
        public GridModel Model { get; private set; }
        public virtual GridCellRendererBase CreateRenderer(GridControlBase control) { return new GridCellRendererBase(control, this); }
    }
    public class GridSortColumnHeaderCellModel : GridCellModelBase { public GridSortColumnHeaderCellModel(GridModel grid) : base(grid) { } }
    public class GridDropDownCellModel : GridCellModelBase
    {
        public GridDropDownCellModel(GridModel grid) : base(grid) { }
        public override GridCellRendererBase CreateRenderer(GridControlBase control) { return new GridDropDownCellRenderer(control, this); }
    }
}
