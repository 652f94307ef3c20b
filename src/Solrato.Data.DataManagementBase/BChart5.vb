' Declares the native entry points of the BChart5.ocx charting component for Visual Basic callers,
' along with the integer constants and enums those entry points take as styles, flag masks,
' positions, object ids and error codes. Because everything lives in a public module, callers use
' the names unqualified. Most native functions take a chart handle first and return an Integer,
' and the BCE_ constants list the error codes as negative values. On top of the declarations sit
' three helpers: one reads a chart's attribute stream through two native calls, first asking for
' the size and then fetching the text, and two convert between BCE_ codes and Visual Basic error
' numbers shifted by BC_EXCEPTION_OFS.
Option Strict Off
Option Explicit On 
Imports BchartLib

''' <summary>
''' As module members these declarations can be called without qualifying them by the module name.
''' </summary>
Public Module BChart5

    ''' <summary>
    ''' Sequential layout keeps the four Integers in declared order (left, top, right, bottom, 16
    ''' bytes in all), matching the Win32 RECT layout, so a ByRef RECT reaches cChartDraw,
    ''' cChartPrint and the other native calls as a pointer to that block.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> Public Structure RECT
        Dim left As Integer
        Dim top As Integer
        Dim right As Integer
        Dim bottom As Integer
    End Structure

#Region " BChart 4 Compatibility layer "
    ''' <summary>
    ''' Consecutive values 0 to 6, the same numbers as the Win32 GDI pen styles of the same names.
    ''' </summary>
    Public Const PS_SOLID As Integer = 0
    Public Const PS_DASH As Integer = 1
    Public Const PS_DOT As Integer = 2
    Public Const PS_DASHDOT As Integer = 3
    Public Const PS_DASHDOTDOT As Integer = 4
    Public Const PS_NULL As Integer = 5
    Public Const PS_INSIDEFRAME As Integer = 6

    ''' <summary>
    ''' The generic ids alias the concrete sides: BCAX_X equals BCAX_BOTTOM (0) and BCAX_Y equals
    ''' BCAX_LEFT (2), so either name selects the same axis.
    ''' </summary>
    Public Const BCAX_X As Integer = 0
    Public Const BCAX_Y As Integer = 2
    Public Const BCAX_BOTTOM As Integer = 0
    Public Const BCAX_TOP As Integer = 1
    Public Const BCAX_LEFT As Integer = 2
    Public Const BCAX_RIGHT As Integer = 3
    Public Const BC_CRVNAMELEN As Integer = 32
    Public Const BC_TITLELEN As Integer = 80
    ''' <summary>
    ''' Distinct single bits (1 and 2), so the two can be combined with Or into one mask.
    ''' </summary>
    Public Const BCES_NEGLOG As Integer = 1
    Public Const BCES_PLOTFAIL As Integer = 2
    ''' <summary>
    ''' Single bits &amp;H1 and &amp;H10, so a style value can carry both at once.
    ''' </summary>
    Public Const BCCS_BORDER As Integer = &H1
    Public Const BCCS_FOCUS As Integer = &H10

    Public Const BCDM_DRAFT As Integer = -1
    Public Const BCDM_NORMAL As Integer = 0
    Public Const BCDM_PROOF As Integer = 1

    ''' <summary>
    ''' Marker styles are consecutive numbers from 0 to 10, so each value names exactly one style.
    ''' </summary>
    Public Const BCMS_NONE As Integer = 0
    Public Const BCMS_CROSS As Integer = 1
    Public Const BCMS_X As Integer = 2
    Public Const BCMS_SQUARE As Integer = 3
    Public Const BCMS_SOLID_SQUARE As Integer = 4
    Public Const BCMS_DIAMOND As Integer = 5
    Public Const BCMS_SOLID_DIAMOND As Integer = 6
    Public Const BCMS_TRIUP As Integer = 7
    Public Const BCMS_SOLID_TRIUP As Integer = 8
    Public Const BCMS_TRIDOWN As Integer = 9
    Public Const BCMS_SOLID_TRIDOWN As Integer = 10
    ''' <summary>
    ''' Both values lie outside the 0 to 10 style range; because -32768 is held in a 32-bit Integer,
    ''' its bit pattern sets every bit from bit 15 upward, not bit 15 alone.
    ''' </summary>
    Public Const BCMS_3PT_RPOINT As Integer = -32768 'Short.MinValue
    Public Const BCMS_3PT_APOINT As Integer = 16384 '&H4000

    ''' <summary>
    ''' Apart from BCAAS_DEFAULT, which sets no bit, each value is one distinct bit, so flags are
    ''' combined with Or; BCAAS_FULLCALCCRV (&amp;H1000) is listed before &amp;H200 and &amp;H400
    ''' but overlaps neither.
    ''' </summary>
    Public Const BCAAS_DEFAULT As Integer = 0
    Public Const BCAAS_INCLUDEHIDDEN As Integer = 1
    Public Const BCAAS_INT As Integer = 2
    Public Const BCAAS_MARKER As Integer = 4
    Public Const BCAAS_LABEL As Integer = 8
    Public Const BCAAS_INIT As Integer = &H10
    Public Const BCAAS_MARG As Integer = &H20
    Public Const BCAAS_CURSOR As Integer = &H40
    Public Const BCAAS_AREASELECTIONS As Integer = &H80
    Public Const BCAAS_TIME As Integer = &H100
    Public Const BCAAS_FULLCALCCRV As Integer = &H1000
    Public Const BCAAS_USEASDEFAULT As Integer = &H200
    Public Const BCAAS_APPLYDEFAULT As Integer = &H400

    ''' <summary>
    ''' Unlike the BCAAS_ masks these are consecutive choices: BCAS_USER (3) equals BCAS_ADJUST Or
    ''' BCAS_INC, so the values cannot be combined as bits.
    ''' </summary>
    Public Const BCAS_MANUAL As Integer = 0
    Public Const BCAS_ADJUST As Integer = 1
    Public Const BCAS_INC As Integer = 2
    Public Const BCAS_USER As Integer = 3

    Public Const BC_METHODSCALE_NONE As Integer = 0
    Public Const BC_METHODSCALE_OFF As Integer = 1
    Public Const BC_METHODSCALE_ON As Integer = 2

    Public Const BCTLF_DEFAULT As Integer = 0
    Public Const BCTLF_HIDDEN As Integer = 1
    Public Const BCTLF_TIME As Integer = 2

    ''' <summary>
    ''' Nine position codes from 0 to 8; each BCO_LBL_ object id further down is 100 plus the code
    ''' with the same suffix.
    ''' </summary>
    Public Const BCLP_LT As Integer = 0
    Public Const BCLP_CT As Integer = 1
    Public Const BCLP_RT As Integer = 2
    Public Const BCLP_LC As Integer = 3
    Public Const BCLP_RC As Integer = 4
    Public Const BCLP_LB As Integer = 5
    Public Const BCLP_CB As Integer = 6
    Public Const BCLP_RB As Integer = 7
    Public Const BCLP_CC As Integer = 8

    Public Const BCAL_LEFT As Integer = 0
    Public Const BCAL_CENTER As Integer = 1
    Public Const BCAL_RIGHT As Integer = 2

    Public Const LEGEND_LEFT As Integer = 0
    Public Const LEGEND_TOP As Integer = 1
    Public Const LEGEND_RIGHT As Integer = 2
    Public Const LEGEND_BOTTOM As Integer = 3

    Public Const LEGEND_ST_NONE As Integer = 0
    Public Const LEGEND_ST_FRAME As Integer = 1

    ''' <summary>
    ''' Each cursor type is its own bit, from 1 up to &amp;H800, so shape and line-direction bits
    ''' can be combined with Or.
    ''' </summary>
    Public Const BCCT_VERT As Integer = 1
    Public Const BCCT_HORZ As Integer = 2
    Public Const BCCT_BOX As Integer = 4
    Public Const BCCT_ARROW As Integer = 8
    Public Const BCCT_ARROW2 As Integer = 16
    Public Const BCCT_VSHORT As Integer = 32

    Public Const BCCT_LINELEFT As Integer = &H40
    Public Const BCCT_LINEDOWN As Integer = &H80
    Public Const BCCT_LINERIGHT As Integer = &H100
    Public Const BCCT_LINEUP As Integer = &H200

    Public Const BCCT_CIRCLE As Integer = &H400
    Public Const BCCT_DOTTED As Integer = &H800

    Public Const BCCRV_NONE As Integer = 0
    Public Const BCCRV_ACTIVE As Integer = -1

    ''' <summary>
    ''' Bit values 1, 2, 4, 16 and 64; the values 8 and 32 are unused here.
    ''' </summary>
    Public Const BCSM_NONE As Integer = 0
    Public Const BCSM_BOX As Integer = 1
    Public Const BCSM_DOTBOX As Integer = 2
    Public Const BCSM_INVERT As Integer = 4
    Public Const BCSM_ELLIPSE As Integer = 16 'bisherige Ellipse einfarbig
    Public Const BCSM_ELLIPSE_INVERT As Integer = 64 'Ellipse, invertierend (f?llt Ellipse auf weissem Hintergrund dann innen schwarz)

    Public Const BCSH_NONE As Integer = 0
    Public Const BCSH_BLACK As Integer = 1
    Public Const BCSH_WHITE As Integer = 2

    ''' <summary>
    ''' Consecutive values 0 to 4, one per area kind, not bit flags.
    ''' </summary>
    Public Const BCSA_NONE As Integer = 0
    Public Const BCSA_NORMAL As Integer = 1
    Public Const BCSA_CHART As Integer = 2
    Public Const BCSA_Y_AREA As Integer = 3
    Public Const BCSA_X_AREA As Integer = 4

    ''' <summary>
    ''' The values follow a pattern: the high hex digit 1, 2 or 4 goes with L, C or R in the name
    ''' and the low digit 1, 2 or 4 with T, C or B, so &amp;H41 pairs R with T; BCHP_MOVE sets 8 in
    ''' both digits and matches no handle.
    ''' </summary>
    Public Const BCHP_NONE As Integer = 0 'kein Handle
    Public Const BCHP_MOVE As Integer = &H88 'verschieben
    Public Const BCHP_LT As Integer = &H11 'Handle 1.Quadrant
    Public Const BCHP_CT As Integer = &H21 'Handle 2.Quadrant
    Public Const BCHP_RT As Integer = &H41 'Handle 3.Quadrant
    Public Const BCHP_LC As Integer = &H12 'Handle 4.Quadrant
    Public Const BCHP_RC As Integer = &H42 'Handle 5.Quadrant
    Public Const BCHP_LB As Integer = &H14 'Handle 6.Quadrant
    Public Const BCHP_CB As Integer = &H24 'Handle 7.Quadrant
    Public Const BCHP_RB As Integer = &H44 'Handle 8.Quadrant

    Public Const BCOT_CRV As Integer = 1
    Public Const BCOT_CURSOR As Integer = 2

    ''' <summary>
    ''' BCASTM_ALL is -1, which sets every bit in the Integer and therefore covers both BCASTM_SCALE
    ''' and BCASTM_ZOOMSTACK.
    ''' </summary>
    Public Const BCASTM_SCALE As Integer = 1
    Public Const BCASTM_ZOOMSTACK As Integer = 2
    Public Const BCASTM_ALL As Integer = -1

    ''' <summary>
    ''' Object ids come in ranges bounded by _FIRST and _LAST constants, so a caller can classify an
    ''' id with FIRST &lt;= id &lt;= LAST; the axes use 1 to 4 and BCO_BAX through BCO_RAX fill that
    ''' range.
    ''' </summary>
    Public Const BCO_NONE As Integer = 0
    Public Const BCO_AX_FIRST As Integer = 1
    Public Const BCO_AX_LAST As Integer = 4 'Kann gel?ndert werden
    Public Const BCO_BAX As Integer = 1
    Public Const BCO_TAX As Integer = 2
    Public Const BCO_LAX As Integer = 3
    Public Const BCO_RAX As Integer = 4
    ''' <summary>
    ''' The axis-text range runs from 10 to 14, but the named ids here are 10 to 13.
    ''' </summary>
    Public Const BCO_AXTXT_FIRST As Integer = 10
    Public Const BCO_AXTXT_LAST As Integer = 14
    Public Const BCO_BAXTXT As Integer = 10
    Public Const BCO_TAXTXT As Integer = 11
    Public Const BCO_LAXTXT As Integer = 12
    Public Const BCO_RAXTXT As Integer = 13
    ''' <summary>
    ''' The special range spans 50 to 99; BCO_LEGEND coincides with the range start and BCO_PLOTAREA
    ''' follows at 51.
    ''' </summary>
    Public Const BCO_SPECIAL_FIRST As Integer = 50
    Public Const BCO_SPECIAL_LAST As Integer = 99
    Public Const BCO_LEGEND As Integer = 50
    Public Const BCO_PLOTAREA As Integer = 51
    Public Const BCO_LBL_FIRST As Integer = 100
    Public Const BCO_LBL_LAST As Integer = 200
    ''' <summary>
    ''' Each label id is BCO_LBL_FIRST plus the BCLP_ code with the same suffix; for example
    ''' BCO_LBL_RC is 104 = 100 + BCLP_RC (4), and BCO_LBL_CC is 108 = 100 + 8.
    ''' </summary>
    Public Const BCO_LBL_LT As Integer = 100
    Public Const BCO_LBL_CT As Integer = 101
    Public Const BCO_LBL_RT As Integer = 102
    Public Const BCO_LBL_LC As Integer = 103
    Public Const BCO_LBL_RC As Integer = 104
    Public Const BCO_LBL_LB As Integer = 105
    Public Const BCO_LBL_CB As Integer = 106
    Public Const BCO_LBL_RB As Integer = 107
    Public Const BCO_LBL_CC As Integer = 108
    ''' <summary>
    ''' 300 and 301 fall outside every _FIRST/_LAST range above, so a range test treats them as
    ''' neither axis, axis text, special nor label.
    ''' </summary>
    Public Const BCO_PI_MARKER As Integer = 300
    Public Const BCO_PI_LABEL As Integer = 301

    ''' <summary>
    ''' 0 means success and the error codes run consecutively from -1 down to -67, so cVBErr2BCE and
    ''' cBCE2VBErr can map them with plain arithmetic.
    ''' </summary>
    Public Const BCE_OK As Integer = 0
    Public Const BCE_PRM1 As Integer = -1
    Public Const BCE_PRM2 As Integer = -2
    Public Const BCE_PRM3 As Integer = -3
    Public Const BCE_PRM4 As Integer = -4
    Public Const BCE_PRM5 As Integer = -5
    Public Const BCE_PRM6 As Integer = -6
    Public Const BCE_PRM7 As Integer = -7
    Public Const BCE_PRM8 As Integer = -8
    Public Const BCE_PRM9 As Integer = -9
    Public Const BCE_CHARTBLK As Integer = -10
    Public Const BCE_AXISID As Integer = -11
    Public Const BCE_RECINS As Integer = -12
    Public Const BCE_MSNGREC As Integer = -13
    Public Const BCE_MINGTMAX As Integer = -14
    Public Const BCE_NEGLOG As Integer = -15
    Public Const BCE_SCALEEXT As Integer = -16
    Public Const BCE_WND As Integer = -17
    Public Const BCE_ALLOC As Integer = -18
    Public Const BCE_MSNGCRV As Integer = -19
    Public Const BCE_CREATEMF As Integer = -20
    Public Const BCE_CLOSEMF As Integer = -21
    Public Const BCE_CREATEFILE As Integer = -22
    Public Const BCE_WRITE As Integer = -23
    Public Const BCE_DATASETTYPE As Integer = -24
    Public Const BCE_UNK As Integer = -25
    Public Const BCE_LBLNOTFOUND As Integer = -26
    Public Const BCE_LBLPOS As Integer = -27
    Public Const BCE_CURSORID As Integer = -28
    Public Const BCE_INTERNAL As Integer = -29
    Public Const BCE_OOM As Integer = -30
    Public Const BCE_CHARTCONTEXT As Integer = -31
    Public Const BCE_TRANSCOORD As Integer = -32
    Public Const BCE_CRVNOTFOUND As Integer = -33
    Public Const BCE_CRVEMPTY As Integer = -34
    Public Const BCE_SELID As Integer = -35
    Public Const BCE_SELTYPE As Integer = -36
    Public Const BCE_SELLAST As Integer = -37
    Public Const BCE_NOOBJECT As Integer = -38
    Public Const BCE_UPDATE As Integer = -39
    Public Const BCE_OVERWRITE As Integer = -40
    Public Const BCE_EMPTY As Integer = -41
    Public Const BCE_CRVFULL As Integer = -42
    Public Const BCE_LOCKFAIL As Integer = -43
    Public Const BCE_BIALINK As Integer = -44
    Public Const BCE_CRELINK As Integer = -45
    Public Const BCE_CRVPT As Integer = -46
    Public Const BCE_CRVTYPE As Integer = -47
    Public Const BCE_LINKINFO As Integer = -48
    Public Const BCE_OPENCLIPBOARD As Integer = -49
    Public Const BCE_INUSE As Integer = -50
    Public Const BCE_FUNCDESC As Integer = -51
    Public Const BCE_PRMOFL As Integer = -52
    Public Const BCE_EXPRLEN As Integer = -53
    Public Const BCE_FPE As Integer = -54
    Public Const BCE_CRVID As Integer = -55
    Public Const BCE_BUFSIZE As Integer = -56
    Public Const BCE_PARSE As Integer = -57
    Public Const BCE_PARSELEN As Integer = -58
    Public Const BCE_STREAMVER As Integer = -59
    Public Const BCE_NOTINCHART As Integer = -60
    Public Const BCE_EPOINTITEM As Integer = -61
    Public Const BCE_ALREADYUSED As Integer = -62
    Public Const BCE_OUTDATED As Integer = -63
    Public Const BCE_LOADBMATH2 As Integer = -64
    Public Const BCE_RIODEMODEL As Integer = -65
    Public Const BCE_RIODEFAILURE As Integer = -66
    Public Const BCE_RIODEFPE As Integer = -67
    ''' <summary>
    ''' One below the last real error code; both conversion helpers use it as an inclusive lower
    ''' bound, so -68 itself is still converted.
    ''' </summary>
    Public Const BCE_LASTERR As Integer = -68

    ''' <summary>
    ''' &amp;H1F40 is 8000 decimal; cBCE2VBErr adds the magnitude of a BCE_ code to it, so Visual
    ''' Basic error numbers 8000 to 8068 stand for the codes 0 to -68.
    ''' </summary>
    Public Const BC_EXCEPTION_OFS As Integer = &H1F40

    ''' <summary>
    ''' Options for cAxisAdjustScale; AutoScaleX Or LogScaleX Or UseFixScaleY is the 28 that other
    ''' callers pass.
    ''' </summary>
    Public Enum eAxisRescaleFlag
        ''' <summary>
        ''' Each member reuses one BCAAS_ bit (16, 8, 4 and 32), so members combine with Or; all
        ''' four together give 60.
        ''' </summary>
        AutoScaleX = BCAAS_INIT
        LogScaleX = BCAAS_LABEL
        UseFixScaleY = BCAAS_MARKER
        UseMarginY = BCAAS_MARG
    End Enum

    Public Enum eCursorType
        ''' <summary>
        ''' Members take the BCCT_ bit values 1 and &amp;H800 (2048), so both can be set in one
        ''' value.
        ''' </summary>
        eCursorTypeVertical = BCCT_VERT
        eCursorTypeDasheddotted = BCCT_DOTTED
    End Enum

    Public Enum eMarker4Type
        ''' <summary>
        ''' Holds the same number as BCMS_CROSS, which is 1.
        ''' </summary>
        eMarkerStar = BCMS_CROSS
    End Enum

    ''' <summary>
    ''' The array types of cCrvXYSetArrays, the same values as HandleType.
    ''' </summary>
    Public Enum eXYType
        ''' <summary>
        ''' Values come from HandleType in the imported BchartLib, so they follow that library's
        ''' numbering rather than a constant defined here.
        ''' </summary>
        eXYFloat = HandleType.BDT_FLT
        eXYDouble = HandleType.BDT_DBL
    End Enum

#End Region

#Region " BChart 4 Compatiblity layer - native code declarations"
    ''' <summary>
    ''' This is the only declaration here that returns Short rather than Integer, and cSetTrace and
    ''' cSetErrTrace below are the only Subs.
    ''' </summary>
    Public Declare Ansi Function cGetlChartVer Lib "BChart5.ocx" (ByVal lCh As Integer) As Short
    ''' <summary>
    ''' In a Declare, a ByVal String is marshaled as a writable ANSI buffer that Visual Basic copies
    ''' back after the call, so the caller must pass a preallocated string such as Space(n) with n
    ''' as the maximum length; cGetErrMsg, cCrvGetName, cLblGet, cAttrStreamGet and the other
    ''' buffer-taking calls work the same way.
    ''' </summary>
    Public Declare Ansi Function cGetVerStr Lib "BChart5.ocx" (ByVal lpszVerStr As String, ByVal uiMaxLen As Integer) As Integer
    Public Declare Ansi Sub cSetTrace Lib "BChart5.ocx" (ByVal bOn As Integer)
    Public Declare Ansi Sub cSetErrTrace Lib "BChart5.ocx" (ByVal bMsgBoxOn As Integer, ByVal bDbgTrmOn As Integer)
    Public Declare Ansi Function cGetLastErr Lib "BChart5.ocx" (ByVal lCh As Integer) As Integer
    Public Declare Ansi Function cGetErrMsg Lib "BChart5.ocx" (ByVal nErrCode As Integer, ByVal lpszBuffer As String, ByVal cbBuffer As Integer) As Integer
    Public Declare Ansi Function cChartMaskErrMsgStatus Lib "BChart5.ocx" (ByVal lChart As Integer, ByVal uiMask As Integer, ByVal bEnable As Integer) As Integer
    Public Declare Ansi Function cChartGetErrStatus Lib "BChart5.ocx" (ByVal lChart As Integer, ByVal uiMask As Integer, ByVal bClear As Integer) As Integer
    ''' <summary>
    ''' Both rectangles are passed ByRef, so the native side receives pointers to RECT blocks, while
    ''' device-context handles travel as 32-bit Integers.
    ''' </summary>
    Public Declare Ansi Function cChartDraw Lib "BChart5.ocx" (ByVal hMetaDC As Integer, ByVal hDC As Integer, ByVal lCh As Integer, ByRef lprcDev As RECT, ByRef lprcLog As RECT, ByVal bUseCurrentMapping As Integer) As Integer
    Public Declare Ansi Function cChartPrint Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal hDC As Integer, ByRef lprcBound As RECT, ByVal nThickLine As Integer, ByVal rPtPerPix As Double, ByRef lpnObjInx As Integer) As Integer
    Public Declare Ansi Function cChartDrawUpdate Lib "BChart5.ocx" (ByVal lCh As Integer) As Integer
    Public Declare Ansi Function cChartRefresh Lib "BChart5.ocx" (ByVal lCh As Integer) As Integer
    Public Declare Ansi Function cChartSetStyle Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nChartStyle As Integer, ByVal bSet As Integer) As Integer
    Public Declare Ansi Function cChartSetDraft Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal bDraft As Integer) As Integer
    Public Declare Ansi Function cChartSetDrawMode Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nDrawMode As Integer) As Integer
    Public Declare Ansi Function cCrvCreate Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal lpszName As String, ByVal uiSymbol As Integer, ByVal nSymSize As Integer, ByVal nLineStyle As Integer, ByVal nLineWidth As Integer, ByVal clrSym As Integer) As Integer
    Public Declare Ansi Function cCrvXYAdd Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal rX As Double, ByVal rY As Double) As Integer
    Public Declare Ansi Function cCrvVCreate Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal lpszName As String, ByVal rDX As Double, ByVal nLineStyle As Integer, ByVal nLineWidth As Integer, ByVal clrLine As Integer) As Integer
    Public Declare Ansi Function cCrvVAddVal Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal rVal As Double) As Integer
    Public Declare Ansi Function cCrvVParseVals Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal lpszBuf As String, ByVal lpszDlm As String) As Integer
    Public Declare Ansi Function cCrvExprCreate Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal pszName As String, ByVal pszExpr As String, ByVal rMinX As Double, ByVal rMaxX As Double, ByVal nLineStyle As Integer, ByVal nLineWidth As Integer, ByVal clrLine As Integer) As Integer
    Public Declare Ansi Function cCrvODECreate Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal pszName As String, ByVal pszExpr As String, ByVal pszPrms As String, ByVal rX0 As Double, ByVal rMaxX As Double, ByVal nLineStyle As Integer, ByVal nLineWidth As Integer, ByVal clrLine As Integer) As Integer
    Public Declare Ansi Function cCrvRIODECreate Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal pszName As String, ByVal pszModel As String, ByVal rX0 As Double, ByVal rMaxX As Double, ByVal nLineStyle As Integer, ByVal nLineWidth As Integer, ByVal clrLine As Integer) As Integer
    Public Declare Ansi Function cCrvLCreate Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal hSrvInst As Integer, ByVal hCrvObj As Integer, ByVal nLineStyle As Integer, ByVal nLineWidth As Integer, ByVal clrLine As Integer, ByVal bQData As Integer) As Integer
    Public Declare Ansi Function cCrvLGetObject Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByRef lpuiTypeId As Integer, ByRef lphSrvInst As Integer, ByRef lphCrvObj As Integer) As Integer
    Public Declare Ansi Function cCrvLSetXLimits Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal rLeft As Double, ByVal rRight As Double) As Integer
    Public Declare Ansi Function cCrvSetEndMarker Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal uiFlags As Integer, ByVal nMarkerSize As Integer) As Integer
    Public Declare Ansi Function cCrvVSetMaxLen Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal uiMaxLen As Integer) As Integer
    Public Declare Ansi Function cCrvUseXValuesFromCrv Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal nUseXFromCrvId As Integer) As Integer
    Public Declare Ansi Function cCrvMapToAxis Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal uiXAxId As Integer, ByVal uiYAxId As Integer) As Integer
    ''' <summary>
    ''' Point data comes back through the ByRef Integer arguments lphX and lphY, which the native
    ''' side fills with handle values rather than Visual Basic arrays.
    ''' </summary>
    Public Declare Ansi Function cCrvGetXYArrays Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal uiDataType As Integer, ByVal uiFromInx As Integer, ByVal uiToInx As Integer, ByRef lphX As Integer, ByRef lphY As Integer) As Integer
    Public Declare Ansi Function cCrvGetArrays Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal uiDataType As Integer, ByVal uiFromInx As Integer, ByVal uiToInx As Integer, ByRef lphX As Integer, ByRef lphY As Integer) As Integer
    Public Declare Ansi Function cCrvXYSetArrays Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal uiDataType As Integer, ByVal uiPts As Integer, ByVal hX As Integer, ByVal hY As Integer) As Integer
    Public Declare Ansi Function cCrvGetXY Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal uiPtInx As Integer, ByRef lprX As Double, ByRef lprY As Double) As Integer
    Public Declare Ansi Function cCrvGetPtFromXY Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal rX As Double, ByVal rY As Double, ByRef lpuiPtInx As Integer, ByRef lprX As Double, ByRef lprY As Double) As Integer
    Public Declare Ansi Function cCrvGetNoPts Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer) As Integer
    Public Declare Ansi Function cCrvShow Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal bShow As Integer) As Integer
    Public Declare Ansi Function cCrvEnable Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal bEnable As Integer) As Integer
    Public Declare Ansi Function cCrvSetAttr Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal nLineStyle As Integer, ByVal nLineWidth As Integer, ByVal clrCrv As Integer) As Integer
    Public Declare Ansi Function cCrvGetAttr Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByRef lpnLineStyle As Integer, ByRef lpnLineWidth As Integer, ByRef lpclrCrv As Integer) As Integer
    Public Declare Ansi Function cCrvSetMarker Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal uiMarkerStyle As Integer, ByVal nMarkerSize As Integer, ByVal clrMarker As Integer) As Integer
    Public Declare Ansi Function cCrvGetMarker Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByRef lpuiMarkerStyle As Integer, ByRef lpnMarkerSize As Integer, ByRef lpclrMarker As Integer) As Integer
    Public Declare Ansi Function cCrvGetName Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal pszName As String, ByVal uiMaxLen As Integer) As Integer
    Public Declare Ansi Function cCrvSetName Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal pszName As String) As Integer
    Public Declare Ansi Function cCrvShowInLegend Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal bShow As Integer) As Integer
    Public Declare Ansi Function cCrvSetLegendText Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal pszText As String) As Integer
    Public Declare Ansi Function cCrvGetLegendText Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal pszText As String, ByVal uiMaxLen As Integer) As Integer
    Public Declare Ansi Function cCrvSetTooltipText Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal pszText As String) As Integer
    Public Declare Ansi Function cCrvGetTooltipText Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal pszText As String, ByVal uiMaxLen As Integer) As Integer
    Public Declare Ansi Function cCrvSetAllowExport Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer, ByVal bAllowExport As Integer) As Integer
    Public Declare Ansi Function cCrvGetAllowExport Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer) As Integer
    ''' <summary>
    ''' The point index comes back through the ByRef puiPtInx argument, alongside the function
    ''' result.
    ''' </summary>
    Public Declare Ansi Function cPt2Crv Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal lX As Integer, ByVal lY As Integer, ByRef puiPtInx As Integer) As Integer
    Public Declare Ansi Function cCrvClear Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer) As Integer
    Public Declare Ansi Function cCrvDelete Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCrvId As Integer) As Integer
    Public Declare Ansi Function cCrvDeleteAll Lib "BChart5.ocx" (ByVal lCh As Integer) As Integer
    Public Declare Ansi Function cAxisSetupAutoScale4Crvs Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiAxId As Integer, ByVal rMaxOutside As Double, ByVal rMinRange As Double, ByVal bOnlyVisible As Integer) As Integer
    Public Declare Ansi Function cAxisAdjustScale2FitCrvs Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiAxId As Integer, ByVal bOnlyVisible As Integer) As Integer
    Public Declare Ansi Function cAxisAdjustScale Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiAxId As Integer, ByVal uiFlags As Integer) As Integer
    Public Declare Ansi Function cAxisSetDefaultAutoScaleFlags Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiAxId As Integer, ByVal uiFlags As Integer) As Integer
    Public Declare Ansi Function cAxisGetDefaultAutoScaleFlags Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiAxId As Integer) As Integer
    Public Declare Ansi Function cAxisCreateVirtual Lib "BChart5.ocx" (ByVal lChart As Integer) As Integer
    Public Declare Ansi Function cAxisSetScale Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiAxId As Integer, ByVal rMin As Double, ByVal rMax As Double, ByVal rMinor As Double, ByVal rMajor As Double, ByVal bLog As Integer) As Integer
    Public Declare Ansi Function cAxisSetScaleEx Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiAxId As Integer, ByVal rMin As Double, ByVal rMax As Double, ByVal rMinor As Double, ByVal rMajor As Double, ByVal bLog As Integer, ByVal nMethodScale As Integer) As Integer
    Public Declare Ansi Function cAxisGetScale Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiAxId As Integer, ByRef lprMin As Double, ByRef lprMax As Double, ByRef lprMinor As Double, ByRef lprMajor As Double, ByRef lpbLog As Integer) As Integer
    Public Declare Ansi Function cAxisGetScaleEx Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiAxId As Integer, ByRef lprMin As Double, ByRef lprMax As Double, ByRef lprMinor As Double, ByRef lprMajor As Double, ByRef lpbLog As Integer, ByRef pnMethodScale As Integer) As Integer
    Public Declare Ansi Function cAxisSetActive Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiXAxId As Integer, ByVal uiYAxId As Integer) As Integer
    Public Declare Ansi Function cTickSetLabelFormat Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiAxId As Integer, ByVal uiFmt As Integer) As Integer
    Public Declare Ansi Function cTickGetLabelFormat Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiAxId As Integer, ByRef lpuiFmt As Integer) As Integer
    Public Declare Ansi Function cTickGetAuto Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiAxId As Integer, ByRef pbMinor As Integer, ByRef pbMajor As Integer) As Integer
    Public Declare Ansi Function cChartCreateMF Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal lpszName As String) As Integer
    Public Declare Ansi Function cChartCreateEMF Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal hRefDC As Integer, ByVal lWidth As Integer, ByVal lHeight As Integer, ByVal lpszName As String) As Integer
    Public Declare Ansi Function cChartCreateMemEMF Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal hRefDC As Integer, ByVal lWidth As Integer, ByVal lHeight As Integer) As Integer
    Public Declare Ansi Function cChartCopy Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiFlags As Integer) As Integer
    Public Declare Ansi Function cChartSaveCrvs Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal lpszFileName As String) As Integer
    Public Declare Ansi Function cLblSet Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiPos As Integer, ByVal lpszLbl As String) As Integer
    Public Declare Ansi Function cLblGet Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiPos As Integer, ByVal lpszBuf As String, ByVal uiMax As Integer) As Integer
    Public Declare Ansi Function cLblShow Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiPos As Integer, ByVal bShow As Integer) As Integer
    Public Declare Ansi Function cLblIsVisible Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiPos As Integer) As Integer
    Public Declare Ansi Function cCursorCreate Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiType As Integer, ByVal clrCur As Integer) As Integer
    Public Declare Ansi Function cCursorAutoMove Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCurId As Integer, ByVal bAutoMove As Integer, ByVal nCrvId As Integer) As Integer
    Public Declare Ansi Function cCursorMove Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCurId As Integer, ByVal rXPos As Double, ByVal rYPos As Double) As Integer
    Public Declare Ansi Function cCursorShow Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCurId As Integer, ByVal bShow As Integer) As Integer
    Public Declare Ansi Function cCursorDelete Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCurId As Integer) As Integer
    Public Declare Ansi Function cCursorDeleteAll Lib "BChart5.ocx" (ByVal lCh As Integer) As Integer
    Public Declare Ansi Function cCursorGetAttr Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCurId As Integer, ByRef lpuiType As Integer, ByRef lpclrCur As Integer) As Integer
    Public Declare Ansi Function cCursorGetPos Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nCurId As Integer, ByRef lprX As Double, ByRef lprY As Double) As Integer
    ''' <summary>
    ''' The coordinate-conversion calls below take an hCC value in place of the chart handle; the
    ''' conversion results come back through their ByRef arguments.
    ''' </summary>
    Public Declare Ansi Function cCCCreate Lib "BChart5.ocx" (ByVal lCh As Integer) As Integer
    Public Declare Ansi Function cCCDelete Lib "BChart5.ocx" (ByVal hCC As Integer) As Integer
    Public Declare Ansi Function cCCUPtoDP Lib "BChart5.ocx" (ByVal hCC As Integer, ByVal rX As Double, ByVal rY As Double, ByRef lpnX As Integer, ByRef lpnY As Integer) As Integer
    Public Declare Ansi Function cCCDPtoUP Lib "BChart5.ocx" (ByVal hCC As Integer, ByVal nX As Integer, ByVal nY As Integer, ByRef lprX As Double, ByRef lprY As Double) As Integer
    Public Declare Ansi Function cSelACreate Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal rLeft As Double, ByVal rTop As Double, ByVal rRight As Double, ByVal rBottom As Double, ByVal bUserCoord As Integer, ByVal uiMarkType As Integer, ByVal uiHandleType As Integer, ByVal uiAreaType As Integer) As Integer
    Public Declare Ansi Function cSelAMove Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nSelId As Integer, ByVal rLeft As Double, ByVal rTop As Double, ByVal rRight As Double, ByVal rBottom As Double, ByVal bUserCoord As Integer) As Integer
    Public Declare Ansi Function cSelAStartTrack Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nSelId As Integer, ByVal nX As Integer, ByVal nY As Integer, ByVal uiHandle As Integer) As Integer
    Public Declare Ansi Function cSelATrack Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nSelId As Integer, ByVal nX As Integer, ByVal nY As Integer) As Integer
    Public Declare Ansi Function cSelAEndTrack Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nSelId As Integer, ByVal nX As Integer, ByVal nY As Integer, ByVal nMinHeight As Integer, ByVal nMinWidth As Integer) As Integer
    Public Declare Ansi Function cSelOCreate Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiOID As Integer, ByVal nX As Integer, ByVal nY As Integer, ByVal uiMarkType As Integer, ByVal uiHandleType As Integer) As Integer
    Public Declare Ansi Function cSelGetObject Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nSelId As Integer) As Integer
    Public Declare Ansi Function cSelAGetArea Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nSelId As Integer, ByRef lprLeft As Double, ByRef lprTop As Double, ByRef lprRight As Double, ByRef lprBottom As Double) As Integer
    Public Declare Ansi Function cSelGetRect Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nSelId As Integer, ByRef lpnLeft As Integer, ByRef lpnTop As Integer, ByRef lpnRight As Integer, ByRef lpnBottom As Integer) As Integer
    Public Declare Ansi Function cSelGetNext Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nLastSelId As Integer) As Integer
    Public Declare Ansi Function cSelSetZOrder Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nSelId As Integer, ByVal bTop As Integer) As Integer
    Public Declare Ansi Function cSelZoomScale Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nSelId As Integer) As Integer
    Public Declare Ansi Function cSelShow Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nSelId As Integer, ByVal bShow As Integer) As Integer
    Public Declare Ansi Function cSelDelete Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nSelId As Integer) As Integer
    Public Declare Ansi Function cSelDeleteAll Lib "BChart5.ocx" (ByVal lCh As Integer) As Integer
    Public Declare Ansi Function cPt2Cursor Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nX As Integer, ByVal nY As Integer) As Integer
    Public Declare Ansi Function cPt2Sel Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nX As Integer, ByVal nY As Integer, ByRef lpuiHT As Integer) As Integer
    Public Declare Ansi Function cPt2Obj Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nX As Integer, ByVal nY As Integer) As Integer
    Public Declare Ansi Function cZoomCreateStack Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nSize As Integer) As Integer
    Public Declare Ansi Function cZoomPushScale Lib "BChart5.ocx" (ByVal lCh As Integer) As Integer
    Public Declare Ansi Function cZoomPopScale Lib "BChart5.ocx" (ByVal lCh As Integer) As Integer
    Public Declare Ansi Function cZoomGetStackSize Lib "BChart5.ocx" (ByVal lCh As Integer) As Integer
    Public Declare Ansi Function cZoomDeleteStack Lib "BChart5.ocx" (ByVal lCh As Integer) As Integer
    ''' <summary>
    ''' Each Ex variant in this group adds a uiMask argument to its plain counterpart, and
    ''' cGrpGetIdEx also returns a mask through lpuiMask.
    ''' </summary>
    Public Declare Ansi Function cGrpAssignEx Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiObjType As Integer, ByVal nId As Integer, ByVal uiMask As Integer, ByVal nGrpId As Integer, ByVal nObjId As Integer) As Integer
    Public Declare Ansi Function cGrpAssign Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiObjType As Integer, ByVal nId As Integer, ByVal nGrpId As Integer, ByVal nObjId As Integer) As Integer
    Public Declare Ansi Function cGrpShowEx Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiMask As Integer, ByVal nGrpId As Integer, ByVal nObjId As Integer, ByVal bShow As Integer) As Integer
    Public Declare Ansi Function cGrpShow Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nGrpId As Integer, ByVal nObjId As Integer, ByVal bShow As Integer) As Integer
    Public Declare Ansi Function cGrpDeleteEx Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiMask As Integer, ByVal nGrpId As Integer, ByVal nObjId As Integer) As Integer
    Public Declare Ansi Function cGrpDelete Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nGrpId As Integer, ByVal nObjId As Integer) As Integer
    Public Declare Ansi Function cGrpRenumberEx Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiMask As Integer, ByVal nGrpId As Integer, ByVal nNewGrpId As Integer) As Integer
    Public Declare Ansi Function cGrpRenumber Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nGrpId As Integer, ByVal nNewGrpId As Integer) As Integer
    Public Declare Ansi Function cGrpGetObjectEx Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiObjType As Integer, ByVal uiMask As Integer, ByVal nGrpId As Integer, ByVal nObjId As Integer) As Integer
    Public Declare Ansi Function cGrpGetObject Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiObjType As Integer, ByVal nGrpId As Integer, ByVal nObjId As Integer) As Integer
    Public Declare Ansi Function cGrpGetIdEx Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiObjType As Integer, ByVal nId As Integer, ByRef lpuiMask As Integer, ByRef lpnGrpId As Integer, ByRef lpnObjId As Integer) As Integer
    Public Declare Ansi Function cGrpGetId Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiObjType As Integer, ByVal nId As Integer, ByRef lpnGrpId As Integer, ByRef lpnObjId As Integer) As Integer
    Public Declare Ansi Function cGrpCountEx Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiMask As Integer, ByVal nGrpId As Integer, ByVal nObjId As Integer) As Integer
    Public Declare Ansi Function cGrpCount Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nGrpId As Integer, ByVal nObjId As Integer) As Integer
    Public Declare Ansi Function cGrpCountVisibleEx Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal uiMask As Integer, ByVal nGrpId As Integer, ByVal nObjId As Integer) As Integer
    Public Declare Ansi Function cGrpCountVisible Lib "BChart5.ocx" (ByVal lCh As Integer, ByVal nGrpId As Integer, ByVal nObjId As Integer) As Integer
    ''' <summary>
    ''' cAttrStreamGetStr wraps this call: a first call with length 0 reports the required size and
    ''' a second call fills the buffer.
    ''' </summary>
    Public Declare Ansi Function cAttrStreamGet Lib "BChart5.ocx" (ByVal lChart As Integer, ByVal uiFlags As Integer, ByVal pszBuf As String, ByVal cbMaxLen As Integer) As Integer
    Public Declare Ansi Function cAttrStreamSet Lib "BChart5.ocx" (ByVal lChart As Integer, ByVal uiFlags As Integer, ByVal pszStream As String) As Integer

    ''' <summary>
    ''' IbcPointItem comes from the imported BchartLib and is marshaled as a COM interface pointer.
    ''' </summary>
    Public Declare Ansi Function cPointAdd Lib "BChart5.ocx" (ByVal lChart As Integer, ByVal IPt As IbcPointItem) As Integer
    Public Declare Ansi Function cPointRemove Lib "BChart5.ocx" (ByVal lChart As Integer, ByVal IPt As IbcPointItem) As Integer
    Public Declare Ansi Function cPointRemoveAll Lib "BChart5.ocx" (ByVal lChart As Integer) As Integer
    ''' <summary>
    ''' The Out attribute marks pIPt as output only, so the marshaler passes no incoming value and
    ''' only copies back what the native side stores.
    ''' </summary>
    Public Declare Ansi Function cPt2Point Lib "BChart5.ocx" (ByVal lChart As Integer, ByVal lX As Integer, ByVal lY As Integer, <System.Runtime.InteropServices.Out()> ByRef pIPt As IbcPointItem) As Integer

