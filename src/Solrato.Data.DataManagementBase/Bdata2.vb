' ------------------------------------------------------------------------
'
' Function: Declaration of Bdata2.dll for use within VB
'
' ------------------------------------------------------------------------

''' <summary>
''' Declarations only, with no wrappers. A Declare without Ansi, Unicode or Auto marshals strings as
''' ANSI, which matches the LPSTR and char* in the C prototypes quoted above many lines. Every C
''' int, long, UINT and BOOL is declared as Integer. All of these are 32 bits on Windows, so the
''' sizes line up, but a UINT value of &amp;H80000000 or more appears here as a negative number.
''' Handles are plain Integers, so nothing frees them automatically: each open or create needs its
''' matching close or delete.
''' </summary>
Public Module Bdata2
''' <summary>
''' The Declare statements below name the library with their own literal and do not use this
''' constant, so changing it does not redirect them.
''' </summary>
Public Const BDATA_DLL = "BDATA2.DLL"   ' Name of data storage dll
''' <summary>
''' Hexadecimal: &amp;H100 is 256 decimal.
''' </summary>
Public Const BDATA_VER As Integer = &H100    ' Current data storage version

''' <summary>
''' The length includes the terminating null, so a 32-character buffer holds at most 31 visible
''' characters.
''' </summary>
Public Const BD_NAMELEN As Integer = 32         ' Max chars for curve name inc \0
''' <summary>
''' Same rule as BD_NAMELEN: 16 includes the null, so a unit text has at most 15 characters.
''' </summary>
Public Const BD_UNITLEN As Integer = 16         ' Max chars for unit text inc \0

' Axis ids
'
Public Const BDAX_X As Integer = 0
''' <summary>
''' Pass BDAX_X or BDAX_Y as uiAxId to the axis label and unit calls.
''' </summary>
Public Const BDAX_Y As Integer = 1

' Data types
'
Public Const BDCF_MAX_NAMELEN = 32

' Possible trace items
'
Public Const BDTC_INIT      = &H01
Public Const BDTC_FNSELDOM  = &H02
Public Const BDTC_FNOFTEN   = &H04
Public Const BDTC_LINK      = &H08
Public Const BDTC_LINKERR   = &H10
Public Const BDTC_UTL       = &H20
Public Const BDTC_FILE      = &H40
Public Const BDTC_STG       = &H80
Public Const BDTC_STM       = &H100
Public Const BDTC_OLE2      = &H200
Public Const BDTC_DSTABLE   = &H400
Public Const BDTC_RESFILE   = &H800
''' <summary>
''' Each trace item is a single bit, combined with Or into uiTraceItems of dSetTrace. For example,
''' BDTC_FILE Or BDTC_STG is &amp;HC0. The bits &amp;H1000 and &amp;H2000 are not given a name here.
''' </summary>
Public Const BDTC_USERERR   = &H4000
''' <summary>
''' An eight-digit hex literal is an Integer bit pattern, so this value is -32768. It sets bit
''' &amp;H8000 and every higher bit. Or-ing it into a mask turns all of those bits on, while leaving
''' the named items below &amp;H8000 unchanged.
''' </summary>
Public Const BDTC_ERR       = &HFFFF8000

' Data type between two curves
'
Public Const BDCT_SAME     = 0
Public Const BDCT_SEGMENT  = 1
Public Const BDCT_XY       = 2

' File mode functions used in BDATA
'
Public Const BD_READ       = &H00
''' <summary>
''' BD_READ is zero, so a test such as (uiMode And BD_READ) is always zero. Compare the mode for
''' equality instead.
''' </summary>
Public Const BD_READWRITE  = &H01
Public Const BD_CREATE     = &H02

Public Enum OpenModes
    CFstgRead = BD_READ
    cFStgReadWrite = BD_READWRITE
    cFStgWrite = BD_CREATE
End Enum

' Starting point of seek commands are relative to
'
Public Const BD_SEEKSET    = &H00
''' <summary>
''' dStmSeek takes one of these as dwOrigin, and lMove is counted from that point. The resulting
''' position comes back in pdwNewPos.
''' </summary>
Public Const BD_SEEKCUR    = &H01
Public Const BD_SEEKEND    = &H02

' Result file info types 
'
' FileType indicate result file version (BIA1 or BIA2)
'
Public Const BDRF_RESULT = 1

' Result file description types
'
Public Const BDRFD_FILETYPE   = 1
Public Const BDRFD_APP        = 2
Public Const BDRFD_APPVER     = 3
Public Const BDRFD_INSTRUMENT = 4
Public Const BDRFD_INSTRUMENTID = 5
Public Const BDRFD_IFC        = 6
Public Const BDRFD_TIMESTAMP  = 7
Public Const BDRFD_FILETAGS   = 8
Public Const BDRFD_ENVIRONMENT = 9
Public Const BDRFD_APPEXE     = 10

' Result file info types
'
Public Const BDRFI_CRVS      = 1
Public Const BDRFI_CYCLES    = 2
Public Const BDRFI_CRVKEY    = 3
Public Const BDRFI_CRVATTR   = 4
Public Const BDRFI_NOTEBOOK  = 5
Public Const BDRFI_METHOD    = 6
Public Const BDRFI_RUNS      = 7
Public Const BDRFI_RPOINTTABLE = 8
Public Const BDRFI_APPDATA   = 9
Public Const BDRFI_CHIPDATA  = 10


' Chip info data
'
Public Const   BDRFCD_CHIPNAME   = 1
Public Const   BDRFCD_CHIPDISPLAYNAME   = 2
Public Const   BDRFCD_CHIPID     = 3
Public Const   BDRFCD_CHIPLOTNO  = 4
Public Const   BDRFCD_FIRSTUSEDATE = 5
Public Const   BDRFCD_IFC        = 6
Public Const   BDRFCD_IFCDESC    = 7
Public Const   BDRFCD_NOFCS      = 8
Public Const   BDRFCD_NOSPOTS    = 9
Public Const   BDRFCD_LASTMODTIME = 10
Public Const   BDRFCD_LASTUSETIME = 11

' Chip spot data
'
Public Const   BDRFCSD_LIGAND    = 1
Public Const   BDRFCSD_LEVEL     = 2
Public Const   BDRFCSD_IMMOBDATE = 3
Public Const   BDRFCSD_COMMENT   = 4
Public Const   BDRFCSD_IMMOBFILE = 5

' PositionMap data
'
Public Const   BDRFPM_FROMCYCLE  = 1
Public Const   BDRFPM_POSMAP     = 2
Public Const   BDRFPM_RACK1ID    = 3
Public Const   BDRFPM_RACK1NAME  = 4
Public Const   BDRFPM_RACK2ID    = 5
Public Const   BDRFPM_RACK2NAME  = 6

' Curve info data
'
Public Const        BDS_BADXCOL = 2

' Boolean values (checks,validates...)
'
Public Const BDE_TRUE = 1
''' <summary>
''' VB's True converts to -1, not 1. Build integer flags for these calls from BDE_TRUE and BDE_FALSE
''' rather than from CInt(True).
''' </summary>
Public Const BDE_FALSE = 0

