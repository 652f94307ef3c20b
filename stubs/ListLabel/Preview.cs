// Stand-in for the List & Label 14 preview file, page and viewer control: reads the text pages the print stand-in writes.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace combit.ListLabel14
{
    public class PreviewPage
    {
        internal PreviewPage(LlOrientation orientation) { Orientation = orientation; Lines = new List<string>(); }

        public LlOrientation Orientation { get; private set; }

        internal List<string> Lines { get; private set; }

        /// <summary>The page as an A4 enhanced metafile (0.001 inch units) with its text lines as filled glyph outlines:
        /// Mono's System.Drawing records nothing into a metafile and plays no text records, but it fills paths.</summary>
        public Metafile GetMetafile()
        {
            var size = Orientation == LlOrientation.Landscape ? new Size(11690, 8270) : new Size(8270, 11690);
            var records = new MemoryStream();
            var writer = new BinaryWriter(records);
            int count = 0;
            Action<int, int[]> record = (type, values) => { writer.Write(type); writer.Write(8 + 4 * values.Length); foreach (int value in values) writer.Write(value); count++; };
            record(39, new[] { 1, 0, 0, 0 });                      // CREATEBRUSHINDIRECT 1: solid black
            record(37, new[] { 1 });                               // SELECTOBJECT brush 1
            record(37, new[] { unchecked((int)0x80000008) });     // SELECTOBJECT stock NULL_PEN
            for (int line = 0; line < Lines.Count; line++)
            {
                using (var path = new GraphicsPath())
                {
                    path.AddString(Lines[line], FontFamily.GenericSansSerif, 0, 139f, new PointF(500, 500 + 160 * line), StringFormat.GenericDefault);
                    path.Flatten();
                    PointF[] points = path.PathPoints;
                    byte[] types = path.PathTypes;
                    if (points.Length == 0) continue;
                    record(59, new int[0]);                        // BEGINPATH
                    for (int i = 0; i < points.Length; i++)
                    {
                        if ((types[i] & 7) == 0 && i > 0) record(61, new int[0]);  // CLOSEFIGURE
                        record((types[i] & 7) == 0 ? 27 : 54, new[] { (int)points[i].X, (int)points[i].Y });  // MOVETOEX, LINETO
                    }
                    record(61, new int[0]);
                    record(60, new int[0]);                        // ENDPATH
                    record(62, new[] { 0, 0, size.Width, size.Height });  // FILLPATH
                }
            }
            record(14, new[] { 0, 0, 20 });                        // EOF
            var emf = new MemoryStream();
            var header = new BinaryWriter(emf);
            int frameWidth = (int)(size.Width * 2.54f), frameHeight = (int)(size.Height * 2.54f);
            foreach (int value in new[] { 1, 88, 0, 0, size.Width, size.Height, 0, 0, frameWidth, frameHeight, 0x464D4520, 0x10000,
                88 + (int)records.Length, count + 1, 2, 0, 0, 0, size.Width, size.Height, (frameWidth + 50) / 100, (frameHeight + 50) / 100 })
                header.Write(value);
            header.Write(records.ToArray());
            emf.Position = 0;
            return new Metafile(emf);
        }

        internal void Draw(Graphics graphics, int width, float zoom)
        {
            using (var font = new Font(FontFamily.GenericSansSerif, 10f * zoom))
            {
                float y = 50 * zoom;
                foreach (string line in Lines)
                {
                    graphics.DrawString(line, font, Brushes.Black, new RectangleF(50 * zoom, y, width * zoom, font.Height));
                    y += font.Height;
                }
            }
        }
    }

    public class PreviewFile : IDisposable
    {
        private readonly List<PreviewPage> _pages = new List<PreviewPage>();

        public PreviewFile(string fileName) : this(fileName, true) { }

        public PreviewFile(string fileName, bool readOnly)
        {
            Filename = fileName;
            PreviewPage page = null;
            foreach (string line in File.ReadAllLines(fileName, Encoding.UTF8))
            {
                if (line == "[Page]")
                    page = null;
                else if (page == null && line.StartsWith("Orientation="))
                    _pages.Add(page = new PreviewPage((LlOrientation)Enum.Parse(typeof(LlOrientation), line.Substring(12))));
                else if (page != null)
                    page.Lines.Add(line);
            }
        }

        public string Filename { get; private set; }

        public int Count { get { return _pages.Count; } }

        public PreviewPage this[int index] { get { return _pages[index]; } }

        /// <summary>Adds the pages of another preview file to the end of this one.</summary>
        public void Append(PreviewFile other)
        {
            File.AppendAllText(Filename, File.ReadAllText(other.Filename, Encoding.UTF8), Encoding.UTF8);
            _pages.AddRange(other._pages);
        }

        public void Close() { }

        public void DeleteFiles() { File.Delete(Filename); }

        public void Dispose() { _pages.Clear(); }

        /// <summary>Writes the pages as a PDF file with one text page per preview page.</summary>
        public void ConvertTo(string fileName, string format)
        {
            if (!string.Equals(format, "PDF", StringComparison.OrdinalIgnoreCase))
                throw new NotSupportedException(format);
            var objects = new List<string> { "<< /Type /Catalog /Pages 2 0 R >>", null, "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>" };
            var kids = new StringBuilder();
            foreach (PreviewPage page in _pages)
            {
                var content = new StringBuilder("BT /F1 10 Tf 12 TL 36 " + (page.Orientation == LlOrientation.Landscape ? 559 : 806) + " Td\n");
                foreach (string line in page.Lines)
                    content.Append('(').Append(line.Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)").Replace('\t', ' ')).Append(") '\n");
                content.Append("ET");
                objects.Add("<< /Length " + Encoding.ASCII.GetByteCount(content.ToString()) + " >>\nstream\n" + content + "\nendstream");
                objects.Add("<< /Type /Page /Parent 2 0 R /Resources << /Font << /F1 3 0 R >> >> /MediaBox [0 0 " + (page.Orientation == LlOrientation.Landscape ? "842 595" : "595 842") + "] /Contents " + (objects.Count) + " 0 R >>");
                kids.Append(objects.Count).Append(" 0 R ");
            }
            objects[1] = "<< /Type /Pages /Kids [" + kids + "] /Count " + _pages.Count + " >>";
            var pdf = new StringBuilder("%PDF-1.4\n");
            var offsets = new List<int>();
            for (int i = 0; i < objects.Count; i++)
            {
                offsets.Add(pdf.Length);
                pdf.Append(i + 1).Append(" 0 obj\n").Append(objects[i]).Append("\nendobj\n");
            }
            int xref = pdf.Length;
            pdf.Append("xref\n0 ").Append(objects.Count + 1).Append("\n0000000000 65535 f \n");
            foreach (int offset in offsets) pdf.Append(offset.ToString("D10")).Append(" 00000 n \n");
            pdf.Append("trailer\n<< /Size ").Append(objects.Count + 1).Append(" /Root 1 0 R >>\nstartxref\n").Append(xref).Append("\n%%EOF\n");
            File.WriteAllText(fileName, pdf.ToString(), Encoding.ASCII);
        }
    }

    public class PreviewToolbarButtons
    {
        public LlButtonState Exit { get; set; }
        public LlButtonState GotoFirst { get; set; }
        public LlButtonState GotoLast { get; set; }
        public LlButtonState GotoNext { get; set; }
        public LlButtonState GotoPrev { get; set; }
        public LlButtonState PageRange { get; set; }
        public LlButtonState PrintAllPages { get; set; }
        public LlButtonState PrintCurrentPage { get; set; }
        public LlButtonState PrintToFax { get; set; }
        public LlButtonState SaveAs { get; set; }
        public LlButtonState SendTo { get; set; }
        public LlButtonState SlideshowMode { get; set; }
        public LlButtonState ZoomCombo { get; set; }
        public LlButtonState ZoomReset { get; set; }
        public LlButtonState ZoomRevert { get; set; }
        public LlButtonState ZoomTimes2 { get; set; }
    }

    /// <summary>Shows one page of a preview file at a time, drawn as text.</summary>
    public class ListLabelPreviewControl : UserControl
    {
        public class PageChangedEventArgs : EventArgs
        {
            public PageChangedEventArgs(int newIndex) { NewIndex = newIndex; }
            public int NewIndex { get; private set; }
        }

        private PreviewFile _file;
        private string _fileName = "";
        private int _currentPage;
        private float _zoom = 1f;

        public ListLabelPreviewControl() { ToolbarButtons = new PreviewToolbarButtons(); DoubleBuffered = true; AutoScroll = true; }

        public event EventHandler<PageChangedEventArgs> PageChanged;

        /// <summary>
        /// ForceReadOnly, ShowToolbar and SlideshowMode are only stored in this stub and change
        /// nothing that is drawn, whereas List &amp; Label's preview control shows or hides its
        /// toolbar with ShowToolbar.
        /// </summary>
        public bool ForceReadOnly { get; set; }
        public bool ShowToolbar { get; set; }
        public bool SlideshowMode { get; set; }
        public PreviewToolbarButtons ToolbarButtons { get; private set; }

        public string FileName
        {
            get { return _fileName; }
            set
            {
                _fileName = value ?? "";
                _file = _fileName.Length == 0 ? null : new PreviewFile(_fileName);
                CurrentPage = 0;
            }
        }

        public int PageCount { get { return _file == null ? 0 : _file.Count; } }

        public int CurrentPage
        {
            get { return _currentPage; }
            set
            {
                _currentPage = Math.Max(0, Math.Min(value, PageCount - 1));
                Invalidate();
                if (PageChanged != null && PageCount > 0) PageChanged(this, new PageChangedEventArgs(_currentPage));
            }
        }

        public void GotoFirst() { CurrentPage = 0; }
        public void GotoPrevious() { CurrentPage = _currentPage - 1; }
        public void GotoNext() { CurrentPage = _currentPage + 1; }
        public void GotoLast() { CurrentPage = PageCount - 1; }
        public void ZoomReset() { _zoom = 1f; Invalidate(); }
        public void ZoomTimes2() { _zoom *= 2f; Invalidate(); }
        public void ZoomRevert() { _zoom = Math.Max(0.25f, _zoom / 2f); Invalidate(); }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (PageCount > 0)
                _file[_currentPage].Draw(e.Graphics, ClientSize.Width, _zoom);
        }
    }
}
