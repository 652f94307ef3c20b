// Stand-in for the Syncfusion grid's cell styles, base styles, borders and fonts (only what the callers use).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using Syncfusion.Drawing;

namespace Syncfusion.Windows.Forms.Grid
{
    /// <summary>A style: its own values in a bag, everything else from the styles it inherits from.</summary>
    public class GridStyleInfo
    {
        internal Dictionary<string, object> store;
        readonly Func<bool, Dictionary<string, object>> storeOf;
        internal Func<string, object> inherit;
        internal GridModel model;
        internal GridStyleInfo overrides;
        internal int row = -1, col = -1;

        public GridStyleInfo() { store = new Dictionary<string, object>(); }
        /// <summary>A copy that takes every value it does not set itself from the given style.</summary>
        public GridStyleInfo(GridStyleInfo other) : this() { if (other != null) inherit = other.Get; }
        internal GridStyleInfo(Func<bool, Dictionary<string, object>> storeOf, Func<string, object> inherit)
        { this.storeOf = storeOf; this.inherit = inherit; }

        Dictionary<string, object> Own(bool create) { return store ?? storeOf(create); }

        internal object Get(string key)
        {
            object v;
            if (overrides != null && overrides.HasValue(key)) return overrides.Get(key);
            if (key == "CellValue" && model != null && row >= 0 && model.TryGetBound(row, col, out v)) return v;
            var own = Own(false);
            if (own != null && own.TryGetValue(key, out v)) return v;
            return inherit != null ? inherit(key) : null;
        }
        internal T Get<T>(string key, T def) { var v = Get(key); return v is T ? (T)v : def; }
        internal void Set(string key, object value)
        {
            if (!(key == "CellValue" && model != null && row >= 0 && model.TrySetBound(row, col, value))) Own(true)[key] = value;
            if (model != null) model.Changed(row, col);
        }
        public bool HasValue(string key) { var own = Own(false); return own != null && own.ContainsKey(key); }

        public void ModifyStyle(GridStyleInfo style, StyleModifyType type)
        {
            var o = style.Own(false);
            if (o == null) return;
            foreach (var kv in o) if (type != StyleModifyType.ApplyNew || !HasValue(kv.Key)) Set(kv.Key, kv.Value);
        }

        /// <summary>A cell without a value (never set, or cleared) reads as the empty string, as in the grid.</summary>
        public object CellValue { get { return Get("CellValue") ?? ""; } set { Set("CellValue", value); } }
        public bool HasCellValue { get { return Get("CellValue") != null; } }
        public Type CellValueType { get { return Get("CellValueType") as Type; } set { Set("CellValueType", value); } }

        /// <summary>Text is the cell value as a string; a string set is converted to CellValueType when one is given.</summary>
        public string Text
        {
            get { return Convert.ToString(CellValue, CultureInfo.CurrentCulture); }
            set
            {
                object v = value;
                var t = CellValueType;
                if (t != null && t != typeof(string) && t != typeof(object))
                {
                    try { v = string.IsNullOrEmpty(value) ? null : Convert.ChangeType(value, t, CultureInfo.CurrentCulture); }
                    catch (Exception) { v = value; }
                }
                CellValue = v;
            }
        }

        public string FormattedText
        {
            get
            {
                var v = CellValue;
                var f = Format;
                if (v is IFormattable && !string.IsNullOrEmpty(f)) return ((IFormattable)v).ToString(f, CultureInfo.CurrentCulture);
                return Text;
            }
            set { Text = value; }
        }

