''' <summary>
''' Return codes and open modes of the BData2.DLL calls in EvaluationManager (the values of the
''' BDE_ and BD_ constants of Bdata2), under the names this part uses.
''' </summary>
Friend Module Bdata
    Friend Const RES_SUCCESS As Integer = 0
    ''' <summary>No handle: the open call failed and dGetLastErr tells why.</summary>
    Friend Const GLE_NONE As Integer = 0
    Friend Const GLE_STREAM_NOT_EXIST As Integer = -42
    Friend Const FILEMODE_READONLY As Integer = 0
    Friend Const FILEMODE_RECREATE As Integer = 2

    Friend Const bOK As Integer = RES_SUCCESS
    Friend Const bErrInfoStgName As Integer = GLE_STREAM_NOT_EXIST
End Module

''' <summary>
''' Line separators of the stored text streams.
''' </summary>
Friend Module Ascii
    Friend Const CRLineFeed As String = ControlChars.CrLf
    Friend Const LineFeed As Char = ControlChars.Lf
End Module

''' <summary>
''' Line style and width of the expression curves drawn in ShowSensorgramForm.
''' </summary>
Friend Enum BChart5UtilDisplayConstants
    yAxIndex = 0
    stdLineWidth = 1
End Enum
