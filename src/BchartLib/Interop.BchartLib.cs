/*
 * Receives chart event calls through the _DBchartEvents interface and hands each one to a matching
 * public delegate field. Every event method checks its own field for null and calls it with the
 * same arguments. An event whose field is null is dropped without error. Parameters declared ref
 * are passed on by reference, so a handler's changes reach whoever raised the event. The class
 * keeps an int cookie next to the delegates, but none of its methods use it.
 */
namespace BchartLib
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// ClassInterfaceType.None stops COM from generating a class interface, so only the implemented
    /// _DBchartEvents interface is exposed. FHidden marks the type as hidden in the type library.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class _DBchartEvents_SinkHelper : _DBchartEvents
    {
        /// <summary>
        /// These delegate fields are public and are set by whatever code creates the helper. A null
        /// field means that event has no handler.
        /// </summary>
        public _DBchartEvents_DlgBoxChangeEventHandler m_DlgBoxChangeDelegate;
        public _DBchartEvents_CustomMenuEventHandler m_CustomMenuDelegate;
        public _DBchartEvents_PlotAreaResizeEventHandler m_PlotAreaResizeDelegate;
        public _DBchartEvents_ScaleChangeEventHandler m_ScaleChangeDelegate;
        public _DBchartEvents_DlgBoxShowEventHandler m_DlgBoxShowDelegate;
        public _DBchartEvents_ZoomEventHandler m_ZoomDelegate;
        public _DBchartEvents_ActivateCrvEventHandler m_ActivateCrvDelegate;
        public _DBchartEvents_MouseDownEventHandler m_MouseDownDelegate;
        public _DBchartEvents_MouseUpEventHandler m_MouseUpDelegate;
        public _DBchartEvents_MouseMoveEventHandler m_MouseMoveDelegate;
        public _DBchartEvents_MouseDblClkEventHandler m_MouseDblClkDelegate;
        public _DBchartEvents_CursorMoveEventHandler m_CursorMoveDelegate;
        public _DBchartEvents_KeyDownEventHandler m_KeyDownDelegate;
        public _DBchartEvents_KeyPressEventHandler m_KeyPressDelegate;
        public _DBchartEvents_KeyUpEventHandler m_KeyUpDelegate;
        /// <summary>
        /// Starts at zero. No method in this class reads or changes it.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Because the constructor is internal, only code in the same assembly can create a helper.
        /// The explicit zero and null assignments give the same values as the field defaults.
        /// </summary>
        internal _DBchartEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_DlgBoxChangeDelegate = null;
            this.m_CustomMenuDelegate = null;
            this.m_PlotAreaResizeDelegate = null;
            this.m_ScaleChangeDelegate = null;
            this.m_DlgBoxShowDelegate = null;
            this.m_ZoomDelegate = null;
            this.m_ActivateCrvDelegate = null;
            this.m_MouseDownDelegate = null;
            this.m_MouseUpDelegate = null;
            this.m_MouseMoveDelegate = null;
            this.m_MouseDblClkDelegate = null;
            this.m_CursorMoveDelegate = null;
            this.m_KeyDownDelegate = null;
            this.m_KeyPressDelegate = null;
            this.m_KeyUpDelegate = null;
        }

        /// <summary>
        /// Each event method follows the same pattern: the null check means an event with no
        /// handler does nothing. If the delegate is multicast, its subscribers run in the order
        /// they were added.
        /// </summary>
        public void DlgBoxChange(int a, bool b)
        {
            if (this.m_DlgBoxChangeDelegate != null)
            {
                this.m_DlgBoxChangeDelegate(a, b);
            }
        }

        public void CustomMenu(int a)
        {
            if (this.m_CustomMenuDelegate != null)
            {
                this.m_CustomMenuDelegate(a);
            }
        }

        public void PlotAreaResize()
        {
            if (this.m_PlotAreaResizeDelegate != null)
            {
                this.m_PlotAreaResizeDelegate();
            }
        }

        public void ScaleChange()
        {
            if (this.m_ScaleChangeDelegate != null)
            {
                this.m_ScaleChangeDelegate();
            }
        }

        /// <summary>
        /// Because b is passed by ref, a handler's assignment is returned to the caller. For
        /// example, if the caller passes false and the handler sets true, the caller sees true.
        /// With no handler, b is left unchanged.
        /// </summary>
        public void DlgBoxShow(int a, ref bool b)
        {
            if (this.m_DlgBoxShowDelegate != null)
            {
                this.m_DlgBoxShowDelegate(a, ref b);
            }
        }

        public void Zoom(bool a)
        {
            if (this.m_ZoomDelegate != null)
            {
                this.m_ZoomDelegate(a);
            }
        }

        public void ActivateCrv(int a, short b)
        {
            if (this.m_ActivateCrvDelegate != null)
            {
                this.m_ActivateCrvDelegate(a, b);
            }
        }

        /// <summary>
        /// The four mouse methods share the (short, short, int, int) signature, and each one is
        /// routed to its own field.
        /// </summary>
        public void MouseDown(short a, short b, int c, int d)
        {
            if (this.m_MouseDownDelegate != null)
            {
                this.m_MouseDownDelegate(a, b, c, d);
            }
        }

        public void MouseUp(short a, short b, int c, int d)
        {
            if (this.m_MouseUpDelegate != null)
            {
                this.m_MouseUpDelegate(a, b, c, d);
            }
        }

        public void MouseMove(short a, short b, int c, int d)
        {
            if (this.m_MouseMoveDelegate != null)
            {
                this.m_MouseMoveDelegate(a, b, c, d);
            }
        }

        public void MouseDblClk(short a, short b, int c, int d)
        {
            if (this.m_MouseDblClkDelegate != null)
            {
                this.m_MouseDblClkDelegate(a, b, c, d);
            }
        }

        public void CursorMove(int a, int b, double c, double d, bool e)
        {
            if (this.m_CursorMoveDelegate != null)
            {
                this.m_CursorMoveDelegate(a, b, c, d, e);
            }
        }

        /// <summary>
        /// The key methods pass a by ref, so a handler can replace the value and the caller
        /// receives the new one.
        /// </summary>
        public void KeyDown(ref short a, short b)
        {
            if (this.m_KeyDownDelegate != null)
            {
                this.m_KeyDownDelegate(ref a, b);
            }
        }

        /// <summary>
        /// With no handler assigned, a goes back to the caller unchanged.
        /// </summary>
        public void KeyPress(ref short a)
        {
            if (this.m_KeyPressDelegate != null)
            {
                this.m_KeyPressDelegate(ref a);
            }
        }

        public void KeyUp(ref short a, short b)
        {
            if (this.m_KeyUpDelegate != null)
            {
                this.m_KeyUpDelegate(ref a, b);
            }
        }
    }
}
