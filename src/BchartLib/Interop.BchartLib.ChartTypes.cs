/*
 * Declares the managed view of a COM chart control: an interface of commands, a class whose extern
 * members the runtime forwards to the COM object, an event source interface with one delegate type
 * per event, and enums for dialogs, mouse pointers, markers, axes and labels. Calls made through
 * _DBchart or BchartClass reach the COM object by DispId, and callbacks arrive through the
 * _DBchartEvents methods, whose argument lists the delegates repeat one for one. A DispId on an
 * interface member and on the class member that implements it must stay equal, or calls reach the
 * wrong member. Two small partial classes at the end hold managed IsVisible logic, where a point
 * item counts as visible when its label flag is set or its point data reports visible.
 */
namespace BchartLib {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    /// <summary>
    /// ComImport means the interface is described by the COM type library under this Guid, so the
    /// Guid must stay unchanged for the runtime to match it. None of the methods has a managed
    /// body: InternalCall with MethodCodeType.Runtime leaves each call to the interop layer, and
    /// PreserveSig keeps every signature exactly as declared.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("CB071077-9643-11D4-A379-8A4FBC9E054E")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4240)))]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(((short)(2)))]
    public interface _DBchart {
        
        /// <summary>
        /// Negative DispIds such as -550 here and -552 on AboutBox fall in the range COM reserves
        /// for standard members. BchartClass repeats the same ids on its own members.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(-550)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void Refresh();
        
        /// <summary>
        /// strDlgData is marshaled as a BSTR and marked In only, so the COM side receives the text
        /// but nothing flows back through it. The Int32 result reaches the caller directly because
        /// PreserveSig is set.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(44)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        System.Int32 DlgBox(System.Int32 nDlgType, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] System.String strDlgData);
        
        /// <summary>
        /// strTitle is marshaled as a BSTR. nID and bAddAtTop cross by value. The CustomMenu event
        /// later reports an Int32 nID of the same type.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(45)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void CustomMenuAdd([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] System.String strTitle, System.Int32 nID, System.Boolean bAddAtTop);
        
