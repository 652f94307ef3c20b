Option Explicit On


#Region "BIA file app wide constants"

''' <summary>
''' The *_LAST constants hold the highest id in their group. BIACLS_LAST equals BIACLS_RESPDIFF
''' (23), so a new class with a higher id needs BIACLS_LAST raised with it.
''' </summary>
Public Module BIA
	' SolraTo Framework uses the same base Interface that BIALogue does
	Public Const BIAIMPL_CRV As Short = 1
	Public Const BIAIMPL_XYCRV As Short = 6
	Public Const BIAIMPL_LAST As Short = 17

	' SolraTo Framework classes
	Public Const BIACLS_SENSORGRAM As Short = 1
	Public Const BIACLS_TEMPERATURE As Short = 2
	Public Const BIACLS_TEXTFILE_CURVE As Short = 7
	Public Const BIACLS_BIALOGUE_CURVE As Short = 8
	Public Const BIACLS_TEMPORARY_CURVE As Short = 9
	Public Const BIACLS_GENERIC_CURVE As Short = 18
	Public Const BIACLS_RMIN_CURVE As Short = 21
	Public Const BIACLS_DIP As Short = 22
	Public Const BIACLS_RESPDIFF As Short = 23
	Public Const BIACLS_LAST As Short = 23

	'BIACT => Curve Type
	'the values are arbitrary, they are designed coinciding to BIACHPAR_SGMCURVE_TYPE (BIACH.PAS)

	Public Const BIACT_UNKNOWN As Short = 0
	Public Const BIACT_SENSORGRAM As Short = 1
	Public Const BIACT_TEMP As Short = 2
	Public Const BIACT_RMIN As Short = 3

	'BIADT => Data Type

	Public Const BIADT_UNKNOWN As Short = 0
	Public Const BIADT_TIME As Short = 1
	Public Const BIADT_RESPONSE As Short = 2
	Public Const BIADT_TEMP As Short = 3

	'BDT 1 SINGLE PRECISION FLOAT, 2 DOUBLE PRECISION FLOAT
	Public Const BDT_FLT As Short = 1
	Public Const BDT_DBL As Short = 2

	'MICROSOFT MAC CONSTANTS ........................................................
	Public Const biaMAXFILE As Short = 260
	Public Const biaMAXPATH As Short = 1024
	Public Const biaMAXFILETITLE As Short = 260


	'ROOT DIRECTORIES
	Public Const szBIAUSERS As String = "C:\BIA Users"
	Public Const szBIAPROJECTS As String = "C:\BIA Projects"

	Public Const RKEY_REG As String = "HKEY_LOCAL_MACHINE\Software\Solrato\"
	Public Const RVAL_ORG As String = "Organisation"
	Public Const RVAL_DEP As String = "Department"
	Public Const RVAL_SERNO As String = "SerialNo"
	Public Const RVAL_USERFOLDER As String = "UserFolder"

	'USER LEVELS
	Public Const BIAUSER_ADMIN As String = "BIAadministrator"
	Public Const BIAUSER_DEVELOPER As String = "BIAdeveloper"
	Public Const BIAUSER_USER As String = "BIAuser"

	Public Const BPC_DECIMAL As Integer = 500
	Public Const BPC_COMDLG32 As Integer = 501

End Module

#End Region

#Region "SolraTo1.DLL DLL declarations"

	'we can return 0 only with value 0 so we have no option of return 0 if successful.
	'all the functions return non zero to signal ERROR.

