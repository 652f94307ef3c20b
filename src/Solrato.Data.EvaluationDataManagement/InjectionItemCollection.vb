' Holds the injections of one cycle in a list, filled either by scanning the cycle's events or by
' loading an "Injections" stream from evaluation storage. The stream is a first line followed by
' one InjectionItem.GetSaveStream line per injection, joined by line feeds, and both loaders
' discard that first line before parsing. Loading appends to what the list already holds. Dispose
' also disposes each contained injection.
Imports System.IO

Imports Solrato.Data.DataManagementBase


Public Class InjectionItemCollection
    Implements IEnumerable
    Implements IDisposable

#Region " Private Operations "
    Private _injections As List(Of InjectionItem)

    Private disposedValue As Boolean = False    ' To detect redundant calls
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If _injections IsNot Nothing Then
                    For Each injection As InjectionItem In _injections
                        injection.Dispose()
                    Next
                    ' With the list released, any later call other than Dispose fails;
                    ' disposedValue makes a second Dispose do nothing.
                    _injections = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub
#End Region

#Region " Constructor "
    Friend Sub New()
        _injections = New List(Of InjectionItem)()
    End Sub
#End Region

#Region " Friend Operations "
    ' called within Cycle
    Friend Sub ExtractInjections(ByVal cycle As CycleItem)
        Debug.Assert(Not cycle Is Nothing)

        If (cycle.CycleEvents.Count = 0) Then Exit Sub

        ' find in cycle events
        Dim i As Integer = 0
        For Each cycleEvent As CycleEventItem In cycle.CycleEvents
            If (cycleEvent.EventId = 33) Then
                Dim injectionName As String = cycleEvent.GetParameter("i")
                If (injectionName.Length = 0) Then
                    ' The number counts every injection added so far, named or not, so an unnamed
                    ' third injection becomes "Injection 3".
                    injectionName = "Injection " & CStr(_injections.Count + 1)
                End If

                _injections.Add(New InjectionItem(cycle, i, injectionName))
            End If
            ' Incremented for every event, not only id 33 ones, so i stays the current event's
            ' position in CycleEvents, which InjectionItem needs to start its forward scan.
            i += 1
        Next
    End Sub

    Friend Sub SaveEvaluationFile(ByVal storageHandle As Integer)
        Dim stream As String = "1" & ControlChars.Lf

        Dim str As New Text.StringBuilder
        For Each injection As InjectionItem In _injections
            ' Separators go only between entries, so there is no trailing line feed; an empty
            ' collection saves just "1" and a line feed.
            If (str.Length > 0) Then str.Append(ControlChars.Lf)
            str.Append(injection.GetSaveStream)
        Next
        stream &= str.ToString

        ' save curve level property substream as single stream
        Util.SaveStream(storageHandle, "Injections", stream)
    End Sub

    'T100
    Friend Sub OpenEvaluationOldT100File(ByVal cycle As CycleItem, ByVal storageHandle As Integer)
        ' read curve level property substream as single stream
        Dim stream As String = ""
        Util.LoadStream(storageHandle, "Injections", stream)
        ' With no line feed in the stream, IndexOf returns -1 and the whole stream is kept and
        ' parsed as entries.
        stream = stream.Substring(stream.IndexOf(ControlChars.Lf) + 1)

        ' parse stream
        For Each entry As String In stream.Split(ControlChars.Lf)
            ' Empty entries, for example from an empty stream, are skipped so no blank injection
            ' is added.
            If Not (entry.Equals("")) Then
                ' add injection
                Dim injection As New InjectionItem(cycle)
                injection.ParseSaveStream(entry)

                _injections.Add(injection)
            End If
        Next
    End Sub

    Friend Sub OpenEvaluationFile(ByVal cycle As CycleItem, ByVal storageHandle As Integer)
        ' read curve level property substream as single stream
        Dim stream As String = ""
        Util.LoadStream(storageHandle, "Injections", stream)
        stream = stream.Substring(stream.IndexOf(ControlChars.Lf) + 1)
        If (stream.Length = 0) Then Exit Sub

        ' parse stream
        For Each entry As String In stream.Split(ControlChars.Lf)
            ' add injection
            Dim injection As New InjectionItem(cycle)
            ' Empty entries are not skipped here. A stream holding only the version line
            ' loads as an empty list.
            injection.ParseSaveStream(entry)

            _injections.Add(injection)
        Next
    End Sub
#End Region

#Region " Public Operations "
    'Implements IEnumerable 
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _injections.GetEnumerator
    End Function

    ''' <summary>
    ''' A linear search returning the first exact name match; an injection sharing a name with an
    ''' earlier one cannot be reached through this property.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal injectionName As String) As InjectionItem
        Get
            For Each injection As InjectionItem In _injections
                If (injection.Name = injectionName) Then
                    Return injection
                End If
            Next

            'No exception if item does not exist
            Return Nothing
        End Get
    End Property

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
