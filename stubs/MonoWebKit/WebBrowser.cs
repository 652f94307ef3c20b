// Stand-in for the web page renderer that Mono's WebBrowser control loads as the assembly "mono-webkit"
// (MONO_BROWSER_ENGINE=webkit; Debian has no browser engine for it). It reads the page (a file or any address
// WebRequest reads; the pages of a frameset with it), draws the page's plain text in the control, keeps the
// history and raises the load events the control turns into Navigating, Navigated and DocumentCompleted.
// Of scripts it runs only the window's print(): a print dialog, then the text printed.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Printing;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Mono.WebBrowser;
using Mono.WebBrowser.DOM;

namespace Mono.WebKit
{
    public class WebBrowser : IWebBrowser, INavigation
    {
        Control host;
        PageView view;
        bool initialized;
        bool offline;
        readonly List<string> history = new List<string>();
        int current = -1;
        Page document;

        public bool Load(IntPtr handle, int width, int height)
        {
            host = Control.FromHandle(handle);
            if (host == null)
                return false;
            view = new PageView();
            view.Dock = DockStyle.Fill;
            host.Controls.Add(view);
            initialized = true;
            return true;
        }

        public void Shutdown()
        {
            if (view != null)
                view.Dispose();
            initialized = false;
        }

        /// <summary>
        /// Focus, activation and resizing do nothing in this stub, and the page view follows the
        /// host's size only through DockStyle.Fill, whereas a browser engine focuses, activates and
        /// resizes its own rendering widget in these calls.
        /// </summary>
        public void FocusIn(FocusOption focus) { }
        public void FocusOut() { }
        public void Activate() { }
        public void Deactivate() { }
        public void Resize(int width, int height) { }

        public void Render(byte[] data) { Render(Encoding.UTF8.GetString(data)); }
        public void Render(string html) { Render(html, "about:blank", "text/html"); }
        /// <summary>
        /// Only the plain text of html is shown here: uri and contentType are ignored, and Document
        /// and the history stay as they were, whereas a browser engine renders the markup as a page
        /// with uri as its address.
        /// </summary>
        public void Render(string html, string uri, string contentType)
        {
            view.Text = PlainText(html, null);
            view.Invalidate();
        }

        public void ExecuteScript(string script)
        {
            if (document != null)
                document.InvokeScript(script);
        }

        public bool Initialized { get { return initialized; } }
        /// <summary>
        /// Window is always null in this stub, where a browser engine returns the page's window
        /// object.
        /// </summary>
        public IWindow Window { get { return null; } }
        public IDocument Document { get { return document; } }
        public bool Offline { get { return offline; } set { offline = value; } }
        public INavigation Navigation { get { return this; } }

#pragma warning disable 0067
        /// <summary>
        /// None of these events is ever raised in this stub, unlike a browser engine, which raises
        /// them on key and mouse input, focus, alerts, status and security changes, context menus,
        /// new windows and navigation requests.
        /// </summary>
        public event NodeEventHandler KeyDown;
        public event NodeEventHandler KeyPress;
        public event NodeEventHandler KeyUp;
        public event NodeEventHandler MouseClick;
        public event NodeEventHandler MouseDoubleClick;
        public event NodeEventHandler MouseDown;
        public event NodeEventHandler MouseEnter;
        public event NodeEventHandler MouseLeave;
        public event NodeEventHandler MouseMove;
        public event NodeEventHandler MouseUp;
        public event EventHandler Focus;
        public event CreateNewWindowEventHandler CreateNewWindow;
        public event AlertEventHandler Alert;
        public event StatusChangedEventHandler StatusChanged;
        public event SecurityChangedEventHandler SecurityChanged;
        public event ContextMenuEventHandler ContextMenuShown;
        public event NavigationRequestedEventHandler NavigationRequested;
#pragma warning restore 0067
        public event LoadStartedEventHandler LoadStarted;
        public event LoadCommitedEventHandler LoadCommited;
        public event ProgressChangedEventHandler ProgressChanged;
        public event LoadFinishedEventHandler LoadFinished;

        // ---- navigation and history ----

        public bool CanGoBack { get { return current > 0; } }
        public bool CanGoForward { get { return current < history.Count - 1; } }
        public int HistoryCount { get { return history.Count; } }

        public bool Back()
        {
            if (!CanGoBack)
                return false;
            Go(-1, true);
            return true;
        }