' Aparent DE error "codes"
'
Public Const BDE_DATAREDUCTION = 1     ' this is not really an error!

' Error codes    (must be changed also for bchart_callback error handling)
'
Public Const BDE_OK = 0
''' <summary>
''' Every failure code is negative and BDE_OK is zero. BDE_DATAREDUCTION above is +1, so the test
''' result &lt; BDE_OK treats it as success, while result &lt;&gt; BDE_OK treats it as a failure.
''' </summary>
Public Const BDE_PRM1 = -1
Public Const BDE_PRM2 = -2
Public Const BDE_PRM3 = -3
Public Const BDE_PRM4 = -4
Public Const BDE_PRM5 = -5
Public Const BDE_PRM6 = -6
Public Const BDE_PRM7 = -7
Public Const BDE_PRM8 = -8
Public Const BDE_PRM9 = -9
Public Const BDE_INTERNALPRM = -10
Public Const BDE_OOM = -11
Public Const BDE_OOLM = -12
Public Const BDE_LOCKFAIL = -13
Public Const BDE_CRV = -14
Public Const BDE_CRVFULL = -15
Public Const BDE_CORRUPTQ = -16
Public Const BDE_NOSAMPLEPRM = -17
Public Const BDE_SAMPON = -18
Public Const BDE_NOCRVSEG = -19
Public Const BDE_ACCESSCRVSEG = -20
Public Const BDE_NOPTS = -21
Public Const BDE_CORRUPTCRV = -22
Public Const BDE_PTINX = -23
Public Const BDE_MSNGQUALITY = -24
Public Const BDE_QUALITYRANGE = -25
Public Const BDE_NOQUALITY = -26
Public Const BDE_QUALITYINX = -27
Public Const BDE_FQOFL = -28
Public Const BDE_XYCRV = -29
Public Const BDE_FPE = -30
Public Const BDE_BADDATAPT = -31
Public Const BDE_MSNGSTREAM = -32
Public Const BDE_FVER = -33
Public Const BDE_FDATATYPE = -34
Public Const BDE_FFEATURE = -35
Public Const BDE_FPTSOFL = -36
Public Const BDE_OUTOFRANGE = -37
Public Const BDE_DIVZERO = -38
Public Const BDE_NOMINMAX = -39
Public Const BDE_FCORRUPT = -40
Public Const BDE_OORES = -41
Public Const BDE_NEXIST = -42
Public Const BDE_EXIST = -43
Public Const BDE_BIA1FMT = -44
Public Const BDE_BADBIAFMT = -45

''' <summary>
''' The numbering runs on from -45 without a gap, across all the blank lines in this block, down to
''' -90.
''' </summary>
Public Const BDE_BADFMT = -46
Public Const BDE_NOSPC = -47
Public Const BDE_NACCESS = -48
Public Const BDE_RDONLY = -49
Public Const BDE_IO = -50
Public Const BDE_INUSE = -51
Public Const BDE_PATH = -52
Public Const BDE_OVERFLOW = -53
Public Const BDE_EOPEN = -54
Public Const BDE_EREAD = -55
Public Const BDE_FSAVE = -56
Public Const BDE_FOPEN = -57
Public Const BDE_EPOS = -58
Public Const BDE_DSTABLE = -59
Public Const BDE_ECOL = -60
Public Const BDE_NOVAL = -61
Public Const BDE_EOF = -62
Public Const BDE_BUFSTM = -63
Public Const BDE_CREATELOCKBYTES = -64
Public Const BDE_LOCKBYTESGET = -65
Public Const BDE_INX = -66
Public Const BDE_KEY = -67
Public Const BDE_KEYVAL = -68
Public Const BDE_MSNGREC = -69
Public Const BDE_LOADCRV = -70
Public Const BDE_CRVINX = -71
Public Const BDE_KEYVER = -72
Public Const BDE_FILETYPE = -73
Public Const BDE_NA = -74
Public Const BDE_EWRITE = -75
Public Const BDE_ECLOSE = -76

Public Const BDE_EIMPL = -77
Public Const BDE_SHARE = -78
Public Const BDE_DRIVENOTREADY = -79
Public Const BDE_DISKFAILURE = -80
Public Const BDE_INVALIDSTG = -81
Public Const BDE_CPPTRAP = -82

Public Const BDE_SAXFILE = -83
Public Const BDE_BUFOFL = -84
Public Const BDE_AUDITTRAILVER = -85
Public Const BDE_AUDITTRAILBAD = -86

Public Const BDE_NOTIMECORRDATA = -87
Public Const BDE_BADTIMECORRARRAY = -88
' error loading time correcion stream
Public Const BDE_LOADTIMECORR = -89
Public Const BDE_TIMECORRVER = -90

