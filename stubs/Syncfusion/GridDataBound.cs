// Stand-in for the Syncfusion data-bound grid, its binder, bound columns and filter bar: rows come from a DataView.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Text;
using System.Windows.Forms;

namespace Syncfusion.Windows.Forms.Grid
{
    public class GridDataBoundGrid : GridControlBase
    {
        object dataSource;
        string dataMember = "";

        public GridDataBoundGrid()
        {
            Binder = new GridModelDataBinder(this);
            GridBoundColumns = new GridBoundColumnsCollection();
            Model.bound = Binder;
        }

        public GridModelDataBinder Binder { get; private set; }
        public GridBoundColumnsCollection GridBoundColumns { get; private set; }
        public bool EnableAddNew { get { return Binder.EnableAddNew; } set { Binder.EnableAddNew = value; } }
        public bool EnableEdit { get { return Binder.EnableEdit; } set { Binder.EnableEdit = value; } }
        /// <summary>
        /// EnableRemove is only stored in this stub, and no shown code reads it, so rows are not
        /// kept from being removed; in Syncfusion it decides whether the user may delete records
        /// from the grid.
        /// </summary>
        public bool EnableRemove { get; set; }

        public object DataSource { get { return dataSource; } set { dataSource = value; Binder.Bind(); } }
        public string DataMember { get { return dataMember; } set { dataMember = value ?? ""; Binder.Bind(); } }

        /// <summary>Sorts the bound view by the column, turning the direction on each call.</summary>
        public override void SortColumn(int col)
        {
            var view = Binder.View;
            int field = Binder.ColIndexToField(col);
            if (view == null || field < 0 || field >= Binder.InternalColumns.Count) return;
            var name = "[" + Binder.InternalColumns[field].MappingName + "]";
            view.Sort = view.Sort == name + " ASC" || view.Sort == name ? name + " DESC" : name + " ASC";
            Refresh();
        }
    }

    public class GridModelDataBinder : IGridBoundData
    {
        readonly GridDataBoundGrid grid;
        DataView view;
        internal GridModelDataBinder(GridDataBoundGrid grid) { this.grid = grid; InternalColumns = new GridBoundColumnsCollection(); EnableEdit = true; }

        public GridBoundColumnsCollection InternalColumns { get; private set; }
        public bool EnableAddNew { get; set; }
        public bool EnableEdit { get; set; }
        public bool OptimizeListChangedEvent { get; set; }
        public DataView View { get { return view; } }
        public object DataSource { get { return grid.DataSource; } }

        internal void Bind()
        {
            if (view != null) view.ListChanged -= ViewChanged;
            view = null;
            var ds = grid.DataSource;
            if (ds is DataView) view = (DataView)ds;
            else if (ds is DataTable) view = ((DataTable)ds).DefaultView;
            else if (ds is DataSet && grid.DataMember != "") view = ((DataSet)ds).Tables[grid.DataMember].DefaultView;
            else if (ds is IListSource) view = ((IListSource)ds).GetList() as DataView;
            InternalColumns.Clear();
            if (view != null)
            {
                if (grid.GridBoundColumns.Count > 0) foreach (GridBoundColumn c in grid.GridBoundColumns) InternalColumns.Add(c);
                else foreach (DataColumn c in view.Table.Columns) InternalColumns.Add(new GridBoundColumn(c.ColumnName) { HeaderText = c.Caption });
                view.ListChanged += ViewChanged;
            }
            grid.Refresh();
        }

        void ViewChanged(object sender, ListChangedEventArgs e) { grid.Invalidate(); }

        public int ColIndexToField(int col) { return col - grid.Model.Cols.HeaderCount - 1; }
        public int FieldToColIndex(int field) { return field + grid.Model.Cols.HeaderCount + 1; }
        public int RowIndexToPosition(int row) { return row - grid.Model.Rows.HeaderCount - 1; }
        public int PositionToRowIndex(int position) { return position + grid.Model.Rows.HeaderCount + 1; }
        public void EndEdit() { grid.CurrentCell.EndEdit(); }
        public void CancelEdit() { grid.CurrentCell.CancelEdit(); }

