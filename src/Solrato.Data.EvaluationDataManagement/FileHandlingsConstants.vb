'-----------------------------------------------------------------------
Friend Module FileHandlingsConstants
    ''' <summary>
    ''' Class name and version number kept together as compatibility identifiers.
    ''' </summary>
    Friend Const COMPATIBILITY_CLASS As String = "Result File"
    Friend Const COMPATIBILITY_VERSION As Integer = 12

    Friend Const STORAGE_APPDATA As String = "AppData"
    ''' <summary>
    ''' Storage prefixes end with a space, and a number is appended to each, as in the "_DataManager
    ''' " &amp; n names used when saving and loading.
    ''' </summary>
    Friend Const STORAGE_CYCLE As String = "_Cycle "
    Friend Const STORAGE_WINDOW As String = "_Window "
    Friend Const STORAGE_CURVE As String = "_Curve "
    Friend Const STORAGE_DATAMANAGER As String = "_DataManager "
    ''' <summary>
    ''' The name begins with ChrW(3), so it differs from a stream named just "Keywords".
    ''' </summary>
    Friend Const STREAM_KEYWORDS As String = ChrW(3) + "Keywords"

    Friend Const STREAM_CHIP As String = "Chip"
    Friend Const STREAM_RPOINTS As String = ChrW(3) + "RPoints"
    Friend Const STREAM_ATTRIBUTES As String = ChrW(3) + "Attributes"

    Friend Const STREAM_NOTEBOOK As String = "Notebook"
    Friend Const STREAM_FILETAG As String = "FileTag"

    Friend Const STREAM_EVENTLOG As String = "EventLog"
    Friend Const STREAM_INJECTIONS As String = "Injections"
    Friend Const STREAM_PROPERTIES As String = "Properties"
    Friend Const STREAM_ENVIRONMENT As String = "Environment"

    Friend Const STREAM_DATA_MANAGER As String = "DataManager"
    Friend Const STREAM_CUSTOM_REPORT_POINTS As String = "CustomReportPoints"
    Friend Const STREAM_EVALUATION As String = "Evaluation"

    ''' <summary>
    ''' Stream name that is loaded from each FileInfo_n storage when the cycle counts are summed.
    ''' </summary>
    Friend Const STREAM_FILEINFO As String = "_FileInfo "
End Module