''' <summary>
''' Equal to the lowest numbered code, BDE_TIMECORRVER (-90). A range check from BDE_LASTERR to -1
''' covers every code above. If a new code is added below -90, this constant has to move with it, or
''' the range check will miss the new code.
''' </summary>
Public Const BDE_LASTERR = -90
''' <summary>
''' Lies outside the range from BDE_LASTERR to -1, so a range check based on BDE_LASTERR does not
''' include it.
''' </summary>
Public Const BDE_DONTKNOW = -99

'    __declspec(dllexport) long __stdcall dGetVerStr( LPSTR lpszVerStr, UINT uiMaxLen);
Declare Function dGetVerStr Lib "BData2.DLL" Alias "dGetVerStr" (ByRef lpszVerStr As String, ByVal uiMaxLen As Integer) As Integer
'    __declspec(dllexport) void __stdcall dSetErrAlert( long bOn);
Declare Sub dSetErrAlert Lib "BData2.DLL" Alias "dSetErrAlert" (ByVal bOn As Integer)
'    __declspec(dllexport) void __stdcall dSetTrace( long bOn, UINT uiTraceItems);        // Not used in released software
Declare Sub dSetTrace Lib "BData2.DLL" Alias "dSetTrace" (ByVal bOn As Integer, ByVal uiTraceItems As Integer)
'    __declspec(dllexport) int __stdcall dGetLastErr();
Declare Function dGetLastErr Lib "BData2.DLL" Alias "dGetLastErr" () As Integer
'    __declspec(dllexport) long __stdcall dGetErrMsg( int nErrCode, void *lpBuffer,  int cbBuffer);
Declare Function dGetErrMsg Lib "BData2.DLL" Alias "dGetErrMsg" (ByVal nErrCode As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszBuffer As String, ByVal cbBuffer As Integer) As Integer

'__declspec(dllexport) int __stdcall dCrvGetType( int hCrv);
Declare Function dCrvGetType Lib "BData2.DLL" Alias "dCrvGetType" (ByVal hCrv As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvSCreate( long lBIAClass, UINT uiMaxQShifts);
Declare Function dCrvSCreate Lib "BData2.DLL" Alias "dCrvSCreate" (ByVal lBIAClass As Integer, ByVal uiMaxQShifts As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvXYCreate( long lBIAClass, UINT uiDataType, UINT uiStyle);
Declare Function dCrvXYCreate Lib "BData2.DLL" Alias "dCrvXYCreate" (ByVal lBIAClass As Integer, ByVal uiDataType As Integer, ByVal uiStyle As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvClear( int hCrv);
Declare Function dCrvClear Lib "BData2.DLL" Alias "dCrvClear" (ByVal hCrv As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvShrink( int hCrv);
Declare Function dCrvShrink Lib "BData2.DLL" Alias "dCrvShrink" (ByVal hCrv As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvClone( int hTmplCrv, UINT nDestCrvType, long lBIAClass, long bCloneData);
Declare Function dCrvClone Lib "BData2.DLL" Alias "dCrvClone" (ByVal hTmplCrv As Integer, ByVal nDestCrvType As Integer, ByVal lBIAClass As Integer, ByVal bCloneData As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvDelete( int hCrv);
Declare Function dCrvDelete Lib "BData2.DLL" Alias "dCrvDelete" (ByVal hCrv As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvSetName( int hCrv, LPSTR lpszName);
Declare Function dCrvSetName Lib "BData2.DLL" Alias "dCrvSetName" (ByVal hCrv As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszName As String) As Integer
'__declspec(dllexport) int __stdcall dCrvGetName( int hCrv, LPSTR lpszName, UINT uiMaxLen);
Declare Function dCrvGetName Lib "BData2.DLL" Alias "dCrvGetName" (ByVal hCrv As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszName As String, ByVal uiMaxLen As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvSetAxisLabel( int hCrv, UINT uiAxId, LPSTR lpszLabel);
Declare Function dCrvSetAxisLabel Lib "BData2.DLL" Alias "dCrvSetAxisLabel" (ByVal hCrv As Integer, ByVal uiAxId As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszLabel As String) As Integer
'__declspec(dllexport) int __stdcall dCrvGetAxisLabel( int hCrv, UINT uiAxId, LPSTR lpszLabel, UINT uiMaxLen);
Declare Function dCrvGetAxisLabel Lib "BData2.DLL" Alias "dCrvGetAxisLabel" (ByVal hCrv As Integer, ByVal uiAxId As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszLabel As String, ByVal uiMaxLen As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvSetAxisUnit( int hCrv, UINT uiAxId, LPSTR lpszUnit);
Declare Function dCrvSetAxisUnit Lib "BData2.DLL" Alias "dCrvSetAxisUnit" (ByVal hCrv As Integer, ByVal uiAxId As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszUnit As String) As Integer
'__declspec(dllexport) int __stdcall dCrvGetAxisUnit( int hCrv, UINT uiAxId, LPSTR lpszUnit, UINT uiMaxLen);
Declare Function dCrvGetAxisUnit Lib "BData2.DLL" Alias "dCrvGetAxisUnit" (ByVal hCrv As Integer, ByVal uiAxId As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszUnit As String, ByVal uiMaxLen As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvSSetDataSamp( int hCrv, double rXOfs, double rDX, UINT uiAvgCnt);
Declare Function dCrvSSetDataSamp Lib "BData2.DLL" Alias "dCrvSSetDataSamp" (ByVal hCrv As Integer, ByVal rXOfs As Double, ByVal rDX As Double, ByVal uiAvgCnt As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvSGetDataSamp( int hCrv, double * prXOfs, double * prDX, UINT * puiAvgCnt, 
'                                                      UINT * puiStoreOneOn);
Declare Function dCrvSGetDataSamp Lib "BData2.DLL" Alias "dCrvSGetDataSamp" (ByVal hCrv As Integer, ByRef prXOfs As Double, ByRef prDX As Double, ByRef puiAvgCnt As Integer, ByRef puiStoreOneOn As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvSCreateNewSeg( int hCrv, UINT uiMaxLen, UINT uiStoreOneOn);
Declare Function dCrvSCreateNewSeg Lib "BData2.DLL" Alias "dCrvSCreateNewSeg" (ByVal hCrv As Integer, ByVal uiMaxLen As Integer, ByVal uiStoreOneOn As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvSGetFreeSegSpace( int hCrv, long *plSamples);
Declare Function dCrvSGetFreeSegSpace Lib "BData2.DLL" Alias "dCrvSGetFreeSegSpace" (ByVal hCrv As Integer, ByRef plSamples As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvSAdd( int hCrv, UINT uiDataType, float *arY, UINT *auiQ, UINT uiCnt);
Declare Function dCrvSAdd Lib "BData2.DLL" Alias "dCrvSAdd" (ByVal hCrv As Integer, ByVal uiDataType As Integer, ByRef arY As Double, ByRef auiQ As Integer, ByVal uiCnt As Integer) As Integer
''' <summary>
''' Overload of the same export. Passing the first element of a Single array ByRef hands the native
''' side the address of that element. Single matches the 4-byte float in the C prototype.
''' </summary>
Declare Function dCrvSAdd Lib "BData2.DLL" Alias "dCrvSAdd" (ByVal hCrv As Integer, ByVal uiDataType As Integer, ByRef arY As Single, ByRef auiQ As Integer, ByVal uiCnt As Integer) As Integer
''' <summary>
''' The Alias, not the VB name, chooses the export, so dCrvSAddFlt and dCrvSAdd call the same native
''' function. Size arY and auiQ to at least uiCnt elements, since that is the count the C prototype
''' pairs with both pointers.
''' </summary>
Declare Function dCrvSAddFlt Lib "BData2.DLL" Alias "dCrvSAdd" (ByVal hCrv As Integer, ByVal uiDataType As Integer, ByVal arY() As Single, ByVal auiQ() As Integer, ByVal uiCnt As Integer) As Integer
''' <summary>
''' Another VB name bound to the dCrvSAdd export through its Alias.
''' </summary>
Declare Function dCrvSAddDbl Lib "BData2.DLL" Alias "dCrvSAdd" (ByVal hCrv As Integer, ByVal uiDataType As Integer, ByVal arY() As Double, ByVal auiQ() As Integer, ByVal uiCnt As Integer) As Integer

'__declspec(dllexport) int __stdcall dCrvParse( int hCrv, LPSTR lpszBuf, LPSTR lpszDlm);
Declare Function dCrvParse Lib "BData2.DLL" Alias "dCrvParse" (ByVal hCrv As Integer, ByRef lpszBuf As String, ByRef lpszDlm As String) As Integer
'__declspec(dllexport) int __stdcall dCrvXYSetArrays( int hCrv, UINT uiDataType, UINT uiPts, int hX, int hY);
Declare Function dCrvXYSetArrays Lib "BData2.DLL" Alias "dCrvXYSetArrays" (ByVal hCrv As Integer, ByVal uiDataType As Integer, ByVal uiPts As Integer, ByVal hX As Integer, ByVal hY As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvGetArrays( int hCrv, UINT uiDataType, int bRemoveBadData,
'                                                   double rFromX, double rToX, int *phX, int *phY, UINT *puiPts);
Declare Function dCrvGetArrays Lib "BData2.DLL" Alias "dCrvGetArrays" (ByVal hCrv As Integer, ByVal uiDataType As Integer, ByVal bRemoveBadData As Integer, ByVal rFromX As Double, ByVal rToX As Double, ByRef phX As Integer, ByRef phY As Integer, ByRef puiPts As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvXYAdd( int hCrv, double rX, double rY);
Declare Function dCrvXYAdd Lib "BData2.DLL" Alias "dCrvXYAdd" (ByVal hCrv As Integer, ByVal rX As Double, ByVal rY As Double) As Integer
'__declspec(dllexport) int __stdcall dCrvGetPt( int hCrv, long lPtInx, double *prX, double *prY);
Declare Function dCrvGetPt Lib "BData2.DLL" Alias "dCrvGetPt" (ByVal hCrv As Integer, ByVal lPtInx As Integer, ByRef prX As Double, ByRef prY As Double) As Integer
'__declspec(dllexport) int __stdcall dCrvGetNoPts( int hCrv);
Declare Function dCrvGetNoPts Lib "BData2.DLL" Alias "dCrvGetNoPts" (ByVal hCrv As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvGetPtFromX(int hCrv,double rX,long *plPtInx,double *prX,double *prY);
Declare Function dCrvGetPtFromX Lib "BData2.DLL" Alias "dCrvGetPtFromX" (ByVal hCrv As Integer, ByVal rX As Double, ByRef plPtInx As Integer, ByRef prX As Double, ByRef prY As Double) As Integer
'__declspec(dllexport) int __stdcall dCrvInterpolateY(int hCrv,double rX,double *prY);
Declare Function dCrvInterpolateY Lib "BData2.DLL" Alias "dCrvInterpolateY" (ByVal hCrv As Integer, ByVal rX As Double, ByRef prY As Double) As Integer
'__declspec(dllexport) int __stdcall dCrvInterpolateYArray(int hCrv, UINT uiDataType, UINT uiPts, int hX, int *phY);
Declare Function dCrvInterpolateYArray Lib "BData2.DLL" Alias "dCrvInterpolateYArray" (ByVal hCrv As Integer, ByVal uiDataType As Integer, ByVal uiPts As Integer, ByVal hX As Integer, ByRef phY As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvSGetLastPt( int hCrv, UINT *puiSampleInx, double *prX, double *prY);
Declare Function dCrvSGetLastPt Lib "BData2.DLL" Alias "dCrvSGetLastPt" (ByVal hCrv As Integer, ByRef puiSampleInx As Integer, ByRef prX As Double, ByRef prY As Double) As Integer
'__declspec(dllexport) int __stdcall dIsBadDbl( double rVal);
Declare Function dIsBadDbl Lib "BData2.DLL" Alias "dIsBadDbl" (ByVal rVal As Double) As Integer
'__declspec(dllexport) int __stdcall dCrvSGetQualityMarker( int hCrv, UINT uiInx, double *prX, UINT *puiQ);
Declare Function dCrvSGetQualityMarker Lib "BData2.DLL" Alias "dCrvSGetQualityMarker" (ByVal hCrv As Integer, ByVal uiInx As Integer, ByRef prX As Double, ByRef puiQ As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvGetMinMax( int hCrv, double *prMinX, double *prMaxX, double *prMinY, double *prMaxY);
Declare Function dCrvGetMinMax Lib "BData2.DLL" Alias "dCrvGetMinMax" (ByVal hCrv As Integer, ByRef prMinX As Double, ByRef prMaxX As Double, ByRef prMinY As Double, ByRef prMaxY As Double) As Integer
'__declspec(dllexport) int __stdcall dCrvGetMinMaxEx( int hCrv, double *prMinX, double *prMaxX, double *prMinY, double *prMaxY, UINT uiFlags);    // Not used
Declare Function dCrvGetMinMaxEx Lib "BData2.DLL" Alias "dCrvGetMinMaxEx" (ByVal hCrv As Integer, ByRef prMinX As Double, ByRef prMaxX As Double, ByRef prMinY As Double, ByRef prMaxY As Double, ByVal uiFlags As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvGetLocalMinMax(int hCrv,int bPositive, double rFromX,double rToX, double *prMinX, double *prMaxX, double *prMinY, double *prMaxY);
Declare Function dCrvGetLocalMinMax Lib "BData2.DLL" Alias "dCrvGetLocalMinMax" (ByVal hCrv As Integer, ByVal bPositive As Integer, ByVal rFromX As Double, ByVal rToX As Double, ByRef prMinX As Double, ByRef prMaxX As Double, ByRef prMinY As Double, ByRef prMaxY As Double) As Integer
'__declspec(dllexport) int __stdcall dCrvSetOfs(int hCrv, double rXOfs, double rYOfs);
Declare Function dCrvSetOfs Lib "BData2.DLL" Alias "dCrvSetOfs" (ByVal hCrv As Integer, ByVal rXOfs As Double, ByVal rYOfs As Double) As Integer
'__declspec(dllexport) int __stdcall dCrvSetSF(int hCrv, double rXSF, double rYSF);
Declare Function dCrvSetSF Lib "BData2.DLL" Alias "dCrvSetSF" (ByVal hCrv As Integer, ByVal rXSF As Double, ByVal rYSF As Double) As Integer
'__declspec(dllexport) int __stdcall dCrvTimeCorrAdd(int hCrv,double rFromTime,double rDeltaTime);
Declare Function dCrvTimeCorrAdd Lib "BData2.DLL" Alias "dCrvTimeCorrAdd" (ByVal hCrv As Integer, ByVal rFromTime As Double, ByVal rDeltaTime As Double) As Integer
'__declspec(dllexport) int __stdcall dCrvTimeCorrGetFromTime(int hCrv,double rFromTime,double *prDeltaTime);
Declare Function dCrvTimeCorrGetFromTime Lib "BData2.DLL" Alias "dCrvTimeCorrGetFromTime" (ByVal hCrv As Integer, ByVal rFromTime As Double, ByRef prDeltaTime As Double) As Integer
'__declspec(dllexport) int __stdcall dCrvTimeCorrGetCount(int hCrv);
Declare Function dCrvTimeCorrGetCount Lib "BData2.DLL" Alias "dCrvTimeCorrGetCount" (ByVal hCrv As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvTimeCorrGetFromIndex(int hCrv,int uiIndex,double *prFromTime,double *prDeltaTime);
Declare Function dCrvTimeCorrGetFromIndex Lib "BData2.DLL" Alias "dCrvTimeCorrGetFromIndex" (ByVal hCrv As Integer, ByVal uiIndex As Integer, ByRef prFromTime As Double, ByRef prDeltaTime As Double) As Integer
'__declspec(dllexport) int __stdcall dCrvTimeCorrGetArray(int hCrv, UINT* puiCnt, double **ppArrayReference);
Declare Function dCrvTimeCorrGetArray Lib "BData2.DLL" Alias "dCrvTimeCorrGetArray" (ByVal hCrv As Integer, ByRef puiCnt As Integer, ByRef ppArrayReference As IntPtr) As Integer
'__declspec(dllexport) int __stdcall dCrvTimeCorrSetArray(int hCrv, UINT uiCnt, double *pArrayToCopy);
Declare Function dCrvTimeCorrSetArray Lib "BData2.DLL" Alias "dCrvTimeCorrSetArray" (ByVal hCrv As Integer, ByVal uiCnt As Integer, ByVal pArrayToCopy As IntPtr) As Integer
'__declspec(dllexport) int __stdcall dCrvGetSrvInst( int nObjType);
Declare Function dCrvGetSrvInst Lib "BData2.DLL" Alias "dCrvGetSrvInst" (ByVal nObjType As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvSave(int hStg, int hCrv);
Declare Function dCrvSave Lib "BData2.DLL" Alias "dCrvSave" (ByVal hStg As Integer, ByVal hCrv As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvLoad(int hStg);
Declare Function dCrvLoad Lib "BData2.DLL" Alias "dCrvLoad" (ByVal hStg As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvGetInfo( int hCrv, long *plBIAClass, long *pdwTime);
Declare Function dCrvGetInfo Lib "BData2.DLL" Alias "dCrvGetInfo" (ByVal hCrv As Integer, ByRef plBIAClass As Integer, ByRef pdwTime As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvGetLinkDependency(int hCrv);
Declare Function dCrvGetLinkDependency Lib "BData2.DLL" Alias "dCrvGetLinkDependency" (ByVal hCrv As Integer) As Integer
'__declspec(dllexport) int __stdcall dCrvSetLinkDependency(int hCrv, BOOL bLinkDependent);     // Do not call this
Declare Function dCrvSetLinkDependency Lib "BData2.DLL" Alias "dCrvSetLinkDependency" (ByVal hCrv As Integer, ByVal bLinkDependent As Integer) As Integer
'__declspec(dllexport) int __stdcall dStgFileCreate(LPSTR lpszFName,int bBIAFile);
Declare Function dStgFileCreate Lib "BData2.DLL" Alias "dStgFileCreate" (<MarshalAs(UnmanagedType.LPStr)> ByRef lpszFName As String, ByVal bBIAFile As Integer) As Integer
'__declspec(dllexport) int __stdcall dStgFileOpen(LPSTR lpszFName,int bBIAFile,int uiMode);
Declare Function dStgFileOpen Lib "BData2.DLL" Alias "dStgFileOpen" (<MarshalAs(UnmanagedType.LPStr)> ByRef lpszFName As String, ByVal bBIAFile As Integer, ByVal uiMode As Integer) As Integer
'__declspec(dllexport) int __stdcall dStgFileSave( int hStg, int bSaveAs, LPSTR lpszSaveAsFName);
Declare Function dStgFileSave Lib "BData2.DLL" Alias "dStgFileSave" (ByVal hStg As Integer, ByVal bSaveAs As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszSaveAsFName As String) As Integer
'__declspec(dllexport) int __stdcall dStgFileClose( int hStg);
Declare Function dStgFileClose Lib "BData2.DLL" Alias "dStgFileClose" (ByVal hStg As Integer) As Integer

'__declspec(dllexport) int __stdcall dStgMemCreate( UINT uiFlags, int bBIAFile, int *phRootStg);
Declare Function dStgMemCreate Lib "BData2.DLL" Alias "dStgMemCreate" (ByVal uiFlags As Integer, ByVal bBIAFile As Integer, ByRef phRootStg As Integer) As Integer
'__declspec(dllexport) int __stdcall dStgMemOpen( int hGlb, int bBIAFile, UINT uiMode, UINT uiFlags, int *phRootStg);
Declare Function dStgMemOpen Lib "BData2.DLL" Alias "dStgMemOpen" (ByVal hGlb As Integer, ByVal bBIAFile As Integer, ByVal uiMode As Integer, ByVal uiFlags As Integer, ByRef phRootStg As Integer) As Integer
'__declspec(dllexport) int __stdcall dStgMemClose( int hMemFile, int bFree);
Declare Function dStgMemClose Lib "BData2.DLL" Alias "dStgMemClose" (ByVal hMemFile As Integer, ByVal bFree As Integer) As Integer

'__declspec(dllexport) int __stdcall dMemBlkSave(LPSTR lpszFName,int hMem);
Declare Function dMemBlkSave Lib "BData2.DLL" Alias "dMemBlkSave" (ByRef lpszFName As String, ByVal hMem As Integer) As Integer
'__declspec(dllexport) int __stdcall dMemBlkLoad(LPSTR lpszFName);
Declare Function dMemBlkLoad Lib "BData2.DLL" Alias "dMemBlkLoad" (ByRef lpszFName As String) As Integer

'__declspec(dllexport) int __stdcall dStgFileSetAppInfo( int hStg, LPSTR lpszApp, UINT uiAppVer);
Declare Function dStgFileSetAppInfo Lib "BData2.DLL" Alias "dStgFileSetAppInfo" (ByVal hStg As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszApp As String, ByVal uiAppVer As Integer) As Integer
'__declspec(dllexport) int __stdcall dStgFileGetAppInfo( int hStg, LPSTR lpszApp, UINT uiMaxLen, ULONG *puiAppVer);
Declare Function dStgFileGetAppInfo Lib "BData2.DLL" Alias "dStgFileGetAppInfo" (ByVal hStg As Integer, ByRef lpszApp As String, ByVal uiMaxLen As Integer, ByRef puiAppVer As Integer) As Integer

'__declspec(dllexport) int __stdcall dStgFileSetCompability(int hStg,LPSTR lpszType,UINT uiVer);
Declare Function dStgFileSetCompability Lib "BData2.DLL" Alias "dStgFileSetCompability" (ByVal hStg As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszType As String, ByVal uiVer As Integer) As Integer
'__declspec(dllexport) int __stdcall dStgFileGetCompability(int hStg,LPSTR lpszType, UINT uiMaxLen, UINT *puiVer);
Declare Function dStgFileGetCompability Lib "BData2.DLL" Alias "dStgFileGetCompability" (ByVal hStg As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszType As String, ByVal uiMaxLen As Integer, ByRef puiVer As Integer) As Integer

'__declspec(dllexport) int __stdcall dStgOpen(int hStg, LPSTR lpszName, UINT uiMode);
Declare Function dStgOpen Lib "BData2.DLL" Alias "dStgOpen" (ByVal hStg As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszName As String, ByVal uiMode As Integer) As Integer
'__declspec(dllexport) int __stdcall dStgClose( int hStg);
Declare Function dStgClose Lib "BData2.DLL" Alias "dStgClose" (ByVal hStg As Integer) As Integer
'__declspec(dllexport) int __stdcall dStgCopy( int hStgDest, int hStgSrc);
Declare Function dStgCopy Lib "BData2.DLL" Alias "dStgCopy" (ByVal hStgDest As Integer, ByVal hStgSrc As Integer) As Integer
'__declspec(dllexport) int __stdcall dStgDelete(int hStg,LPSTR lpszName);
Declare Function dStgDelete Lib "BData2.DLL" Alias "dStgDelete" (ByVal hStg As Integer, ByRef lpszName As String) As Integer
'__declspec(dllexport) int __stdcall dStgRename( int hStg, char *pszOldName, char *pszNewName);
Declare Function dStgRename Lib "BData2.DLL" Alias "dStgRename" (ByVal hStg As Integer, ByRef pszOldName As String, ByRef pszNewName As String) As Integer
'__declspec(dllexport) int __stdcall dStmSave(int hStg, LPSTR lpszName, char *pv, int cbWrite);
Declare Function dStmSave Lib "BData2.DLL" Alias "dStmSave" (ByVal hStg As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef pv As String, ByVal cbWrite As Integer) As Integer
'__declspec(dllexport) int __stdcall dStmLoad(int hStg, LPSTR lpszName, char *pv, int cbMaxRead, int *pcbRead);
Declare Function dStmLoad Lib "BData2.DLL" Alias "dStmLoad" (ByVal hStg As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef pv As String, ByVal cbMaxRead As Integer, ByRef pcbRead As Integer) As Integer
'__declspec(dllexport) int __stdcall dStmCopyStream2File( int hStg, char *pszStreamName, char *pszFileName, int bTxtFile);
Declare Function dStmCopyStream2File Lib "BData2.DLL" Alias "dStmCopyStream2File" (ByVal hStg As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef pszStreamName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef pszFileName As String, ByVal bTxtFile As Integer) As Integer
'__declspec(dllexport) int __stdcall dStmCopyFile2Stream( int hStg, char *pszFileName, char *pszStreamName, int bTxtFile);
Declare Function dStmCopyFile2Stream Lib "BData2.DLL" Alias "dStmCopyFile2Stream" (ByVal hStg As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef pszFileName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef pszStreamName As String, ByVal bTxtFile As Integer) As Integer
'__declspec(dllexport) int __stdcall dStmGetSize(int hStg, LPSTR lpszName, int *pdwSize);
Declare Function dStmGetSize Lib "BData2.DLL" Alias "dStmGetSize" (ByVal hStg As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszName As String, ByRef pdwSize As Integer) As Integer
'__declspec(dllexport) int __stdcall dStmOpen( int hStg, LPSTR lpszName, UINT uiMode);
Declare Function dStmOpen Lib "BData2.DLL" Alias "dStmOpen" (ByVal hStg As Integer, ByRef lpszName As String, ByVal uiMode As Integer) As Integer
'__declspec(dllexport) int __stdcall dStmClose( int hStm);
Declare Function dStmClose Lib "BData2.DLL" Alias "dStmClose" (ByVal hStm As Integer) As Integer
'__declspec(dllexport) int __stdcall dStmSeek( int hStm, int lMove, int dwOrigin, int *pdwNewPos);
Declare Function dStmSeek Lib "BData2.DLL" Alias "dStmSeek" (ByVal hStm As Integer, ByVal lMove As Integer, ByVal dwOrigin As Integer, ByRef pdwNewPos As Integer) As Integer
'__declspec(dllexport) int __stdcall dStmWrite( int hStm, char *pv, int cbWrite);
Declare Function dStmWrite Lib "BData2.DLL" Alias "dStmWrite" (ByVal hStm As Integer, ByRef pv As String, ByVal cbWrite As Integer) As Integer
'__declspec(dllexport) int __stdcall dStmRead( int hStm, char *pv, int cbRead, int *pcbRead);
Declare Function dStmRead Lib "BData2.DLL" Alias "dStmRead" (ByVal hStm As Integer, ByRef pv As String, ByVal cbRead As Integer, ByRef pcbRead As Integer) As Integer
'__declspec(dllexport) int __stdcall dStmReadLn( int hStm, char *pv, int cbRead, int *pcbRead, BOOL bChopToLF);
Declare Function dStmReadLn Lib "BData2.DLL" Alias "dStmReadLn" (ByVal hStm As Integer, ByRef pv As String, ByVal cbRead As Integer, ByRef pcbRead As Integer, ByVal bChopToLF As Integer) As Integer

'__declspec(dllexport) int __stdcall dStmBufOpen(int hStg, LPSTR lpszName, UINT uiMode);
Declare Function dStmBufOpen Lib "BData2.DLL" Alias "dStmBufOpen" (ByVal hStg As Integer, ByRef lpszName As String, ByVal uiMode As Integer) As Integer
'__declspec(dllexport) int __stdcall dStmBufClose( int hBStm);
Declare Function dStmBufClose Lib "BData2.DLL" Alias "dStmBufClose" (ByVal hBStm As Integer) As Integer
'__declspec(dllexport) int __stdcall dStmBufRead( int hBStm, char *lpsz, UINT uiToRead, UINT *puiRead);
Declare Function dStmBufRead Lib "BData2.DLL" Alias "dStmBufRead" (ByVal hBStm As Integer, ByRef lpsz As String, ByVal uiToRead As Integer, ByRef puiRead As Integer) As Integer
'__declspec(dllexport) int __stdcall dStmBufReadItem( int hBStm, char *lpsz, UINT uiMaxLen, UINT *puiRead, LPSTR lpszDlmList);
Declare Function dStmBufReadItem Lib "BData2.DLL" Alias "dStmBufReadItem" (ByVal hBStm As Integer, ByRef lpsz As String, ByVal uiMaxLen As Integer, ByRef puiRead As Integer, ByRef lpszDlmList As String) As Integer

''' <summary>
''' The return value is the hEnum that dStgEnumNext and dStgEnumDelete take.
''' </summary>
Declare Function dStgEnumCreate Lib "BData2.DLL" Alias "dStgEnumCreate" (ByVal hStg As Integer) As Integer
''' <summary>
''' The size of each entry comes back in pdwSize and its type in pdwType. cbMaxLen limits the name
''' written to lpszName.
''' </summary>
Declare Function dStgEnumNext Lib "BData2.DLL" Alias "dStgEnumNext" (ByVal hEnum As Integer, ByRef pdwType As Integer, ByRef pdwSize As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszName As String, ByVal cbMaxLen As Integer) As Integer
''' <summary>
''' Pair each dStgEnumCreate with one call here. The handle is a plain Integer, so nothing else
''' releases it.
''' </summary>
Declare Function dStgEnumDelete Lib "BData2.DLL" Alias "dStgEnumDelete" (ByVal hEnum As Integer) As Integer

