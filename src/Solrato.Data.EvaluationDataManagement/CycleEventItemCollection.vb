Option Explicit On

Imports System.Text
Imports Solrato.Data.DataManagementBase

''' <summary>
''' Represents a collection of cycleEvents.
''' </summary>
''' <remarks></remarks>
Public Class CycleEventItemCollection
  Inherits CycleEventItemCollectionBase

  Friend Sub New()
  End Sub

  Friend Sub OpenResultFile(ByVal resultBlockHandle As Integer, ByVal cycleNumber As Integer)
    Dim res As Integer                                  'Stores the return value when reading cycleEvents
    Dim eventId As Integer                              'Stores the event identity
    Dim parameters As String                            'Stores the event parameter
    Dim time As Integer                                 'Stores the event time
    Dim eventIndex As Integer = 0                       'Index Variable Temp

    ' Reads events by index until RecordNotFound or EndOfFile; other negative results throw. The
    ' 128-character buffer is rebuilt on every pass because the previous pass cut it short.
    While True
      'Reads the CycleEvent
      parameters = New String(Microsoft.VisualBasic.ControlChars.NullChar, 128)
      res = Bdata2.dRFLoadEvent(resultBlockHandle, cycleNumber, eventIndex, time, eventId, parameters, parameters.Length)
      If res < 0 Then
        If (res = CType(BDataError.RecordNotFound, BDataError)) Or _
           (res = CType(BDataError.EndOfFile, BDataError)) Then
          Exit While  'No event was found
        ElseIf res <> 0 Then
          Throw New BDataException(res, "dRFLoadEvent")
        End If
      End If

      'Resizes the parameters string
      parameters = parameters.Substring(0, res)
      ' On success, res is the number of parameter characters written, and the buffer has been
      ' cut to that length.
      Me.Add(New CycleEventItem(time, eventId, parameters))
      eventIndex += 1
    End While

  End Sub

  Friend Sub SaveEvaluationFile(ByVal storageHandle As Integer)

    ' The stream is a version line "2" followed by one event per line, with no trailing line
    ' feed. An empty collection saves just "2" and a line feed.
    Dim allCyclesEvents As String = "2" & Microsoft.VisualBasic.ControlChars.Lf              'Stores the entire cycleEvents
    Dim cycleEvents As New StringBuilder     'Stores cycleEvents, which are separated by line feeds
    Dim cycleEventItem As CycleEventItem

    For Each cycleEventItem In MyBase._cycleEvents
      If cycleEvents.Length > 0 Then
        cycleEvents.Append(Microsoft.VisualBasic.ControlChars.Lf)
      End If
      cycleEvents.Append(cycleEventItem.GetSaveStream)
    Next

    allCyclesEvents += cycleEvents.ToString

    Util.SaveStream(storageHandle, "EventLog", allCyclesEvents)

  End Sub

  Friend Sub OpenEvaluationOldT100File(ByVal storageHandle As Integer)
    'Reads cycleEvents
    Dim allCyclesEvents As String = ""
    ' The first line holds the version and is dropped without checking. A stream with no line
    ' feed is kept whole.
    Util.LoadStream(storageHandle, "EventLog", allCyclesEvents)

    'Eliminates version
    allCyclesEvents = allCyclesEvents.Substring(allCyclesEvents.IndexOf(Microsoft.VisualBasic.ControlChars.Lf) + 1)

    Dim cycleEvents As String()

    'Gets each single cycleEvent
    cycleEvents = allCyclesEvents.Split(Microsoft.VisualBasic.ControlChars.Lf)

    ' Empty lines, including the single one an empty stream gives, are skipped.
    For Each cycleEvent As String In cycleEvents
      'Checks that the cycleEvents are not empty
      If Not cycleEvent.Equals("") Then
        Dim cycleEventItem As New CycleEventItem()
        cycleEventItem.ParseSaveStream(cycleEvent)
        Me.Add(cycleEventItem)
      End If
    Next
  End Sub

  Friend Sub OpenEvaluationFile(ByVal storageHandle As Integer)
    'Reads cycleEvents
    Dim allCyclesEvents As String = ""     'Stores all cycleEvents
    Util.LoadStream(storageHandle, "EventLog", allCyclesEvents)

    'Eliminates version
    allCyclesEvents = allCyclesEvents.Substring(allCyclesEvents.IndexOf(Microsoft.VisualBasic.ControlChars.Lf) + 1)

    Dim cycleEvents As String()         'Stores each single cycleEvent as Array

    'Gets each single cycleEvent
    cycleEvents = allCyclesEvents.Split(Microsoft.VisualBasic.ControlChars.Lf)

    ' As in the old-file reader, empty lines are skipped; every other line is passed to
    ' ParseSaveStream.
    For Each cycleEvent As String In cycleEvents
      If Not cycleEvent.Equals("") Then
        Dim cycleEventItem As New CycleEventItem()
        cycleEventItem.ParseSaveStream(cycleEvent)
        Me.Add(cycleEventItem)
      End If
    Next
  End Sub

  Public Shadows Function Item(ByVal index As Integer) As CycleEventItem
    Return DirectCast(Me._cycleEvents(index), CycleEventItem)
  End Function

End Class