        int IGridBoundData.RowCount { get { return view == null ? 0 : view.Count; } }
        int IGridBoundData.ColCount { get { return InternalColumns.Count; } }

        public bool TryGetValue(int row, int col, out object value)
        {
            value = null;
            int field = ColIndexToField(col);
            if (view == null || field < 0 || field >= InternalColumns.Count) return false;
            if (row == 0) { value = InternalColumns[field].HeaderText ?? InternalColumns[field].MappingName; return true; }
            int pos = RowIndexToPosition(row);
            if (pos < 0 || pos >= view.Count) return false;
            var v = view[pos][InternalColumns[field].MappingName];
            value = v is DBNull ? null : v;
            return true;
        }

        public bool TrySetValue(int row, int col, object value)
        {
            int field = ColIndexToField(col), pos = RowIndexToPosition(row);
            if (view == null || field < 0 || field >= InternalColumns.Count) return false;
            if (row == 0) { InternalColumns[field].HeaderText = Convert.ToString(value); return true; }
            if (pos < 0 || pos >= view.Count) return false;
            if (!EnableEdit) return true;
            var column = view.Table.Columns[InternalColumns[field].MappingName];
            object v = value;
            if (v == null || (v is string && (string)v == "" && column.DataType != typeof(string))) v = DBNull.Value;
            else if (column.DataType != v.GetType()) v = Convert.ChangeType(v, column.DataType);
            view[pos][column.ColumnName] = v;
            return true;
        }

        /// <summary>The style of a bound column for its data rows.</summary>
        public GridStyleInfo ColumnStyle(int row, int col)
        {
            int field = ColIndexToField(col);
            if (view == null || row <= grid.Model.Rows.HeaderCount || field < 0 || field >= InternalColumns.Count) return null;
            return InternalColumns[field].StyleInfo;
        }
    }

    public class GridBoundColumn
    {
        public GridBoundColumn() { StyleInfo = new GridStyleInfo(); }
        public GridBoundColumn(string mappingName) : this() { MappingName = mappingName; }
        public GridBoundColumn(PropertyDescriptor pd) : this(pd.Name) { }
        public string MappingName { get; set; }
        public string HeaderText { get; set; }
        public GridStyleInfo StyleInfo { get; set; }
        public bool ReadOnly { get { return StyleInfo.ReadOnly; } set { StyleInfo.ReadOnly = value; } }
        public int Position { get; set; }
        public int Width { get; set; }
        public bool Hidden { get; set; }
    }

    public class GridBoundColumnsCollection : CollectionBase
    {
        public GridBoundColumn this[int index] { get { return (GridBoundColumn)List[index]; } }
        public GridBoundColumn this[string name] { get { foreach (GridBoundColumn c in List) if (string.Equals(c.MappingName, name, StringComparison.OrdinalIgnoreCase)) return c; return null; } }
        public int Add(GridBoundColumn column) { return List.Add(column); }
        public void AddRange(GridBoundColumn[] columns) { foreach (var c in columns) Add(c); }
        public bool Contains(string name) { return this[name] != null; }
        public bool Contains(GridBoundColumn column) { return List.Contains(column); }
        public void Remove(GridBoundColumn column) { List.Remove(column); }
        public int IndexOf(GridBoundColumn column) { return List.IndexOf(column); }
    }

    /// <summary>A row of combo boxes under the headers; picking a value filters the bound view to that value.</summary>
    public class GridFilterBar
    {
        GridDataBoundGrid grid;
        int filterRow;
        public string[] GridFilterBarStrings = { "(All)", "(Custom)" };

        public bool Wired { get { return grid != null; } }
        public int RowIndex { get { return filterRow; } }
        public event EventHandler<GridFilterBarTextChangedEventArgs> FilterBarTextChanged;