''' <summary>
''' This is a Sub with no return value. The converted time comes back only through prVBTime.
''' </summary>
Declare Sub dTimeDOStoVB Lib "BData2.DLL" Alias "dTimeDOStoVB" (ByVal dwTime As Integer, ByRef prVBTime As Double)
''' <summary>
''' The reverse of dTimeDOStoVB. Here the converted value is the return value, not an output
''' argument.
''' </summary>
Declare Function dTimeVBtoDOS Lib "BData2.DLL" Alias "dTimeVBtoDOS" (ByVal rVBTime As Double) As Integer

' Import table functions
'
Declare Function dDSTableOpenTextFile Lib "BData2.DLL" Alias "dDSTableOpenTextFile" (ByRef lpszName As String) As Integer
''' <summary>
''' hTable is the value returned by dDSTableOpenTextFile. Pair each open with one delete.
''' </summary>
Declare Function dDSTableDelete Lib "BData2.DLL" Alias "dDSTableDelete" (ByVal hTable As Integer) As Integer
''' <summary>
''' The four flags come back through the ByRef arguments, and the status is the return value.
''' </summary>
Declare Function dDSTableGetErrFlags Lib "BData2.DLL" Alias "dDSTableGetErrFlags" (ByVal hTable As Integer, ByRef pbZappedCols As Integer, ByRef pbEmptyCells As Integer, ByRef pbTextCells As Integer, ByRef pbTextAtEnd As Integer) As Integer
Declare Function dDSTableGetNoCols Lib "BData2.DLL" Alias "dDSTableGetNoCols" (ByVal hTable As Integer) As Integer
''' <summary>
''' uiCol is a column of the table, bounded by the count from dDSTableGetNoCols.
''' </summary>
Declare Function dDSTableGetColName Lib "BData2.DLL" Alias "dDSTableGetColName" (ByVal hTable As Integer, ByVal uiCol As Integer, ByRef lpszName As String, ByVal uiMaxLen As Integer) As Integer
''' <summary>
''' phX, phY and puiCnt receive outputs that line up with hX, hY and uiPts of dCrvXYSetArrays. Note
''' the order differs: here the count follows the two handles, while dCrvXYSetArrays takes uiPts
''' before hX and hY.
''' </summary>
Declare Function dDSTableCreateXYArraysFromXYCol Lib "BData2.DLL" Alias "dDSTableCreateXYArraysFromXYCol" (ByVal hTable As Integer, ByRef phX As Integer, ByRef phY As Integer, ByRef puiCnt As Integer, ByVal uiXCol As Integer, ByVal uiYCol As Integer) As Integer
''' <summary>
''' Only a Y column is read. The X values depend on the rXOfs and rDX arguments instead of a second
''' column.
''' </summary>
Declare Function dDSTableCreateXYArraysFromYCol Lib "BData2.DLL" Alias "dDSTableCreateXYArraysFromYCol" (ByVal hTable As Integer, ByRef phX As Integer, ByRef phY As Integer, ByRef puiCnt As Integer, ByVal rXOfs As Double, ByVal rDX As Double, ByVal uiYCol As Integer) As Integer

' Result file read access functions
'
Declare Function dRFOpen Lib "BData2.DLL" Alias "dRFOpen" (ByRef phRBlk As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszFile As String, ByVal uiFlags As Integer) As Integer
''' <summary>
''' hRBlk is the value that dRFOpen wrote to phRBlk, not dRFOpen's return value.
''' </summary>
Declare Function dRFClose Lib "BData2.DLL" Alias "dRFClose" (ByVal hRBlk As Integer) As Integer
Declare Function dRFUnlock Lib "BData2.DLL" Alias "dRFUnlock" (ByVal hRBlk As Integer) As Integer

