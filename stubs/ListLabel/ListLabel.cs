// Stand-in for the combit List & Label 14 print engine: prints each section's variables and table rows as text lines into the preview (.ll) file.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace combit.ListLabel14
{
    public enum LlLanguage { ll_Language_English }

    public enum LlOption { ll_Option_OnlyOneTable }

    public enum LlOrientation { Portrait, Landscape, ll_Orientation_Portrait = Portrait, ll_Orientation_Landscape = Landscape }

    public enum LlProject { List, ll_Project_List = List }

    public enum LlPrintMode { ll_Mode_Preview }

    public enum LlButtonState { }

    /// <summary>Content types of variables and fields: three text kinds and the picture (metafile) kind.</summary>
    public enum LlFieldType { HTML = 0x800000, RTF = 0x1000000, Text = 0x10000000, Drawing_hMeta = 0x20000001 }

    public class DefineElementsEventArgs : EventArgs { }

    public class SelectMenuEventArgs : EventArgs
    {
        public SelectMenuEventArgs(int menuID) { MenuID = menuID; }
        public int MenuID { get; private set; }
    }

    /// <summary>Named values (variables or table fields) in the order they were first given.</summary>
    public class ElementCollection
    {
        internal readonly List<string> Names = new List<string>();
        internal readonly Dictionary<string, string> Values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public void Add(string name, string value) { Set(name, value); }

        public void Add(string name, string value, LlFieldType type) { Set(name, value); }

        public void Add(string name, Metafile value) { Set(name, "[Picture " + value.Width + "x" + value.Height + "]"); }

        internal void Set(string name, string value)
        {
            if (!Values.ContainsKey(name)) Names.Add(name);
            Values[name] = value ?? "";
        }

        internal void Clear() { Names.Clear(); Values.Clear(); }

        internal void WriteTo(StringBuilder text, string separator)
        {
            for (int i = 0; i < Names.Count; i++)
            {
                if (i > 0) text.Append(separator);
                text.Append(Names[i]).Append('=').Append(Values[Names[i]].Replace("\r\n", "\n").Replace("\n", "\\n"));
            }
        }
    }

    public class ListLabel : IDisposable
    {
        internal readonly Dictionary<string, bool> LandscapeByFile = new Dictionary<string, bool>(StringComparer.OrdinalIgnoreCase);

        public ListLabel() { Core = new LlCore(this); Variables = new ElementCollection(); Fields = new ElementCollection(); }

        /// <summary>
        /// The language and the callback flag are ignored in this stub, while the real constructor
        /// uses them to set up the engine.
        /// </summary>
        public ListLabel(LlLanguage language, bool enableCallbacks) : this() { }

        public event EventHandler DefinePrintOptions;
        public event EventHandler<DefineElementsEventArgs> DefineVariables;
        public event EventHandler<DefineElementsEventArgs> DefineFields;
        public event EventHandler<SelectMenuEventArgs> SelectMenu;

        public string LicensingInfo { get; set; }
        public bool MultipleTableLines { get; set; }
        public bool NoNoTableCheck { get; set; }
        public bool NoParameterCheck { get; set; }
        public bool IncrementalPreview { get; set; }
        public bool AutoShowPrintOptions { get; set; }
        public bool AutoMultipage { get; set; }
        public bool UseHostprinter { get; set; }
        public bool AutoFileAlsoNew { get; set; }
        public bool AutoShowSelectFile { get; set; }
        public LlProject AutoProjectType { get; set; }
        public string AutoDesignerFile { get; set; }

        public LlCore Core { get; private set; }
        public ElementCollection Variables { get; private set; }
        public ElementCollection Fields { get; private set; }

        internal void OnDefinePrintOptions() { if (DefinePrintOptions != null) DefinePrintOptions(this, EventArgs.Empty); }

        /// <summary>Plain designer: the layout file as editable text, beside the variables and fields the handlers define. OK writes it back.</summary>
        public void Design(object dataSource, IWin32Window owner, string title, LlProject project, string fileName, bool showFileSelect)
        {
            Variables.Clear();
            Fields.Clear();
            if (DefineVariables != null) DefineVariables(this, new DefineElementsEventArgs());
            if (DefineFields != null) DefineFields(this, new DefineElementsEventArgs());

            using (var form = new Form())
            {
                // This stub shows the layout as raw text beside a list of the defined names,
                // unlike List & Label, whose Design opens its graphical designer.
                var layout = new TextBox { Multiline = true, ScrollBars = ScrollBars.Both, WordWrap = false, Dock = DockStyle.Fill, Text = File.ReadAllText(fileName, Encoding.GetEncoding(1252)) };
                var names = new ListBox { Dock = DockStyle.Right, Width = 220 };
                foreach (string name in Variables.Names) names.Items.Add(name);
                foreach (string name in Fields.Names) names.Items.Add("[Column] " + name);
                var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
                form.Text = title;
                form.Size = new Size(800, 600);
                form.Controls.AddRange(new Control[] { layout, names, ok });
                form.AcceptButton = ok;
                if (form.ShowDialog(owner) == DialogResult.OK)
                    File.WriteAllText(fileName, layout.Text, Encoding.GetEncoding(1252));
            }
        }

        public void Dispose() { Core.Reset(); }
    }

    /// <summary>The print job: LlPrint starts a page with the variables, LlPrintFields adds a table row, LlPrintEnd writes the preview file and drops the job's fields.</summary>
    public class LlCore
    {
        private readonly ListLabel _ll;
        private readonly Dictionary<LlOption, int> _options = new Dictionary<LlOption, int>();
        private StringBuilder _output;
        private string _layout = "";
        private string _previewFileName;
        private LlOrientation _orientation;

        internal LlCore(ListLabel ll) { _ll = ll; }

        internal void Reset() { _output = null; _layout = ""; }

        /// <summary>
        /// Options are stored but never read here, so they change nothing in the output, unlike in
        /// the real engine.
        /// </summary>
        public int LlSetOption(LlOption option, int value) { _options[option] = value; return 0; }

        public int LlSetPrinterInPrinterFile(LlProject project, string fileName, PrinterSettings settings)
        {
            _ll.LandscapeByFile[fileName] = settings.DefaultPageSettings.Landscape;
            return 0;
        }

        public int LlDefineVariableStart() { _ll.Variables.Clear(); return 0; }

        public int LlDefineVariable(string name, string value) { _ll.Variables.Set(name, value); return 0; }

        /// <summary>
        /// A picture handle becomes only the text "[Picture]", or empty for a zero handle, whereas
        /// the real engine prints the image.
        /// </summary>
        public int LlDefineVariableExtHandle(string name, IntPtr handle, LlFieldType type) { _ll.Variables.Set(name, handle == IntPtr.Zero ? "" : "[Picture]"); return 0; }

        public int LlDefineFieldExtHandle(string name, IntPtr handle, LlFieldType type) { _ll.Fields.Set(name, handle == IntPtr.Zero ? "" : "[Picture]"); return 0; }

        public int LlPrintStart(LlProject project, string fileName, LlPrintMode mode)
        {
            _ll.OnDefinePrintOptions();
            _layout = File.ReadAllText(fileName, Encoding.GetEncoding(1252));
            bool landscape;
            if (!_ll.LandscapeByFile.TryGetValue(fileName, out landscape))
                landscape = _layout.Contains("PaperFormat.Orientation=2");
            _orientation = landscape ? LlOrientation.Landscape : LlOrientation.Portrait;
            _previewFileName = Path.ChangeExtension(fileName, ".ll");
            _output = new StringBuilder();
            return 0;
        }

        public bool LlPrint()
        {
            _output.Append("[Page]\r\nOrientation=").Append(_orientation).Append("\r\n");
            _ll.Variables.WriteTo(_output, "\r\n");
            if (_ll.Variables.Names.Count > 0) _output.Append("\r\n");
            return true;
        }

        public int LlPrintFields()
        {
            if (_output.Length == 0) LlPrint();
            _output.Append("[Row] ");
            _ll.Fields.WriteTo(_output, "\t");
            _output.Append("\r\n");
            return 0;
        }

        public int LlPrintFieldsEnd() { return 0; }

        public int LlPrintEnd(int pages)
        {
            if (_output.Length == 0) LlPrint();
            // The preview written here is UTF-8 text lines, not the real engine's own preview file
            // format.
            File.WriteAllText(_previewFileName, _output.ToString(), Encoding.UTF8);
            _output = null;
            _ll.Fields.Clear();  // no layout names the table's columns here: the next job's table holds only the fields defined for it
            return 0;
        }

        /// <summary>
        /// This is a plain substring search of the layout text, so a name contained in a longer
        /// name also counts as used.
        /// </summary>
        public bool LlPrintIsVariableUsed(string name) { return _layout.IndexOf(name, StringComparison.OrdinalIgnoreCase) >= 0; }

        public bool LlPrintIsFieldUsed(string name) { return _layout.IndexOf(name, StringComparison.OrdinalIgnoreCase) >= 0; }
    }
}
