' Classifies each report point's residual binding as None, Selective or General and supplies the
' matching label and colour for plotting. The constructor computes every classification once
' through CreateMarkers, using caller-supplied delegates for each curve's cut-off and each report
' point's baseline difference. The results are stored by a key built from file number, cycle name
' and curve name. GetMarkerText and GetMarkerColor look a point up by that key, so callers must
' build tags in the same format.
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.DataManagementBase
Imports System.Drawing

Friend Class ResidualBinding

    Public Const RESIDUAL_BINDING_TEXT As String = "Residual Binding"

    Private Const _NONE_TEXT As String = "None"
    Private Const _SELECTIVE_TEXT As String = "Selective"
    Private Const _GENERAL_TEXT As String = "General"
    Private ReadOnly _residualBindingMarkers As Dictionary(Of String, ResidualBindingMarker)

    Private Shared ReadOnly _noneColor As Color = Drawing.Color.ForestGreen
    Private Shared ReadOnly _selectiveColor As Color = Drawing.Color.Blue
    Private Shared ReadOnly _generalColor As Color = Drawing.Color.Red

    ''' <summary>
    ''' Returns the cut-off for a curve; a NaN Level leaves that curve out of the channel count.
    ''' </summary>
    Public Delegate Function GetCutOffDelegate(ByVal curveName As String) As CutOff
    ''' <summary>
    ''' Returns False when no baseline difference is available for the report point; otherwise the
    ''' value is written to the ByRef argument.
    ''' </summary>
    Public Delegate Function GetBaselineDifferenceDelegate(ByVal reportPoint As ReportPointItem, ByRef value As Single) As Boolean


    Public Sub New(ByVal getCutOffDelegate As GetCutOffDelegate, _
                   ByVal getBaselineDifference As GetBaselineDifferenceDelegate, _
                   ByVal reportPoints As IEnumerable(Of ReportPointItem))

        _residualBindingMarkers = CreateMarkers(getCutOffDelegate, getBaselineDifference, reportPoints)

    End Sub

    'group report points
    Private Shared Function CreateMarkers(ByVal getCutOff As GetCutOffDelegate, _
                                            ByVal getBaselineDifference As GetBaselineDifferenceDelegate, _
                                            ByVal reportPoints As IEnumerable(Of ReportPointItem)) As Dictionary(Of String, ResidualBindingMarker)

        Dim markers As New Dictionary(Of String, ResidualBindingMarker)()

        ' Points are grouped by file and cycle, and one marker is decided for the whole group.
        For Each reportPointsCycle As IGrouping(Of String, ReportPointItem) In reportPoints.ToLookup(Function(r) CreateFileCycleTag(r))
            Dim totalChannelOntoChip As Integer = 0
            Dim totalChannelWithBoundReportPoints As Integer = 0
            For Each reportPoint As ReportPointItem In reportPointsCycle
                Dim curveCutOff As CutOff = getCutOff(reportPoint.Curve.Name)
                ' Only curves with a numeric cut-off level count as channels; when
                ' getBaselineDifference returns False the channel is still counted, but not as
                ' bound.
                If Not Double.IsNaN(curveCutOff.Level) Then

                    Dim baselineDiff As Single
                    If getBaselineDifference(reportPoint, baselineDiff) AndAlso baselineDiff >= curveCutOff.Level Then
                        totalChannelWithBoundReportPoints += 1
                    End If
                    totalChannelOntoChip += 1
                End If
            Next

            Dim marker As ResidualBindingMarker
            ' With 3 counted channels, for example, 0 bound gives None, 3 bound gives General, and
            ' 1 or 2 bound give Selective. A cycle with no counted channels gets None.
            If totalChannelWithBoundReportPoints = 0 Then
                marker = ResidualBindingMarker.None
            ElseIf totalChannelWithBoundReportPoints = totalChannelOntoChip Then
                marker = ResidualBindingMarker.General
            Else
                marker = ResidualBindingMarker.Selective
            End If

            ' Every point of the group receives the same marker, including those whose cut-off was
            ' NaN; a repeated curve name within one file and cycle makes Add throw.
            For Each reportPoint As ReportPointItem In reportPointsCycle
                markers.Add(CreateFileCycleCurveNameTag(reportPoint), marker)
            Next
        Next

        Return markers
    End Function

    Private Shared Function CreateFileCycleTag(ByVal reportPoint As ReportPointItem) As String
        Return reportPoint.Curve.Cycle.FileNumber & "-" & reportPoint.Curve.Cycle.Name
    End Function

    ''' <summary>
    ''' The key format is 'FileNumber-CycleName:CurveName', which is the form pointTag must take.
    ''' </summary>
    Private Shared Function CreateFileCycleCurveNameTag(ByVal reportPoint As ReportPointItem) As String
        Return reportPoint.Curve.Cycle.FileNumber & "-" & _
               reportPoint.Curve.Cycle.Name & ":" & _
               reportPoint.Curve.Name
    End Function

    Public Function GetMarkerText(ByVal pointTag As String) As String

        Dim marker As ResidualBindingMarker = ResidualBindingMarker.None
        ' Unknown tags fall back to None instead of raising an error.
        If Not _residualBindingMarkers.TryGetValue(pointTag, marker) Then
            marker = ResidualBindingMarker.None
        End If

        Return GetText(marker)
    End Function

    Public Function GetMarkerColor(ByVal pointTag As String) As Color

        Dim marker As ResidualBindingMarker = ResidualBindingMarker.None
        If Not _residualBindingMarkers.TryGetValue(pointTag, marker) Then
            marker = ResidualBindingMarker.None
        End If

        Return GetColor(marker)
    End Function

    Private Shared Function GetText(ByVal marker As ResidualBindingMarker) As String
        Select Case marker
            Case ResidualBindingMarker.Selective
                Return _SELECTIVE_TEXT
            Case ResidualBindingMarker.General
                Return _GENERAL_TEXT
            Case Else
                Return _NONE_TEXT
        End Select
    End Function

    Private Shared Function GetColor(ByVal marker As ResidualBindingMarker) As Color
        Select Case marker
            Case ResidualBindingMarker.Selective
                Return _selectiveColor
            Case ResidualBindingMarker.General
                Return _generalColor
            Case Else
                Return _noneColor
        End Select
    End Function


End Class