''' <summary>
''' The export really is spelled "Compability", as in the dllexport prototypes of
''' dStgFileSetCompability above. Correcting the spelling in the Alias would fail to bind, with an
''' EntryPointNotFoundException on the first call.
''' </summary>
Declare Function dRFFileGetCompability Lib "BData2.DLL" Alias "dRFFileGetCompability" (ByVal hRBlk As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszType As String, ByVal uiMaxLen As Integer, ByRef puiVer As Integer) As Integer
''' <summary>
''' uiDescType takes a BDRFD_ value from 1 to 10. Zero is not among them.
''' </summary>
Declare Function dRFGetDesc Lib "BData2.DLL" Alias "dRFGetDesc" (ByVal hRBlk As Integer, ByVal uiDescType As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszDesc As String, ByVal uiMaxLen As Integer) As Integer
''' <summary>
''' uiInfoType takes a BDRFI_ value from 1 to 10. The requested number comes back in pdwInfo.
''' </summary>
Declare Function dRFGetInfo Lib "BData2.DLL" Alias "dRFGetInfo" (ByVal hRBlk As Integer, ByVal uiInfoType As Integer, ByRef pdwInfo As Integer) As Integer
''' <summary>
''' The cycle of the curve comes back in puiCycle alongside its name.
''' </summary>
Declare Function dRFGetCrvName Lib "BData2.DLL" Alias "dRFGetCrvName" (ByVal hRBlk As Integer, ByVal uiCrvInx As Integer, ByRef puiCycle As Integer, ByRef lpszName As String, ByVal uiMaxLen As Integer) As Integer

