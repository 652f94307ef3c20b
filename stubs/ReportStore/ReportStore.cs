// Build tool (no stand-in): writes a .brp report store, a BData2 storage file in the layout the report control reads, from a text description of its sections.
// Usage: mono ReportStore.exe <description.txt> <store.brp>   (run through run.sh --exec, so BData2.DLL maps to the stand-in)
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

static class ReportStore
{
    [DllImport("BData2.DLL")] static extern int dStgFileCreate([MarshalAs(UnmanagedType.LPStr)] ref string name, int bia);
    [DllImport("BData2.DLL")] static extern int dStgOpen(int stg, [MarshalAs(UnmanagedType.LPStr)] ref string name, int mode);
    [DllImport("BData2.DLL")] static extern int dStgClose(int stg);
    [DllImport("BData2.DLL")] static extern int dStmSave(int stg, [MarshalAs(UnmanagedType.LPStr)] ref string name, [MarshalAs(UnmanagedType.LPStr)] ref string data, int length);
    [DllImport("BData2.DLL")] static extern int dStgFileSave(int stg, int saveAs, [MarshalAs(UnmanagedType.LPStr)] ref string name);
    [DllImport("BData2.DLL")] static extern int dStgFileClose(int stg);
    [DllImport("BData2.DLL")] static extern int dGetLastErr();

    class Section
    {
        public string Name;
        public readonly List<string[]> Vars = new List<string[]>(), Cols = new List<string[]>();
    }

    static int Main(string[] args)
    {
        var sections = new List<Section>();
        Section common = new Section();
        foreach (string raw in File.ReadAllLines(args[0]))
        {
            string line = raw.Trim();
            if (line.Length == 0 || line.StartsWith("#")) continue;
            string[] words = line.Split(' ');
            if (words[0] == "section")
            {
                if (line.Substring(8) == "*") continue;
                sections.Add(new Section { Name = line.Substring(8) });
                sections[sections.Count - 1].Vars.AddRange(common.Vars);
            }
            else (sections.Count == 0 ? common : sections[sections.Count - 1]).GetList(words[0]).Add(new[] { words[1], words[2] });
        }

        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(args[1])));
        int root = Check(dStgFileCreate(ref args[1], 0));
        Save(root, "AppsInfo", "1\nSOLRATO_Report_File");
        int parameters = Open(root, "Parameters"), templates = Open(root, "Templates"), template = Open(templates, "Tmpl1");
        Save(template, "LayoutInformation", "Name=Default");
        for (int i = 0; i < sections.Count; i++)
        {
            Section s = sections[i];
            int definition = Open(parameters, "Sect" + (i + 1));
            Save(definition, "ParamSectInfo", s.Name);
            Save(definition, "Variables", List(s.Vars));
            Save(definition, "ColumnVariables", List(s.Cols));
            dStgClose(definition);
            var layout = new StringBuilder("[Layout]\r\nPaperFormat.Orientation=1\r\n");
            foreach (string[] v in s.Vars)
                if (v[1] == "Drawing_hMeta") layout.Append("[Object]\r\nVariablename=" + v[0] + "\r\nPosition/Width=170000\r\nPosition/Height=120000\r\n");
            foreach (string[] c in s.Cols)
                if (c[1] == "Drawing_hMeta") layout.Append("[Column]\r\nText=" + c[0] + "\r\nWidth=170000\r\nHeight=240000\r\n");
            int sectionLayout = Open(template, "Sect" + (i + 1));
            Save(sectionLayout, "LLFile", layout.ToString());
            Save(sectionLayout, "TmplSectInfo", "Enabled\nCompulsory");
            dStgClose(sectionLayout);
        }
        string none = "";
        Check(dStgFileSave(root, 0, ref none) == 0 ? 1 : 0);
        dStgFileClose(root);
        Console.WriteLine(args[1] + ": " + sections.Count + " report sections, layout Default");
        return 0;
    }

    static List<string[]> GetList(this Section s, string kind)
    {
        if (kind == "var") return s.Vars;
        if (kind == "col") return s.Cols;
        throw new FormatException(kind);
    }

    static string List(List<string[]> items)
    {
        var text = new StringBuilder("1\n");
        foreach (string[] item in items) text.Append(item[0]).Append('\t').Append(item[1]).Append('\n');
        return text.ToString();
    }

    static int Open(int parent, string name) { return Check(dStgOpen(parent, ref name, 3)); }

    static void Save(int storage, string name, string data)
    {
        if (dStmSave(storage, ref name, ref data, data.Length) != 0) Check(0);
    }

    static int Check(int handle)
    {
        if (handle <= 0) throw new IOException("BData2 error " + dGetLastErr());
        return handle;
    }
}
