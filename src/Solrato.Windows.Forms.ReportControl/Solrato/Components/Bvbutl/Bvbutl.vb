' Declares this assembly's managed view of the native Bvbutl.DLL. It holds constants for trace
' bits, DEVMODE field bits, dialog flags, registry root names, group ids and BVE_ status codes,
' plus the DEVMODE structure used by the printer calls. The Declare entries cover error reporting,
' common dialogs, printer data, record blocks, keyword stores, number formatting, CRCs, the
' registry, file names, the clipboard, rich text printing, encoding and account security. No logic
' runs here, and each call passes straight to the DLL. Blocks and keyword stores live inside the
' DLL and are reached through the Integer handle their create function returns; text results come
' back through a String passed ByRef together with a length argument.
Imports System.Runtime.InteropServices
Namespace Solrato.Components.Bvbutl
''' <summary>
''' Friend keeps these declarations inside this assembly. Because this is a Module, its members are
''' shared and are called unqualified from the namespace, with no instance.
''' </summary>
Friend Module Bvbutl

    ' **************************************
    ' /*
    ' *	bvbutl.dll - prototypes
    ' *
    ' *-------------------------------------------------------------------------
    ' */

    ' /*
    ' * Trace items (uSetTrace)
    ' */
    Public Const BVTC_INIT As Short = &H1
    ''' <summary>
    ''' Each trace item occupies a distinct bit, so several are joined with Or into uSetTrace's
    ''' uiTraceItems. For example, BVTC_TABLE Or BVTC_KB gives &amp;H8 Or &amp;H20 = &amp;H28.
    ''' </summary>
    Public Const BVTC_FNSELDOM As Short = &H2
    Public Const BVTC_FNOFTEN As Short = &H4
    Public Const BVTC_TABLE As Short = &H8
    Public Const BVTC_BLK As Short = &H10
    Public Const BVTC_KB As Short = &H20
    Public Const BVTC_USERERR As Short = &H4000S
    Public Const BVTC_ERR As Short = &H8000S

    ''' <summary>
    ''' The value 32 matches the SizeConst of dmDeviceName and dmFormName. A ByValTStr field holds
    ''' at most 31 characters plus the terminating null, so longer names are cut short when
    ''' marshaled.
    ''' </summary>
    Public Const CCHDEVICENAME As Short = 32
    Public Const CCHFORMNAME As Short = 32

    ' /*
    ' * DEVMODE field selection bits
    ' */
    Public Const DM_ORIENTATION As Integer = &H1
    ''' <summary>
    ''' Set one bit in dmFields for each DEVMODE member being supplied. For example, DM_ORIENTATION
    ''' Or DM_COPIES = &amp;H101 marks only dmOrientation and dmCopies as valid. The bits &amp;H20
    ''' through &amp;H80 are not defined in this module.
    ''' </summary>
    Public Const DM_PAPERSIZE As Integer = &H2
    Public Const DM_PAPERLENGTH As Integer = &H4
    Public Const DM_PAPERWIDTH As Integer = &H8
    Public Const DM_SCALE As Integer = &H10
    Public Const DM_COPIES As Integer = &H100
    Public Const DM_DEFAULTSOURCE As Integer = &H200
    Public Const DM_PRINTQUALITY As Integer = &H400
    Public Const DM_COLOR As Integer = &H800
    Public Const DM_DUPLEX As Integer = &H1000

    ' The DEVMODE structure contains information about
    ' the initialization and environment of a printer.
    <StructLayout(LayoutKind.Sequential)> Public Structure DEVMODE
        ' Specifies the name of the device the driver
        ' supports; for example, "PCL/HP LaserJet" in
        ' the case of PCL/HP LaserJet. This string is
        ' unique among device drivers.
        <VBFixedString(32), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public dmDeviceName As String

        ' Specifies the version number of the initialization
        ' data specification on which the structure is based.
        Public dmSpecVersion As Short

        ' Driver version number
        Public dmDriverVersion As Short

        ' Size, in bytes, of this data structure
        Public dmSize As Short

        '  Total number of bytes of private driver-data
        '  that follow this structure
        Public dmDriverExtra As Short

        ' Mask value that specifies whether
        ' device-dependent members in the DEVMODE
        ' structure are supported.
        Public dmFields As Integer

        ' Specifies whether  to print the output in
        ' portrait or landscape mode
        Public dmOrientation As Short

        ' Paper size
        Public dmPaperSize As Short
        ''' <summary>
        ''' Both paper dimensions are whole tenths of a millimetre, so a 210 mm width is stored as
        ''' 2100. Short caps either value at 32767, about 3.27 m.
        ''' </summary>
        Public dmPaperLength As Short   ' in 0.1-millimeters
        Public dmPaperWidth As Short   ' in 0.1-millimeters
        ''' <summary>
        ''' This is a percentage, so 50 prints at half size and 100 at full size. It is paired with
        ''' the DM_SCALE bit in dmFields.
        ''' </summary>
        Public dmScale As Short ' As percentage

        ''' <summary>
        ''' dmCopies pairs with DM_COPIES and dmDefaultSource with DM_DEFAULTSOURCE. dmCollate
        ''' further down only matters when more than one copy is asked for.
        ''' </summary>
        Public dmCopies As Short
        Public dmDefaultSource As Short

        ' Specifies the printer's print quality.
        Public dmPrintQuality As Short

        ''' <summary>
        ''' These pair with DM_COLOR and DM_DUPLEX. No DM_ bit is defined in this module for
        ''' dmYResolution, dmTTOption or dmCollate.
        ''' </summary>
        Public dmColor As Short
        Public dmDuplex As Short

        ' Dots per inch
        Public dmYResolution As Short
        ''' <summary>
        ''' The layout is sequential, so every field must keep its declared order and width. Moving
        ''' or resizing one shifts the offset of each field after it as the DLL reads the block.
        ''' </summary>
        Public dmTTOption As Short

        ' TRUE to collate when printing multiple copies
        Public dmCollate As Short

        ' Name of the form
        <VBFixedString(32), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public dmFormName As String

        ' Undefined and must be zero
        Public dmUnusedPadding As Short

        ' Specifies the density of the output
        ' bits per pixel.
        Public dmBitsPerPel As Short

        ' Pixel width of the output display
        Public dmPelsWidth As Integer
        ''' <summary>
        ''' These last four fields are Integer, four bytes each, unlike the two-byte Short fields
        ''' before them. The structure ends after dmDisplayFrequency.
        ''' </summary>
        Public dmPelsHeight As Integer
        Public dmDisplayFlags As Integer
        Public dmDisplayFrequency As Integer
    End Structure

    ' /*
    ' * GetOpenFileName() flags
    ' */
    Public Const OFN_NOTESTFILECREATE As Integer = &H10000 ' no "create file" test
    ''' <summary>
    ''' This flag is a Short while the others are Integer. Being a small positive value, it widens
    ''' unchanged when joined with Or, so OFN_NOTESTFILECREATE Or OFN_NOCHANGEDIR = &amp;H10008 for
    ''' the lFlags argument of the dialog calls.
    ''' </summary>
    Public Const OFN_NOCHANGEDIR As Short = &H8     ' restore original working directory

    ' /*
    ' * OFNEX_EX_ flags (OFN_EX)
    ' */
    Public Const OFN_EX_NOPLACESBAR As Integer = &H1  ' hides new (NT5+) files/Places bar

    ' /*
    ' * Common registry top level keys
    ' */
    Public Const HKEY_LOCAL_MACHINE As String = "HKEY_LOCAL_MACHINE"
    ''' <summary>
    ''' These root keys are held as text rather than numeric handles. The registry calls below also
    ''' take their key paths as strings.
    ''' </summary>
    Public Const HKEY_CURRENT_USER As String = "HKEY_CURRENT_USER"
    Public Const HKEY_USERS As String = "HKEY_USERS"
    Public Const HKEY_CLASSES_ROOT As String = "HKEY_CLASSES_ROOT"

    ' /*
    ' * Group Constants
    ' */

    ' /*
    ' * The System Administrators group.
    ' */
    Public Const BVGRP_ADMINS As Integer = &H220

    ' /*
    ' * The System Users group.
    ' */
    Public Const BVGRP_USERS As Integer = &H221

    ' /*
    ' * The System Guests group.
    ' */
    Public Const BVGRP_GUESTS As Integer = &H222

    ' /*
    ' * The System Power Users group.
    ' */
    Public Const BVGRP_POWERUSERS As Integer = &H223


    ' /*
    ' * Error codes
    ' * use uGetErrMsg to retrieve text message
    ' *----------------------------------------------------------------------------------
    ' */
    Public Const BVE_OK As Integer = 0   ' no error
    ''' <summary>
    ''' Parameter errors count down from -1, so BVE_PRMn equals -n. Negating the code gives the
    ''' position of the rejected argument, for example -3 for the third.
    ''' </summary>
    Public Const BVE_PRM1 As Integer = (-1)  ' parameter 1
    Public Const BVE_PRM2 As Integer = (-2)  ' parameter 2
    Public Const BVE_PRM3 As Integer = (-3)  ' parameter 3
    Public Const BVE_PRM4 As Integer = (-4)  ' parameter 4
    Public Const BVE_PRM5 As Integer = (-5)  ' parameter 5
    Public Const BVE_PRM6 As Integer = (-6)  ' parameter 6
    Public Const BVE_PRM7 As Integer = (-7)  ' parameter 7
    Public Const BVE_PRM8 As Integer = (-8)  ' parameter 8
    Public Const BVE_PRM9 As Integer = (-9)  ' parameter 9
    ''' <summary>
    ''' All codes other than BVE_OK are negative, so a status below zero marks a failure. Each value
    ''' appears only once, so an equality test picks out a single cause.
    ''' </summary>
    Public Const BVE_OOM As Integer = (-10)  ' out of memory
    Public Const BVE_LOCKFAIL As Integer = (-11) ' failed locking handle
    Public Const BVE_SIZE As Integer = (-12) ' size
    Public Const BVE_BLK As Integer = (-13)  ' block
    Public Const BVE_INX As Integer = (-14)  ' index
    Public Const BVE_NOMATCH As Integer = (-15)  ' no match
    Public Const BVE_NOHEADER As Integer = (-16) ' no header
    Public Const BVE_KEYBLK As Integer = (-17)   ' keyword block
    Public Const BVE_NOKEYMATCH As Integer = (-18)   ' no match found for keyword
    Public Const BVE_FPE As Integer = (-19)  ' floating point exception
    Public Const BVE_FOPEN As Integer = (-20)    ' file open
    Public Const BVE_FREAD As Integer = (-21)    ' file read
    Public Const BVE_FILE As Integer = (-22) ' file
    Public Const BVE_PATH As Integer = (-23) ' path
    Public Const BVE_ASSOC As Integer = (-24)    ' file association conflict
    Public Const BVE_CBOPEN As Integer = (-25)   ' clipboard open
    Public Const BVE_CBREAD As Integer = (-26)   ' clipboard read
    Public Const BVE_CBWRITE As Integer = (-27)  ' clipboard write
    ''' <summary>
    ''' The sequence jumps from -27 to -30; no constant in this module uses -28 or -29.
    ''' </summary>
    Public Const BVE_DELREG As Integer = (-30)   ' delete registry
    Public Const BVE_BUFSIZE As Integer = (-31)  ' buffer size
    Public Const BVE_DLLLOAD As Integer = (-32)  ' DLL load
    Public Const BVE_NOPROC As Integer = (-33)   ' no processing entry point
    Public Const BVE_REGSRV As Integer = (-34)   ' register server
    Public Const BVE_PRINTPERM As Integer = (-35) ' Printer permission
    Public Const BVE_GETPRINTER As Integer = (-36)   ' GetPrinter
    Public Const BVE_GETPRINTERDRIVER As Integer = (-37) ' GetPrinterDriver

    ''' <summary>
    ''' These two carry no description. They continue the descending sequence with distinct values,
    ''' so callers compare against them by name like the others.
    ''' </summary>
    Public Const BVE_DECODE As Integer = (-38)
    Public Const BVE_BUFLEN As Integer = (-39)

    ' RSCC 012 (022-093): Restricting user access to the files created by ReportControl
    ' for Windows NT

    Public Const BVE_SETPRIVILEGE As Integer = (-40) ' Could not set or use a requested privilege
    Public Const BVE_NOT_SUPPORTED As Integer = (-41)    ' The requested operation is not supported
    Public Const BVE_LOGON_FAILED As Integer = (-42) ' Account logon failed
    Public Const BVE_ACCESS_DENIED As Integer = (-43)    ' Access denied
    Public Const BVE_GROUP_EXISTS As Integer = (-44) ' Group already exists
    Public Const BVE_LOGOUT_FAILED As Integer = (-45)    ' Logout failed
    Public Const BVE_GET_USERNAME_FAILED As Integer = (-46)  ' Could not get user name (empty)
    Public Const BVE_SET_SECURITY_FAILED As Integer = (-47)  ' Set file security failed
    Public Const BVE_GROUP_ADD_FAILED As Integer = (-48) ' Add user to group failed
    Public Const BVE_UNKNOWN_FILE_SYSTEM As Integer = (-49)  ' File is stored in file system that does not support security
    Public Const BVE_NAME_PASSWORD As Integer = (-50)    ' A name and password is required
    Public Const BVE_PRIVILEGE As Integer = (-51)    ' You don't have a needed privilege (not only Administrators group)

    ' ' System errors
    Public Const BVE_BAD_FILENAME As Integer = (-52) ' File name is wrong, probably because it is a remote file
    ''' <summary>
    ''' The printer codes -53 and -54 sit beside BVE_GETPRINTER and BVE_GETPRINTERDRIVER. Together
    ''' they separate which printer step failed when uAllocDevMode or the uGetPrinter calls report
    ''' an error.
    ''' </summary>
    Public Const BVE_OPENPRINTER As Integer = (-53)  ' Failed on OpenPrinter
    Public Const BVE_DOCPROP As Integer = (-54)  ' Failed on DocumentProperties function
    Public Const BVE_UNK As Integer = (-55)  ' UnBookFile function failed
    Public Const BVE_ACL_UPDATE As Integer = (-56)   ' Can't modify file security attributes - unknown reason
    Public Const BVE_SECURITYDESCRIPTOR As Integer = (-57)   ' Retrieving and asembling the security information - unknown reason

    ' /*
    ' * Last error code
    ' * Update as needed, with last error is set.
    ' */
    Public Const BVE_LASTERR As Integer = BVE_SECURITYDESCRIPTOR

    ''' <summary>
    ''' A Declare without Ansi, Unicode or Auto marshals as Ansi, so every String here crosses as
    ''' single-byte text. The DLL is loaded on the first call, and a missing file or export raises
    ''' DllNotFoundException or EntryPointNotFoundException at that call. Integer parameters named
    ''' with a b prefix carry Win32-style truth values, where zero is false and any other value is
    ''' true.
    ''' </summary>
    Public Declare Sub uSetErrAlert Lib "Bvbutl.DLL" (ByVal bOn As Integer)
    ''' <summary>
    ''' bOn switches tracing, and uiTraceItems takes an Or of the BVTC_ bits, for example BVTC_INIT
    ''' Or BVTC_BLK = &amp;H11.
    ''' </summary>
    Public Declare Sub uSetTrace Lib "Bvbutl.DLL" (ByVal bOn As Integer, ByVal uiTraceItems As Integer)
    ''' <summary>
    ''' Every code defined above lies between BVE_LASTERR (-57) and BVE_OK (0). A value outside that
    ''' range is therefore none of them, which gives a simple bounds check before looking a code up.
    ''' </summary>
    Public Declare Function uGetLastErr Lib "Bvbutl.DLL" () As Integer
    ''' <summary>
    ''' A ByRef String in a Declare is marshaled so text written by the DLL comes back into the VB
    ''' string. The string should already hold at least cbBuffer characters, for example
    ''' Space(cbBuffer), because cbBuffer tells the DLL how much room it has.
    ''' </summary>
    Public Declare Function uGetErrMsg Lib "Bvbutl.DLL" (ByVal nErrCode As Integer, ByRef lpszBuffer As String, ByVal cbBuffer As Integer) As Integer

    ''' <summary>
    ''' The result is an Integer truth value, not a Boolean, so compare it against zero rather than
    ''' True.
    ''' </summary>
    Public Declare Function uIsNT Lib "Bvbutl.DLL" () As Integer
    ''' <summary>
    ''' nMaxLen bounds how much text the DLL writes into lpsz. The Ex form also takes a module name
    ''' string.
    ''' </summary>
    Public Declare Function uGetVerStr Lib "Bvbutl.DLL" (ByRef lpsz As String, ByVal nMaxLen As Integer) As Integer
    Public Declare Function uGetVerStrEx Lib "Bvbutl.DLL" (ByRef lpszModule As String, ByRef lpsz As String, ByVal nMaxLen As Integer) As Integer
    Public Declare Function uGetLocalTime Lib "Bvbutl.DLL" () As Integer

    ''' <summary>
    ''' lFlags takes an Or of OFN_ values. nMaxFName and nMaxFTitle give the room in lpszFName and
    ''' lpszFTitle, so each string is sized to its limit first, and lpnFileOffset receives a number
    ''' back by reference.
    ''' </summary>
    Public Declare Function uGetOpenFileName Lib "Bvbutl.DLL" (ByVal hWnd As Integer, ByRef lpszDlgTitle As String, ByRef lpszFilter As String, ByRef lpszDefExt As String, ByVal lFlags As Integer, ByRef lpnFileOffset As Integer, ByRef lpszFName As String, ByVal nMaxFName As Integer, ByRef lpszFTitle As String, ByVal nMaxFTitle As Integer) As Integer
    ''' <summary>
    ''' This extends the plain open dialog call with a starting directory and lFlagsEx, which takes
    ''' the OFN_EX_ bits such as OFN_EX_NOPLACESBAR.
    ''' </summary>
    Public Declare Function uGetOpenFileNameEx Lib "Bvbutl.DLL" (ByVal hWnd As Integer, ByRef lpszDlgTitle As String, ByRef lpszFilter As String, ByRef lpszDefExt As String, ByVal lFlags As Integer, ByRef lpnFileOffset As Integer, ByRef lpszFName As String, ByVal nMaxFName As Integer, ByRef lpszFTitle As String, ByVal nMaxFTitle As Integer, ByRef pszDefDir As String, ByVal lFlagsEx As Integer) As Integer
    Public Declare Function uGetSaveFileName Lib "Bvbutl.DLL" (ByVal hWnd As Integer, ByRef lpszDlgTitle As String, ByRef lpszFilter As String, ByRef lpszDefExt As String, ByVal lFlags As Integer, ByRef lpnFileOffset As Integer, ByRef lpszFName As String, ByVal nMaxFName As Integer, ByRef lpszFTitle As String, ByVal nMaxFTitle As Integer) As Integer
    ''' <summary>
    ''' lpnFilterIndex is passed by reference, so the DLL can both read the caller's value and write
    ''' one back.
    ''' </summary>
    Public Declare Function uGetSaveFileNameEx Lib "Bvbutl.DLL" (ByVal hWnd As Integer, ByRef lpszDlgTitle As String, ByRef lpszFilter As String, ByRef lpnFilterIndex As Integer, ByRef lpszDefExt As String, ByVal lFlags As Integer, ByRef lpnFileOffset As Integer, ByRef lpszFName As String, ByVal nMaxFName As Integer, ByRef lpszFTitle As String, ByVal nMaxFTitle As Integer) As Integer
    ''' <summary>
    ''' This form combines the filter index of uGetSaveFileNameEx with the starting directory and
    ''' OFN_EX_ flags of uGetOpenFileNameEx.
    ''' </summary>
    Public Declare Function uGetSaveFileNameEx2 Lib "Bvbutl.DLL" (ByVal hWnd As Integer, ByRef lpszDlgTitle As String, ByRef lpszFilter As String, ByRef lpnFilterIndex As Integer, ByRef lpszDefExt As String, ByVal lFlags As Integer, ByRef lpnFileOffset As Integer, ByRef lpszFName As String, ByVal nMaxFName As Integer, ByRef lpszFTitle As String, ByVal nMaxFTitle As Integer, ByRef pszDefDir As String, ByVal lFlagsEx As Integer) As Integer
    ''' <summary>
    ''' The chosen path is written into pszDir, with cbMax as its room, while pszDefDir supplies the
    ''' start.
    ''' </summary>
    Public Declare Function uBrowseForFolder Lib "Bvbutl.DLL" (ByVal hParentWnd As Integer, ByRef pszTitle As String, ByRef pszDefDir As String, ByRef pszDir As String, ByVal cbMax As Integer) As Integer
    ''' <summary>
    ''' uiMaxLen bounds the printer name text written into lpszName. bSetup is an Integer truth
    ''' flag.
    ''' </summary>
    Public Declare Function uPrintSetupDlg Lib "Bvbutl.DLL" (ByVal hWnd As Integer, ByVal bSetup As Integer, ByRef lpszName As String, ByVal uiMaxLen As Integer) As Integer

    ''' <summary>
    ''' phProcess is an Integer filled by reference, giving the caller a process handle value after
    ''' the call returns.
    ''' </summary>
    Public Declare Function uShellExecute Lib "Bvbutl.DLL" (ByRef pszCmd As String, ByRef pszDir As String, ByVal nWndStyle As Integer, ByRef phProcess As Integer) As Integer

    ''' <summary>
    ''' Each of these takes a printer handle as an Integer. The three name getters carry an explicit
    ''' LPStr marshaling on their ByRef string, which replaces the default ByRef String treatment of
    ''' Declare for those arguments only.
    ''' </summary>
    Public Declare Function uGetPrinterStatus Lib "Bvbutl.DLL" (ByVal hPrinter As Integer, ByRef pdwStatus As Integer) As Integer
    Public Declare Function uGetPrinterDriverName Lib "Bvbutl.DLL" (ByVal hPrinter As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef pszDriverName As String, ByVal dwMaxLen As Integer) As Integer
    Public Declare Function uGetPrinterPortName Lib "Bvbutl.DLL" (ByVal hPrinter As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef pszPortName As String, ByVal dwMaxLen As Integer) As Integer
    Public Declare Function uGetPrinterComment Lib "Bvbutl.DLL" (ByVal hPrinter As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef pszComment As String, ByVal dwMaxLen As Integer) As Integer
    ''' <summary>
    ''' Passing the DEVMODE structure ByRef hands the DLL the address of a copy laid out as declared
    ''' above. dmFields should flag the members being supplied.
    ''' </summary>
    Public Declare Function uAllocDevMode Lib "Bvbutl.DLL" (ByRef pszDevName As String, ByRef pDevModeIn As DEVMODE, ByRef phDevModeOut As Integer) As Integer ' HLOCAL *phDevModeOut
    ''' <summary>
    ''' Alias binds this to the same uAllocDevMode export. Here the input is given as a raw Integer
    ''' handle value instead of a DEVMODE structure, and VB picks between the two by name.
    ''' </summary>
    Public Declare Function uAllocDevModeHandle Lib "Bvbutl.DLL" Alias "uAllocDevMode" (ByRef pszDevName As String, ByVal hDevModeIn As Integer, ByRef phDevModeOut As Integer) As Integer

    ''' <summary>
    ''' A block handle from uBlkCreate or uBlkDuplicate is the hBlk argument of every uBlk call
    ''' below. uBlkDelete takes the same handle when the block is no longer used.
    ''' </summary>
    Public Declare Function uBlkCreate Lib "Bvbutl.DLL" () As Integer
    Public Declare Sub uBlkDelete Lib "Bvbutl.DLL" (ByVal hBlk As Integer)
    ''' <summary>
    ''' Each uBlk data call is declared twice, once with ByRef Integer and once with ByRef String.
    ''' The compiler picks the overload from the argument type, while uiSize or nMaxLen gives the
    ''' byte count.
    ''' </summary>
    Public Declare Function uBlkSetHeader Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByRef lp As Integer, ByVal uiSize As Integer) As Integer
    Public Declare Function uBlkSetHeader Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByRef lp As String, ByVal uiSize As Integer) As Integer

    Public Declare Function uBlkGetHeader Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByRef lp As Integer) As Integer
    Public Declare Function uBlkGetHeader Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByRef lp As String) As Integer

    ''' <summary>
    ''' Records carry an Integer id, lId, and are also reachable by position, nInx. The functions
    ''' below come in index, id and id-plus-index forms.
    ''' </summary>
    Public Declare Function uBlkAddRec Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal lId As Integer, ByRef lp As Integer, ByVal uiSize As Integer) As Integer
    Public Declare Function uBlkAddRec Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal lId As Integer, ByRef lp As String, ByVal uiSize As Integer) As Integer
    ''' <summary>
    ''' uBlkGetNoRecs counts all records, while uBlkGetNoRecsWithId counts only those that share one
    ''' id.
    ''' </summary>
    Public Declare Function uBlkGetNoRecs Lib "Bvbutl.DLL" (ByVal hBlk As Integer) As Integer
    Public Declare Function uBlkGetNoRecsWithId Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal lId As Integer) As Integer
    ''' <summary>
    ''' nMaxLen bounds what is written into lp. With the String overload, the string should already
    ''' be at least that long.
    ''' </summary>
    Public Declare Function uBlkGetRec Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal nInx As Integer, ByRef lp As Integer, ByVal nMaxLen As Integer) As Integer
    Public Declare Function uBlkGetRec Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal nInx As Integer, ByRef lp As String, ByVal nMaxLen As Integer) As Integer
    Public Declare Function uBlkGetRecId Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal lId As Integer, ByRef lp As Integer) As Integer
    Public Declare Function uBlkGetRecId Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal lId As Integer, ByRef lp As String) As Integer
    ''' <summary>
    ''' This takes both an id and an index, the same pairing used by the WithId replace and remove
    ''' calls.
    ''' </summary>
    Public Declare Function uBlkGetRecWithId Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal lId As Integer, ByVal nInx As Integer, ByRef lp As Integer, ByVal nMaxLen As Integer) As Integer
    Public Declare Function uBlkGetRecWithId Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal lId As Integer, ByVal nInx As Integer, ByRef lp As String, ByVal nMaxLen As Integer) As Integer
    Public Declare Function uBlkGetRecIdLen Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal lId As Integer) As Integer
    ''' <summary>
    ''' The replace calls mirror the get calls, addressing a record by index, by id, or by id plus
    ''' index, with uiSize giving the new data length.
    ''' </summary>
    Public Declare Function uBlkReplaceRec Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal nInx As Integer, ByRef lp As Integer, ByVal uiSize As Integer) As Integer
    Public Declare Function uBlkReplaceRec Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal nInx As Integer, ByRef lp As String, ByVal uiSize As Integer) As Integer
    Public Declare Function uBlkReplaceRecId Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal lId As Integer, ByRef lp As Integer, ByVal uiSize As Integer) As Integer
    Public Declare Function uBlkReplaceRecId Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal lId As Integer, ByRef lp As String, ByVal uiSize As Integer) As Integer
    Public Declare Function uBlkReplaceRecWithId Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal lId As Integer, ByVal nInx As Integer, ByRef lp As Integer, ByVal uiSize As Integer) As Integer
    Public Declare Function uBlkReplaceRecWithId Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal lId As Integer, ByVal nInx As Integer, ByRef lp As String, ByVal uiSize As Integer) As Integer
    ''' <summary>
    ''' uBlkInsertRec takes an id and a position together, unlike uBlkAddRec, which takes only an
    ''' id.
    ''' </summary>
    Public Declare Function uBlkInsertRec Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal lId As Integer, ByVal nInx As Integer, ByRef lp As Integer, ByVal uiSize As Integer) As Integer
    Public Declare Function uBlkInsertRec Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal lId As Integer, ByVal nInx As Integer, ByRef lp As String, ByVal uiSize As Integer) As Integer
    ''' <summary>
    ''' Removal mirrors the three addressing forms used by get and replace.
    ''' </summary>
    Public Declare Function uBlkRemoveRec Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal nInx As Integer) As Integer
    Public Declare Function uBlkRemoveRecId Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal lId As Integer) As Integer
    Public Declare Function uBlkRemoveRecWithId Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal lId As Integer, ByVal nInx As Integer) As Integer
    ''' <summary>
    ''' These convert between a record's index and its id. uBlkSetNewRecId takes both the old and
    ''' the new id for one index.
    ''' </summary>
    Public Declare Function uBlkInx2Id Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal nInx As Integer) As Integer
    Public Declare Function uBlkInx2RecId Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal nInx As Integer, ByVal lId As Integer) As Integer
    Public Declare Function uBlkRecWithId2Inx Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal lId As Integer, ByVal nInx As Integer) As Integer
    Public Declare Function uBlkSetNewRecId Lib "Bvbutl.DLL" (ByVal hBlk As Integer, ByVal nInx As Integer, ByVal lOldId As Integer, ByVal lNewId As Integer) As Integer
    ''' <summary>
    ''' hSrc is an existing block handle, and the Integer result is the handle for the copy.
    ''' </summary>
    Public Declare Function uBlkDuplicate Lib "Bvbutl.DLL" (ByVal hSrc As Integer) As Integer

    ''' <summary>
    ''' A keyword store follows the same pattern as a block: uKBCreate returns an Integer handle
    ''' that every uKB call takes as hKB, and uKBDelete takes it at the end.
    ''' </summary>
    Public Declare Function uKBCreate Lib "Bvbutl.DLL" () As Integer
    Public Declare Sub uKBDelete Lib "Bvbutl.DLL" (ByVal hKB As Integer)
    ''' <summary>
    ''' A keyword can be set with a Double through uKBSetKeywordVal or with text through
    ''' uKBSetKeywordStr, each with an Integer id.
    ''' </summary>
    Public Declare Function uKBSetKeywordVal Lib "Bvbutl.DLL" (ByVal hKB As Integer, ByRef lpszKeyword As String, ByVal lId As Integer, ByVal rValue As Double) As Integer
    Public Declare Function uKBSetKeywordStr Lib "Bvbutl.DLL" (ByVal hKB As Integer, ByRef lpszKeyword As String, ByVal lId As Integer, ByRef lpsz As String) As Integer
    ''' <summary>
    ''' Results come back through three reference arguments, an Integer, a Double and a string
    ''' buffer of nMaxLen, so one call serves keywords stored by either setter.
    ''' </summary>
    Public Declare Function uKBGetKeyword Lib "Bvbutl.DLL" (ByVal hKB As Integer, ByRef lpszKeyword As String, ByVal lId As Integer, ByRef lpbVal As Integer, ByRef lprVal As Double, ByRef lpsz As String, ByVal nMaxLen As Integer) As Integer
    Public Declare Function uKBDeleteKeyword Lib "Bvbutl.DLL" (ByVal hKB As Integer, ByRef lpszKeyword As String) As Integer
    Public Declare Function uKBDeleteCrv Lib "Bvbutl.DLL" (ByVal hKB As Integer, ByVal lId As Integer) As Integer
    ''' <summary>
    ''' uKBGetNoKeys gives the count used to bound a loop over uKBGetKey, which copies one key name
    ''' into lpsz for each index.
    ''' </summary>
    Public Declare Function uKBGetNoKeys Lib "Bvbutl.DLL" (ByVal hKB As Integer) As Integer
    Public Declare Function uKBGetKey Lib "Bvbutl.DLL" (ByVal hKB As Integer, ByVal nInx As Integer, ByRef lpsz As String, ByVal nMaxLen As Integer) As Integer
    Public Declare Function uKBShrink Lib "Bvbutl.DLL" (ByVal hKB As Integer) As Integer

    ''' <summary>
    ''' nDig sets the digit count, and the text lands in lpszBuf, which should be pre-sized.
    ''' bUseWinIniSetting and bRemoveEndingZeros are Integer truth flags.
    ''' </summary>
    Public Declare Function uFcvt Lib "Bvbutl.DLL" (ByVal rVal As Double, ByVal nDig As Integer, ByRef lpszBuf As String, ByVal bUseWinIniSetting As Integer) As Integer
    Public Declare Function uFtoa Lib "Bvbutl.DLL" (ByVal rVal As Double, ByVal nDig As Integer, ByRef lpszBuf As String, ByVal bUseWinIniSetting As Integer) As Integer
    Public Declare Function uFmtEng Lib "Bvbutl.DLL" (ByVal rVal As Double, ByVal nDig As Integer, ByRef lpszBuf As String, ByVal bRemoveEndingZeros As Integer, ByVal bUseWinIniSetting As Integer) As Integer

    ''' <summary>
    ''' The CRC comes back through the ByRef Integer, leaving the function result free for the
    ''' status. uCalcCRC reads lLen characters of pszBuf.
    ''' </summary>
    Public Declare Function uCalcFileCRC Lib "Bvbutl.DLL" (ByRef lpszFile As String, ByRef lplCRC As Integer) As Integer
    Public Declare Function uCalcCRC Lib "Bvbutl.DLL" (ByRef pszBuf As String, ByVal lLen As Integer, ByRef plCRC As Integer) As Integer

    Public Declare Function uDllRegisterServer Lib "Bvbutl.DLL" (ByRef pszDLLFile As String) As Integer

    ''' <summary>
    ''' pszDefault is the text passed in with the key and value name, and pszRet receives the read
    ''' value within cbLen.
    ''' </summary>
    Public Declare Function uRegGetStr Lib "Bvbutl.DLL" (ByRef pszKey As String, ByRef pszValueName As String, ByRef pszDefault As String, ByRef pszRet As String, ByVal cbLen As Integer) As Integer
    Public Declare Function uRegSetStr Lib "Bvbutl.DLL" (ByRef pszKey As String, ByRef pszValueName As String, ByRef pszValue As String) As Integer
    ''' <summary>
    ''' The DWord and Bool getters return the value as the function result rather than through a
    ''' reference argument, taking a default argument alongside the key.
    ''' </summary>
    Public Declare Function uRegGetDWord Lib "Bvbutl.DLL" (ByRef pszKey As String, ByRef pszValueName As String, ByVal dwDefault As Integer) As Integer
    Public Declare Function uRegSetDWord Lib "Bvbutl.DLL" (ByRef pszKey As String, ByRef pszValueName As String, ByVal dwValue As Integer) As Integer
    Public Declare Function uRegGetBool Lib "Bvbutl.DLL" (ByRef pszKey As String, ByRef pszValueName As String, ByVal bDefault As Integer) As Integer
    Public Declare Function uRegSetBool Lib "Bvbutl.DLL" (ByRef pszKey As String, ByRef pszValueName As String, ByVal bValue As Integer) As Integer
    Public Declare Function uRegDelKey Lib "Bvbutl.DLL" (ByRef pszKey As String) As Integer

    ''' <summary>
    ''' All four arguments are strings passed by reference: the target path, the link path, a
    ''' description and a working directory.
    ''' </summary>
    Public Declare Function uCreateLink Lib "Bvbutl.DLL" (ByRef pszPathObj As String, ByRef pszPathLink As String, ByRef pszDesc As String, ByRef pszWorkDir As String) As Integer

    ''' <summary>
    ''' Each takes a source name and a result buffer bounded by cbMax, so the result string is sized
    ''' first.
    ''' </summary>
    Public Declare Function uGetFileTitle Lib "Bvbutl.DLL" (ByRef pszFileName As String, ByRef pszFileTitle As String, ByVal cbMax As Integer) As Integer
    Public Declare Function uGetLongName Lib "Bvbutl.DLL" (ByRef pszOrgName As String, ByRef pszLongName As String, ByVal cbMax As Integer) As Integer
    Public Declare Function uGetShortName Lib "Bvbutl.DLL" (ByRef pszOrgName As String, ByRef pszShortName As String, ByVal cbMax As Integer) As Integer
    ''' <summary>
    ''' pnBadCharPos receives an Integer position back by reference alongside the function result.
    ''' </summary>
    Public Declare Function uCheckFileName Lib "Bvbutl.DLL" (ByRef pszFileName As String, ByRef pnBadCharPos As Integer) As Integer

    ''' <summary>
    ''' uiCF is the clipboard format number. bClearCB is an Integer truth flag, and cbMax bounds the
    ''' text read back.
    ''' </summary>
    Public Declare Function uClipboardSetText Lib "Bvbutl.DLL" (ByVal uiCF As Integer, ByRef pszText As String, ByVal bClearCB As Integer) As Integer
    Public Declare Function uClipboardGetText Lib "Bvbutl.DLL" (ByVal uiCF As Integer, ByRef pszText As String, ByVal cbMax As Integer) As Integer

    ''' <summary>
    ''' lListTop, lListHeight and lPos are passed with the list window, and the index comes back
    ''' through plInx.
    ''' </summary>
    Public Declare Function uListBoxPos2Inx Lib "Bvbutl.DLL" (ByVal hListWnd As Integer, ByVal lListTop As Integer, ByVal lListHeight As Integer, ByVal lPos As Integer, ByRef plInx As Integer) As Integer
    ''' <summary>
    ''' The three rich text calls take the same window, device context and margin rectangle. A page
    ''' count from the first can then drive page ranges and printing of each page through lPage.
    ''' </summary>
    Public Declare Function uRichTextGetNoPages Lib "Bvbutl.DLL" (ByVal hRTWnd As Integer, ByVal hDC As Integer, ByVal lLeft As Integer, ByVal lTop As Integer, ByVal lRight As Integer, ByVal lBottom As Integer) As Integer
    Public Declare Function uRichTextGetPageRange Lib "Bvbutl.DLL" (ByVal hRTWnd As Integer, ByVal hDC As Integer, ByVal lPage As Integer, ByVal lLeft As Integer, ByVal lTop As Integer, ByVal lRight As Integer, ByVal lBottom As Integer, ByRef plFirstChar As Integer, ByRef plLastChar As Integer) As Integer
    Public Declare Function uRichTextPrintPage Lib "Bvbutl.DLL" (ByVal hRTWnd As Integer, ByVal hDC As Integer, ByVal lPage As Integer, ByVal lLeft As Integer, ByVal lTop As Integer, ByVal lRight As Integer, ByVal lBottom As Integer) As Integer

    ''' <summary>
    ''' The binary side is a ByRef Byte with an explicit length. uiBufLen bounds the text written to
    ''' pszUU when encoding and the bytes written to pData when decoding.
    ''' </summary>
    Public Declare Function uUUEncode Lib "Bvbutl.DLL" (ByRef pData As Byte, ByVal uiLen As Integer, ByRef pszUU As String, ByVal uiBufLen As Integer) As Integer
    Public Declare Function uUUDecode Lib "Bvbutl.DLL" (ByRef pszUU As String, ByRef pData As Byte, ByVal uiBufLen As Integer) As Integer

    ''' <summary>
    ''' The result lands in a third string bounded by uiBufLen, so that string should be pre-sized
    ''' to at least uiBufLen.
    ''' </summary>
    Public Declare Function uEncrypt Lib "Bvbutl.DLL" (ByRef pszText As String, ByRef pszPwd As String, ByRef pszEncrypted As String, ByVal uiBufLen As Integer) As Integer
    Public Declare Function uDecrypt Lib "Bvbutl.DLL" (ByRef pszText As String, ByRef pszPwd As String, ByRef pszDecrypted As String, ByVal uiBufLen As Integer) As Integer

    ' RSCC 012 (022-093): Restricting user access to the files created by ReportControl
    ' for Windows NT

    Public Declare Function uSecSetPrivilege Lib "Bvbutl.DLL" (ByVal hToken As Integer, ByRef lpszPrivilege As String, ByVal bEnablePrivilege As Integer) As Integer
    ''' <summary>
    ''' dwSize bounds the name text written into lpszName.
    ''' </summary>
    Public Declare Function uSecGetUserName Lib "Bvbutl.DLL" (ByRef lpszName As String, ByVal dwSize As Integer) As Integer
    Public Declare Function uSecGetUserAccountName Lib "Bvbutl.DLL" (ByRef lpszName As String, ByVal dwSize As Integer) As Integer
    ''' <summary>
    ''' phTokenHandle receives a token as an Integer, the same type taken by uSecSetPrivilege as
    ''' hToken.
    ''' </summary>
    Public Declare Function uSecLogon Lib "Bvbutl.DLL" (ByRef lpszUserName As String, ByRef lpszPassword As String, ByRef phTokenHandle As Integer) As Integer
    ''' <summary>
    ''' bAppend is an Integer truth flag passed with the path and group name.
    ''' </summary>
    Public Declare Function uSecSetFileObjectSecurity Lib "Bvbutl.DLL" (ByRef lpszPathName As String, ByRef lpszGroup As String, ByVal bAppend As Integer) As Integer
    Public Declare Function uSecSetUnrestrictedFileObjectAccess Lib "Bvbutl.DLL" (ByRef lpszPathName As String) As Integer
    Public Declare Function uSecIsMemberOfGroup Lib "Bvbutl.DLL" (ByRef lpszAccount As String, ByRef lpszGroup As String) As Integer
    Public Declare Function uSecGroupAdd Lib "Bvbutl.DLL" (ByRef lpszGroup As String, ByRef lpszComment As String) As Integer
    ''' <summary>
    ''' dwGrp has the same Integer form as the BVGRP_ group constants above. cchName bounds the name
    ''' written into szName.
    ''' </summary>
    Public Declare Function uSecGetGroupName Lib "Bvbutl.DLL" (ByVal dwGrp As Integer, ByRef szName As String, ByVal cchName As Integer) As Integer
    ''' <summary>
    ''' bForce is an Integer truth flag.
    ''' </summary>
    Public Declare Function uSecLogOut Lib "Bvbutl.DLL" (ByVal bForce As Integer) As Integer
    ''' <summary>
    ''' The ByRef IntPtr is filled by the DLL with a native pointer rather than with marshaled data.
    ''' </summary>
    Public Declare Function uSecGetLocalUserGrantAllSecurityAttributes Lib "Bvbutl.DLL" (ByRef ppSecurityAttributes As IntPtr) As Integer
    Public Declare Function uSecGetEveryoneGrantAllSecurityAttributes Lib "Bvbutl.DLL" (ByRef ppSecurityAttributes As IntPtr) As Integer
    ''' <summary>
    ''' A Boolean return from a Declare is marshaled as a four-byte Win32 BOOL, so any nonzero
    ''' result arrives as True. The BVE_UNK code above is described as the UnBookFile failure.
    ''' </summary>
    Public Declare Function uBookFile Lib "Bvbutl.DLL" (ByRef szFile As String) As Boolean
    Public Declare Sub uUnbookFile Lib "Bvbutl.DLL" (ByRef szFile As String)
End Module
End Namespace