Declare Function dRFKeyGetKey Lib "BData2.DLL" Alias "dRFKeyGetKey" (ByVal hRBlk As Integer, ByVal nInx As Integer, ByRef lpsz As String, ByVal uiMaxLen As Integer) As Integer
Declare Function dRFKeyGetVal Lib "BData2.DLL" Alias "dRFKeyGetVal" (ByVal hRBlk As Integer, ByRef lpszKey As String, ByVal nInx As Integer, ByRef lpsz As String, ByVal uiMaxLen As Integer) As Integer
''' <summary>
''' The curve index comes back through puiCrvInx, separately from the status return.
''' </summary>
Declare Function dRFKeyGetCrvInx Lib "BData2.DLL" Alias "dRFKeyGetCrvInx" (ByVal hRBlk As Integer, ByRef lpszKey As String, ByRef lpszVal As String, ByVal nInx As Integer, ByRef puiCrvInx As Integer) As Integer

''' <summary>
''' pbSystem comes back with the keyword.
''' </summary>
Declare Function dRFGetCycleKey Lib "BData2.DLL" Alias "dRFGetCycleKey" (ByVal hRBlk As Integer, ByVal uiCycle As Integer, ByVal uiInx As Integer, ByRef pbSystem As Integer, ByRef lpszKeyword As String, ByVal uiMaxLen As Integer) As Integer

