// Stand-in for the BChart ActiveX control wrapper (AxBchartLib.AxBchart): a plain WinForms control over the BChart5.ocx native stand-in, compiled into 001's AxBchartLib assembly.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace AxBchartLib
{
	public delegate void _DBchartEvents_DlgBoxChangeEventHandler(object sender, _DBchartEvents_DlgBoxChangeEvent e);
	public delegate void _DBchartEvents_CustomMenuEventHandler(object sender, _DBchartEvents_CustomMenuEvent e);
	public delegate void _DBchartEvents_DlgBoxShowEventHandler(object sender, _DBchartEvents_DlgBoxShowEvent e);
	public delegate void _DBchartEvents_ZoomEventHandler(object sender, _DBchartEvents_ZoomEvent e);
	public delegate void _DBchartEvents_ActivateCrvEventHandler(object sender, _DBchartEvents_ActivateCrvEvent e);
	public delegate void _DBchartEvents_MouseDownEventHandler(object sender, _DBchartEvents_MouseDownEvent e);
	public delegate void _DBchartEvents_MouseUpEventHandler(object sender, _DBchartEvents_MouseUpEvent e);
	public delegate void _DBchartEvents_MouseMoveEventHandler(object sender, _DBchartEvents_MouseMoveEvent e);
	public delegate void _DBchartEvents_MouseDblClkEventHandler(object sender, _DBchartEvents_MouseDblClkEvent e);
	public delegate void _DBchartEvents_CursorMoveEventHandler(object sender, _DBchartEvents_CursorMoveEvent e);
	public delegate void _DBchartEvents_KeyDownEventHandler(object sender, _DBchartEvents_KeyDownEvent e);
	public delegate void _DBchartEvents_KeyPressEventHandler(object sender, _DBchartEvents_KeyPressEvent e);
	public delegate void _DBchartEvents_KeyUpEventHandler(object sender, _DBchartEvents_KeyUpEvent e);

	public class _DBchartEvents_DlgBoxChangeEvent { public int nDlgBox; public bool bClosed; public _DBchartEvents_DlgBoxChangeEvent(int nDlgBox, bool bClosed) { this.nDlgBox = nDlgBox; this.bClosed = bClosed; } }
	public class _DBchartEvents_CustomMenuEvent { public int nID; public _DBchartEvents_CustomMenuEvent(int nID) { this.nID = nID; } }
	public class _DBchartEvents_DlgBoxShowEvent { public int nDlgBox; public bool bCancel; public _DBchartEvents_DlgBoxShowEvent(int nDlgBox, bool bCancel) { this.nDlgBox = nDlgBox; this.bCancel = bCancel; } }
	public class _DBchartEvents_ZoomEvent { public bool bZoom; public _DBchartEvents_ZoomEvent(bool bZoom) { this.bZoom = bZoom; } }
	public class _DBchartEvents_ActivateCrvEvent { public int nCrvId; public short activateMode; public _DBchartEvents_ActivateCrvEvent(int nCrvId, short activateMode) { this.nCrvId = nCrvId; this.activateMode = activateMode; } }
	public class _DBchartEvents_MouseDownEvent { public short button, shift; public int x, y; public _DBchartEvents_MouseDownEvent(short button, short shift, int x, int y) { this.button = button; this.shift = shift; this.x = x; this.y = y; } }
	public class _DBchartEvents_MouseUpEvent { public short button, shift; public int x, y; public _DBchartEvents_MouseUpEvent(short button, short shift, int x, int y) { this.button = button; this.shift = shift; this.x = x; this.y = y; } }
	public class _DBchartEvents_MouseMoveEvent { public short button, shift; public int x, y; public _DBchartEvents_MouseMoveEvent(short button, short shift, int x, int y) { this.button = button; this.shift = shift; this.x = x; this.y = y; } }
	public class _DBchartEvents_MouseDblClkEvent { public short button, shift; public int x, y; public _DBchartEvents_MouseDblClkEvent(short button, short shift, int x, int y) { this.button = button; this.shift = shift; this.x = x; this.y = y; } }
	public class _DBchartEvents_CursorMoveEvent { public int nCursorId, nCrvId; public double rX, rY; public bool bValid; public _DBchartEvents_CursorMoveEvent(int nCursorId, int nCrvId, double rX, double rY, bool bValid) { this.nCursorId = nCursorId; this.nCrvId = nCrvId; this.rX = rX; this.rY = rY; this.bValid = bValid; } }
	public class _DBchartEvents_KeyDownEvent { public short keyCode, shift; public _DBchartEvents_KeyDownEvent(short keyCode, short shift) { this.keyCode = keyCode; this.shift = shift; } }
	public class _DBchartEvents_KeyPressEvent { public short keyAscii; public _DBchartEvents_KeyPressEvent(short keyAscii) { this.keyAscii = keyAscii; } }
	public class _DBchartEvents_KeyUpEvent { public short keyCode, shift; public _DBchartEvents_KeyUpEvent(short keyCode, short shift) { this.keyCode = keyCode; this.shift = shift; } }

	/// <summary>A chart: the native stand-in keeps its content under lChart; this control shows it and raises the chart events.</summary>
	public class AxBchart : Control, ISupportInitialize
	{
		const string Lib = "BChart5.ocx";
		[DllImport(Lib)] static extern int cChartNew(int w, int h);
		[DllImport(Lib)] static extern int cChartSetSize(int lCh, int w, int h);
		[DllImport(Lib)] static extern int cChartFree(int lCh);
		[DllImport(Lib)] static extern int cZoomPushScale(int lCh);
		[DllImport(Lib)] static extern int cZoomPopScale(int lCh);
		[DllImport(Lib)] static extern int cZoomGetStackSize(int lCh);
		[DllImport(Lib)] static extern int cZoomDeleteStack(int lCh);
		[DllImport(Lib)] static extern int cAxisGetScaleEx(int lCh, int ax, out double min, out double max, out double minor, out double major, out int log, out int method);
		[DllImport(Lib)] static extern int cAxisSetScaleEx(int lCh, int ax, double min, double max, double minor, double major, int log, int method);
		[DllImport(Lib)] static extern int cAxisAdjustScale(int lCh, int ax, int flags);
		[DllImport(Lib)] static extern int cCCCreate(int lCh);
		[DllImport(Lib)] static extern int cCCDelete(int hCC);
		[DllImport(Lib)] static extern int cCCDPtoUP(int hCC, int x, int y, out double rx, out double ry);
		[DllImport(Lib)] static extern int cCCUPtoDP(int hCC, double rx, double ry, out int x, out int y);
		[DllImport(Lib)] static extern int cCrvGetNext(int lCh, int after);
		[DllImport(Lib)] static extern int cCrvGetNoPts(int lCh, int id);
		[DllImport(Lib)] static extern int cCrvGetXY(int lCh, int id, int i, out double x, out double y);
		[DllImport(Lib)] static extern int cCrvGetAttr(int lCh, int id, out int style, out int width, out int clr);
		[DllImport(Lib)] static extern int cCrvGetMarker(int lCh, int id, out int marker, out int size, out int clr);
		[DllImport(Lib)] static extern int cCrvGetShown(int lCh, int id, System.Text.StringBuilder name, int max);
		[DllImport(Lib)] static extern int cCursorGetNext(int lCh, int after);
		[DllImport(Lib)] static extern int cCursorGetPos(int lCh, int id, out double x, out double y);
		[DllImport(Lib)] static extern int cCursorGetAttr(int lCh, int id, out int type, out int clr);
		[DllImport(Lib)] static extern int cCursorMove(int lCh, int id, double x, double y);
		[DllImport(Lib)] static extern int cPt2Cursor(int lCh, int x, int y);
		[DllImport(Lib)] static extern int cPointGet(int lCh, int i, out BchartLib.IbcPointItem item);

		/// <summary>Indexed by a custom menu entry's id (CustomMenuVisible(id), CustomMenuChecked(id), CustomMenuEnabled(id)).</summary>
		public class MenuFlags
		{
			readonly Dictionary<int, bool> values = new Dictionary<int, bool>();
			public bool this[int nID] { get { bool v; return values.TryGetValue(nID, out v) ? v : defaultValue; } set { values[nID] = value; } }
			readonly bool defaultValue;
			internal MenuFlags(bool defaultValue) { this.defaultValue = defaultValue; }
			internal void Clear() { values.Clear(); }
		}

		class AxisState { public short AutoScale; public bool AutoScaleValid, MajorGrid; public double AutoMin, AutoMax, MinZoom; public double? PendingMin, PendingMax; }

		readonly AxBchartEventMulticaster events;
		readonly int chart;
		readonly List<KeyValuePair<int, string>> menu = new List<KeyValuePair<int, string>>();
		readonly Dictionary<int, AxisState> axes = new Dictionary<int, AxisState>();
		readonly Dictionary<short, string> labels = new Dictionary<short, string>();
		readonly Dictionary<short, short> labelOrientations = new Dictionary<short, short>();
		readonly HashSet<short> hiddenLabels = new HashSet<short>();
		short mousePointer, axisId;
		int dragCursor;
		Point? zoomFrom;
		Point rightDown;
		Point zoomTo;
		static readonly System.Collections.Concurrent.ConcurrentQueue<int> finalized = new System.Collections.Concurrent.ConcurrentQueue<int>();

		public AxBchart()
		{
			SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
			BackColor = Color.White;
			events = new AxBchartEventMulticaster(this);
			while (finalized.TryDequeue(out int h)) cChartFree(h);
			chart = cChartNew(Math.Max(Width, 1), Math.Max(Height, 1));
			CustomMenuVisible = new MenuFlags(true);
			CustomMenuChecked = new MenuFlags(false);
			CustomMenuEnabled = new MenuFlags(true);
			AutoRedraw = AutoZoom = AllowPopupMenu = LegendVisible = true;
			LabelFont = new Font("Arial", 8);
		}

		/// <summary>The chart handle of the BChart5.ocx functions.</summary>
		[Browsable(false)] public int lChart { get { return chart; } }
		/// <summary>The saved ActiveX state; the stand-in keeps no state in it (Nothing is fine).</summary>
		[Browsable(false)] public AxHost.State OcxState { get; set; }
		/// <summary>
		/// This property stays null here unless it is set; an AxHost-based ActiveX wrapper instead
		/// finds its containing control by itself when none was set.
		/// </summary>
		[Browsable(false)] public ContainerControl ContainingControl { get; set; }
		public void BeginInit() { }
		public void EndInit() { }

		bool autoRedraw;
		/// <summary>While false, changes are not shown; setting it true redraws.</summary>
		public bool AutoRedraw { get { return autoRedraw; } set { autoRedraw = value; if (value) Invalidate(); } }
		public bool AutoZoom { get; set; }
		public bool AllowPopupMenu { get; set; }
		public bool LegendVisible { get; set; }
		public short LegendPos { get; set; }
		public short DlgScale { get; set; }
		public short DlgLegend { get; set; }
		public short DlgGridlines { get; set; }
		public short DlgLabels { get; set; }
		public int ActiveCrv { get; set; }
		public Font LabelFont { get; set; }

		public short MousePointer
		{
			get { return mousePointer; }
			set
			{
				mousePointer = value;
				switch (value) {
					case 2: case 13: Cursor = Cursors.Cross; break;
					case 3: case 4: Cursor = Cursors.SizeAll; break;
					case 5: case 18: Cursor = Cursors.SizeNS; break;
					case 6: case 20: Cursor = Cursors.SizeWE; break;
					case 8: case 9: Cursor = Cursors.Hand; break;
					case 11: Cursor = Cursors.WaitCursor; break;
					case 12: Cursor = Cursors.No; break;
					case 17: Cursor = Cursors.SizeNESW; break;
					case 19: Cursor = Cursors.SizeNWSE; break;
					default: Cursor = Cursors.Default; break;
				}
			}
		}

		/// <summary>The label (BCLP_ position 0 to 8) that LabelText and LabelOrientation read and write.</summary>
		public short LabelId { get; set; }
		public string LabelText
		{
			get { string s; return labels.TryGetValue(LabelId, out s) ? s : ""; }
			set { labels[LabelId] = value ?? ""; if (AutoRedraw) Invalidate(); }
		}
		public bool LabelVisible
		{
			get { return !hiddenLabels.Contains(LabelId); }
			set { if (value) hiddenLabels.Remove(LabelId); else hiddenLabels.Add(LabelId); if (AutoRedraw) Invalidate(); }
		}
		public short LabelOrientation
		{
			get { short o; return labelOrientations.TryGetValue(LabelId, out o) ? o : (short)0; }
			set { labelOrientations[LabelId] = value; }
		}

		// ---- axes: AxisId picks the axis the Axis* properties read and write ----
		public short AxisId { get { return axisId; } set { axisId = value; } }
		AxisState Axis { get { AxisState a; if (!axes.TryGetValue(axisId, out a)) axes[axisId] = a = new AxisState(); return a; } }

		double Scale(int part)
		{
			double min, max, minor, major; int log, method;
			cAxisGetScaleEx(chart, axisId, out min, out max, out minor, out major, out log, out method);
			return part == 0 ? min : part == 1 ? max : part == 2 ? minor : part == 3 ? major : log;
		}

		/// <summary>Sets one part of the scale; a minimum or maximum the other bound does not fit yet waits for it.</summary>
		void SetScale(int part, double value)
		{
			double min, max, minor, major; int log, method;
			cAxisGetScaleEx(chart, axisId, out min, out max, out minor, out major, out log, out method);
			AxisState a = Axis;
			if (part == 0) a.PendingMin = value; else if (part == 1) a.PendingMax = value;
			else if (part == 2) minor = value; else if (part == 3) major = value; else log = value != 0 ? 1 : 0;
			if (a.PendingMin.HasValue) min = a.PendingMin.Value;
			if (a.PendingMax.HasValue) max = a.PendingMax.Value;
			if (cAxisSetScaleEx(chart, axisId, min, max, minor, major, log, method) == 0) a.PendingMin = a.PendingMax = null;
			if (AutoRedraw) Invalidate();
		}

		public double AxisMin { get { return Axis.PendingMin ?? Scale(0); } set { SetScale(0, value); } }
		public double AxisMax { get { return Axis.PendingMax ?? Scale(1); } set { SetScale(1, value); } }
		public double AxisMinor { get { return Scale(2); } set { SetScale(2, value); } }
		public double AxisMajor { get { return Scale(3); } set { SetScale(3, value); } }
		public bool AxisLogScale { get { return Scale(4) != 0; } set { SetScale(4, value ? 1 : 0); } }
		/// <summary>The axis's auto-scale mode (0 off, 3 all curves): an auto-scaled axis is fitted to its curves whenever the chart is refreshed.</summary>
		public short AxisAutoScale { get { return Axis.AutoScale; } set { Axis.AutoScale = value; if (value != 0) { cAxisAdjustScale(chart, axisId, 0); if (AutoRedraw) Invalidate(); } } }
		public bool AxisAutoScaleValid { get { return Axis.AutoScaleValid; } set { Axis.AutoScaleValid = value; } }
		public double AxisAutoMin { get { return Axis.AutoMin; } set { Axis.AutoMin = value; } }
		public double AxisAutoMax { get { return Axis.AutoMax; } set { Axis.AutoMax = value; } }
		public bool AxisMajorGrid { get { return Axis.MajorGrid; } set { Axis.MajorGrid = value; } }
		public double AxisMinZoom { get { return Axis.MinZoom; } set { Axis.MinZoom = value; } }

		public override void Refresh()
		{
			foreach (KeyValuePair<int, AxisState> a in axes)
				if (a.Value.AutoScale != 0) cAxisAdjustScale(chart, a.Key, 0);
			base.Refresh();
		}

		// ---- coordinates ----
		public void DP2UP(int lX, int lY, ref double prX, ref double prY)
		{
			int cc = cCCCreate(chart);
			cCCDPtoUP(cc, lX, lY, out prX, out prY);
			cCCDelete(cc);
		}

		public void UP2DP(double rX, double rY, ref int plX, ref int plY)
		{
			int cc = cCCCreate(chart);
			cCCUPtoDP(cc, rX, rY, out plX, out plY);
			cCCDelete(cc);
		}

		// ---- zoom ----
		public void ClearZoomStack() { cZoomDeleteStack(chart); }

		public void Unzoom()
		{
			if (cZoomPopScale(chart) != 0) return;
			Invalidate();
			events.Zoom(false);
			events.ScaleChange();
		}

		void ZoomTo(Rectangle r)
		{
			double x0 = 0, y0 = 0, x1 = 0, y1 = 0;
			double min, max, minor, major; int log, method;
			DP2UP(r.Left, r.Bottom, ref x0, ref y0);
			DP2UP(r.Right, r.Top, ref x1, ref y1);
			cZoomPushScale(chart);
			cAxisGetScaleEx(chart, 0, out min, out max, out minor, out major, out log, out method);
			cAxisSetScaleEx(chart, 0, x0, x1, 0, 0, log, method);
			cAxisGetScaleEx(chart, 2, out min, out max, out minor, out major, out log, out method);
			cAxisSetScaleEx(chart, 2, y0, y1, 0, 0, log, method);
			Invalidate();
			events.Zoom(true);
			events.ScaleChange();
		}

		// ---- custom menu (right click, when AllowPopupMenu) ----
		[Browsable(false)] public MenuFlags CustomMenuVisible { get; private set; }
		[Browsable(false)] public MenuFlags CustomMenuChecked { get; private set; }
		[Browsable(false)] public MenuFlags CustomMenuEnabled { get; private set; }
		public bool get_CustomMenuVisible(int nID) { return CustomMenuVisible[nID]; }
		public void set_CustomMenuVisible(int nID, bool p1) { CustomMenuVisible[nID] = p1; }
		public bool get_CustomMenuChecked(int nID) { return CustomMenuChecked[nID]; }
		public void set_CustomMenuChecked(int nID, bool p1) { CustomMenuChecked[nID] = p1; }

		/// <summary>Adds an entry ("-" is a separator); nID comes back in the CustomMenu event.</summary>
		public void CustomMenuAdd(string strTitle, int nID, bool bAddAtTop)
		{
			KeyValuePair<int, string> item = new KeyValuePair<int, string>(nID, strTitle);
			if (bAddAtTop) menu.Insert(0, item); else menu.Add(item);
		}

		public void CustomMenuClear()
		{
			menu.Clear();
			CustomMenuVisible.Clear(); CustomMenuChecked.Clear(); CustomMenuEnabled.Clear();
		}

		void ShowMenu(Point at)
		{
			ContextMenuStrip strip = new ContextMenuStrip();
			foreach (KeyValuePair<int, string> item in menu) {
				if (!CustomMenuVisible[item.Key]) continue;
				if (item.Value == "-") { strip.Items.Add(new ToolStripSeparator()); continue; }
				int id = item.Key;
				ToolStripMenuItem mi = new ToolStripMenuItem(item.Value) { Checked = CustomMenuChecked[id], Enabled = CustomMenuEnabled[id] };
				mi.Click += delegate { events.CustomMenu(id); };
				strip.Items.Add(mi);
			}
			if (cZoomGetStackSize(chart) > 0) {
				if (strip.Items.Count > 0) strip.Items.Add(new ToolStripSeparator());
				strip.Items.Add("Unzoom", null, delegate { Unzoom(); });
			}
			if (strip.Items.Count > 0) strip.Show(this, at);
		}

		// ---- events (raised through the multicaster) ----
		public event _DBchartEvents_DlgBoxChangeEventHandler DlgBoxChange;
		public event _DBchartEvents_CustomMenuEventHandler CustomMenu;
		public event EventHandler PlotAreaResize;
		public event EventHandler ScaleChange;
		public event _DBchartEvents_DlgBoxShowEventHandler DlgBoxShow;
		public event _DBchartEvents_ZoomEventHandler Zoom;
		public event _DBchartEvents_ActivateCrvEventHandler ActivateCrv;
		public event _DBchartEvents_MouseDownEventHandler MouseDownEvent;
		public event _DBchartEvents_MouseUpEventHandler MouseUpEvent;
		public event _DBchartEvents_MouseMoveEventHandler MouseMoveEvent;
		public event _DBchartEvents_MouseDblClkEventHandler MouseDblClk;
		public event _DBchartEvents_CursorMoveEventHandler CursorMove;
		public event _DBchartEvents_KeyDownEventHandler KeyDownEvent;
		public event _DBchartEvents_KeyPressEventHandler KeyPressEvent;
		public event _DBchartEvents_KeyUpEventHandler KeyUpEvent;

		internal void RaiseOnDlgBoxChange(object sender, _DBchartEvents_DlgBoxChangeEvent e) { if (DlgBoxChange != null) DlgBoxChange(sender, e); }
		internal void RaiseOnCustomMenu(object sender, _DBchartEvents_CustomMenuEvent e) { if (CustomMenu != null) CustomMenu(sender, e); }
		internal void RaiseOnPlotAreaResize(object sender, EventArgs e) { if (PlotAreaResize != null) PlotAreaResize(sender, e); }
		internal void RaiseOnScaleChange(object sender, EventArgs e) { if (ScaleChange != null) ScaleChange(sender, e); }
		internal void RaiseOnDlgBoxShow(object sender, _DBchartEvents_DlgBoxShowEvent e) { if (DlgBoxShow != null) DlgBoxShow(sender, e); }
		internal void RaiseOnZoom(object sender, _DBchartEvents_ZoomEvent e) { if (Zoom != null) Zoom(sender, e); }
		internal void RaiseOnActivateCrv(object sender, _DBchartEvents_ActivateCrvEvent e) { if (ActivateCrv != null) ActivateCrv(sender, e); }
		internal void RaiseOnMouseDownEvent(object sender, _DBchartEvents_MouseDownEvent e) { if (MouseDownEvent != null) MouseDownEvent(sender, e); }
		internal void RaiseOnMouseUpEvent(object sender, _DBchartEvents_MouseUpEvent e) { if (MouseUpEvent != null) MouseUpEvent(sender, e); }
		internal void RaiseOnMouseMoveEvent(object sender, _DBchartEvents_MouseMoveEvent e) { if (MouseMoveEvent != null) MouseMoveEvent(sender, e); }
		internal void RaiseOnMouseDblClk(object sender, _DBchartEvents_MouseDblClkEvent e) { if (MouseDblClk != null) MouseDblClk(sender, e); }
		internal void RaiseOnCursorMove(object sender, _DBchartEvents_CursorMoveEvent e) { if (CursorMove != null) CursorMove(sender, e); }
		internal void RaiseOnKeyDownEvent(object sender, _DBchartEvents_KeyDownEvent e) { if (KeyDownEvent != null) KeyDownEvent(sender, e); }
		internal void RaiseOnKeyPressEvent(object sender, _DBchartEvents_KeyPressEvent e) { if (KeyPressEvent != null) KeyPressEvent(sender, e); }
		internal void RaiseOnKeyUpEvent(object sender, _DBchartEvents_KeyUpEvent e) { if (KeyUpEvent != null) KeyUpEvent(sender, e); }

		static short Button(MouseButtons b) { return (short)(((b & MouseButtons.Left) != 0 ? 1 : 0) | ((b & MouseButtons.Right) != 0 ? 2 : 0) | ((b & MouseButtons.Middle) != 0 ? 4 : 0)); }
		static short Shift { get { Keys k = ModifierKeys; return (short)(((k & Keys.Shift) != 0 ? 1 : 0) | ((k & Keys.Control) != 0 ? 2 : 0) | ((k & Keys.Alt) != 0 ? 4 : 0)); } }

		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			Focus();
			events.MouseDown(Button(e.Button), Shift, e.X, e.Y);
			if (e.Button == MouseButtons.Right) rightDown = e.Location;
			if (e.Button != MouseButtons.Left) return;
			dragCursor = cPt2Cursor(chart, e.X, e.Y);
			if (dragCursor <= 0 && AutoZoom) zoomTo = (zoomFrom = e.Location).Value;
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			if (dragCursor > 0 && e.Button == MouseButtons.Left) {
				// The user drags a cursor: it follows the mouse (along its curve when it moves automatically).
				double x = 0, y = 0;
				DP2UP(e.X, e.Y, ref x, ref y);
				cCursorMove(chart, dragCursor, x, y);
				cCursorGetPos(chart, dragCursor, out x, out y);
				Invalidate();
				events.CursorMove(dragCursor, ActiveCrv, x, y, true);
			}
			events.MouseMove(Button(e.Button), Shift, e.X, e.Y);
			if (zoomFrom.HasValue) { zoomTo = e.Location; Invalidate(); }
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp(e);
			dragCursor = 0;
			bool popup = AllowPopupMenu; // as it was when the button went up, before the handlers change it
			events.MouseUp(Button(e.Button), Shift, e.X, e.Y);
			if (zoomFrom.HasValue && e.Button == MouseButtons.Left) {
				Rectangle r = Rectangle.FromLTRB(Math.Min(zoomFrom.Value.X, e.X), Math.Min(zoomFrom.Value.Y, e.Y), Math.Max(zoomFrom.Value.X, e.X), Math.Max(zoomFrom.Value.Y, e.Y));
				zoomFrom = null;
				Invalidate();
				if (AutoZoom && r.Width >= 5 && r.Height >= 5) ZoomTo(r);
			}
			// A right click (no drag) also opens it when the handlers allow it again, as charts that turn it off on
			// every right press do once the press made no selection.
			bool click = Math.Abs(e.X - rightDown.X) < 5 && Math.Abs(e.Y - rightDown.Y) < 5;
			if (e.Button == MouseButtons.Right && (popup || (click && AllowPopupMenu))) ShowMenu(e.Location);
		}

		protected override void OnMouseDoubleClick(MouseEventArgs e) { base.OnMouseDoubleClick(e); events.MouseDblClk(Button(e.Button), Shift, e.X, e.Y); }
		protected override void OnKeyDown(KeyEventArgs e) { base.OnKeyDown(e); short k = (short)e.KeyValue; events.KeyDown(ref k, Shift); }
		protected override void OnKeyPress(KeyPressEventArgs e) { base.OnKeyPress(e); short k = (short)e.KeyChar; events.KeyPress(ref k); e.KeyChar = (char)k; }
		protected override void OnKeyUp(KeyEventArgs e) { base.OnKeyUp(e); short k = (short)e.KeyValue; events.KeyUp(ref k, Shift); }

		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			cChartSetSize(chart, Math.Max(Width, 1), Math.Max(Height, 1));
			events.PlotAreaResize();
		}

		// The place of v on an axis from min to max (0 to 1), logarithmic when the axis is.
		static double Frac(double v, double min, double max, int log)
		{
			return log != 0 && min > 0 && v > 0 ? Math.Log10(v / min) / Math.Log10(max / min) : (v - min) / (max - min);
		}

		static Color Rgb(int clr) { return Color.FromArgb(clr & 0xFF, (clr >> 8) & 0xFF, (clr >> 16) & 0xFF); }

		/// <summary>Draws a marker of the psMarkerStyle shape (1 to 15; the low byte of a curve's marker) around x, y:
		/// the Solid styles filled, the others hollow, half being half its width in pixels.</summary>
		static void DrawMarker(Graphics g, Color color, int shape, float x, float y, int half)
		{
			float h = half;
			PointF[] poly = null;
			using (Pen pen = new Pen(color))
			using (Brush brush = new SolidBrush(color)) {
				switch (shape) {
					case 1: g.DrawLine(pen, x - h, y, x + h, y); g.DrawLine(pen, x, y - h, x, y + h); return;
					case 2: g.DrawLine(pen, x - h, y - h, x + h, y + h); g.DrawLine(pen, x - h, y + h, x + h, y - h); return;
					case 3: g.DrawRectangle(pen, x - h, y - h, 2 * h, 2 * h); return;
					case 4: g.FillRectangle(brush, x - h, y - h, 2 * h + 1, 2 * h + 1); return;
					case 5: case 6: poly = new[] { new PointF(x, y - h), new PointF(x + h, y), new PointF(x, y + h), new PointF(x - h, y) }; break;
					case 7: case 8: poly = new[] { new PointF(x, y - h), new PointF(x + h, y + h), new PointF(x - h, y + h) }; break;
					case 9: case 10: poly = new[] { new PointF(x - h, y - h), new PointF(x + h, y - h), new PointF(x, y + h) }; break;
					case 11: g.DrawEllipse(pen, x - h, y - h, 2 * h, 2 * h); return;
					case 12: g.DrawEllipse(pen, x - h, y - h, 2 * h, 2 * h); g.DrawEllipse(pen, x - h / 2, y - h / 2, h, h); return;
					case 13: g.DrawLine(pen, x, y - h, x, y + h); return;
					case 14: case 15:
						h += 2; // a letter in a circle: a little larger to be read
						using (Font font = new Font("Arial", Math.Max(h * 1.5f, 8), FontStyle.Bold, GraphicsUnit.Pixel))
						using (StringFormat center = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center }) {
							g.FillEllipse(Brushes.White, x - h, y - h, 2 * h, 2 * h);
							g.DrawEllipse(pen, x - h, y - h, 2 * h, 2 * h);
							g.DrawString(shape == 14 ? "i" : "?", font, brush, new RectangleF(x - h, y - h, 2 * h + 1, 2 * h + 1), center);
						}
						return;
					default: return;
				}
				if (shape % 2 == 0) g.FillPolygon(brush, poly); else g.DrawPolygon(pen, poly);
			}
		}

		/// <summary>A pen of the curve's colour, width and line style (the GDI pen styles: 1 dashed, 2 dotted, 3 dash-dot, 4 dash-dot-dot).</summary>
		static Pen CurvePen(int clr, int width, int style)
		{
			Pen pen = new Pen(Rgb(clr), Math.Max(width, 1));
			if (style >= 1 && style <= 4) pen.DashStyle = (System.Drawing.Drawing2D.DashStyle)style;
			return pen;
		}

		/// <summary>Half the width of a marker of the given Size.</summary>
		static int MarkerHalf(int size) { return Math.Max(size / 3, 2); }

		/// <summary>The legend: the shown curves that are listed in it, each a sample of its line or marker and its name in its colour.
		/// LegendPos 2 (cLegendPos.Right) puts it at the plot's right side; another ContentAlignment value (the settings' defaults) at that place
		/// (a top one clear of the Zoom Lock check boxes the forms put over the chart's top right).</summary>
		void DrawLegend(Graphics g, Rectangle plot)
		{
			List<KeyValuePair<int, string>> entries = new List<KeyValuePair<int, string>>();
			System.Text.StringBuilder name = new System.Text.StringBuilder(256);
			for (int id = cCrvGetNext(chart, 0); id > 0; id = cCrvGetNext(chart, id))
				if (cCrvGetShown(chart, id, name, name.Capacity) == 3 && name.Length > 0) entries.Add(new KeyValuePair<int, string>(id, name.ToString()));
			if (entries.Count == 0) return;
			int row = LabelFont.Height + 2, width = 0;
			foreach (KeyValuePair<int, string> e in entries) width = Math.Max(width, (int)g.MeasureString(e.Value, LabelFont).Width);
			Size size = new Size(width + 32, entries.Count * row + 6);
			ContentAlignment at = LegendPos != 2 && Enum.IsDefined(typeof(ContentAlignment), (int)LegendPos) ? (ContentAlignment)LegendPos : ContentAlignment.MiddleRight;
			int c = (int)at, left = (c & 0x111) != 0 ? plot.Left + 4 : (c & 0x222) != 0 ? plot.Left + (plot.Width - size.Width) / 2 : plot.Right - size.Width - 4;
			int top = c < 0x10 ? plot.Top + 14 : c < 0x100 ? plot.Top + (plot.Height - size.Height) / 2 : plot.Bottom - size.Height - 4;
			Rectangle box = new Rectangle(left, top, size.Width, size.Height);
			g.FillRectangle(Brushes.White, box);
			g.DrawRectangle(Pens.Black, box);
			for (int i = 0; i < entries.Count; i++) {
				int style, lw, clr, marker, msize, mclr, y = top + 3 + i * row + row / 2;
				cCrvGetAttr(chart, entries[i].Key, out style, out lw, out clr);
				cCrvGetMarker(chart, entries[i].Key, out marker, out msize, out mclr);
				if (style != 5) using (Pen pen = CurvePen(clr, lw, style)) g.DrawLine(pen, left + 4, y, left + 22, y);
				if ((marker & 0xFF) >= 1 && (marker & 0xFF) <= 15) DrawMarker(g, Rgb(mclr), marker & 0xFF, left + 13, y, 4);
				using (Brush brush = new SolidBrush(Rgb(clr))) g.DrawString(entries[i].Value, LabelFont, brush, left + 26, y - LabelFont.Height / 2);
			}
		}

		// ---- drawing: the plot frame, the labels and the curves on the bottom and left axes ----
		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			Graphics g = e.Graphics;
			Rectangle plot = Rectangle.FromLTRB(60, 20, Math.Max(Width - 20, 61), Math.Max(Height - 40, 21));
			g.DrawRectangle(Pens.Black, plot);
			int cc = cCCCreate(chart);
			g.SetClip(plot);
			for (int id = cCrvGetNext(chart, 0); id > 0; id = cCrvGetNext(chart, id)) {
				int n = cCrvGetNoPts(chart, id), style, width, clr;
				cCrvGetAttr(chart, id, out style, out width, out clr);
				List<Point> pts = new List<Point>();
				for (int i = 0; i < n; i++) {
					double x, y; int px, py;
					cCrvGetXY(chart, id, i, out x, out y);
					cCCUPtoDP(cc, x, y, out px, out py);
					pts.Add(new Point(px, py));
				}
				// the line (unless the style is 5, no line), then the curve's marker at each point; a curve with neither shows small squares
				int marker, msize, mclr;
				cCrvGetMarker(chart, id, out marker, out msize, out mclr);
				bool line = pts.Count > 1 && style != 5, markers = (marker & 0xFF) >= 1 && (marker & 0xFF) <= 15;
				using (Pen pen = CurvePen(clr, width, style))
					if (line) g.DrawLines(pen, pts.ToArray());
					else if (!markers) foreach (Point p in pts) g.DrawRectangle(pen, p.X - 2, p.Y - 2, 4, 4);
				if (markers) foreach (Point p in pts) DrawMarker(g, Rgb(mclr), marker & 0xFF, p.X, p.Y, MarkerHalf(msize));
			}
			for (int id = cCursorGetNext(chart, 0); id > 0; id = cCursorGetNext(chart, id)) {
				double x, y; int px, py, type, clr;
				cCursorGetPos(chart, id, out x, out y);
				cCursorGetAttr(chart, id, out type, out clr);
				cCCUPtoDP(cc, x, y, out px, out py);
				using (Pen pen = new Pen(Color.FromArgb(clr & 0xFF, (clr >> 8) & 0xFF, (clr >> 16) & 0xFF)))
					if ((type & 1) != 0) g.DrawLine(pen, px, plot.Top, px, plot.Bottom);
					else if ((type & 2) != 0) g.DrawLine(pen, plot.Left, py, plot.Right, py);
					else g.DrawEllipse(pen, px - 4, py - 4, 8, 8);
			}
			BchartLib.IbcPointItem item;
			for (int i = 0; cPointGet(chart, i, out item) == 0; i++) {
				// Point items: their marker (when it has one) and their label (when shown), on their own y axis.
				if (item is BchartLib.bcPointItemClass && ((BchartLib.bcPointItemClass)item).Visible == 0) continue;
				double x0, x1, y0, y1, tick; int xlg, lg, m;
				cAxisGetScaleEx(chart, 0, out x0, out x1, out tick, out tick, out xlg, out m);
				cAxisGetScaleEx(chart, (int)item.YAxisId, out y0, out y1, out tick, out tick, out lg, out m);
				float px = plot.Left + (float)(Frac(item.x, x0, x1, xlg) * plot.Width), py = plot.Bottom - (float)(Frac(item.y, y0, y1, lg) * plot.Height);
				BchartLib.IbcPointStyle style = item.Data.Style;
				int clr = (int)style.Color, size = MarkerHalf(style.Size);
				DrawMarker(g, Rgb(clr), (int)style.MarkerStyle, px, py, size);
				using (Brush brush = new SolidBrush(Rgb(clr))) {
					if (item.LabelVisible != 0 && !string.IsNullOrEmpty(item.Data.Label)) g.DrawString(item.Data.Label, LabelFont, brush, px + size, py - size - LabelFont.Height);
				}
			}
			if (LegendVisible) DrawLegend(g, plot);
			g.ResetClip();
			cCCDelete(cc);
			double min = 0, max = 0, ymin = 0, ymax = 0, minor, major; int log, method;
			cAxisGetScaleEx(chart, 0, out min, out max, out minor, out major, out log, out method);
			cAxisGetScaleEx(chart, 2, out ymin, out ymax, out minor, out major, out log, out method);
			g.DrawString(min.ToString("G4"), Font, Brushes.Black, plot.Left, plot.Bottom + 2);
			g.DrawString(max.ToString("G4"), Font, Brushes.Black, plot.Right - 30, plot.Bottom + 2);
			g.DrawString(ymin.ToString("G4"), Font, Brushes.Black, 2, plot.Bottom - 12);
			g.DrawString(ymax.ToString("G4"), Font, Brushes.Black, 2, plot.Top);
			foreach (KeyValuePair<short, string> l in labels) {
				if (hiddenLabels.Contains(l.Key)) continue;
				int col = l.Key == 0 || l.Key == 3 || l.Key == 5 ? 0 : l.Key == 1 || l.Key == 6 || l.Key == 8 ? 1 : 2;
				int row = l.Key <= 2 ? 0 : l.Key == 5 || l.Key == 6 || l.Key == 7 ? 2 : 1;
				SizeF size = g.MeasureString(l.Value, LabelFont);
				float x = col == 0 ? 2 : col == 1 ? (Width - size.Width) / 2 : Width - size.Width - 2;
				float y = row == 0 ? 2 : row == 1 ? (Height - size.Height) / 2 : Height - size.Height - 2;
				g.DrawString(l.Value, LabelFont, Brushes.Black, x, y);
			}
			if (zoomFrom.HasValue)
				using (Pen pen = new Pen(Color.Gray) { DashStyle = System.Drawing.Drawing2D.DashStyle.Dot })
					g.DrawRectangle(pen, Rectangle.FromLTRB(Math.Min(zoomFrom.Value.X, zoomTo.X), Math.Min(zoomFrom.Value.Y, zoomTo.Y), Math.Max(zoomFrom.Value.X, zoomTo.X), Math.Max(zoomFrom.Value.Y, zoomTo.Y)));
		}

		protected override void Dispose(bool disposing)
		{
			// the finalizer thread may not release the chart's point items (COM references, Mono aborts): a later chart frees it
			if (chart != 0 && !IsDisposed) { if (disposing) cChartFree(chart); else finalized.Enqueue(chart); }
			base.Dispose(disposing);
		}
	}
}
