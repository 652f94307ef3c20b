// Stand-in for Syncfusion.Drawing (BrushInfo, GradientStyle) and the Syncfusion.Windows.Forms popup events.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Syncfusion.Drawing
{
    public enum GradientStyle { None = 0, ForwardDiagonal = 1, BackwardDiagonal = 2, Horizontal = 3, Vertical = 4 }
    public enum BrushStyle { Solid, Gradient, Pattern }

    /// <summary>A solid colour or a two-colour gradient.</summary>
    public class BrushInfo
    {
        public BrushInfo() : this(Color.White) { }
        public BrushInfo(Color color) { BackColor = color; ForeColor = color; Style = BrushStyle.Solid; }
        public BrushInfo(GradientStyle gradient, Color foreColor, Color backColor)
        { GradientStyle = gradient; ForeColor = foreColor; BackColor = backColor; Style = gradient == GradientStyle.None ? BrushStyle.Solid : BrushStyle.Gradient; }
        public BrushInfo(BrushInfo other) { BackColor = other.BackColor; ForeColor = other.ForeColor; GradientStyle = other.GradientStyle; Style = other.Style; }
        public BrushInfo(GradientStyle gradient, Color[] colors) : this(gradient, colors[0], colors[colors.Length - 1]) { }
        public Color BackColor { get; private set; }
        public Color ForeColor { get; private set; }
        public GradientStyle GradientStyle { get; private set; }
        public BrushStyle Style { get; private set; }

        public Brush CreateBrush(Rectangle r)
        {
            if (Style == BrushStyle.Solid || r.Width <= 0 || r.Height <= 0) return new SolidBrush(BackColor);
            var mode = GradientStyle == GradientStyle.Horizontal ? LinearGradientMode.Vertical : GradientStyle == GradientStyle.Vertical ? LinearGradientMode.Horizontal
                : GradientStyle == GradientStyle.ForwardDiagonal ? LinearGradientMode.ForwardDiagonal : LinearGradientMode.BackwardDiagonal;
            return new LinearGradientBrush(r, ForeColor, BackColor, mode);
        }
    }
}

namespace Syncfusion.Windows.Forms
{
    public enum PopupCloseType { None, Done, Canceled, Deactivated }

    public class PopupClosedEventArgs : EventArgs
    {
        public PopupClosedEventArgs(PopupCloseType type) { PopupCloseType = type; }
        public PopupCloseType PopupCloseType { get; private set; }
    }
    public delegate void PopupClosedEventHandler(object sender, PopupClosedEventArgs e);
}

namespace Syncfusion.Windows.Forms
{
    /// <summary>A panel shown over its owner's form under a cell until HidePopup.</summary>
    public class PopupControlContainer : System.Windows.Forms.Panel
    {
        System.Windows.Forms.Control owner;
        public PopupControlContainer() { BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle; Visible = false; }
        public event System.ComponentModel.CancelEventHandler BeforePopup;
        public event EventHandler Popup;
        public event PopupClosedEventHandler CloseUp;
        public bool IsShowing() { return owner != null; }
        public void FocusParent() { if (owner != null) owner.Focus(); }
        public void ShowPopup(System.Windows.Forms.Control ownerControl, System.Drawing.Rectangle below)
        {
            var e = new System.ComponentModel.CancelEventArgs();
            if (BeforePopup != null) BeforePopup(this, e);
            if (e.Cancel) return;
            var form = (System.Windows.Forms.Control)ownerControl.FindForm() ?? ownerControl;
            owner = ownerControl;
            Location = form.PointToClient(ownerControl.PointToScreen(new System.Drawing.Point(below.Left, below.Bottom)));
            form.Controls.Add(this);
            Visible = true;
            BringToFront();
            if (Popup != null) Popup(this, EventArgs.Empty);
        }
        public void HidePopup() { HidePopup(PopupCloseType.Done); }
        public void HidePopup(PopupCloseType type)
        {
            if (owner == null) return;
            Visible = false;
            if (Parent != null) Parent.Controls.Remove(this);
            owner = null;
            if (CloseUp != null) CloseUp(this, new PopupClosedEventArgs(type));
        }
    }
}