''' <summary>
''' The curve handle comes back through phCrv, not as the return value. It is the same kind of hCrv
''' that the dCrv functions take.
''' </summary>
Declare Function dRFLoadCrv Lib "BData2.DLL" Alias "dRFLoadCrv" (ByVal hRBlk As Integer, ByVal uiCrvInx As Integer, ByRef phCrv As Integer) As Integer
Declare Function dRFLoadAttr Lib "BData2.DLL" Alias "dRFLoadAttr" (ByVal hRBlk As Integer, ByVal uiCrvInx As Integer, ByRef pdwColor As Integer, ByRef pdwBackColor As Integer, ByRef pnLineStyle As Integer, ByRef pnLineSize As Integer, ByRef pnMarkerStyle As Integer, ByRef pnMarkerSize As Integer, ByRef pbOverlay As Integer) As Integer
Declare Function dRFLoadKeyword Lib "BData2.DLL" Alias "dRFLoadKeyword" (ByVal hRBlk As Integer, ByVal uiCrvInx As Integer, ByVal uiInx As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszKey As String, ByVal uiMaxKey As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszVal As String, ByVal uiMaxVal As Integer) As Integer
Declare Function dRFLoadRPoint Lib "BData2.DLL" Alias "dRFLoadRPoint" (ByVal hRBlk As Integer, ByVal uiCrvInx As Integer, ByVal uiInx As Integer, ByRef prX As Double, ByRef prWnd As Double, ByRef pbBaseline As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszId As String, ByVal uiMaxLen As Integer) As Integer
Declare Function dRFLoadAPoint Lib "BData2.DLL" Alias "dRFLoadAPoint" (ByVal hRBlk As Integer, ByVal uiCrvInx As Integer, ByVal uiInx As Integer, ByRef prFromX As Double, ByRef prToX As Double, ByRef prIcptWnd As Double, ByRef prOffset As Double, ByRef lpszId As String, ByVal uiMaxLen As Integer) As Integer
Declare Function dRFLoadEvent Lib "BData2.DLL" Alias "dRFLoadEvent" (ByVal hRBlk As Integer, ByVal uiCycle As Integer, ByVal uiInx As Integer, ByRef plTime As Integer, ByRef pnEvClass As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszPrm As String, ByVal uiMaxLen As Integer) As Integer