        public string Format { get { return Get("Format") as string; } set { Set("Format", value); } }
        public object Tag { get { return Get("Tag"); } set { Set("Tag", value); } }
        public bool HasTag { get { return Get("Tag") != null; } }
        public string CellType { get { return Get("CellType") as string ?? "TextBox"; } set { Set("CellType", value); } }
        public string Description { get { return Get("Description") as string; } set { Set("Description", value); } }
        public string BaseStyle { get { return Get("BaseStyle") as string; } set { Set("BaseStyle", value); } }
        public string CellTipText { get { return Get("CellTipText") as string; } set { Set("CellTipText", value); } }
        public bool TriState { get { return Get("TriState", false); } set { Set("TriState", value); } }
        public bool WrapText { get { return Get("WrapText", true); } set { Set("WrapText", value); } }
        public bool AutoSize { get { return Get("AutoSize", false); } set { Set("AutoSize", value); } }
        public bool Enabled { get { return Get("Enabled", true); } set { Set("Enabled", value); } }
        public bool ReadOnly { get { return Get("ReadOnly", false); } set { Set("ReadOnly", value); } }
        public bool Clickable { get { return Get("Clickable", true); } set { Set("Clickable", value); } }
        public bool ShowDataValidationTip { get { return Get("ShowDataValidationTip", false); } set { Set("ShowDataValidationTip", value); } }
        public Color TextColor { get { return Get("TextColor", Color.Black); } set { Set("TextColor", value); } }
        public Color BackColor
        {
            get { var b = Get("Interior") as BrushInfo; return b != null ? b.BackColor : Color.White; }
            set { Set("Interior", new BrushInfo(value)); }
        }
        public BrushInfo Interior { get { return Get("Interior") as BrushInfo ?? new BrushInfo(Color.White); } set { Set("Interior", value); } }
        public GridTextAlign TextAlign { get { return Get("TextAlign", GridTextAlign.Default); } set { Set("TextAlign", value); } }
        public GridHorizontalAlignment HorizontalAlignment { get { return Get("HorizontalAlignment", GridHorizontalAlignment.Left); } set { Set("HorizontalAlignment", value); } }
        public GridVerticalAlignment VerticalAlignment { get { return Get("VerticalAlignment", GridVerticalAlignment.Top); } set { Set("VerticalAlignment", value); } }
        public GridCellAppearance CellAppearance { get { return Get("CellAppearance", GridCellAppearance.Flat); } set { Set("CellAppearance", value); } }
        public GridCheckBoxCellInfo CheckBoxOptions { get { return Get("CheckBoxOptions") as GridCheckBoxCellInfo ?? GridCheckBoxCellInfo.Default; } set { Set("CheckBoxOptions", value); } }
        public GridDropDownStyle DropDownStyle { get { return Get("DropDownStyle", GridDropDownStyle.Editable); } set { Set("DropDownStyle", value); } }
        public GridShowButtons ShowButtons { get { return Get("ShowButtons", GridShowButtons.Show); } set { Set("ShowButtons", value); } }
        public System.Collections.Specialized.StringCollection ChoiceList
        {
            get { return Get("ChoiceList") as System.Collections.Specialized.StringCollection; }
            set { Set("ChoiceList", value); }
        }
        public bool ExclusiveChoiceList { get { return Get("ExclusiveChoiceList", false); } set { Set("ExclusiveChoiceList", value); } }
        public object DataSource { get { return Get("DataSource"); } set { Set("DataSource", value); } }
        public string DisplayMember { get { return Get("DisplayMember") as string; } set { Set("DisplayMember", value); } }
        public string ValueMember { get { return Get("ValueMember") as string; } set { Set("ValueMember", value); } }
        public Image Image { get { return Get("Image") as Image; } set { Set("Image", value); } }
        public int ImageIndex { get { return Get("ImageIndex", -1); } set { Set("ImageIndex", value); } }
        public GridImageSizeMode ImageSizeMode { get { return Get("ImageSizeMode", GridImageSizeMode.Normal); } set { Set("ImageSizeMode", value); } }
        public System.Windows.Forms.ImageList ImageList { get { return Get("ImageList") as System.Windows.Forms.ImageList; } set { Set("ImageList", value); } }
        public System.Windows.Forms.Control Control { get { return Get("Control") as System.Windows.Forms.Control; } set { Set("Control", value); } }
        public GridMarginsInfo BorderMargins { get { return Get("BorderMargins") as GridMarginsInfo ?? new GridMarginsInfo(); } set { Set("BorderMargins", value); } }
        public int MaxLength { get { return Get("MaxLength", 0); } set { Set("MaxLength", value); } }

        public GridFontInfo Font
        {
            get { var f = Get("Font") as GridFontInfo; if (f == null || !HasValue("Font")) { var nf = new GridFontInfo(); if (f != null) nf.CopyFrom(f); nf.owner = this; f = nf; } return f; } // an inherited font is changed as this style's own copy
            set { Set("Font", value); }
        }
        public Font GdipFont { get { return Font.GdipFont; } }

        public GridBordersInfo Borders
        {
            get
            {
                var b = Get("Borders") as GridBordersInfo;
                if (b == null || !HasValue("Borders")) { var nb = new GridBordersInfo(); if (b != null) nb.CopyFrom(b); Set("Borders", nb); b = nb; }
                return b;
            }
            set { Set("Borders", value); }
        }

        /// <summary>
        /// Unlike Syncfusion, where the copy constructor and Clone copy the style's data at that
        /// moment, this stub's copy keeps reading any value it has not set itself from the source
        /// style. Values set on the source after the copy therefore still show in the copy.
        /// </summary>
        public GridStyleInfo Clone() { return new GridStyleInfo(this); }
        public override string ToString() { return Text; }
    }

    public enum StyleModifyType { Override, ApplyNew, Copy }

    public class GridStyleInfoStore { }

    /// <summary>The stored cells of a block of rows, taken with GetCells and put back with SetCells.</summary>
    public class GridStyleInfoStoreTable
    {
        internal readonly Dictionary<long, Dictionary<string, object>> cells = new Dictionary<long, Dictionary<string, object>>();
        internal int rowCount;
    }