Public Module Solrato1


	''' <summary>
	''' Each of these values is a single distinct bit (1, 2, 4, &amp;H4000, &amp;H8000), so they can
	''' be combined with Or and tested with And.
	''' </summary>
	Public Const CUTC_INIT As Short = 1
	Public Const CUTC_FNSELDOM As Short = 2
	Public Const CUTC_FNOFTEN As Short = 4
	Public Const CUTC_USERERR As Short = &H4000
	''' <summary>
	''' &amp;H8000S is a Short literal with the value -32768, which sets only the sign bit. Plain
	''' &amp;H8000 would be the Integer 32768, which does not fit in a Short constant.
	''' </summary>
	Public Const CUTC_ERR As Short = (&H8000S)

	' data type for SolraTo stream
	Public Const CUDT_NULL As Short = 0
	Public Const CUDT_TEXT As Short = 1
	Public Const CUDT_ByVal As Short = 2
	Public Const CUDT_DBL As Short = 3

	' error code
	Public Const CUE_OK As Short = 0
	''' <summary>
	''' The error codes count down from -1. CUE_LASTERR equals the lowest one (-13), so a new, lower
	''' code means lowering CUE_LASTERR too.
	''' </summary>
	Public Const CUE_PRM1 As Short = (-1)
	Public Const CUE_PRM2 As Short = (-2)
	Public Const CUE_PRM3 As Short = (-3)
	Public Const CUE_PRM4 As Short = (-4)
	Public Const CUE_PRM5 As Short = (-5)
	Public Const CUE_PRM6 As Short = (-6)
	Public Const CUE_PRM7 As Short = (-7)
	Public Const CUE_PRM8 As Short = (-8)
	Public Const CUE_PRM9 As Short = (-9)
	Public Const CUE_OOM As Short = (-10)
	Public Const CUE_LOCKFAIL As Short = (-11)
	Public Const CUE_FPE As Short = (-12)
	Public Const CUE_UNK As Short = (-13)
	Public Const CUE_LASTERR As Short = (-13)

	' routine to set the error alert
	Declare Sub cuSetErrAlert Lib "SolraTo1.DLL" (ByVal bOn As Integer)
	' routine to set the trace flag
	Declare Sub cuSetTrace Lib "SolraTo1.DLL" (ByVal bOn As Integer, ByVal uiTraceItems As Integer)
	' routine to get the last error in SolraTo error
	Declare Function cuGetLastErr Lib "SolraTo1.DLL" () As Integer
	' routine to get the error message via the error code
	Declare Function cuGetErrMsg Lib "SolraTo1.DLL" (ByVal nErrCode As Short, ByVal lpszBuffer As String, ByVal cbBuffer As Short) As Integer

#Region "SolraTo general function"
	''' <summary>
	''' The library writes into the ByVal String and cannot grow it. Pass a string that already
	''' holds at least nMaxLen characters, for example Space(nMaxLen).
	''' </summary>
	Declare Function solrato1GetVer Lib "SolraTo1.DLL" (ByVal lpsz As String, ByVal nMaxLen As Short) As Integer

	''' <summary>
	''' Results come back only through the ByRef Double arguments. A non-zero return signals an
	''' error, so check the return before using them.
	''' </summary>
	Declare Function cuCalcReportPt Lib "SolraTo1.DLL" (ByVal uiPts As Integer, ByVal hX As Integer, ByVal hY As Integer, ByRef lprResp As Double, ByRef lprSlope As Double, ByRef lprSd As Double, ByRef lpSd As Double) As Integer

	''' <summary>
	''' The three ByRef Double arguments receive the results. As above, a non-zero return signals an
	''' error, so check it before reading them.
	''' </summary>
	Declare Function cuCalcAreaPt Lib "SolraTo1.DLL" (ByVal uiPts As Integer, ByVal hX As Integer, ByVal hY As Integer, ByVal rYLeft As Double, ByVal rYRight As Double, ByVal rOffset As Double, ByRef lprPt2Pt As Double, ByRef lprLowPt As Double, ByRef lprOffPt As Double) As Integer
#End Region


#Region "SolraTo MonitorQue DLL declaration"

	Declare Function cuMCQCreate Lib "SolraTo1.DLL" (ByVal hwndParent As Integer, ByVal nStyle As Short, ByVal lpszCaption As String, ByVal hwndCmdQue As Integer) As Integer

	Declare Sub cuMCQSetData Lib "SolraTo1.DLL" (ByVal hwndMCQ As Integer, ByVal lpPic As Integer, ByVal bTr As Integer, ByVal clrTr As Integer)

	Declare Sub cuMCQShow Lib "SolraTo1.DLL" (ByVal hwndMCQ As Integer, ByVal bShow As Integer)

	Declare Sub cuMCQKeepPos Lib "SolraTo1.DLL" (ByVal hwndMCQ As Integer, ByVal lTopOfs As Integer, ByVal lBottomOfs As Integer)

	Declare Sub cuMCQDestroy Lib "SolraTo1.DLL" (ByVal hwndMCQ As Integer)

#End Region

End Module
#End Region
