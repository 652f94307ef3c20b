Imports Solrato.Data.DataManagementBase

''' <summary>
''' Describes a Cycle in the ELUTION file.
''' </summary>
Public Class CycleItem
    Inherits CycleItemBase

    Private _injections As New InjectionItemCollection
    Private _cycleASP As CycleASP = CycleASP.Undefined
    Private _included As Boolean = False

    Private Const _CYCLE_INCLUDED As String = "Included"
    Private Const _CYCLE_ASP As String = "CycleASP"

#Region " Constructor / Destructor"
    ''' <summary>
    ''' Each cycle owns its own window and cycle event collections; the base constructor
    ''' receives the data manager and cycle number.
    ''' </summary>
    Friend Sub New(ByVal dataManager As DataManagerItem, ByVal cycleNumber As Integer)
        MyBase.New(dataManager, cycleNumber)
        _windows = New WindowItemCollection
        _cycleEvents = New CycleEventItemCollection
    End Sub
#End Region


    ''' <summary>
    ''' Opens an ELUTION file.
    ''' </summary>
    Friend Sub OpenResultFile(ByVal resultBlockHandle As Integer, ByVal runIndex As Integer, ByVal windowNumber As Integer, ByVal caption As String, ByVal title As String)
        'Static saves the state of the variable between calls to this procedure
        Static firstTime As Boolean = True
        ' Static locals in an instance method are kept per cycle, so cycle events and
        ' injections are read only on this cycle's first run. Later runs with the same cycle
        ' number add only their window.
        If firstTime Then
            CycleEvents.OpenResultFile(resultBlockHandle, Me.CycleNumber)
            Injections.ExtractInjections(Me)
            firstTime = False
        End If
        ' This runs on every call, so a cycle with several runs ends up with one window per
        ' run.
        Windows.OpenResultFile(Me, resultBlockHandle, runIndex, windowNumber, caption, title)

        'All parts of the Cycle have been opened
        _included = True
    End Sub


    ''' <summary>
    ''' Saves an EVALUATION file.
    ''' </summary>
    Friend Sub SaveEvaluationFile(ByVal storageHandle As Integer)

        ' Children are written before the cycle's own properties, in the same order that
        ' OpenEvaluationFile reads them back.
        CycleEvents.SaveEvaluationFile(storageHandle)
        Injections.SaveEvaluationFile(storageHandle)
        Windows.SaveEvaluationFile(storageHandle)
        'Save the Cycle properties into a stream
        Util.SaveStream(storageHandle, "Evaluation", GetSaveStream)
    End Sub


    ''' <summary>
    ''' Opens an old style T100 EVALUATION file.
    ''' </summary>
    Friend Sub OpenEvaluationOldT100File(ByVal storageHandle As Integer)

        ' Old T100 files have no injection data, and their cycle properties are kept under
        ' "EvalProperties" rather than "Evaluation". A later save always writes the newer
        ' "Evaluation" layout.
        CycleEvents.OpenEvaluationOldT100File(storageHandle)
        Windows.OpenVersionOneEvaluationFile(Me, storageHandle)

        ' If the stream is missing, the cycle keeps its defaults: not included and
        ' CycleASP.Undefined.
        Dim Stream As String = ""
        'Read the Cycle properties from the stream
        If Util.LoadStream(storageHandle, "EvalProperties", Stream) Then ParseSaveStream(Stream)
    End Sub

    ''' <summary>
    ''' Opens an EVALUATION file.
    ''' </summary>
    Friend Sub OpenEvaluationFile(ByVal storageHandle As Integer)

        CycleEvents.OpenEvaluationFile(storageHandle)
        Injections.OpenEvaluationFile(Me, storageHandle)
        Windows.OpenEvaluationFile(Me, storageHandle)
        Dim Stream As String = ""
        'Read the Cycle properties from the stream
        If Util.LoadStream(storageHandle, "Evaluation", Stream) Then ParseSaveStream(Stream)
    End Sub

#Region " Private Save Routines"

    ''' <summary>
    ''' Returns a BDATA save stream for this Cycle.
    ''' </summary>
    Private Function GetSaveStream() As String
        'Eventually, this stream will consist of 2 parts:
        'a header part describing the version of the object stream followed by the object stream itself.
        'The object stream will be represented as 'name-value' pairs. Each pair will be represented as
        '"name=value\n".  Closely following the design used in the ELUTION file's "ISCAN" stream
        Dim Stream As New System.Text.StringBuilder

        ' A saved stream looks like "Version=1", a line feed, "Included=1", a line feed, then
        ' "CycleASP=Undefined". No line feed follows the last pair.
        Stream.Append("Version=1")
        Stream.Append(ControlChars.Lf)
        'A version 1 save stream has the following load and save behavior:
        'LOAD: An absence of a property indicates to the object model that the default property value should be used.
        'SAVE: All properties should be written, even if they have default property values.  This will help to insure
        'backward object model compatibility with future versions.

        'included
        Stream.Append("Included=")
        ' Written as the literal "Included", which must stay equal to _CYCLE_INCLUDED or the
        ' value will not be read back.
        If _included Then
            Stream.Append("1")
        Else
            Stream.Append("0")
        End If
        Stream.Append(ControlChars.Lf)

        ' The enum name is written as text, and ParseSaveStream turns it back with Enum.Parse.
        ' Renaming an enum member makes older files fail to load.
        Stream.Append(_CYCLE_ASP & "=" & FirstDeclaredName(_cycleASP))

        'Return the save stream
        Return Stream.ToString
    End Function

    ''' <summary>
    ''' Reads a BDATA save stream for this Cycle.
    ''' </summary>
    Private Sub ParseSaveStream(ByVal stream As String)
        Dim firstStr As String = stream
        'Eventually, this stream will consist of 2 parts:
        'a header part describing the version of the object stream followed by the object stream itself.
        'The object stream will be represented as 'name-value' pairs. Each pair will be represented as
        '"name=value\n".  Closely following the design used in the ELUTION file's "ISCAN" stream
        Dim pos As Integer
        Dim name As String
        Dim value As String
        'Split the stream into an array on "\n"
        Dim stringArray() As String = firstStr.Split(CChar(ControlChars.Lf))
        ' Names that are not known, including "Version", are ignored. An empty stream gives
        ' one empty element and changes nothing.
        For Each nameEqualsValueStr As String In stringArray
            pos = nameEqualsValueStr.IndexOf("=")
            ' pos > 0 skips lines with no "=" and lines whose name would be empty.
            If pos > 0 Then
                name = nameEqualsValueStr.Substring(0, pos)
                value = nameEqualsValueStr.Substring(pos + 1)
                Select Case name
                    Case _CYCLE_INCLUDED
                        ' Any value other than "0" counts as included, so "1", "" and "yes"
                        ' all give True.
                        _included = CBool(value <> "0")

                    Case _CYCLE_ASP
                        ' Surrounding whitespace is trimmed. A name that is not a CycleASP
                        ' member makes Enum.Parse throw, and that aborts opening the cycle.
                        _cycleASP = CType(System.Enum.Parse(GetType(CycleASP), value.Trim), CycleASP)

                End Select
            End If
        Next
    End Sub

#End Region


    Friend Sub SetCycleASP(ByVal cycleASP As CycleASP)
        _cycleASP = cycleASP
    End Sub

    Friend Sub SetIncludeState(ByVal includeState As Boolean)
        _included = includeState
    End Sub

    Public ReadOnly Property Injections() As InjectionItemCollection
        Get
            Return _injections
        End Get
    End Property

    Public ReadOnly Property Windows() As WindowItemCollection
        Get
            Return CType(_windows, WindowItemCollection)
        End Get
    End Property

    Public ReadOnly Property CycleEvents() As CycleEventItemCollection
        Get
            Return CType(_cycleEvents, CycleEventItemCollection)
        End Get
    End Property

    Public ReadOnly Property CycleASP() As CycleASP
        Get
            Return _cycleASP
        End Get
    End Property

    Public ReadOnly Property IsIncluded() As Boolean
        Get
            Return _included
        End Get
    End Property


    ''' <summary>
    ''' Share the CurveItem collection of the first Window
    ''' </summary> 
    Public ReadOnly Property Curves() As CurveItemCollection
        Get
            ' Needs at least one window at index 0; callers see only the curves of the first
            ' window.
            Return CType(_windows.Item(0).Curves, CurveItemCollection)
        End Get
    End Property

    Public ReadOnly Property DataManager() As DataManagerItem
        Get
            Return CType(_dataManager, DataManagerItem)
        End Get
    End Property

    Public ReadOnly Property FileNumber() As Integer
        Get
            Return DataManager.FileNumber
        End Get
    End Property

#Region " IDisposable Members"

    ''' <summary>
    ''' Disposes this object
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposedValue guards against a second Dispose. Injections are owned by this class,
        ' and the base handles the rest.
        If Not Me.disposedValue Then
            If disposing Then
                _injections.Dispose()
                _injections = Nothing
            End If
            MyBase.Dispose(disposing)
        End If
    End Sub

#End Region
End Class