    public class GridFontInfo
    {
        internal GridStyleInfo owner;
        string facename = "Microsoft Sans Serif"; float size = 8.25f; bool bold, italic, underline;
        public GridFontInfo() { }
        public GridFontInfo(Font f) { facename = f.Name; size = f.Size; bold = f.Bold; italic = f.Italic; underline = f.Underline; }
        void Changed() { if (owner != null) { var o = owner; owner = null; o.Font = this; } }
        internal void CopyFrom(GridFontInfo f) { facename = f.facename; size = f.size; bold = f.bold; italic = f.italic; underline = f.underline; Strikeout = f.Strikeout; }
        public string Facename { get { return facename; } set { facename = value; Changed(); } }
        public float Size { get { return size; } set { size = value; Changed(); } }
        public bool Bold { get { return bold; } set { bold = value; Changed(); } }
        public bool Italic { get { return italic; } set { italic = value; Changed(); } }
        public bool Underline { get { return underline; } set { underline = value; Changed(); } }
        public bool Strikeout { get; set; }
        public FontStyle FontStyle
        {
            get { return (bold ? FontStyle.Bold : 0) | (italic ? FontStyle.Italic : 0) | (underline ? FontStyle.Underline : 0) | (Strikeout ? FontStyle.Strikeout : 0); }
            set { bold = (value & FontStyle.Bold) != 0; italic = (value & FontStyle.Italic) != 0; underline = (value & FontStyle.Underline) != 0; Strikeout = (value & FontStyle.Strikeout) != 0; Changed(); }
        }
        public Font GdipFont
        {
            get
            {
                var st = FontStyle;
                try { return new Font(facename, size, st); } catch (Exception) { return new Font(FontFamily.GenericSansSerif, size, st); }
            }
        }
    }

    public class GridBorder
    {
        public GridBorderStyle Style;
        public Color Color = SystemColors.ControlDark;
        public GridBorderWeight Weight = GridBorderWeight.Thin;
        public GridBorder() { Style = GridBorderStyle.Standard; }
        public GridBorder(GridBorderStyle style) { Style = style; }
        public GridBorder(GridBorderStyle style, Color color) { Style = style; Color = color; }
        public GridBorder(GridBorderStyle style, Color color, GridBorderWeight weight) { Style = style; Color = color; Weight = weight; }
        public bool IsEmpty { get { return Style == GridBorderStyle.None; } }
    }

    public class GridBordersInfo
    {
        public GridBorder Top, Bottom, Left, Right, Inner, Outer;
        public GridBorder All { get { return Top; } set { Top = Bottom = Left = Right = value; } }
        internal void CopyFrom(GridBordersInfo b) { Top = b.Top; Bottom = b.Bottom; Left = b.Left; Right = b.Right; Inner = b.Inner; Outer = b.Outer; }
    }

    public class GridMarginsInfo
    {
        public int Left, Top, Right, Bottom;
        public GridMarginsInfo() { }
        public GridMarginsInfo(int left, int top, int right, int bottom) { Left = left; Top = top; Right = right; Bottom = bottom; }
    }

    public class GridCheckBoxCellInfo
    {
        public string CheckedValue = "True", UncheckedValue = "False", IndeterminateValue = "";
        public bool FlatLook;
        public static GridCheckBoxCellInfo Default { get { return new GridCheckBoxCellInfo(); } }
        public GridCheckBoxCellInfo() { }
        public GridCheckBoxCellInfo(string checkedValue, string uncheckedValue, string indeterminateValue, bool flatLook)
        { CheckedValue = checkedValue; UncheckedValue = uncheckedValue; IndeterminateValue = indeterminateValue; FlatLook = flatLook; }
    }

    /// <summary>A named style cells refer to by BaseStyle; "Standard", "Header", "Row Header" and "Column Header" always exist.</summary>
    public class GridBaseStyle
    {
        string name;
        public GridBaseStyle() : this("", false) { }
        public GridBaseStyle(string name, bool system) { this.name = name; System = system; StyleInfo = new GridStyleInfo(); }
        public string Name { get { return name; } set { name = value; } }
        public bool System { get; set; }
        public GridStyleInfo StyleInfo { get; set; }
        public override string ToString() { return name; }
    }

    public class GridBaseStylesMap : IEnumerable
    {
        readonly Dictionary<string, GridBaseStyle> map = new Dictionary<string, GridBaseStyle>(StringComparer.OrdinalIgnoreCase);
        internal GridBaseStylesMap()
        {
            foreach (var n in new[] { "Standard", "Header", "Row Header", "Column Header" }) Add(new GridBaseStyle(n, true));
            this["Header"].StyleInfo.Interior = new BrushInfo(SystemColors.Control);
            this["Header"].StyleInfo.CellType = "Header";
            this["Header"].StyleInfo.HorizontalAlignment = GridHorizontalAlignment.Center;
        }
        public GridBaseStyle this[string name]
        {
            get { GridBaseStyle s; if (!map.TryGetValue(name, out s)) { s = new GridBaseStyle(name, false); map[name] = s; } return s; }
        }
        internal GridBaseStyle Find(string name) { GridBaseStyle s; return name != null && map.TryGetValue(name, out s) ? s : null; }
        public void Add(GridBaseStyle style) { map[style.Name] = style; }
        public void AddRange(GridBaseStyle[] styles) { foreach (var s in styles) Add(s); }
        public bool Contains(string name) { return map.ContainsKey(name); }
        public void Remove(string name) { map.Remove(name); }
        public IEnumerator GetEnumerator() { return map.Values.GetEnumerator(); }
    }
}