        public void WireGrid(GridDataBoundGrid grid)
        {
            if (this.grid != null) UnwireGrid();
            this.grid = grid;
            grid.Model.Rows.HeaderCount += 1;
            filterRow = grid.Model.Rows.HeaderCount;
            var rs = grid.Model.RowStyles[filterRow];
            rs.CellType = "ComboBox";
            rs.DropDownStyle = GridDropDownStyle.Exclusive;
            rs.BaseStyle = null;
            for (int col = 1; col <= grid.Model.ColCount; col++)
            {
                var choices = new DataTable();
                choices.Columns.Add("Value", typeof(string));
                choices.Rows.Add(GridFilterBarStrings[0]);
                var st = grid.Model[filterRow, col];
                st.DataSource = choices; st.DisplayMember = "Value"; st.ValueMember = "Value";
                st.Text = GridFilterBarStrings[0];
            }
            grid.CurrentCellActivating += FillChoices;
            grid.CurrentCellAcceptedChanges += Picked;
        }

        public void UnwireGrid()
        {
            if (grid == null) return;
            grid.CurrentCellActivating -= FillChoices;
            grid.CurrentCellAcceptedChanges -= Picked;
            grid.Model.Rows.HeaderCount = Math.Max(0, grid.Model.Rows.HeaderCount - 1);
            grid = null;
        }

        /// <summary>The choices of a filter cell: (All) and each distinct value of the column.</summary>
        void FillChoices(object sender, GridCurrentCellActivatingEventArgs e)
        {
            if (e.RowIndex != filterRow) return;
            var view = grid.Binder.View;
            int field = grid.Binder.ColIndexToField(e.ColIndex);
            var choices = grid.Model[filterRow, e.ColIndex].DataSource as DataTable;
            if (view == null || choices == null || field < 0 || field >= grid.Binder.InternalColumns.Count) return;
            var seen = new HashSet<string>();
            foreach (DataRow r in choices.Rows) seen.Add(Convert.ToString(r[0]));
            foreach (DataRow r in view.Table.Rows)
            {
                var s = Convert.ToString(r[grid.Binder.InternalColumns[field].MappingName]);
                if (s.Trim() != "" && seen.Add(s)) choices.Rows.Add(s);
            }
        }

        void Picked(object sender, EventArgs e)
        {
            if (grid == null || grid.CurrentCell.RowIndex != filterRow) return;
            int col = grid.CurrentCell.ColIndex;
            var st = grid.Model[filterRow, col];
            int field = grid.Binder.ColIndexToField(col);
            var text = st.Text;
            st.Tag = text == GridFilterBarStrings[0] || text == "" ? null : "[" + grid.Binder.InternalColumns[field].MappingName + "] = '" + text.Replace("'", "''") + "'";
            ApplyTags();
            if (FilterBarTextChanged != null) FilterBarTextChanged(this, new GridFilterBarTextChangedEventArgs(col, text));
        }

        void ApplyTags()
        {
            var sb = new StringBuilder();
            for (int col = 1; col <= grid.Model.ColCount; col++)
            {
                var tag = grid.Model[filterRow, col].Tag as string;
                if (string.IsNullOrEmpty(tag)) continue;
                if (sb.Length > 0) sb.Append(" and ");
                sb.Append(tag);
            }
            RowFilter = sb.ToString();
        }

        /// <summary>The bound view's row filter; Nothing clears it.</summary>
        public string RowFilter
        {
            get { var v = grid != null ? grid.Binder.View : null; return v != null ? v.RowFilter ?? "" : ""; }
            set
            {
                var v = grid != null ? grid.Binder.View : null;
                if (v == null) return;
                v.RowFilter = value ?? "";
                grid.Refresh();
            }
        }

        public void ClearFilters()
        {
            for (int col = 1; col <= grid.Model.ColCount; col++) { var st = grid.Model[filterRow, col]; st.Tag = null; st.Text = GridFilterBarStrings[0]; }
            RowFilter = "";
        }
    }
}
