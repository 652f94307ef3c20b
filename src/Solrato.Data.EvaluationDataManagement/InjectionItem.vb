' Models one injection inside a cycle as start, stop and dissociation-end times held in
' milliseconds. It is built either by scanning the cycle's event list from an id 33 event or by
' reading one tab-separated line from a saved evaluation. The scanning constructor fixes the times
' once. The loading constructor sets -1 defaults, which ParseSaveStream then overwrites key by
' key. GetSaveStream and ParseSaveStream mirror each other, so a saved line reloads into the same
' field values, and the cycle reference is kept so Flow can find the matching event later.
Imports System.IO

Imports Solrato.Data.DataManagementBase


Public Class InjectionItem
    Implements IComparable
    Implements IDisposable

#Region "Private Members"
    Private _name As String
    Private _cycle As CycleItem
    Private _injectionType As InjectionType
    ''' <summary>
    ''' Times are whole milliseconds; the properties divide by 1000, so a stored 12345 is exposed as
    ''' 12.345 seconds.
    ''' </summary>
    Private _startTime As Int32
    Private _stopTime As Int32
    Private _isStopTimeValid As Boolean
    Private _dissociationEndTime As Int32
    Private _isDissociationEndTimeValid As Boolean

    Private Const _INJECTION_NAME As String = "Name"
    Private Const _INJECTION_START_TIME As String = "Start"
    Private Const _INJECTION_STOP_TIME As String = "Stop"
    Private Const _INJECTION_STOP_VALID As String = "StopValid"
    Private Const _INJECTION_END_TIME As String = "End"
    Private Const _INJECTION_END_VALID As String = "EndValid"
    Private Const _INJECTION_TYPE As String = "Type"
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Scans forward from the event after the start index and stops at the next id 33 event, the id
    ''' ExtractInjections treats as an injection start, so only events up to the following injection
    ''' are considered; with no later id 33 the scan runs to the end of the list.
    ''' </summary>
    Friend Sub New(ByVal cycle As CycleItem, ByVal injectionStartEventIndex As Integer, ByVal injectionName As String)
        ' Get start event
        Dim injectionStartEvent As CycleEventItem = cycle.CycleEvents(injectionStartEventIndex)

        _cycle = cycle
        _name = injectionName
        _startTime = injectionStartEvent.TimeInMilliseconds
        ' Zero with the flag False means nothing was found; the flag, not the value, decides
        ' whether a time counts.
        _stopTime = 0
        _isStopTimeValid = False
        _dissociationEndTime = 0
        _isDissociationEndTimeValid = False

        ' try find valid stop injection event for this injection
        ' Get by first stop mark until end of injection mark
        Dim event1 As CycleEventItem = Nothing
        ' Later matches overwrite earlier ones: with id 34 at 8000 ms and id 35 at 9000 ms before
        ' the next id 33, the stop time ends as 9000 and valid.
        For i As Integer = injectionStartEventIndex + 1 To cycle.CycleEvents.Count - 1
            event1 = cycle.CycleEvents(i)
            Dim eventId As Integer = event1.EventId
            If ((eventId = 35) Or (eventId = 34)) Then
                _stopTime = event1.TimeInMilliseconds
                _isStopTimeValid = True
            End If
            If (eventId = 37) Then
                _dissociationEndTime = event1.TimeInMilliseconds
                _isDissociationEndTimeValid = True
            End If
            If (eventId = 33) Then
                Exit For
            End If
        Next
    End Sub

    ' Called only by Load
    Friend Sub New(ByVal cycle As CycleItem)
        ' The -1 times, False flags and Undefined type remain for any key missing from the loaded
        ' line.
        _name = ""
        _cycle = cycle
        _startTime = -1
        _stopTime = -1
        _isStopTimeValid = False
        _dissociationEndTime = -1
        _isDissociationEndTimeValid = False
        _injectionType = InjectionType.Undefined
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Finds the first id 33 event whose time lies strictly within 100 ms of the start. With a
    ''' start of 5000 ms, an event at 5099 matches and one at 5100 does not; with no match a
    ''' FlowNotFound exception is thrown. It reads the cycle, so it cannot be used after Dispose.
    ''' </summary>
    Public Function Flow() As Integer
        ' find injection start event
        For Each cycleEvent As CycleEventItem In _cycle.CycleEvents
            If (cycleEvent.EventId = 33) Then
                If Math.Abs(cycleEvent.TimeInMilliseconds - _startTime) < 100 Then
                    Return cycleEvent.Flow
                End If
            End If
        Next
        Throw New DataManagementException(DataManagementExceptionType.FlowNotFound)
    End Function
#End Region

