Module Bmath2


    ''' <summary>
    ''' These are the nType values for mFitBegin; the Short constants widen without loss to the
    ''' Integer the declares take.
    ''' </summary>
    Public Const BM_EXPR As Short = 1
    Public Const BM_DLL As Short = 2
    Public Const BM_ODE As Short = 3
    Public Const BM_RIODE As Short = 4

    ''' <summary>
    ''' 59 is the character code of ';', the same separator as PARAMETER_SEPARATOR in Constants.
    ''' </summary>
    Public Const BM_PARAM_SEPARATOR As Short = 59
    Public Const BM_MAX_PARAMS As Short = 323       ' Maximum number of parameters
#Region "Constants"


    ''' <summary>
    ''' Holds the same value as MAX_NO_CURVES_IN_FIT in Constants; keep the two equal.
    ''' </summary>
    Public Const BM_MAX_CURVES As Short = 64    ' Maximum number of curves used in global fit 
    ' Note: due to limitation in SIC program, this value cannot be changed

    ' Parameter flags, controlling if the parameter (or set of parameters for global fit) 
    '   should be fixed or changed during an interactive session with the routine. 
    ' BM_PRM_FIXED     = The parameter (or set of parameters for global fit) 
    '                      is fixed  during a fit 
    ' BM_PRM_FITLOCAL  = The parameters for each curve (in the global fit) 
    '                      is varying during a fit 
    ' BM_PRM_FITGLOBAL = The parameter is global to all curves and 
    '                      varying during a fit 
    ' Additonal parameter specific flags. Flags are ORed together with one of BM_PRM_FIXED, BM_PRM_FITLOCAL
    '   or BM_PRM_FITGLOBAL values.
    ' BM_PRM_POSITIVE  = Parameters are constrained to positive values

    Public Const BM_PRM_FIXED As Short = &H0
    ''' <summary>
    ''' A parameter's flag is one mode value ORed with optional bits, so a global positive parameter
    ''' is &amp;H2 Or &amp;H10 = &amp;H12. mFitBegin takes one flag per parameter per curve, so 3
    ''' parameters over 4 curves need 12 entries.
    ''' </summary>
    Public Const BM_PRM_FITLOCAL As Short = &H1
    Public Const BM_PRM_FITGLOBAL As Short = &H2

    ''' <summary>
    ''' Because BM_PRM_FIXED is zero, a fixed positive parameter is just &amp;H10.
    ''' </summary>
    Public Const BM_PRM_POSITIVE As Short = &H10 ' Parameters are constrained to positive values

    ' Bit-masks for specifying what type of error to be reported
    '   BMTC_INIT  : Initialization error
    '   BMTC_UTL   : Data, parameter allocation from a user argument
    '   BMTC_XPR   : Error during expression parse
    '   BMTC_CALC  : Calculating error
    '   BMTC_USERERR : User (model) defined error in parameter reading routine
    '   BMTC_ERR   : Combination of all type of errors (excluding BMTC_USERERR)

    Public Const BMTC_INIT As Short = &H1
    Public Const BMTC_UTL As Short = &H2
    Public Const BMTC_XPR As Short = &H4
    Public Const BMTC_CALC As Short = &H8
    ''' <summary>
    ''' &amp;H4000 is the bit just below BMTC_ERR, which leaves the low bits for the other masks;
    ''' INIT, UTL, XPR and CALC together make &amp;HF.
    ''' </summary>
    Public Const BMTC_USERERR As Short = &H4000 ' Limits bit masks for errors and warnings (do not exceed 0xC000)
    ''' <summary>
    ''' Written as -&amp;H8000 because the literal &amp;H8000 is the Integer 32768, which does not
    ''' fit a Short; -32768 has the 16-bit pattern &amp;H8000, the top bit.
    ''' </summary>
    Public Const BMTC_ERR As Short = -&H8000 ' Limits bit masks for errors

    ' *****************************************************************************
    ' *                   Error return codes from different methods               *    
    ' *****************************************************************************

    ' Errors during extern call from model !!!!!
    ' OK

    Public Const BME_OK As Short = 0
    ''' <summary>
    ''' The codes -1 to -9 match the parameter number in the name, so BME_PRM3 is -3. mGetLastErr
    ''' returns Integer and compares with these Short values by widening.
    ''' </summary>
    Public Const BME_PRM1 As Short = -1
    Public Const BME_PRM2 As Short = -2
    Public Const BME_PRM3 As Short = -3
    Public Const BME_PRM4 As Short = -4
    Public Const BME_PRM5 As Short = -5
    Public Const BME_PRM6 As Short = -6
    Public Const BME_PRM7 As Short = -7
    Public Const BME_PRM8 As Short = -8
    Public Const BME_PRM9 As Short = -9

    ' Internal error
    Public Const BME_OOM As Short = -10           ' Out of memory
    ''' <summary>
    ''' From -10 downward the codes describe internal conditions of the library rather than a single
    ''' parameter.
    ''' </summary>
    Public Const BME_OOLM As Short = -11          ' Operators On Local Memory
    Public Const BME_FPE As Short = -12           ' Floating point error
    Public Const BME_BUSY As Short = -13          ' Object busy
    Public Const BME_FUNCDESCR As Short = -14     ' Error in function description
    Public Const BME_PRMDESCR As Short = -15      ' Error in parameter definition
    Public Const BME_LOCKFAIL As Short = -16      ' Lock failed
    Public Const BME_ARRAY As Short = -17         ' X or Y array pointer or data error
    Public Const BME_XARRAY As Short = -18        ' X array pointer or data error
    Public Const BME_YARRAY As Short = -19        ' Y array pointer or data error
    Public Const BME_NOPTS As Short = -20         ' No of points error
    Public Const BME_TOLERANCE As Short = -21     ' ODE eval tolerance error

    ''' <summary>
    ''' No codes between -22 and -32 are named here, so a return value in that range matches none of
    ''' these constants.
    ''' </summary>
    Public Const BME_BUFSIZE As Short = -33       ' Arbitrary buffer too small
    Public Const BME_ODEORDER As Short = -34      ' Maximum ODE order
    Public Const BME_2MANYPRMS As Short = -35     ' To many parameters in EX or DLL
    Public Const BME_2MANYCRVS As Short = -36     ' To many concurrent curves
    Public Const BME_THREAD As Short = -37        ' Thread creation failed
    Public Const BME_NOTHREADEC As Short = -38    ' No thread execution context
    Public Const BME_NA_LOW As Short = -39        ' Not allowed in low mem state
    Public Const BME_NA_HIGH As Short = -40       ' Not allowed in hi mem state
    Public Const BME_NOTHINGTOEND As Short = -41  ' Some error, NOT USED
    ' Errors concerning RIODE restart array
    Public Const BME_RESTARTDESC As Short = -42   ' Restart desc. format wrong or unknown.
    Public Const BME_NEWTON_RAPHSON As Short = -43
    ''' <summary>
    ''' Every error code here is negative and BME_OK is zero, so a test for a value below zero
    ''' covers all of them, including this one.
    ''' </summary>
    Public Const BME_UNK As Short = -99           ' Unknown error