        public bool Forward()
        {
            if (!CanGoForward)
                return false;
            Go(1, true);
            return true;
        }

        public void Home() { Go(0, false); }
        public void Reload() { Go(0, true); }
        public void Reload(ReloadOption option) { Go(0, true); }
        /// <summary>
        /// Stop does nothing here, because Open reads each page to its end in one call, whereas a
        /// browser engine cancels a load that is in progress.
        /// </summary>
        public void Stop() { }

        public void Go(int index) { Go(index, false); }

        // As a browser does, the page loads after the call has returned; a relative place counts from the page
        // shown then.
        public void Go(int index, bool relative)
        {
            host.BeginInvoke((MethodInvoker)delegate {
                int target = relative ? current + index : index;
                if (target >= 0 && target < history.Count)
                    Open(history[target], target);
            });
        }

        public void Go(string url) { Go(url, LoadFlags.None); }

        public void Go(string url, LoadFlags flags)
        {
            string address = Address(url);
            host.BeginInvoke((MethodInvoker)delegate { Open(address, -1); });
        }

        // Loads the page at address; index is its place in the history, -1 for a new entry after the current one.
        void Open(string address, int index)
        {
            if (!initialized)
                return;
            LoadStartedEventArgs started = new LoadStartedEventArgs(address, null);
            if (LoadStarted != null)
                LoadStarted(this, started);
            if (started.Cancel)
                return;
            if (index < 0) {
                history.RemoveRange(current + 1, history.Count - current - 1);
                history.Add(address);
                index = history.Count - 1;
            }
            current = index;
            if (LoadCommited != null)
                LoadCommited(this, new LoadCommitedEventArgs(address));
            string html = Read(new Uri(address));
            document = new Page(this, address, html);
            view.Text = PlainText(html, new Uri(address));
            view.Invalidate();
            if (ProgressChanged != null)
                ProgressChanged(this, new ProgressChangedEventArgs(1, 1));
            if (LoadFinished != null)
                LoadFinished(this, new LoadFinishedEventArgs(address));
        }

        // The page's address as an absolute URL. A backslash counts as a slash, as URL parsers take it in file and
        // web addresses; a path without a scheme is a file.
        static string Address(string url)
        {
            if (url.StartsWith("about:", StringComparison.OrdinalIgnoreCase))
                return url;
            url = url.Replace('\\', '/');
            Uri uri;
            if (Uri.TryCreate(url, UriKind.Absolute, out uri))
                return uri.AbsoluteUri;
            return new Uri(Path.GetFullPath(url)).AbsoluteUri;
        }

        static string Read(Uri uri)
        {
            if (uri.Scheme == "about")
                return "";
            try {
                using (WebResponse response = WebRequest.Create(uri).GetResponse())
                using (StreamReader reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8, true))
                    return reader.ReadToEnd();
            } catch (System.Exception ex) {
                return "<p>The page cannot be shown.</p><p>" + WebUtility.HtmlEncode(ex.Message) + "</p>";
            }
        }

        // The text a reader sees: no head, scripts or styles; blocks, rows and line breaks start new lines; the pages
        // of frames follow in their order.
        static string PlainText(string html, Uri uri)
        {
            string body = Regex.Replace(html, @"<(head|script|style|noframes)\b.*?</\1\s*>", "", RegexOptions.Singleline | RegexOptions.IgnoreCase);
            body = Regex.Replace(body, @"</?(br|p|div|h[1-6]|li|tr|table|ul|ol|dt|dd|pre|blockquote)\b[^>]*>", "\n", RegexOptions.IgnoreCase);
            body = WebUtility.HtmlDecode(Regex.Replace(body, @"<[^>]*>", ""));
            StringBuilder text = new StringBuilder();
            foreach (string line in body.Split('\n')) {
                string words = Regex.Replace(line, @"\s+", " ").Trim();
                if (words.Length > 0)
                    text.Append(words).Append('\n');
            }
            if (uri != null) {
                foreach (Match frame in Regex.Matches(html, @"<i?frame\b[^>]*\bsrc\s*=\s*[""']?([^""'\s>]+)", RegexOptions.IgnoreCase)) {
                    Uri source = new Uri(uri, WebUtility.HtmlDecode(frame.Groups[1].Value));
                    text.Append(PlainText(Read(source), source));
                }
            }
            return text.ToString();
        }

