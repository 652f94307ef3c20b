// Stand-in for the Syncfusion grid's current cell and its cell renderer: moving, activating and editing a cell in a text or combo box.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Syncfusion.Windows.Forms.Grid
{
    public class GridCurrentCell
    {
        readonly GridControlBase grid;
        int row = -1, col = -1;
        Control editor;
        string startText;

        internal GridCurrentCell(GridControlBase grid) { this.grid = grid; }

        public int RowIndex { get { return row; } }
        public int ColIndex { get { return col; } }
        public bool HasCurrentCell { get { return row >= 0 && col >= 0; } }
        public bool IsEditing { get { return editor != null; } }
        bool modified;
        public bool IsModified { get { return modified || (editor != null && editor.Text != startText); } set { modified = value; if (!value && editor != null) startText = editor.Text; } }
        public string ErrorMessage { get; set; }
        public bool IsActive { get { return HasCurrentCell; } }
        public GridRangeInfo RangeInfo { get { return HasCurrentCell ? GridRangeInfo.Cell(row, col) : GridRangeInfo.Empty; } }
        /// <summary>The renderer of the current cell's type: a registered cell model's, a combo box's, or a plain one.</summary>
        public GridCellRendererBase Renderer { get { return grid.RendererFor(HasCurrentCell ? grid.Model[row, col].CellType : "TextBox"); } }
        internal Control Editor { get { return editor; } }

        public bool MoveTo(int rowIndex, int colIndex) { return MoveTo(rowIndex, colIndex, GridSetCurrentCellOptions.None, false); }
        public bool MoveTo(int rowIndex, int colIndex, GridSetCurrentCellOptions options) { return MoveTo(rowIndex, colIndex, options, false); }
        /// <summary>Moves after CurrentCellMoving and CurrentCellActivating agree; commits a pending edit first.</summary>
        public bool MoveTo(int rowIndex, int colIndex, GridSetCurrentCellOptions options, bool dontActivate)
        {
            if (rowIndex == row && colIndex == col) return true;
            if (IsEditing && !EndEdit()) return false;
            if (!grid.RaiseMoving(rowIndex, ref colIndex)) return false;
            if (!dontActivate && !grid.RaiseActivating(rowIndex, ref colIndex)) return false;
            row = rowIndex; col = colIndex;
            grid.RaiseMoved(row, col);
            if ((options & GridSetCurrentCellOptions.ScrollInView) != 0) grid.ScrollCellInView(row, col);
            grid.Invalidate();
            return true;
        }
        public bool Activate(int rowIndex, int colIndex) { return MoveTo(rowIndex, colIndex); }
        public bool Activate(int rowIndex, int colIndex, GridSetCurrentCellOptions options) { return MoveTo(rowIndex, colIndex, options); }
        public void SetCurrentCellNoActivate(int rowIndex, int colIndex) { row = rowIndex; col = colIndex; grid.Invalidate(); }
        public bool Deactivate(bool discardChanges)
        {
            if (IsEditing) { if (discardChanges) CancelEdit(); else if (!EndEdit()) return false; }
            row = col = -1; grid.Invalidate();
            return true;
        }
        public void Refresh() { grid.Invalidate(); }
        public void ScrollInView() { grid.ScrollCellInView(row, col); }
        public void ScrollInView(GridScrollCurrentCellReason reason) { ScrollInView(); }
        /// <summary>
        /// Lock has an empty body in this stub, as does Unlock, so a locked current cell can still
        /// be moved or deactivated; in Syncfusion a locked current cell cannot be moved or
        /// deactivated until Unlock is called.
        /// </summary>
        public void Lock() { }
        public void Unlock() { }

        /// <summary>Puts a text box (a combo box for combo box cells) over the current cell.</summary>
        public bool BeginEdit() { return BeginEdit(false); }
        public bool BeginEdit(bool focusCellControl)
        {
            if (!HasCurrentCell || IsEditing) return IsEditing;
            var style = grid.Model[row, col];
            if (grid.ReadOnly || style.ReadOnly || !style.Enabled) return false;
            var type = style.CellType;
            if (type == "CheckBox" || type == "PushButton" || type == "Static" || type == "Header") return false;
            var rect = grid.RangeInfoToRectangle(RangeInfo);
            if (rect.IsEmpty) return false;
            startText = style.Text;
            var dd = grid.RendererFor(type) as GridDropDownCellRenderer;
            if (dd != null && dd.DropDownContainer != null)
            {
                dd.DropDownContainer.ShowPopup(grid, rect);
                return false;
            }
            if (type == "ComboBox")
            {
                if (!grid.RaiseShowingDropDown()) return false;
                var cb = new ComboBox { DropDownStyle = style.DropDownStyle == GridDropDownStyle.Exclusive ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown };
                if (style.DataSource != null && !string.IsNullOrEmpty(style.DisplayMember))
                {
                    cb.DisplayMember = style.DisplayMember; cb.ValueMember = style.ValueMember ?? style.DisplayMember;
                    cb.DataSource = style.DataSource;
                    try { cb.SelectedValue = style.CellValue; } catch (Exception) { }
                }
                else
                {
                    if (style.ChoiceList != null) foreach (var s in style.ChoiceList) cb.Items.Add(s);
                    cb.Text = startText;
                    if (cb.DropDownStyle == ComboBoxStyle.DropDownList) cb.SelectedItem = startText;
                }
                cb.SelectionChangeCommitted += (s, e) => { if (IsEditing) { grid.RaiseCloseDropDown(PopupCloseType.Done); EndEdit(); } };
                editor = cb;
            }
            else
            {
                var tb = new TextBox { BorderStyle = BorderStyle.None, Text = startText, Multiline = style.WrapText && rect.Height > 30 };
                tb.KeyDown += (s, e) =>
                {
                    if (e.KeyCode == Keys.Enter) { e.Handled = e.SuppressKeyPress = true; if (EndEdit()) grid.Focus(); }
                    else if (e.KeyCode == Keys.Escape) { e.Handled = e.SuppressKeyPress = true; CancelEdit(); grid.Focus(); }
                };
                editor = tb;
            }
            editor.Bounds = Rectangle.Inflate(rect, -1, -1);
            editor.Font = style.GdipFont;
            editor.Leave += (s, e) => { if (IsEditing) EndEdit(); };
            grid.Controls.Add(editor);
            grid.RaiseStartEditing();
            editor.Focus();
            return true;
        }

        string EditorText()
        {
            var cb = editor as ComboBox;
            if (cb != null && cb.DataSource != null && cb.SelectedValue != null) return Convert.ToString(cb.SelectedValue);
            return editor.Text;
        }

        /// <summary>Validates the edited text and stores it in the cell.</summary>
        public bool EndEdit()
        {
            if (!IsEditing) return true;
            var text = EditorText();
            if (text != startText)
            {
                if (!grid.RaiseValidate(text)) return false;
                grid.Model[row, col].Text = text;
                CloseEditor();
                grid.RaiseAccepted();
            }
            else CloseEditor();
            return true;
        }
        public bool ConfirmChanges() { return EndEdit(); }
        /// <summary>
        /// The closeDropDown flag is ignored in this stub, and the edit is always ended through
        /// EndEdit; in Syncfusion the flag decides whether an open drop-down is closed when the
        /// changes are confirmed.
        /// </summary>
        public bool ConfirmChanges(bool closeDropDown) { return EndEdit(); }
        public void CancelEdit() { CloseEditor(); }

        void CloseEditor()
        {
            modified = false;
            var e = editor;
            editor = null;
            if (e != null) { grid.Controls.Remove(e); e.Dispose(); }
            grid.Invalidate();
        }

        internal string ControlText
        {
            get { return IsEditing ? EditorText() : HasCurrentCell ? grid.Model[row, col].Text : ""; }
            set { if (IsEditing) editor.Text = value; else if (HasCurrentCell) grid.Model[row, col].Text = value; }
        }
    }

    public enum GridScrollCurrentCellReason { Any, MoveTo, Activate }

    public class GridCellRendererBase : IDisposable
    {
        public GridCellRendererBase(GridControlBase grid, GridCellModelBase cellModel) { Grid = grid; Model = cellModel; }
        public GridControlBase Grid { get; private set; }
        public GridCellModelBase Model { get; private set; }
        public GridCurrentCell CurrentCell { get { return Grid.CurrentCell; } }
        /// <summary>The edit control while the cell is edited, else the grid.</summary>
        public Control Control { get { return CurrentCell.Editor ?? Grid; } }
        public string ControlText { get { return CurrentCell.ControlText; } set { CurrentCell.ControlText = value; } }
        public object ControlValue { get { return CurrentCell.ControlText; } set { CurrentCell.ControlText = Convert.ToString(value); } }
        public GridTextBoxControl TextBox { get { return null; } }
        /// <summary>Paints the cell as plain text.</summary>
        public virtual void Draw(Graphics g, Rectangle cellRectangle, int rowIndex, int colIndex, GridStyleInfo style) { Grid.DrawPlain(g, cellRectangle, rowIndex, colIndex, style); }
        public void Dispose() { Dispose(true); }
        protected virtual void Dispose(bool disposing) { }
    }

    public class GridDropDownCellRenderer : GridCellRendererBase
    {
        public GridDropDownCellRenderer(GridControlBase grid, GridCellModelBase cellModel) : base(grid, cellModel) { }
        public bool DisableTextBox { get; set; }
        public GridCellButton DropDownButton { get; set; }
        public PopupControlContainer DropDownContainer { get; private set; }
        protected virtual void InitializeDropDownContainer() { if (DropDownContainer == null) DropDownContainer = new PopupControlContainer(); }
    }

    public class GridComboBoxCellRenderer : GridDropDownCellRenderer
    {
        public GridComboBoxCellRenderer(GridControlBase grid, GridCellModelBase cellModel) : base(grid, cellModel) { }
        /// <summary>The drop-down list of the edited cell.</summary>
        public ComboBox ListBoxPart { get { return CurrentCell.Editor as ComboBox ?? new ComboBox(); } }
    }

    public class GridCellButton { }
    public class GridCellComboBoxButton : GridCellButton { public GridCellComboBoxButton(GridDropDownCellRenderer renderer) { } }
    public class GridTextBoxControl : TextBox { }
}