#End Region

#Region " Helper Function "

    ''' <summary>
    ''' Returns the chart's attribute stream as a string by calling cAttrStreamGet twice, first to
    ''' learn the size and then to fetch into a buffer of that size. On success nErr is 0; otherwise
    ''' the function returns an empty string and nErr holds the last non-positive native result.
    ''' Example: if the first call returns 120, a 120-space buffer is passed, and if the second call
    ''' returns 118 the result is the first 118 characters.
    ''' </summary>
    Public Function cAttrStreamGetStr(ByVal lChart As Integer, ByVal uiFlags As Integer, Optional ByRef nErr As Integer = 0) As String
        Dim cAttrStream As String
        Dim rc As String
        ' Starting from an empty buffer with a maximum length of 0 means the first native call
        ' only reports the size and cannot write any text.
        cAttrStream = ""
        rc = ""
        'Ermittle die ben?tigte Buffergr??e
        nErr = cAttrStreamGet(lChart, uiFlags, cAttrStream, 0)
        ' A result of 0 or less skips the fetch entirely, so an empty stream and an error both
        ' give "" with nErr left at that result.
        If nErr > 0 Then 'wenn Steam nicht leer und fehlerfrei
            'Nun erst den Platz reservieren und dann den Stream abholen
            cAttrStream = Space(nErr)
            ' The buffer length passed equals the size reported by the first call, so the native
            ' side has exactly that much room; a positive result is the number of characters
            ' written, and a result of 0 or less again leaves rc empty with nErr unchanged.
            nErr = cAttrStreamGet(lChart, uiFlags, cAttrStream, Len(cAttrStream))
            'ermittelte L?nge entspricht der tats?chlich abgeholten l?nge
            If nErr > 0 Then
                'trim the right spaces and move the result into the return variable
                rc = Left(cAttrStream, nErr)
                ' Resetting nErr matters because it still holds the character count, and callers
                ' read a nonzero nErr as failure.
                nErr = 0
            End If
        End If

        'alle Fehler werden bereits im BChart-OCX gemeldet
        cAttrStreamGetStr = rc
    End Function

    ''' <summary>
    ''' Inverse of cBCE2VBErr: maps Visual Basic error numbers 8000 to 8068 back to the codes 0 to
    ''' -68 and returns 0 for anything else. Because 8000 maps to BCE_OK (0), an out-of-range input
    ''' and 8000 give the same result.
    ''' </summary>
    Public Function cVBErr2BCE(ByVal nVBErr As Integer) As Integer
        ' The upper bound is 8000 + 68 = 8068, and both ends are inclusive; Or evaluates both
        ' comparisons, which does no harm because they only compare numbers.
        If (nVBErr < BC_EXCEPTION_OFS Or nVBErr > (BC_EXCEPTION_OFS + (-BCE_LASTERR))) Then
            cVBErr2BCE = 0 'keine BChart 5 Fehlernummer
        Else
            ' Example: 8017 gives -(8017 - 8000) = -17, which is BCE_WND.
            cVBErr2BCE = -(nVBErr - BC_EXCEPTION_OFS)
        End If
    End Function

    ''' <summary>
    ''' Maps a BCE_ code between -68 and 0 to the Visual Basic error number 8000 plus its magnitude
    ''' and returns 0 for anything else, including positive values; cVBErr2BCE undoes it, so
    ''' converting there and back returns the original code for every value in that range.
    ''' </summary>
    Public Function cBCE2VBErr(ByVal nBCE As Integer) As Integer
        ' Accepted inputs are BCE_LASTERR (-68) through BCE_OK (0) inclusive, so BCE_OK itself
        ' converts to 8000 rather than 0.
        If (nBCE < BCE_LASTERR Or nBCE > BCE_OK) Then
            cBCE2VBErr = 0 'keine BChart 4 Fehlernummer
        Else
            ' Example: BCE_WND (-17) gives 17 + 8000 = 8017, and BCE_LASTERR (-68) gives 8068, the
            ' highest number cVBErr2BCE accepts.
            cBCE2VBErr = -(nBCE) + BC_EXCEPTION_OFS
        End If
    End Function

#End Region

End Module
