Imports System.Runtime.InteropServices

'solrato1.h
Public Module Solrato1
    ''' <summary>
    ''' The CUTC codes are single bits (1, 2, 4, 0x4000, 0x8000), so they combine with Or. For
    ''' example, CUTC_INIT Or CUTC_FNOFTEN gives 5, and a flag is set when value And flag is
    ''' nonzero.
    ''' </summary>
    Public Const CUTC_INIT As Short = 1 'initializing charts = 0x0001
    Public Const CUTC_FNSELDOM As Short = 2 'selecting method file = 0x0002
    Public Const CUTC_FNOFTEN As Short = 4 'opening instrument file = 0x0004
    Public Const CUTC_USERERR As Short = 16384 'User caused error = 0x4000
    ''' <summary>
    ''' 0x8000 is out of range for a positive Short, so it is written as -32768, which has the
    ''' same 16-bit pattern; And with this constant still tests the top bit.
    ''' </summary>
    Public Const CUTC_ERR As Short = -32768 'Error during user command processing = 0x8000

    'data types for cuCreateCurve
    Public Const CUDT_NULL As Short = 0
    ''' <summary>
    ''' Type codes run consecutively from CUDT_NULL at 0 to CUDT_DBL at 3.
    ''' </summary>
    Public Const CUDT_TEXT As Short = 1
    Public Const CUDT_ByVal As Short = 2
    Public Const CUDT_DBL As Short = 3

    'result codes
    Public Const CUE_OK As Short = 0
    Public Const CUE_PRM1 As Short = -1 'incorrect parameter 1 
    Public Const CUE_PRM2 As Short = -2 'incorrect parameter 2 
    Public Const CUE_PRM3 As Short = -3 'incorrect parameter 3 
    Public Const CUE_PRM4 As Short = -4 ' incorrect parameter 4
    Public Const CUE_PRM5 As Short = -5 'incorrect parameter 5 
    Public Const CUE_PRM6 As Short = -6 'incorrect parameter 6 
    Public Const CUE_PRM7 As Short = -7 'incorrect parameter 7 
    Public Const CUE_PRM8 As Short = -8 'incorrect parameter 8 
    Public Const CUE_PRM9 As Short = -9 'incorrect parameter 9 
    Public Const CUE_OOM As Short = -10 'out of memory 
    Public Const CUE_LOCKFAIL As Short = -11 'failure to lock memory 
    Public Const CUE_FPE As Short = -12 'floating point exception raised
    Public Const CUE_UNK As Short = -13 'unknown error
    ''' <summary>
    ''' Alias of the lowest defined result code, so every defined failure lies between
    ''' CUE_LASTERR (-13) and -1, with CUE_OK at 0.
    ''' </summary>
    Public Const CUE_LASTERR As Short = -13 ' CUE_UNK

    Public Declare Sub cuSetErrAlert Lib "SolraTo1.DLL" (ByVal bOn As Integer)
    Public Declare Sub cuSetTrace Lib "SolraTo1.DLL" (ByVal bOn As Integer, ByVal uiTraceItems As Integer)
    Public Declare Function cuGetLastErr Lib "SolraTo1.DLL" () As Integer
    ''' <summary>
    ''' nErrCode and cbBuffer are Short, so neither can exceed 32767; all the CUE values fit in
    ''' nErrCode.
    ''' </summary>
    Public Declare Function cuGetErrMsg Lib "SolraTo1.DLL" (ByVal nErrCode As Short, ByVal lpszBuffer As String, ByVal cbBuffer As Short) As Integer
    Public Declare Function solrato1GetVer Lib "SolraTo1.DLL" (ByVal lpsz As String, ByVal nMaxLen As Short) As Integer

    ''' <summary>
    ''' The four ByRef Double arguments receive the results, so pass variables; an expression is
    ''' passed as a temporary copy and its result is lost. Handles and pointers in this module
    ''' are declared as 32-bit Integer, so these declarations only line up with a 32-bit
    ''' process.
    ''' </summary>
    Public Declare Function cuCalcReportPt Lib "SolraTo1.DLL" (ByVal uiPts As Integer, ByVal hX As Integer, ByVal hY As Integer, ByRef lprResp As Double, ByRef lprSlope As Double, ByRef lprSd As Double, ByRef lpSd As Double) As Integer
    '      extern RDCLASS X_Dll cuCalcReportPt(
    '		  u_int,      /* number of points */
    '		  VOIDP,      /* X values*/
    '		  VOIDP,      /* Y values */
    ' *	 short,      /* x type */
    ' *	 short,      /* y type */
    ' *	 long*);     /* pointer to the variable to store the pointer
    '	   to the data structure containing the results */

    Public Declare Function cuCalcAreaPt Lib "SolraTo1.DLL" (ByVal uiPts As Integer, _
                                                              ByVal hX As Integer, _
                                                              ByVal hY As Integer, _
                                                              ByVal rYLeft As Double, _
                                                              ByVal rYRight As Double, _
                                                              ByVal rOffset As Double, _
                                                              ByRef lprPt2Pt As Double, _
                                                              ByRef lprLowPt As Double, _
                                                              ByRef lprOffPt As Double) As Integer


    '        extern RDCLASS X_Dll cuMCQCreate (
    '		  HWND,      /* handle of requesting application */
    '		  WORD,      /* style of PicFrame */
    '		  LPSTR,		/* text of PicFrame caption */
    '		  HWND);      /* handle of Command Queue */

    ' int is working, but not long in this case, because it gets HWNDs
    Public Declare Function cuMCQCreate Lib "SolraTo1.DLL" (ByVal hwndParent As Integer, _
                                                                  ByVal nStyle As Short, _
                                                                  ByVal lpszCaption As String, _
                                                                  ByVal hwndCmdQue As Integer) As Integer

    ''' <summary>
    ''' As the C declaration below states, bTr switches transparency and clrTr is the background
    ''' colour it replaces; both are passed as 32-bit Integers.
    ''' </summary>
    Public Declare Sub cuMCQSetData Lib "SolraTo1.DLL" (ByVal hwndMCQ As Integer, _
                                                              ByVal lpPic As Integer, _
                                                              ByVal bTr As Integer, _
                                                              ByVal clrTr As Integer)
    '        extern RDCLASS X_Dll cuMCQSetData(
    '		  HWND,      /* handle of PicFrame */
    '		  VOIDP,		/* far pointer to MultiChartQue object */
    '		  long,		/* flag for transparency */
    '		  long);		/* color of background replaced by transparency */


    '        extern RDCLASS X_Dll cuMCQShow(
    '		  HWND,      /* handle of PicFrame */
    '		  int);		/* flag for PicFrame show */

    Public Declare Sub cuMCQShow Lib "SolraTo1.DLL" (ByVal hwndMCQ As Integer, _
                                                                  ByVal bShow As Integer)

    '        extern RDCLASS X_Dll cuMCQKeepPos(
    '		  HWND,      /* handle of PicFrame */
    '		  long,		/* offset of top valid data for PicFrame */
    '		  long);		/* offset of bottom valid data for PicFrame */

    Public Declare Sub cuMCQKeepPos Lib "SolraTo1.DLL" (ByVal hwndMCQ As Integer, _
                                                                  ByVal lTopOfs As Integer, _
                                                                  ByVal lBottomOfs As Integer)

    '        extern RDCLASS X_Dll cuMCQDestroy (
    '		  HWND );      /* handle of PicFrame */

    Public Declare Sub cuMCQDestroy Lib "SolraTo1.DLL" (ByVal hwndMCQ As Integer)

End Module