        // The window's print(): the print dialog, then the page's text over as many pages as it needs. The text is
        // filled as glyph outlines, broken at words: Mono's print graphics places drawn strings in points whatever
        // the page unit, and drops strings drawn into a layout rectangle.
        internal void Print()
        {
            string[] lines = view.Text.Split('\n');
            int next = 0;
            Font font = view.Font;
            float size = font.SizeInPoints * 100 / 72;
            float height = size * font.FontFamily.GetLineSpacing(font.Style) / font.FontFamily.GetEmHeight(font.Style);
            using (PrintDocument print = new PrintDocument())
            using (PrintDialog dialog = new PrintDialog()) {
                print.DocumentName = document.Title;
                print.PrintPage += delegate (object sender, PrintPageEventArgs e) {
                    Rectangle bounds = e.MarginBounds;
                    float y = bounds.Top;
                    while (next < lines.Length) {
                        List<string> rows = Rows(lines[next], font, size, bounds.Width);
                        if (y + rows.Count * height > bounds.Bottom && y > bounds.Top)
                            break;
                        foreach (string row in rows) {
                            using (GraphicsPath path = Outline(row, font, size, new PointF(bounds.Left, y)))
                                e.Graphics.FillPath(Brushes.Black, path);
                            y += height;
                        }
                        next++;
                    }
                    e.HasMorePages = next < lines.Length;
                };
                dialog.Document = print;
                dialog.UseEXDialog = true;
                if (dialog.ShowDialog(host.FindForm()) == DialogResult.OK)
                    print.Print();
            }
        }

        static GraphicsPath Outline(string text, Font font, float size, PointF origin)
        {
            GraphicsPath path = new GraphicsPath();
            path.AddString(text, font.FontFamily, (int)font.Style, size, origin, StringFormat.GenericTypographic);
            return path;
        }

        static List<string> Rows(string line, Font font, float size, int width)
        {
            List<string> rows = new List<string>();
            string row = "";
            foreach (string word in line.Split(' ')) {
                string longer = row.Length == 0 ? word : row + " " + word;
                bool fits;
                using (GraphicsPath path = Outline(longer, font, size, PointF.Empty))
                    fits = path.GetBounds().Right <= width;
                if (row.Length > 0 && !fits) {
                    rows.Add(row);
                    row = word;
                } else {
                    row = longer;
                }
            }
            rows.Add(row);
            return rows;
        }

        // Draws the page's text from the top; what does not fit is cut off.
        class PageView : Control
        {
            public PageView()
            {
                BackColor = Color.White;
                DoubleBuffered = true;
                ResizeRedraw = true;
            }

            protected override void OnPaint(PaintEventArgs e)
            {
                Rectangle bounds = Rectangle.Inflate(ClientRectangle, -8, -8);
                TextRenderer.DrawText(e.Graphics, Text, Font, bounds, Color.Black, TextFormatFlags.WordBreak);
            }
        }

        // The loaded page as the control's HtmlDocument sees it: its address, its title and InvokeScript.
        class Page : IDocument
        {
            readonly WebBrowser browser;
            readonly string url;
            string title;

            public Page(WebBrowser browser, string url, string html)
            {
                this.browser = browser;
                this.url = url;
                Match match = Regex.Match(html, @"<title\b[^>]*>(.*?)</title\s*>", RegexOptions.Singleline | RegexOptions.IgnoreCase);
                title = match.Success ? WebUtility.HtmlDecode(match.Groups[1].Value).Trim() : "";
            }

            public string Url { get { return url; } }
            public string Title { get { return title; } set { title = value; } }

            // Runs no script but a call of the window's print() (the control's InvokeScript("print") sends
            // "eval ('print()');"); the result of a script is always empty.
            public string InvokeScript(string script)
            {
                if (Regex.IsMatch(script, @"(^|[^\w.]|\bwindow\.)print\s*\(\s*\)"))
                    browser.Print();
                return null;
            }

            public bool Equals(IDocument obj) { return ReferenceEquals(this, obj); }
            public override int GetHashCode() { return base.GetHashCode(); }

            static NotSupportedException NotRendered() { return new NotSupportedException("The plain page renderer keeps no document tree."); }

