''' <summary>
''' Holds shared code numbers and strings for implementations, curve classes, sensorgram and data
''' types, two further type codes, path length limits, default folders, registry names, user role
''' names and two message codes. Because it is a Module, its members are shared and can be used
''' without qualifying them by the module name. No member computes anything; every value is fixed
''' when the code is compiled.
''' </summary>
Public Module BIA
    '/******************************************************************************************************************************************************************
    '* #define's
    '******************************************************************************************************************************************************************

    '/********************************************************************************
    '* Implementations
    '********************************************************************************/
    Public Const BIAIMPL_CRV As Short = 1
    ''' <summary>
    ''' Only codes 1 and 6 are named in this group, while BIAIMPL_LAST is 17, so a range running up
    ''' to it also covers numbers that have no constant here.
    ''' </summary>
    Public Const BIAIMPL_XYCRV As Short = 6
    Public Const BIAIMPL_LAST As Short = 17

    '/********************************************************************************
    '* Classes
    '********************************************************************************/
    Public Const BIACLS_SENSORGRAM As Short = 1
    Public Const BIACLS_TEMPERATURE As Short = 2
    Public Const BIACLS_TEXTFILE_CURVE As Short = 7
    Public Const BIACLS_BIALOGUE_CURVE As Short = 8
    Public Const BIACLS_TEMPORARY_CURVE As Short = 9
    Public Const BIACLS_GENERIC_CURVE As Short = 18
    Public Const BIACLS_RMIN_CURVE As Short = 21 ' In use in Integrator to present the Ymin curve
    Public Const BIACLS_DIP As Short = 22
    Public Const BIACLS_RESPDIFF As Short = 23
    ''' <summary>
    ''' BIACLS_LAST has the same value as BIACLS_RESPDIFF, 23, so it is itself a valid class code
    ''' and a range check must include it.
    ''' </summary>
    Public Const BIACLS_LAST As Short = 23

    '/********************************************************************************
    '* Sensorgram Types
    '********************************************************************************/
    Public Const BIACT_UNKNOWN As Short = 0
    ''' <summary>
    ''' The groups reuse the same numbers. For example, 2 is BIACLS_TEMPERATURE, BIACT_TEMP and
    ''' BIADT_RESPONSE, so a code only has a meaning together with the group it came from.
    ''' </summary>
    Public Const BIACT_SENSORGRAM As Short = 1
    Public Const BIACT_TEMP As Short = 2
    Public Const BIACT_RMIN As Short = 3

    '/********************************************************************************
    '* Data Types
    '********************************************************************************/
    Public Const BIADT_UNKNOWN As Short = 0
    ''' <summary>
    ''' As with the sensorgram types, 0 is kept for the unknown case, and known data types start at
    ''' 1.
    ''' </summary>
    Public Const BIADT_TIME As Short = 1
    Public Const BIADT_RESPONSE As Short = 2
    Public Const BIADT_TEMP As Short = 3

    ''' <summary>
    ''' This separate pair starts at 1 and has no zero member here.
    ''' </summary>
    Public Const BDT_FLT As Short = 1
    Public Const BDT_DBL As Short = 2

    '/********************************************************************************
    '* Path & File
    '********************************************************************************/
    Public Const biaMAXFILE As Short = 260
    Public Const biaMAXPATH As Short = 1024
    ''' <summary>
    ''' Defined from biaMAXFILE, so the two values stay equal if that limit changes.
    ''' </summary>
    Public Const biaMAXFILETITLE As Short = (biaMAXFILE)

    ''' <summary>
    ''' Neither folder string ends with a separator, so one has to be added before a file or
    ''' subfolder name is appended.
    ''' </summary>
    Public Const szBIAUSERS As String = "C:\BIA Users"
    Public Const szBIAPROJECTS As String = "C:\BIA Projects"

    '/********************************************************************************
    '* register
    '********************************************************************************/
    Public Const RKEY_REG As String = "HKEY_LOCAL_MACHINE\Software\Solrato\"
    Public Const RVAL_ORG As String = "Organisation"
    Public Const RVAL_DEP As String = "Department"
    Public Const RVAL_SERNO As String = "SerialNo"
    Public Const RVAL_USERFOLDER As String = "UserFolder"

    '/********************************************************************************
    '* BIAuser
    '********************************************************************************/
    Public Const BIAUSER_ADMIN As String = "BIAadministrator"
    Public Const BIAUSER_DEVELOPER As String = "BIAdeveloper"
    Public Const BIAUSER_USER As String = "BIAuser"

    '/**************************************************************************************************************************************************************
    '* message types, these messages ALL have a void* pointer at the end
    '**************************************************************************************************************************************************************/
    Public Const BPC_DECIMAL As Integer = 500
    Public Const BPC_COMDLG32 As Integer = 501
End Module
