/*
 * Receives the chart control's COM event callbacks through the _DBchartEvents interface and turns
 * each one into a .NET event on the owning AxBchart. Every callback packs its arguments into an
 * event-argument object and passes it to a matching Raise method on the parent. The parent is also
 * passed as the sender, so handlers see the control rather than this sink. Callbacks with ref
 * parameters read the value back from the argument object after the handlers run, so handlers can
 * change what the control receives.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using AxHost = System.Windows.Forms.AxHost;

namespace AxBchartLib
{ 
	// event multicasters 
	[ClassInterface(ClassInterfaceType.None)]
	public class AxBchartEventMulticaster : BchartLib._DBchartEvents
	{
		/// <summary>
		/// Target of every forwarded event; set once in the constructor and used by each callback.
		/// </summary>
		private AxBchart parent;
		public AxBchartEventMulticaster(AxBchart parent)
		{
			this.parent = parent;
		}

		public virtual void DlgBoxChange(int nDlgBox, bool bClosed)
		{
			_DBchartEvents_DlgBoxChangeEvent e = new _DBchartEvents_DlgBoxChangeEvent(nDlgBox, bClosed);
			parent.RaiseOnDlgBoxChange(parent, e);
		}

		public virtual void CustomMenu(int nID)
		{
			_DBchartEvents_CustomMenuEvent e = new _DBchartEvents_CustomMenuEvent(nID);
			parent.RaiseOnCustomMenu(parent, e);
		}

		public virtual void PlotAreaResize()
		{
			EventArgs e = new EventArgs();
			parent.RaiseOnPlotAreaResize(parent, e);
		}

		public virtual void ScaleChange()
		{
			EventArgs e = new EventArgs();
			parent.RaiseOnScaleChange(parent, e);
		}

		public virtual void DlgBoxShow(int nDlgBox, ref bool bCancel)
		{
			_DBchartEvents_DlgBoxShowEvent e = new _DBchartEvents_DlgBoxShowEvent(nDlgBox, bCancel);
			parent.RaiseOnDlgBoxShow(parent, e);
			// Copying bCancel back after the handlers run is what lets a handler stop the dialog
			// from showing; without it the control would only see its own starting value.
			bCancel = e.bCancel;
		}

		public virtual void Zoom(bool bZoom)
		{
			_DBchartEvents_ZoomEvent e = new _DBchartEvents_ZoomEvent(bZoom);
			parent.RaiseOnZoom(parent, e);
		}

		public virtual void ActivateCrv(int nCrvId, short activateMode)
		{
			_DBchartEvents_ActivateCrvEvent e = new _DBchartEvents_ActivateCrvEvent(nCrvId, activateMode);
			parent.RaiseOnActivateCrv(parent, e);
		}

		public virtual void MouseDown(short button, short shift, int x, int y)
		{
			_DBchartEvents_MouseDownEvent e = new _DBchartEvents_MouseDownEvent(button, shift, x, y);
			parent.RaiseOnMouseDownEvent(parent, e);
		}

		public virtual void MouseUp(short button, short shift, int x, int y)
		{
			_DBchartEvents_MouseUpEvent e = new _DBchartEvents_MouseUpEvent(button, shift, x, y);
			parent.RaiseOnMouseUpEvent(parent, e);
		}

		public virtual void MouseMove(short button, short shift, int x, int y)
		{
			_DBchartEvents_MouseMoveEvent e = new _DBchartEvents_MouseMoveEvent(button, shift, x, y);
			parent.RaiseOnMouseMoveEvent(parent, e);
		}

		public virtual void MouseDblClk(short button, short shift, int x, int y)
		{
			_DBchartEvents_MouseDblClkEvent e = new _DBchartEvents_MouseDblClkEvent(button, shift, x, y);
			parent.RaiseOnMouseDblClk(parent, e);
		}

		public virtual void CursorMove(int nCursorId, int nCrvId, double rX, double rY, bool bValid)
		{
			_DBchartEvents_CursorMoveEvent e = new _DBchartEvents_CursorMoveEvent(nCursorId, nCrvId, rX, rY, bValid);
			parent.RaiseOnCursorMove(parent, e);				
		}

		public virtual void KeyDown(ref short keyCode, short shift)
		{
			_DBchartEvents_KeyDownEvent e = new _DBchartEvents_KeyDownEvent(keyCode, shift);
			parent.RaiseOnKeyDownEvent(parent, e);
			// Writes the handler's possibly changed key code back to the control, so a handler
			// that sets keyCode to 0 returns 0 instead of the pressed key.
			keyCode = e.keyCode;
		}

		public virtual void KeyPress(ref short keyAscii)
		{
			_DBchartEvents_KeyPressEvent e = new _DBchartEvents_KeyPressEvent(keyAscii);
			parent.RaiseOnKeyPressEvent(parent, e);
			// Same copy-back for the character code, so a handler can replace the typed character.
			keyAscii = e.keyAscii;
		}

		public virtual void KeyUp(ref short keyCode, short shift)
		{
			_DBchartEvents_KeyUpEvent e = new _DBchartEvents_KeyUpEvent(keyCode, shift);
			parent.RaiseOnKeyUpEvent(parent, e);
			// Mirrors KeyDown's copy-back so key-up handlers can also alter keyCode.
			keyCode = e.keyCode;
		}

	}
}
