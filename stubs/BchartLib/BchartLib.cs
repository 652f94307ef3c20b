// Stand-in for the rest of the BChart type library interop (BchartLib): the point item, data and style objects and the enums the calling code uses; compiled into 026's BchartLib assembly.
namespace BchartLib {
    using System;
    using System.Runtime.InteropServices;

    /// <summary>Event source interface of the chart coclass; the calling code uses none of its members.</summary>
    public interface _DBchartEvents_Event { }

    /// <summary>Coclass interface of the chart.</summary>
    public interface Bchart : _DBchart, _DBchartEvents_Event { }

    /// <summary>
    /// The chart reads a point through this interface's vtable (dual: IUnknown and IDispatch first),
    /// so x and y stay the first members after IsVisible. Dual is what no InterfaceType means; Mono
    /// builds the vtable for a native caller only when it is given explicitly.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public partial interface IbcPointItem {
        float x { get; set; }
        float y { get; set; }
        bcPointData Data { get; set; }
        IbcPointStyle Style { get; set; }
        int ItemData { get; set; }
        object Tag { get; set; }
        piLabelOrientation LabelOrientation { get; set; }
        piLabelPlacement LabelPlacement { get; set; }
        int LabelVisible { get; set; }
        int AllowExport { get; set; }
        piAxisId YAxisId { get; set; }
        string TooltipText { get; set; }
    }

    public partial interface IbcPointData {
        string Label { get; set; }
        int ItemData { get; set; }
        object Tag { get; set; }
        IbcPointStyle Style { get; set; }
    }

    [ComImport, Guid("E34463E6-96A4-11D4-A379-C346D39B714E")]
    public interface IbcPointStyle {
        psMarkerStyle MarkerStyle { get; set; }
        int Size { get; set; }
        uint Color { get; set; }
        uint FontColor { get; set; }
        string FontName { get; set; }
        float FontSize { get; set; }
    }

    [ComImport, Guid("E34463E5-96A4-11D4-A379-C346D39B714E"), CoClass(typeof(bcPointItemClass))]
    public interface bcPointItem : IbcPointItem { }

    [ComImport, Guid("E34463EE-96A4-11D4-A379-C346D39B714E"), CoClass(typeof(bcPointDataClass))]
    public interface bcPointData : IbcPointData { }

    [ComImport, Guid("E34463E7-96A4-11D4-A379-C346D39B714E"), CoClass(typeof(bcPointStyleClass))]
    public interface bcPointStyle : IbcPointStyle { }

    public partial class bcPointItemClass {
        private bcPointData _data = new bcPointDataClass();
        public virtual float x { get; set; }
        public virtual float y { get; set; }
        public virtual bcPointData Data { get { return _data; } set { _data = value; } }
        /// <summary>The item's style is its data's style.</summary>
        public virtual IbcPointStyle Style { get { return _data.Style; } set { _data.Style = value; } }
        public virtual int ItemData { get; set; }
        public virtual object Tag { get; set; }
        public virtual piLabelOrientation LabelOrientation { get; set; }
        public virtual piLabelPlacement LabelPlacement { get; set; }
        public virtual int LabelVisible { get; set; }
        public virtual int AllowExport { get; set; }
        public virtual piAxisId YAxisId { get; set; } = piAxisId.bcaxY;
        public virtual string TooltipText { get; set; }
        /// <summary>0 hides the item from the drawing; any other value shows it.</summary>
        public virtual int Visible { get; set; } = -1;
    }

    public partial class bcPointDataClass {
        public virtual string Label { get; set; } = "";
        public virtual int ItemData { get; set; }
        public virtual object Tag { get; set; }
        public virtual IbcPointStyle Style { get; set; } = new bcPointStyleClass();
    }

    [ClassInterface(ClassInterfaceType.None)]
    public class bcPointStyleClass : IbcPointStyle, bcPointStyle {
        public virtual psMarkerStyle MarkerStyle { get; set; } = psMarkerStyle.bcmsSolidSquare;
        public virtual int Size { get; set; } = 7;
        public virtual uint Color { get; set; }
        public virtual uint FontColor { get; set; }
        public virtual string FontName { get; set; } = "Arial";
        public virtual float FontSize { get; set; } = 8;
    }

    /// <summary>Ids of the custom menu entries the solvent correction chart adds (1 to 6, 5 being the separator). Each is named
    /// for the state it is shown in: cMenuIncludePoint is the entry shown on an included point, "Exclude point" (2).</summary>
    public enum CustomMenuIds { cMenuIncludePoint = 2, cMenuExcludePoint = 1, cMenuIncludeCurve = 4, cMenuExcludeCurve = 3, cMenuSensorgramsVisible = 6, cMenuReadXY = 7 }

    /// <summary>Mouse button values of the chart's mouse events.</summary>
    public enum Buttons { LeftButton = 1, RightButton = 2 }

    public enum IbcTriState { tsFalse = 0 }

    public enum bcLabelVisible { bcHide = 0 }

    /// <summary>False and true of the items' Integer flags (Visible).</summary>
    public enum BC_CONST { BC_CONST_FALSE = 0, BC_CONST_TRUE = -1 }

    /// <summary>Line style and width values passed to cCrvExprCreate.</summary>
    public enum RefType { RTYPE_INDEX = 0 }
    public enum XUnitType { XUT_SEK = 1 }

    /// <summary>Label positions (LabelId): the BCLP_ values.</summary>
    public enum bcBlockLabel { bcBCbLL = 5, bcBCbAl = 6 }
    public enum cLabel4 { YAxisUnitLabel = 0, Title = 1, YAxisQuantityLabel = 3, XAxisQuantityLabel = 6, XAxisUnitLabel = 7 }

    public enum BcAxisScale { bcAS_Y1 = 2 }
    public enum cAxis4 { Bottom = 0 }
    public enum cLeftLabelOrientation { Rotated90Clockwise = 90 }
    public enum cLegendPos { Right = 2 }

    /// <summary>Line styles (the GDI pen styles) and widths passed to the curve create calls.</summary>
    public enum cCurveStyles { cSolid = 0, cDashed = 1, cNoCurve = 5 }
    public enum bcLineStyle { lsSolid_6 = 6 }
    public enum bcCurveStyle { cvStyleUnconnectedLine = 5 }
    /// <summary>Marker size of the report point curve (cCrvSetMarker) and the group object id of cGrpAssign.</summary>
    public enum bcMarkerStyle { msBox = 3 }
    public enum bcCrvGrpOrder { cgoBoth = 3 }
    public enum cXAxisSpacing { cLinear = 0 }
    public enum cPoints { cNoPoints = 0 }
    public enum bcCrvShowIn { bcCrvShowInFrontFrame = 0 }
    public enum bcCrvType { bcCrvTypeExternal = 1 }

    /// <summary>Marker styles and sizes passed to cCrvSetMarker (psMarkerStyle values).</summary>
    public enum cMarkerStyles { cCircle = 11 }
    public enum cMarkerFillStyles { cSolidMarker = 1 }
    public enum bcIconType { bcIconTypeTriangle = 7 }

    /// <summary>Cursor types passed to cCursorCreate (the BCCT_ bits).</summary>
    public enum cCursorType { cCursorVertical = 1, cCursorHorizontal = 2 }
    public enum bcCursorType { bcCursorTypeYPoint = 1 }

    public enum cResults { CR_OK = 0 }
    public enum cAreaTrackingFlags { cPopupMenu = 68 }
    public enum cMouseButtonConstants { NoButtonDown = 0 }

    /// <summary>MousePointer values (bcMousePointer numbers; 99 is a custom pointer).</summary>
    public enum cMousePointerConstants { bcpArrow = 1, bcpCrosshair = 2, bcpWE = 20, bcpCustom = 99 }

    /// <summary>Point label orientation and placement under the names 022 uses.</summary>
    public enum psLabelOrientation { psVertical = 270 }
    public enum psLabelPlacement { psCenterTop = 1 }
}