#Region "Friend Methods"
    Friend Function GetSaveStream() As String
        Dim stream As New Text.StringBuilder

        ' The leading "1" has no "=", so ParseSaveStream skips it; only the key=value tokens after
        ' it are read back.
        stream.Append("1")

        stream.Append(ControlChars.Tab)
        stream.Append(_INJECTION_NAME)
        stream.Append("=")
        ' The name is written as is; a tab inside it would be read back as a separate token, and a
        ' line feed would split the collection's one-line-per-injection stream.
        stream.Append(_name)

        stream.Append(ControlChars.Tab)
        stream.Append(_INJECTION_START_TIME)
        stream.Append("=")
        stream.Append(_startTime.ToString())

        stream.Append(ControlChars.Tab)
        stream.Append(_INJECTION_STOP_TIME)
        stream.Append("=")
        stream.Append(_stopTime.ToString())

        stream.Append(ControlChars.Tab)
        stream.Append(_INJECTION_STOP_VALID)
        stream.Append("=")
        If (_isStopTimeValid) Then
            stream.Append("1")
        Else : stream.Append("0")
        End If

        stream.Append(ControlChars.Tab)
        stream.Append(_INJECTION_END_TIME)
        stream.Append("=")
        stream.Append(_dissociationEndTime.ToString)

        stream.Append(ControlChars.Tab)
        stream.Append(_INJECTION_END_VALID)
        stream.Append("=")
        If (_isDissociationEndTimeValid) Then
            stream.Append("1")
        Else : stream.Append("0")
        End If

        stream.Append(ControlChars.Tab)
        stream.Append(_INJECTION_TYPE)
        stream.Append("=")
        stream.Append(FirstDeclaredName(_injectionType))

        Return stream.ToString
    End Function

    Friend Sub ParseSaveStream(ByVal stream As String)
        ' Each token is split at its first "=", so values may contain "="; tokens without "=" or
        ' starting with it are ignored, unknown keys are ignored, and a repeated key keeps its
        ' last value.
        For Each tab As String In stream.Split(ControlChars.Tab)
            Dim equalsIndex As Integer = tab.IndexOf("=")
            If (equalsIndex > 0) Then
                Dim key As String = tab.Substring(0, equalsIndex)
                Dim value As String = tab.Substring(equalsIndex + 1)

                Select Case key
                    Case _INJECTION_NAME
                        _name = value
                    Case _INJECTION_START_TIME
                        ' Int32.Parse throws on a malformed number, and fields parsed before it
                        ' keep their new values.
                        _startTime = Int32.Parse(value)
                    Case _INJECTION_STOP_TIME
                        _stopTime = Int32.Parse(value)

                    Case _INJECTION_STOP_VALID
                        ' Only the exact text "1" counts as valid; anything else reads as False.
                        _isStopTimeValid = (value = "1")

                    Case _INJECTION_END_TIME
                        _dissociationEndTime = Int32.Parse(value)
                    Case _INJECTION_END_VALID
                        _isDissociationEndTimeValid = (value = "1")
                    Case _INJECTION_TYPE
                        ' Enum.Parse matches case-sensitively and throws for a name InjectionType
                        ' does not declare; surrounding spaces are trimmed first.
                        _injectionType = CType([Enum].Parse(GetType(InjectionType), value.Trim), InjectionType)
                End Select
            End If
        Next
    End Sub

    'T100 - Evaluation Relevant
    Friend Sub SetInjectionType(ByVal injectionType As InjectionType)
        _injectionType = injectionType
    End Sub

#End Region

#Region "Public Properties"
    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property StartTime() As Single
        Get
            Return CSng(_startTime / 1000)
        End Get
    End Property

    ''' <summary>
    ''' Check IsStopTimeValid first; reading this while the flag is off throws InjectionTimeNotValid
    ''' rather than returning the stored 0 or -1.
    ''' </summary>
    Public ReadOnly Property StopTime() As Single
        Get
            If (_isStopTimeValid) Then
                Return CSng(_stopTime / 1000)
            Else
                Throw New DataManagementException(DataManagementExceptionType.InjectionTimeNotValid)
            End If
        End Get
    End Property

    Public ReadOnly Property IsStopTimeValid() As Boolean
        Get
            Return _isStopTimeValid
        End Get
    End Property

    ''' <summary>
    ''' Same rule as StopTime, guarded by IsDissociationEndTimeValid.
    ''' </summary>
    Public ReadOnly Property DissociationEndTime() As Single
        Get
            If (_isDissociationEndTimeValid) Then
                Return CSng(_dissociationEndTime / 1000)
            Else
                Throw New DataManagementException(DataManagementExceptionType.InjectionTimeNotValid)
            End If
        End Get
    End Property

    Public ReadOnly Property IsDissociationEndTimeValid() As Boolean
        Get
            Return _isDissociationEndTimeValid
        End Get
    End Property

    'T100 - Evaluation Relevant
    Public ReadOnly Property Type() As InjectionType
        Get
            Return _injectionType
        End Get
    End Property
#End Region

#Region " IDisposable Support "
    Private disposedValue As Boolean = False    ' To detect redundant calls
    ''' <summary>
    ''' Only the cycle reference is dropped; the cycle itself is not disposed, as every injection
    ''' extracted from it refers to the same cycle.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                _cycle = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Implemented Interface Members"
    ''' <summary>
    ''' Orders by raw start milliseconds, so sorting puts injections in time order and equal starts
    ''' compare as 0; anything not an InjectionItem, Nothing included, throws ArgumentException.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        If (TypeOf obj Is InjectionItem) Then
            Dim injection As InjectionItem = CType(obj, InjectionItem)
            Return Me._startTime.CompareTo(injection._startTime)
        Else
            Throw New ArgumentException("object is not an InjectionItem")
        End If
    End Function
#End Region
End Class