Declare Function dRFGetRun Lib "BData2.DLL" Alias "dRFGetRun" (ByVal hRBlk As Integer, ByVal uiRunInx As Integer, ByRef puiCycle As Integer, ByRef puiWndId As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszTitle As String, ByVal uiMaxTitle As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszChartTitle As String, ByVal uiMaxChartTitle As Integer) As Integer
Declare Function dRFGetRunCrv Lib "BData2.DLL" Alias "dRFGetRunCrv" (ByVal hRBlk As Integer, ByVal uiRunInx As Integer, ByVal uiInx As Integer, ByRef puiCrvInx As Integer) As Integer
Declare Function dRFGetRunAxis Lib "BData2.DLL" Alias "dRFGetRunAxis" (ByVal hRBlk As Integer, ByVal uiRunInx As Integer, ByVal uiAxisId As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszLbl As String, ByVal uiMaxLbl As Integer, ByRef prMin As Double, ByRef prMax As Double, ByRef prTick As Double) As Integer
Declare Function dRFLoadMeth Lib "BData2.DLL" Alias "dRFLoadMeth" (ByVal hRBlk As Integer, ByRef lpszTitle As String, ByVal uiMaxTitle As Integer, ByVal lOfs As Integer, ByRef lpszMeth As String, ByVal lMaxMeth As Integer) As Integer
Declare Function dRFLoadNotebook Lib "BData2.DLL" Alias "dRFLoadNotebook" (ByVal hRBlk As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszNotes As String, ByVal uiMaxLen As Integer) As Integer
Declare Function dRFLoadRPointTable Lib "BData2.DLL" Alias "dRFLoadRPointTable" (ByVal hRBlk As Integer, ByRef pszTable As String, ByVal uiMaxLen As Integer) As Integer
Declare Function dRFLoadAppData Lib "BData2.DLL" Alias "dRFLoadAppData" (ByVal hRBlk As Integer, ByVal uiInx As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef pszName As String, ByVal uiMaxName As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef pszAppData As String, ByVal dwMaxAppData As Integer) As Integer
Declare Function dRFCopyAppData2File Lib "BData2.DLL" Alias "dRFCopyAppData2File" (ByVal hRBlk As Integer, ByVal uiInx As Integer, ByRef pszName As String, ByVal uiMaxName As Integer, ByRef pszFileName As String, ByRef pbTxtFile As Integer) As Integer

''' <summary>
''' uiDataId takes a BDRFCD_ value from 1 to 11.
''' </summary>
Declare Function dRFGetChipData Lib "BData2.DLL" Alias "dRFGetChipData" (ByVal hRBlk As Integer, ByVal uiChipInx As Integer, ByVal uiDataId As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef pszData As String, ByVal uiMaxLen As Integer) As Integer
''' <summary>
''' uiDataId takes a BDRFCSD_ value from 1 to 5. The flow cell and spot are chosen by uiFc and
''' uiSpot.
''' </summary>
Declare Function dRFGetChipSpotData Lib "BData2.DLL" Alias "dRFGetChipSpotData" (ByVal hRBlk As Integer, ByVal uiChipInx As Integer, ByVal uiFc As Integer, ByVal uiSpot As Integer, ByVal uiDataId As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef pszData As String, ByVal uiMaxLen As Integer) As Integer
''' <summary>
''' uiDataId takes a BDRFPM_ value from 1 to 6. cbMax limits what is written to pszRet.
''' </summary>
Declare Function dRFGetRackPosMapData Lib "BData2.DLL" Alias "dRFGetRackPosMapData" (ByVal hRBlk As Integer, ByVal uiInx As Integer, ByVal uiDataId As Integer, ByRef pszRet As String, ByVal cbMax As Integer) As Integer

' Calculate CRC
'
Declare Function dCalcFileCRC Lib "BData2.DLL" Alias "dCalcFileCRC" (ByRef lpszFile As String, ByRef plCRC As Integer) As Integer

' Sax (Save as xml) load functions
'
Declare Function dSAXOpen Lib "BData2.DLL" Alias "dSAXOpen" (ByRef pszFile As String) As Integer
''' <summary>
''' hSAXFile is the value returned by dSAXOpen. Unlike dRFOpen, dSAXOpen returns the handle
''' directly.
''' </summary>
Declare Function dSAXClose Lib "BData2.DLL" Alias "dSAXClose" (ByVal hSAXFile As Integer) As Integer
Declare Function dSAXGetNoCycles Lib "BData2.DLL" Alias "dSAXGetNoCycles" (ByVal hSAXFile As Integer) As Integer
Declare Function dSAXGetEnv Lib "BData2.DLL" Alias "dSAXGetEnv" (ByVal hSAXFile As Integer, ByRef pszKey As String, ByRef pszVal As String, ByVal cbMaxValLen As Integer) As Integer
Declare Function dSAXGetNoRows Lib "BData2.DLL" Alias "dSAXGetNoRows" (ByVal hSAXFile As Integer) As Integer
Declare Function dSAXGetNoCols Lib "BData2.DLL" Alias "dSAXGetNoCols" (ByVal hSAXFile As Integer) As Integer
''' <summary>
''' The row and column counts come from dSAXGetNoRows and dSAXGetNoCols. cbMaxCellLen limits what is
''' written to pszCell.
''' </summary>
Declare Function dSAXGetCell Lib "BData2.DLL" Alias "dSAXGetCell" (ByVal hSAXFile As Integer, ByVal nRow As Integer, ByVal nCol As Integer, ByRef pszCell As String, ByVal cbMaxCellLen As Integer) As Integer
''' <summary>
''' The conditions are passed as three pairs: pszWhenCol1 with pszIs1, pszWhenCol2 with pszIs2, and
''' pszWhenCol3 with pszIs3.
''' </summary>
Declare Function dSAXLookup Lib "BData2.DLL" Alias "dSAXLookup" (ByVal hSAXFile As Integer, ByRef pszReadCol As String, ByVal nInx As Integer, ByRef pszWhenCol1 As String, ByRef pszIs1 As String, ByRef pszWhenCol2 As String, ByRef pszIs2 As String, ByRef pszWhenCol3 As String, ByRef pszIs3 As String, ByRef pszCell As String, ByVal cbMaxCellLen As Integer) As Integer

End Module
