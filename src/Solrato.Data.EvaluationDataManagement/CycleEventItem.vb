' Represents one cycle event that holds a time, an event id and a parameter string, filled either
' by the constructor or by parsing a stored line.
Option Explicit On
Option Strict On

Imports Solrato.Data.DataManagementBase

''' <summary>
''' Represents an Evaluation Control cycleEvent.
''' CycleEvents are created automatically by the
''' system, and describe a significant event for
''' the process.
''' </summary>
''' <remarks></remarks>
Public Class CycleEventItem
  Inherits CycleEventItemBase

  Friend Sub New()
    MyBase.New()
  End Sub

  Friend Sub New(ByVal eventTime As Integer, ByVal eventId As Integer, ByVal eventParameters As String)
    MyBase.New()
    MyBase._time = eventTime
    MyBase._eventId = eventId
    MyBase._parameters = eventParameters
  End Sub

  Friend Sub OpenEvaluationFile(ByVal cycleEventStream As String, ByVal streamVersion As Integer, ByVal cycle As CycleItem)
    Try
      Dim index As Integer = cycleEventStream.IndexOf(";"c)
      Dim index2 As Integer = cycleEventStream.IndexOf(";"c, index + 1)
      ' The line is read as one leading character, then time, ";", id, ";" and parameters:
      ' "x120;14;t=25" gives time 120, id 14 and "t=25"; a missing ";" or a non-numeric field is
      ' reported as InvalidFileFormat.
      MyBase._time = CType(cycleEventStream.Substring(1, index - 1), Integer)
      MyBase._eventId = CType(cycleEventStream.Substring(index + 1, index2 - index - 1), Integer)
      MyBase._parameters = cycleEventStream.Substring(index2 + 1)
    Catch ex As Exception
      Throw New DataManagementException(DataManagementExceptionType.InvalidFileFormat)
    End Try
  End Sub

  Friend Overloads Sub ParseSaveStream(ByVal stream As String)
    MyBase.ParseSaveStream(stream)
  End Sub

End Class