#End Region

    ' Get a version string 
    Public Declare Function mGetVerStr Lib "Bmath2.DLL" (ByRef lpszVer As String, ByVal uiMaxLen As Integer) As Integer

    ' Trace mode control, 
    Public Declare Sub mSetTrace Lib "Bmath2.DLL" (ByVal bOn As Integer, ByVal uiTraceItems As Integer)
    'Returns last error and resets error information
    Public Declare Function mGetLastErr Lib "Bmath2.DLL" () As Integer


    ' These functions give access to curve (function, non linear-fitting) handling

    ' Calculate a curve reading a specified function description
    Public Declare Function mCrvExprCalculate Lib "Bmath2.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef lpszFuncDescr As String, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszPrmDescr As String, ByVal nNumPrm As Integer, ByRef lprPrm As Double, ByVal nNumPts As Integer, ByVal hX As Integer, ByRef lphY As Integer) As Integer

    ''' <summary>
    ''' Works like mCrvExprCalculate, but the model comes from a function in a DLL. Pass the first
    ''' element of a Double array as lprPrm, and nNumPrm gives the number of values that follow from
    ''' there. X goes in as a handle by value, and Y comes back through lphY.
    ''' </summary>
    Public Declare Function mCrvDLLCalculate Lib "Bmath2.DLL" (ByRef lpszDLL As String, ByRef lpszFunction As String, ByVal nNumPrm As Integer, ByRef lprPrm As Double, ByVal nNumPts As Integer, ByVal hX As Integer, ByRef lphY As Integer) As Integer

    ' The following are ORed together with the BM-code to specify options;
    ' BM_ODE,

    ' Calculate a curve from an ordinary differential equation
    Public Declare Function mCrvODECalculateComp Lib "Bmath2.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef lpszFuncDescr As String, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszPrmDescr As String, ByVal nNumPts As Integer, ByVal hX As Integer, ByRef lphY As Integer, ByVal nMaxComp As Integer, ByRef lphCompArr As Integer) As Integer
    ' Calculate a curve reading a specified description of a RIODE model
    Public Declare Function mCrvRIODECalculate Lib "Bmath2.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef lpszModel As String, ByVal nNumPts As Integer, ByVal hX As Integer, ByRef lphY As Integer) As Integer

    ''' <summary>
    ''' Unlike mCrvODECalculateComp, which takes nMaxComp by value, the component count goes by
    ''' reference here, so the library can write to it.
    ''' </summary>
    Public Declare Function mCrvRIODECalculateComp Lib "Bmath2.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef lpszModel As String, ByVal nNumPts As Integer, ByVal hX As Integer, ByRef lphY As Integer, ByRef pnComp As Integer, ByRef hCompArr As Integer) As Integer

    ' Syntax check on a function described by lpszExpr, 
    ' pnParsedStrLen points to a variable that will
    ' receive the length of the correct parsed portion of lpszExpr. 
    ' If lpszErrMsg is not a NULL pointer a text describing
    ' the error will be returned. nMaxLenErrMsg specifies the (non zero) buffer space available to terminate the string.
    ' lpszPrmDesc may NOT be a NULL pointer
    ' Returns BME_OK if lpszExpr is a valid expression
    ' else the parsing error error specific error code
    Public Declare Function mExpressionSyntaxCheck Lib "Bmath2.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef lpszExpr As String, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszPrmDesc As String, ByRef pnParsedLen As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszErrMsg As String, ByVal nMaxLenErrMsg As Integer) As Integer

    ' Syntax check on a set of ODE's described by lpszExpr together with
    ' a parameter description in lpszPrmDesc
    ' If no syntax error is detected the return code is BME_OK
    Public Declare Function mODESyntaxCheck Lib "Bmath2.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef lpszExpr As String, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszPrmDesc As String) As Integer

    ' Syntax check on a time dependent model
    ' lpszModel may NOT be a NULL pointer
    ' Returns BME_OK if lpszModel is a valid model description
    ' else the specific error code
    'This function does not test the time series.
    ' For this reason an optimal number of restart points pnNumRestartPts is not calculated
    Public Declare Function mRIODESyntaxCheck Lib "Bmath2.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef lpszModel As String, ByRef pnNumRestartPts As Integer) As Integer

    ' Data manipulation

    ' This is a general data transformation routine. uiDataType
    ' specifies the type of curve and how to interprete it. For a general 1-D YX curve BM_YX
    ' should be used. If this is to be utilized by Solrato Kinetics Evaluation the value should
    ' be ORed together with the type of curve ( BM_TDSENSOGR for example). Transformations
    ' includes recalculation of the X axis in a sensorgram curve taking start of injection into 
    ' account, moving a sensorgram curve in the resonance direction, decimation (re-partition of the
    ' curve taking averaging or filtering points into account. If no transformation needs to be
    ' performed for a specified type of curve it is OK to set all transformations to zero.
    Public Declare Function mCrvTransform Lib "Bmath2.DLL" (ByVal uiDataType As Integer, ByRef lpnNumPts As Integer, ByVal hX As Integer, ByVal hY As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszTransExpr As String) As Integer
    ' Perform mathematics on a curve. uiDataType is used as above. nNumPts must
    ' specifies the required number of data point. lpszMath contains the mathematics description, ie scaling, inversion etc.
    Public Declare Function mCrvMath Lib "Bmath2.DLL" (ByVal uiDataType As Integer, ByRef lpnNumPts As Integer, ByVal hX As Integer, ByVal hY As Integer, ByVal hY2 As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszExpr As String) As Integer
    ' Calculate characteristics of the curve, eg area, slope etc
    ' nNumPts specifies the required number of data point. lpszCharExpr contains the characteristics description.
    ' prChar contains the characteristics.
    Public Declare Function mCrvCalcChar Lib "Bmath2.DLL" (ByVal uiDataType As Integer, ByVal nNumPts As Integer, ByVal hX As Integer, ByVal hY As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszCharExpr As String, ByRef prChar As Double) As Integer

    ' Zap X-axis in components of the curve, handled as separate curves
    Public Declare Function mCrvZapXRange Lib "Bmath2.DLL" (ByVal uiDT As Integer, ByRef lpnNumPts As Integer, ByVal hX As Integer, ByVal hY As Integer, ByVal bMarkAsBad As Integer, ByVal rFromX As Double, ByVal rToX As Double) As Integer
    ' Estimate X-value from a specified Y value and a function description
    Public Declare Function mExprEstimateX Lib "Bmath2.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef lpszFuncDescr As String, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszPrmDescr As String, ByVal rY As Double, ByVal rXMin As Double, ByVal rXMax As Double, ByRef rX As Double) As Integer

    ' Non-linear fit control 
    ' uiType is BM_EXPR, BM_DLL or BM_ODE, lpuiFlags, an array with the size of nGetNumPrm*nNoCrvs elements
    '  specifies how the parameters should be treated, see comments on parameter flags above.
    Public Declare Function mFitBegin Lib "Bmath2.DLL" (ByVal nType As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszFuncDescr As String, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszPrmDescr As String, ByVal nNoCrvs As Integer, ByVal nNumPrm As Integer, ByRef lpuiFlags As Integer) As Integer

    ' Acceptance check during fit beams, note that rAccept is interpreted as a relative value, a curve
    '  is accepted if rChi2/rChi2Best < rAccept, nStepLen tells how frequent warmstart backups should
    '  be made, ie a copy of the best chi2 and parameter values. dwMaxTime limits the total time
    '  for an iteration in ms, rChi2Condition is an early exit condition. Note that the maximum number of 
    '  iterations is limited to 50.
    Public Declare Function mFitSetAccept Lib "Bmath2.DLL" (ByVal rAccept As Double, ByVal nStepLen As Integer, ByVal dwMaxTime As Integer, ByVal rChi2Condition As Double) As Integer

    ' Adds a curve to the fit. Notice that parameter storage is dymmically allocated, ie
    '  lprPrm should just point to a parameter array. nNumSamples, nNumPts should specify
    '  the resulting dimension of the curve. nRestart tells the number of restart points
    '  prRestart specifies the restart point(s). 
    Public Declare Function mFitAdd Lib "Bmath2.DLL" (ByVal nNumSamples As Integer, ByVal hX As Integer, ByVal hY As Integer, ByVal nNumRestart As Integer, ByRef prRestart As Double, ByVal nNumPrm As Integer, ByRef lprPrm As Double) As Integer
    ' Do fit iterations. Note that control will only be returned after maximum 50 ms
    Public Declare Function mFitDoIteration Lib "Bmath2.DLL" (ByRef lpnIterations As Integer) As Integer
    ' Gets the local or global parameters. Note the users responsibility that there should be enough 
    '   room in the parameter buffer, ie one non fixed parameter for each curve and one for each
    '   global parameter.
    Public Declare Function mFitGetPrms Lib "Bmath2.DLL" (ByVal nCrv As Integer, ByVal nNumPrm As Integer, ByRef lprPrm As Double) As Integer
    ' Gets standard error estimations
    Public Declare Function mFitGetStdErr Lib "Bmath2.DLL" (ByVal nCrv As Integer, ByVal nNumPrm As Integer, ByRef lprStderr As Double) As Integer

    ' Retrives the chi2 value obtained from the last fit
    Public Declare Function mFitGetChi2 Lib "Bmath2.DLL" (ByRef lprChi2 As Double) As Integer

    'Non linear fit control ends
    ' Terminates fit
    Public Declare Function mFitEnd Lib "Bmath2.DLL" (ByRef lpbAborted As Integer) As Integer


End Module