            /// <summary>
            /// Every DOM member from here on throws NotSupportedException in this stub, except
            /// Owner, Parent and Type, whereas a browser engine's document answers them from its
            /// element tree.
            /// </summary>
            public IElement Active { get { throw NotRendered(); } }
            public string ActiveLinkColor { get { throw NotRendered(); } set { throw NotRendered(); } }
            public IElementCollection Anchors { get { throw NotRendered(); } }
            public IElementCollection Applets { get { throw NotRendered(); } }
            public string Background { get { throw NotRendered(); } set { throw NotRendered(); } }
            public string BackColor { get { throw NotRendered(); } set { throw NotRendered(); } }
            public IElement Body { get { throw NotRendered(); } }
            public string Charset { get { throw NotRendered(); } set { throw NotRendered(); } }
            public string Cookie { get { throw NotRendered(); } set { throw NotRendered(); } }
            public IElement DocumentElement { get { throw NotRendered(); } }
            public IDocumentType DocType { get { throw NotRendered(); } }
            public string Domain { get { throw NotRendered(); } }
            public string ForeColor { get { throw NotRendered(); } set { throw NotRendered(); } }
            public IElementCollection Forms { get { throw NotRendered(); } }
            public IElementCollection Images { get { throw NotRendered(); } }
            public IDOMImplementation Implementation { get { throw NotRendered(); } }
            public string LinkColor { get { throw NotRendered(); } set { throw NotRendered(); } }
            public IElementCollection Links { get { throw NotRendered(); } }
            public IStylesheetList Stylesheets { get { throw NotRendered(); } }
            public string VisitedLinkColor { get { throw NotRendered(); } set { throw NotRendered(); } }
            public IWindow Window { get { throw NotRendered(); } }
            public IElement CreateElement(string tagName) { throw NotRendered(); }
            public IAttribute CreateAttribute(string name) { throw NotRendered(); }
            public IElement GetElementById(string id) { throw NotRendered(); }
            public IElement GetElement(int x, int y) { throw NotRendered(); }
            public IElementCollection GetElementsByTagName(string id) { throw NotRendered(); }
            public void Write(string text) { throw NotRendered(); }

            public IntPtr AccessibleObject { get { throw NotRendered(); } }
            public IAttributeCollection Attributes { get { throw NotRendered(); } }
            public INodeList ChildNodes { get { throw NotRendered(); } }
            public INode FirstChild { get { throw NotRendered(); } }
            public INode InsertBefore(INode newChild, INode refChild) { throw NotRendered(); }
            public INode ReplaceChild(INode newChild, INode oldChild) { throw NotRendered(); }
            public INode RemoveChild(INode child) { throw NotRendered(); }
            public INode AppendChild(INode child) { throw NotRendered(); }
            public INode LastChild { get { throw NotRendered(); } }
            public string LocalName { get { throw NotRendered(); } }
            public INode Next { get { throw NotRendered(); } }
            public IDocument Owner { get { return this; } }
            public INode Parent { get { return null; } }
            public INode Previous { get { throw NotRendered(); } }
            public NodeType Type { get { return NodeType.Document; } }
            public string Value { get { throw NotRendered(); } set { throw NotRendered(); } }
            public void FireEvent(string eventName) { throw NotRendered(); }
            public void AttachEventHandler(string eventName, EventHandler handler) { throw NotRendered(); }
            public void DetachEventHandler(string eventName, EventHandler handler) { throw NotRendered(); }
            public void AttachEventHandler(string eventName, Delegate handler) { throw NotRendered(); }
            public void DetachEventHandler(string eventName, Delegate handler) { throw NotRendered(); }

            /// <summary>
            /// Handlers added to these document events are dropped and never called in this stub,
            /// unlike a browser engine's document, which calls them on user input and load events.
            /// </summary>
            public event NodeEventHandler Click { add { } remove { } }
            public event NodeEventHandler DoubleClick { add { } remove { } }
            public event NodeEventHandler KeyDown { add { } remove { } }
            public event NodeEventHandler KeyPress { add { } remove { } }
            public event NodeEventHandler KeyUp { add { } remove { } }
            public event NodeEventHandler MouseDown { add { } remove { } }
            public event NodeEventHandler MouseEnter { add { } remove { } }
            public event NodeEventHandler MouseLeave { add { } remove { } }
            public event NodeEventHandler MouseMove { add { } remove { } }
            public event NodeEventHandler MouseOver { add { } remove { } }
            public event NodeEventHandler MouseUp { add { } remove { } }
            public event NodeEventHandler OnFocus { add { } remove { } }
            public event NodeEventHandler OnBlur { add { } remove { } }
            public event EventHandler LoadStopped { add { } remove { } }
        }
    }
}