        [System.Runtime.InteropServices.DispIdAttribute(46)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void CustomMenuClear();
        
        /// <summary>
        /// get_CustomMenuEnabled and set_CustomMenuEnabled share DispId 52 because together they
        /// form one indexed COM property. The dispatch call kind (get or put) picks the accessor,
        /// not the id. nID acts as the index and p1 carries the new value on set.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(52)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        System.Boolean get_CustomMenuEnabled(System.Int32 nID);
        
        [System.Runtime.InteropServices.DispIdAttribute(52)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void set_CustomMenuEnabled(System.Int32 nID, System.Boolean p1);
        
        /// <summary>
        /// Same pattern as DispId 52: get_CustomMenuVisible and set_CustomMenuVisible form one
        /// indexed property under DispId 53, with nID as the index.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(53)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        System.Boolean get_CustomMenuVisible(System.Int32 nID);
        
        [System.Runtime.InteropServices.DispIdAttribute(53)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void set_CustomMenuVisible(System.Int32 nID, System.Boolean p1);
        
        [System.Runtime.InteropServices.DispIdAttribute(47)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void Unzoom();
        
        /// <summary>
        /// Takes two doubles and writes two Int32 results through ref. Because the parameters are
        /// ref and not out, the caller must assign both variables first, e.g. int x = 0, y = 0;
        /// UP2DP(1.5, 2.0, ref x, ref y).
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(48)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void UP2DP([System.Runtime.InteropServices.InAttribute()] System.Double rX, [System.Runtime.InteropServices.InAttribute()] System.Double rY, ref System.Int32 plX, ref System.Int32 plY);
        
        [System.Runtime.InteropServices.DispIdAttribute(49)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void ClearZoomStack();
        
        /// <summary>
        /// The reverse shape of UP2DP: two Int32 inputs, with two doubles written back through ref.
        /// The caller must initialise prX and prY before the call for the same reason.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(50)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void DP2UP([System.Runtime.InteropServices.InAttribute()] System.Int32 lX, [System.Runtime.InteropServices.InAttribute()] System.Int32 lY, ref System.Double prX, ref System.Double prY);
        
        [System.Runtime.InteropServices.DispIdAttribute(-552)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void AboutBox();
    }
    
    /// <summary>
    /// Because the class is ComImport, constructing it with new asks COM to create the object
    /// registered under this Guid. ClassInterfaceType.None means no class interface is generated,
    /// so callers reach the members only through the interfaces listed. The ComSourceInterfaces
    /// string is a null-separated list ending in a double null and names _DBchartEvents as the
    /// event source; any further source interface would have to go before the final terminator.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("CB071079-9643-11D4-A379-8A4FBC9E054E")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(38)))]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComSourceInterfacesAttribute("BchartLib._DBchartEvents\0\0")]
    public class BchartClass : _DBchart, Bchart, _DBchartEvents_Event {
        
        /// <summary>
        /// Each member is extern and virtual with no managed body, and the runtime routes each call
        /// to the COM object through the interface member it implements. The DispIds repeat those
        /// on _DBchart one for one, and any change must be made in both places.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(-550)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        public virtual extern void Refresh();
        
        [System.Runtime.InteropServices.DispIdAttribute(44)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        public virtual extern System.Int32 DlgBox(System.Int32 nDlgType, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] System.String strDlgData);
        
        [System.Runtime.InteropServices.DispIdAttribute(45)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        public virtual extern void CustomMenuAdd([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] System.String strTitle, System.Int32 nID, System.Boolean bAddAtTop);
        
        [System.Runtime.InteropServices.DispIdAttribute(46)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        public virtual extern void CustomMenuClear();
        
        /// <summary>
        /// Shares DispId 52 with set_CustomMenuEnabled, just as the interface pair does, because
        /// both are the get and put halves of one indexed property.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(52)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        public virtual extern System.Boolean get_CustomMenuEnabled(System.Int32 nID);
        
        [System.Runtime.InteropServices.DispIdAttribute(52)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        public virtual extern void set_CustomMenuEnabled(System.Int32 nID, System.Boolean p1);
        
        [System.Runtime.InteropServices.DispIdAttribute(53)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        public virtual extern System.Boolean get_CustomMenuVisible(System.Int32 nID);
        
        [System.Runtime.InteropServices.DispIdAttribute(53)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        public virtual extern void set_CustomMenuVisible(System.Int32 nID, System.Boolean p1);
        
        [System.Runtime.InteropServices.DispIdAttribute(47)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        public virtual extern void Unzoom();
        
        /// <summary>
        /// The ref results follow the same rule as on the interface: both variables must be
        /// assigned before the call, and the COM object overwrites them.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(48)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        public virtual extern void UP2DP([System.Runtime.InteropServices.InAttribute()] System.Double rX, [System.Runtime.InteropServices.InAttribute()] System.Double rY, ref System.Int32 plX, ref System.Int32 plY);
        
        [System.Runtime.InteropServices.DispIdAttribute(49)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        public virtual extern void ClearZoomStack();
        
        [System.Runtime.InteropServices.DispIdAttribute(50)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        public virtual extern void DP2UP([System.Runtime.InteropServices.InAttribute()] System.Int32 lX, [System.Runtime.InteropServices.InAttribute()] System.Int32 lY, ref System.Double prX, ref System.Double prY);
        
        [System.Runtime.InteropServices.DispIdAttribute(-552)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        public virtual extern void AboutBox();
    }
    
    /// <summary>
    /// Each delegate below has the same parameter list as the _DBchartEvents method of the matching
    /// name, so a handler can be attached to exactly one event. ComVisible(false) keeps these types
    /// out of anything exported to COM.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DBchartEvents_DlgBoxChangeEventHandler(System.Int32 nDlgBox, System.Boolean bClosed);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DBchartEvents_CustomMenuEventHandler(System.Int32 nID);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DBchartEvents_PlotAreaResizeEventHandler();
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DBchartEvents_ScaleChangeEventHandler();
    
    /// <summary>
    /// bCancel is passed by ref, so a value the handler assigns to it is written back to the caller
    /// that raised the event. By contrast, nDlgBox is read only.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DBchartEvents_DlgBoxShowEventHandler(System.Int32 nDlgBox, ref System.Boolean bCancel);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DBchartEvents_ZoomEventHandler(System.Boolean bZoom);
    
    /// <summary>
    /// ActivateMode is an Int16 and not an enum, so any short value can arrive and the handler must
    /// cope with unnamed values.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DBchartEvents_ActivateCrvEventHandler(System.Int32 nCrvId, System.Int16 ActivateMode);
    
    /// <summary>
    /// All five arguments arrive by value. rX and rY are doubles, unlike the Int32 x and y that the
    /// mouse handlers receive.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DBchartEvents_CursorMoveEventHandler(System.Int32 nCursorId, System.Int32 nCrvId, System.Double rX, System.Double rY, System.Boolean bValid);
    
    /// <summary>
    /// KeyCode is In and Out by ref, so the handler can replace the key code before the event
    /// returns, while Shift is only read.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DBchartEvents_KeyDownEventHandler([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref System.Int16 KeyCode, System.Int16 Shift);
    
    /// <summary>
    /// KeyAscii is the only argument and is In and Out by ref, so an assignment in the handler
    /// replaces the value the caller sees.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DBchartEvents_KeyPressEventHandler([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref System.Int16 KeyAscii);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DBchartEvents_KeyUpEventHandler([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref System.Int16 KeyCode, System.Int16 Shift);
    
    /// <summary>
    /// The four mouse delegates share one signature but are distinct types, so one method can serve
    /// all four only by being converted to each delegate type separately.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DBchartEvents_MouseDblClkEventHandler(System.Int16 Button, System.Int16 Shift, System.Int32 x, System.Int32 y);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DBchartEvents_MouseDownEventHandler(System.Int16 Button, System.Int16 Shift, System.Int32 x, System.Int32 y);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DBchartEvents_MouseMoveEventHandler(System.Int16 Button, System.Int16 Shift, System.Int32 x, System.Int32 y);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DBchartEvents_MouseUpEventHandler(System.Int16 Button, System.Int16 Shift, System.Int32 x, System.Int32 y);

    /// <summary>
    /// InterfaceIsIDispatch means the COM side invokes these methods through IDispatch by DispId.
    /// That makes the DispIds, not the declaration order, decide which method runs, so reordering
    /// members is harmless but changing an id breaks event delivery.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("CB071078-9643-11D4-A379-8A4FBC9E054E")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4096)))]
    public interface _DBchartEvents {
        
        /// <summary>
        /// The custom events use DispIds 1 to 9. The mouse-button and key events below use the
        /// reserved negative ids -602 to -607 instead.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void DlgBoxChange(System.Int32 nDlgBox, System.Boolean bClosed);
        
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void CustomMenu(System.Int32 nID);
        
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void PlotAreaResize();
        
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void ScaleChange();
        
        /// <summary>
        /// bCancel is In and Out by ref, so the sink can both read and change it, and the change is
        /// returned to the COM caller.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void DlgBoxShow(System.Int32 nDlgBox, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref System.Boolean bCancel);
        
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void Zoom(System.Boolean bZoom);
        
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void ActivateCrv(System.Int32 nCrvId, System.Int16 ActivateMode);
        
        /// <summary>
        /// MouseDown, MouseMove and MouseUp use -605, -606 and -607, but MouseDblClk further down
        /// uses the custom id 8, so code that tests for reserved ids will not see a double click
        /// among them.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(-605)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void MouseDown(System.Int16 Button, System.Int16 Shift, System.Int32 x, System.Int32 y);
        
        [System.Runtime.InteropServices.DispIdAttribute(-607)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void MouseUp(System.Int16 Button, System.Int16 Shift, System.Int32 x, System.Int32 y);
        
        [System.Runtime.InteropServices.DispIdAttribute(-606)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void MouseMove(System.Int16 Button, System.Int16 Shift, System.Int32 x, System.Int32 y);
        
        /// <summary>
        /// Has the same argument list as the other mouse events, yet takes custom DispId 8 rather
        /// than a reserved negative id.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void MouseDblClk(System.Int16 Button, System.Int16 Shift, System.Int32 x, System.Int32 y);
        
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void CursorMove(System.Int32 nCursorId, System.Int32 nCrvId, System.Double rX, System.Double rY, System.Boolean bValid);
        
        /// <summary>
        /// KeyDown, KeyPress and KeyUp use -602, -603 and -604. Each key code is passed In and Out
        /// so the sink can rewrite it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(-602)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void KeyDown([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref System.Int16 KeyCode, System.Int16 Shift);
        
        [System.Runtime.InteropServices.DispIdAttribute(-603)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void KeyPress([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref System.Int16 KeyAscii);
        
        [System.Runtime.InteropServices.DispIdAttribute(-604)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [System.Runtime.InteropServices.PreserveSigAttribute()]
        void KeyUp([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref System.Int16 KeyCode, System.Int16 Shift);
    }
    
    /// <summary>
    /// Values start at 1 and none is named 0, so default(DialogBoxType) or an unset field holds 0,
    /// which matches no member, and Enum.IsDefined returns false for it.
    /// </summary>
    public enum DialogBoxType {
        
        bcDlgScale = 1,
        
        bcDlgMethodScale = 2,
        
        bcDlgGridlines = 3,
        
        bcDlgLegend = 4,
        
        bcDlgLabels = 5,
        
        bcDlgExport = 6,
        
        bcDlgNoLogScale = 7,
    }
    
    /// <summary>
    /// The numbers do not line up with DialogBoxType: casting bcDlgScaleNoLogScale (3) to
    /// DialogBoxType gives bcDlgGridlines, not bcDlgNoLogScale (7). Values must be mapped by name,
    /// never cast across the two enums.
    /// </summary>
    public enum DialogScale {
        
        bcDlgScaleNone = 0,
        
        bcDlgScaleNormal = 1,
        
        bcDlgScaleMethod = 2,
        
        bcDlgScaleNoLogScale = 3,
    }
    
    /// <summary>
    /// Only 1 and 2 are named. A zero value, such as an unset field, matches neither button.
    /// </summary>
    public enum DialogBoxButton {
        
        bcDlgOk = 1,
        
        bcDlgCancel = 2,
    }
    
    /// <summary>
    /// Values run without gaps from 0 to 20, so the range test 0 &lt;= v &amp;&amp; v &lt;= 20
    /// accepts exactly the defined members.
    /// </summary>
    public enum bcMousePointer {
        
        bcmpDefault = 0,
        
        bcmpArrow = 1,
        
        bcmpCross = 2,
        
        bcmpSize = 3,
        
        bcmp4Way = 4,
        
        bcmpSizeVertical = 5,
        
        bcmpSizeHorizontal = 6,
        
        bcmpMagnify = 7,
        
        bcmpBigHand = 8,
        
        bcmpSmallHand = 9,
        
        bcmpUpArrow = 10,
        
        bcmpHourglass = 11,
        
        bcmpNoDrop = 12,
        
        bcmpHairCross = 13,
        
        bcmpQuetzolquatl = 14,
        
        bcmpCarriage1 = 15,
        
        bcmpCarriage2 = 16,
        
        bcmpSizeNE_SW = 17,
        
        bcmpSizeN_S = 18,
        
        bcmpSizeNW_SE = 19,
        
        bcmpSizeW_E = 20,
    }
    
    /// <summary>
    /// bcmsMin and bcmsMax are range bounds that alias real styles: Min equals None (0) and Max
    /// equals psQuestion (15), the last style. A new style beyond 15 would also need bcmsMax moved. Because of
    /// the aliases, ToString on 0 or 15 may print either name.
    /// </summary>
    public enum psMarkerStyle {
        
        bcmsMin = 0,
        
        bcmsNone = 0,
        
        bcmsCross = 1,
        
        bcmsX = 2,
        
        bcmsSquare = 3,
        
        bcmsSolidSquare = 4,
        
        bcmsDiamond = 5,
        
        bcmsSolidDiamond = 6,
        
        bcmsTriUp = 7,
        
        bcmsSolidTriUp = 8,
        
        bcmsTriDown = 9,
        
        /// <summary>
        /// The bcms names stop at 10. Values 11 to 15 exist only under the alias names further
        /// down.
        /// </summary>
        bcmsSolidTriDown = 10,
        // The names below are the ones the calling code uses for the same styles.
        psMsNone = 0, psMarkerNone = 0, piMarkerNone = 0,
        /// <summary>
        /// Every name on this line whose value is 2 also equals bcmsX, so psMarkerStyleStar and
        /// psMarkerStyleStarFilled compare equal. Filled and unfilled stars cannot be told apart by
        /// value.
        /// </summary>
        psStylePlus = 1, psCross = 1, psASTERISK = 2, bcMSStar = 2, psMarkerStyleStar = 2, psMarkerStyleStarFilled = 2,
        psMarkerSquare = 3, psMarkerStyleBox = 3, psStyleSquareFilled = 4, psMarkerStyleBoxFilled = 4,
        psStyleDiamond = 5, dtDiamond = 5, psMarkerStyleDiamond = 5, psStyleDiamondFilled = 6, psMarkerStyleDiamondFilled = 6,
        psMarkerTriangle = 7, psMarkerStyleTriangle = 7, psStyleTriangleFilled = 8, psMarkerStyleTriangleFilled = 8,
        psStyleTriangleInverted = 9, psStyleTriangleInvertedFilled = 10,
        /// <summary>
        /// These names repeat values already named above, and the compiler accepts the duplicates.
        /// For example psMarkerStyleDownTriangle == psStyleTriangleInverted == bcmsTriDown, all
        /// equal to 9.
        /// </summary>
        psMarkerStyleSquare = 3, psMarkerStyleX = 2, psMarkerStyleCross = 1, psMarkerStylePlus = 1, psMarkerStyleCircle = 11, psMarkerStyleUpTriangle = 7, psMarkerStyleDownTriangle = 9,
        /// <summary>
        /// Values 11 to 15 have no bcms name. As with 0 and 15, ToString on any value with several
        /// names, such as 2 or 11, may return any of them, so compare by value, not by printed
        /// text.
        /// </summary>
        psStyleCircle = 11, bcMSCircle = 11, psRING2 = 12, psVLine = 13, psInfo = 14, psQuestion = 15,
        
        bcmsMax = 15,
    }
    
    /// <summary>
    /// bcaxX and bcaxBottom are both 0, and bcaxY and bcaxLeft are both 2. A switch cannot have
    /// case labels for both names of one value, because C# rejects duplicate case values.
    /// </summary>
    public enum piAxisId {
        
        bcaxX = 0,
        
        bcaxBottom = 0,
        
        bcaxTop = 1,
        
        bcaxY = 2,
        
        bcaxLeft = 2,
        
        bcaxRight = 3,
    }
    
    /// <summary>
    /// The values are 0, 90 and 270, with gaps between them. A cast such as (piLabelOrientation)180
    /// compiles but matches no name.
    /// </summary>
    public enum piLabelOrientation {
        
        bcloNormal = 0,
        
        bcloDown = 90,
        
        bcloUp = 270,
        // The names below are the ones the calling code uses for the same orientations.
        oHorizontal = 0, piLabelHorizontal = 0, piLblorientHorizontal = 0,
        /// <summary>
        /// The aliases cover only 0 and 270. bcloDown (90) has no other name.
        /// </summary>
        loVert270 = 270, piORIENT_270 = 270, piLabelOrientation270 = 270, bcPLOVertical = 270, piLabelCounterClockwise = 270,
    }
    
    /// <summary>
    /// Values run from 0 to 4 without gaps.
    /// </summary>
    public enum piLabelPlacement {
        
        bclpOrigo = 0,
        
        bclpAbove = 1,
        
        bclpLeft = 2,
        
        bclpBelow = 3,
        
        bclpRight = 4,
        // The names below are the ones the calling code uses for the same placements.
        lpAtItem = 0, piLabelCenter = 0, lpOppositeAnchor = 1, piLabelPlacementAbove = 1, plAbovePoint = 1,
        /// <summary>
        /// Value 4 has three aliases and 2 has two, while bclpBelow (3) has no alias at all.
        /// </summary>
        piLpLeft = 2, bcPLUpperLeft = 2, piLabelRight = 4, piLblplaceRightTop = 4, piPLACE_OUTSIDE_TOP_RIGHT = 4,
    }
    
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("E34463EC-96A4-11D4-A379-C346D39B714E")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4288)))]
    public partial interface IbcPointData {
        
        /// <summary>
        /// The result is Int32, not bool, which matches the -1/0 values that
        /// bcPointDataClass.IsVisible returns. Both use DispId 7.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        System.Int32 IsVisible();
    }

    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("E34463E3-96A4-11D4-A379-C346D39B714E")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4288)))]
    public partial interface IbcPointItem {
        
        /// <summary>
        /// Returns Int32 under DispId 14. bcPointItemClass.IsVisible implements it with the same
        /// id.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        System.Int32 IsVisible();
    }
    
    [System.Runtime.InteropServices.GuidAttribute("E34463ED-96A4-11D4-A379-C346D39B714E")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public partial class bcPointDataClass : IbcPointData, bcPointData {
        
        /// <summary>
        /// Returns -1 (the COM true value) for any marker style other than 0, and 0 otherwise.
        /// Every alias of 0, such as bcmsMin, psMsNone or piMarkerNone, counts as not visible. For
        /// example, MarkerStyle psCross (1) gives -1, and psMarkerNone gives 0.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        public virtual System.Int32 IsVisible() { return Style.MarkerStyle != psMarkerStyle.bcmsNone ? -1 : 0; }
    }

    [System.Runtime.InteropServices.GuidAttribute("E34463E4-96A4-11D4-A379-C346D39B714E")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public partial class bcPointItemClass : IbcPointItem, bcPointItem {
        
        /// <summary>
        /// The || short-circuits: when LabelVisible is non-zero the result is -1 and Data.IsVisible
        /// is never called. Only when LabelVisible is 0 does Data.IsVisible decide, and any
        /// non-zero value from it, not just -1, also gives -1. For example, a LabelVisible of 0
        /// with data reporting 0 gives 0.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        public virtual System.Int32 IsVisible() { return LabelVisible != 0 || Data.IsVisible() != 0 ? -1 : 0; }
    }
}
