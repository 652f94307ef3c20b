' Loads, saves, recalculates and copies the report points of a curve, and records for each one
' whether its relative response comes from another report point, and from which one.
' ReportPointItemCollection reads points in one of two ways: from a binary result block, stepping
' through indices until the loader returns -66, or from a text stream that holds a version line
' followed by one line per point. It writes that same layout back: a version line, then one line
' per point with fields separated by tabs. Each item appends its two extra fields after the base
' class's fields, so ParseSaveStream reads them from the end of the line. Items keep a reference
' to their curve, and SetCurve and Clone point them at another curve.
Imports System.Text

Imports Solrato.Data.DataManagementBase

#Region "Class ReportPointItem"

Public Class ReportPointItem
    Inherits ReportPointItemBase


    'Calculated response using other report point flag
    '-1 -> responses calculated using other report point
    ' 0 -> responses was not calculated using other report point
    Private _relativeReponseCalculatedUsingOtherReportPoint As Boolean

    'Report point name used for the calculation of the relative response
    Private _relativeResponseReportPoint As String

    ''' <summary>
    ''' Builds an empty item for the given curve, which the collection loaders and Clone then fill
    ''' from a file or by copying.
    ''' </summary>
    Friend Sub New(ByVal curve As CurveItemBase)
        MyBase.New(curve)
    End Sub

    ''' <summary>
    ''' In VB, a Nothing string compares equal to "", so both Nothing and "" clear the flag and
    ''' store "" as the name, while any other text sets the flag and keeps that name.
    ''' </summary>
    Friend Sub New(ByVal curve As CurveItem, ByVal name As String, ByVal time As Double, ByVal window As Double, ByVal baseline As Boolean, ByVal relRespRpt As String)
        MyBase.New(name, time, window, baseline, curve)

        'Relative response calculated using other report point
        If relRespRpt = "" Then
            _relativeReponseCalculatedUsingOtherReportPoint = False
            _relativeResponseReportPoint = ""
        Else
            _relativeReponseCalculatedUsingOtherReportPoint = True
            _relativeResponseReportPoint = relRespRpt
        End If
    End Sub

#Region "Manage and Evaluation Data Save File"

    ''' <summary>
    ''' Reads point number reportPointIndex of curve curveIndex from the result block and returns 0,
    ''' or returns -66 when no point exists at that index. The collection's loop treats -66 as its
    ''' end. The flag is reset here, but the name of the other report point is left unchanged.
    ''' </summary>
    Friend Function OpenResultFile(ByVal resultBlockHandle As Integer, ByVal curveIndex As Integer, ByVal reportPointIndex As Integer) As Integer

        'Reset flags
        _relativeReponseCalculatedUsingOtherReportPoint = False

        'Start report point name
        _name = New String(ChrW(0), 1024) 'Maximum 1024 characters

        'Open report point from file
        Dim isBaseline As Integer
        ' The name is pre-filled with 1024 null characters to give the loader a buffer to write
        ' into. A non-negative return value is then used as the name's length to cut that buffer
        ' down, so a return of 5 keeps the first 5 characters.
        Dim bdataResult As Integer = Bdata2.dRFLoadRPoint(resultBlockHandle, curveIndex, reportPointIndex, _time, _window, isBaseline, _name, _name.Length)


        'Error handling
        If bdataResult < 0 Then
            Select Case bdataResult
                ' -66 is handed back to the caller instead of being thrown, so the caller can stop
                ' looping over indices; any other negative code becomes a BDataException.
                Case Is = -66   '?File not found?
                    'Not an error, but mark end of report point
                    Return -66
                Case Else
                    Throw New BDataException(bdataResult, "dRFLoadRPoint")
            End Select
        End If

        'Truncate to real rpt name
        _name = _name.Substring(0, bdataResult)

        ' Any nonzero value the loader returns, such as 1 or -1, counts as a baseline point.
        _isBaseline = Not (isBaseline = 0)

        Return 0

    End Function

    ''' <summary>
    ''' Splits one line on tabs: field 0 is the time, 1 the window, 2 the baseline flag, 3 the name,
    ''' 5 the relative-response flag and 6 the other point's name; field 4 is not read. Val returns
    ''' 0 for text that is not a number, so a bad number becomes 0 rather than an error. A line with
    ''' fewer than seven fields raises an exception, which is turned into InvalidFileFormat.
    ''' </summary>
    Friend Sub OpenEvaluationFile(ByVal reportPointStream As String, ByVal streamVersion As Integer, ByVal curve As CurveItem)
        'No file with report point older than stream version .qua RC6
        'or .igr RC6

        Dim rptPointInfo() As String

        _curve = curve

        Try
            rptPointInfo = reportPointStream.Split(New Char(0) {ControlChars.Tab})
            _time = Val(rptPointInfo(0))
            _window = Val(rptPointInfo(1))
            _isBaseline = Not (Val(rptPointInfo(2)) = 0)
            _name = rptPointInfo(3)
            _relativeReponseCalculatedUsingOtherReportPoint = Not (Val(rptPointInfo(5)) = 0)
            _relativeResponseReportPoint = rptPointInfo(6)
        Catch ex As Exception
            Throw New DataManagementException(DataManagementExceptionType.InvalidFileFormat)
        End Try

    End Sub

    ''' <summary>
    ''' Adds two tab-led fields after the base stream: "-1" or "0" for the flag, then the other
    ''' point's name. A set flag with the name "R1" adds "\t-1\tR1", and ParseSaveStream reads these
    ''' back as the last two fields.
    ''' </summary>
    Friend Function GetSaveStream() As String

        Dim saveFileStream As New StringBuilder

        saveFileStream.Append(MyBase.GetSaveStream())

        saveFileStream.Append(ControlChars.Tab)
        saveFileStream.Append(IIf(_relativeReponseCalculatedUsingOtherReportPoint = True, "-1", "0"))
        saveFileStream.Append(ControlChars.Tab)
        saveFileStream.Append(_relativeResponseReportPoint)

        Return saveFileStream.ToString

    End Function

    ''' <summary>
    ''' The base class parses the leading fields first. The flag and name are then taken from the
    ''' last two fields, so their position follows the line's length rather than a fixed index. Any
    ''' flag text other than "0" counts as set. With fewer than six fields, the flag is cleared and
    ''' the name keeps its previous value.
    ''' </summary>
    Friend Sub ParseSaveStream(ByVal stream As String)
        Dim rptPointInfo() As String

        MyBase.ParseSaveStream(stream)

        'Make sure we do not crash if first flags were not saved
        'Note, this is in case we end up saving file in future with more or less information
        rptPointInfo = stream.Split(ControlChars.Tab)
        If rptPointInfo.Length >= 6 Then
            'Relative response calculated using other report point
            _relativeReponseCalculatedUsingOtherReportPoint = Not (rptPointInfo(rptPointInfo.Length - 2) = "0")
            'Report point name used for the calculation of the relative response
            _relativeResponseReportPoint = rptPointInfo(rptPointInfo.Length - 1)
        Else
            _relativeReponseCalculatedUsingOtherReportPoint = False
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Time and window are saved before the base calculation because it may move the time. If the
    ''' time moved by more than half the window, the old values are restored and the result is
    ''' marked invalid, for example a window of 10 with the time moving from 100 to 106, since 6
    ''' &gt; 5. The method still returns True in that case.
    ''' </summary>
    Protected Overrides Function CalculateReportPoint(ByVal isBaselineDefined As Boolean, ByVal baselineAbsoluteRepsonse As Double) As Boolean
        Dim currentTime As Double
        Dim currentWindow As Double
        Dim success As Boolean

        currentTime = _time
        currentWindow = _window

        success = MyBase.CalculateReportPoint(isBaselineDefined, baselineAbsoluteRepsonse)

        If success = True Then
            If Math.Abs(currentTime - _time) > currentWindow / 2 Then
                'Time was changed because window doesn't fit the curve
                'do not change current window and time
                _time = currentTime
                _window = currentWindow
                _calculatedData.isRelativeResponseValid = False
                _calculatedData.isReportPointValid = False
            End If
        End If
        Return success
    End Function

    Friend Sub SetCurve(ByVal curve As CurveItemBase)
        _curve = curve
    End Sub

#Region "Clone ReportPointItem"

    ''' <summary>
    ''' The new item is attached to the curve passed in, not to this item's curve. Name, time,
    ''' window, baseline, the listed calculated values and both relative-response fields are copied
    ''' field by field.
    ''' </summary>
    Public Function Clone(ByVal curve As CurveItemBase) As ReportPointItem

        Dim rp As ReportPointItem = New ReportPointItem(curve)

        rp._name = Me._name
        rp._isBaseline = Me._isBaseline
        rp._window = Me._window
        rp._time = Me._time

        rp._calculatedData.isReportPointValid = Me._calculatedData.isReportPointValid
        rp._calculatedData.absoluteResponse = Me._calculatedData.absoluteResponse
        rp._calculatedData.relativeResponse = Me._calculatedData.relativeResponse
        rp._calculatedData.isRelativeResponseValid = Me._calculatedData.isRelativeResponseValid
        rp._calculatedData.slope = Me._calculatedData.slope
        rp._calculatedData.standardDeviation = Me._calculatedData.standardDeviation
        rp._calculatedData.linearRegressionStandardDeviation = Me._calculatedData.linearRegressionStandardDeviation
        rp._calculatedData.signalQuality = Me._calculatedData.signalQuality

        rp._relativeReponseCalculatedUsingOtherReportPoint = Me._relativeReponseCalculatedUsingOtherReportPoint
        rp._relativeResponseReportPoint = Me._relativeResponseReportPoint

        Return rp

    End Function
#End Region

    ''' <summary>
    ''' The validity flag is cleared first, so every early exit leaves the relative response
    ''' invalid. On success, the relative response is this point's absolute response minus the other
    ''' point's, for example 250 − 200 = 50.
    ''' </summary>
    Friend Sub CalculateRelativeResponseUsingOtherReportPoint(ByVal otherRpt As ReportPointItem)

        _calculatedData.isRelativeResponseValid = False

        'If current report point not defined
        If Me.IsValid = False Then
            Exit Sub
        End If

        'If other report point not defined
        If otherRpt Is Nothing = True Then
            Exit Sub
        End If
        If otherRpt.IsValid = False Then
            Exit Sub
        End If

        'Calculate relative response as absolute response difference between two report points
        _calculatedData.relativeResponse = Me.AbsoluteResponse - otherRpt.AbsoluteResponse
        _calculatedData.isRelativeResponseValid = True

    End Sub

    ' Used when saving the ERM file.
    Friend ReadOnly Property RelativeReponseCalculatedUsingOtherReportPoint() As Boolean
        Get
            Return _relativeReponseCalculatedUsingOtherReportPoint
        End Get
    End Property
    Friend ReadOnly Property RelativeResponseReportPoint() As String
        Get
            Return _relativeResponseReportPoint
        End Get
    End Property

    ''' <summary>
    ''' Hides the base property so callers get a CurveItem. CType throws if the stored curve is a
    ''' CurveItemBase that is not a CurveItem, which SetCurve allows.
    ''' </summary>
    Public Shadows ReadOnly Property Curve() As CurveItem
        Get
            Return CType(_curve, CurveItem)
        End Get
    End Property

End Class

#End Region


#Region "Class ReportPointItemCollection"

Public Class ReportPointItemCollection
    Inherits ReportPointItemCollectionBase

    Friend Sub New()
        MyBase.New()
    End Sub

#Region "Manage and Evaluation Data Save File"

    ''' <summary>
    ''' Creates a new item for each index 0, 1, 2 and so on until the loader reports -66. An item
    ''' that the list rejects as already existing is dropped, and the index still moves on; any
    ''' other DataManagementException is passed up.
    ''' </summary>
    Friend Sub OpenResultFile(ByVal curve As CurveItem, ByVal resultBlockHandle As Integer, ByVal curveIndex As Integer)
        Dim myReportPoint As ReportPointItem
        Dim rptIdx As Integer = 0

        Do
            myReportPoint = New ReportPointItem(curve)

            Dim result As Integer = myReportPoint.OpenResultFile(resultBlockHandle, curveIndex, rptIdx)

            If result = -66 Then
                Exit Do
            End If

            Try
                _reportPoints.Add(myReportPoint)
            Catch ex As DataManagementException
                If ex.Type <> DataManagementExceptionType.ReportPointItemAlreadyExist Then
                    Throw
                End If
            End Try

            rptIdx += 1
        Loop

    End Sub

    ''' <summary>
    ''' Points are joined with line feeds and no trailing one. The version line "1" is put in front
    ''' only after the loop, so the separator check sees only point lines. An empty collection
    ''' writes "1" followed by a line feed.
    ''' </summary>
    Friend Sub SaveEvaluationFile(ByVal storageHandle As Integer)

        Dim stream As New Text.StringBuilder

        For Each rpt As ReportPointItem In _reportPoints
            If stream.Length > 0 Then stream.Append(ControlChars.Lf)
            stream.Append(rpt.GetSaveStream())
        Next
        stream.Insert(0, "1" & ControlChars.Lf)

        Util.SaveStream(storageHandle, FileHandlingsConstants.STREAM_RPOINTS, stream.ToString())
    End Sub

    Friend Sub OpenEvaluationFile(ByVal curve As CurveItem, ByVal storageHandle As Integer)
        'No file with reportPoint older than stream version .qua RC6
        'or .igr RC6
        Dim reportPointFileStream As String = ""

        ' The version line is skipped by cutting at the first line feed. If there is none, IndexOf
        ' returns -1 and Substring(0) keeps the whole text, which is then parsed as point lines.
        Util.LoadStream(storageHandle, FileHandlingsConstants.STREAM_RPOINTS, reportPointFileStream)
        'Skip stream version
        reportPointFileStream = reportPointFileStream.Substring(reportPointFileStream.IndexOf(ControlChars.Lf) + 1)

        'Retrieve reportPoint stream and create corresponding report point item
        Dim myReportPoint As ReportPointItem
        ' Empty lines, such as one left by a trailing line feed, are skipped. Every other line
        ' becomes a new item through ParseSaveStream and is added through Add.
        For Each rptPointStream As String In reportPointFileStream.Split(New Char(0) {ControlChars.Lf})
            If rptPointStream.Length > 0 Then
                myReportPoint = New ReportPointItem(curve)
                myReportPoint.ParseSaveStream(rptPointStream)
                Add(myReportPoint)
            End If
        Next
    End Sub

    Friend Sub OpenEvaluationOldT100File(ByVal curve As CurveItem, ByVal storageHandle As Integer)
        'No file with reportPoint older than stream version .qua RC6
        'or .igr RC6
        Dim reportPointFileStream As String = ""
        Dim versionEndIdx As Integer

        Util.LoadStream(storageHandle, FileHandlingsConstants.STREAM_RPOINTS, reportPointFileStream)
        'Skip stream version
        versionEndIdx = reportPointFileStream.IndexOf(ControlChars.Lf)
        ' Unlike OpenEvaluationFile, a stream with no line feed at all loads no points.
        If versionEndIdx < 0 Then
            Exit Sub
        End If
        reportPointFileStream = reportPointFileStream.Substring(versionEndIdx + 1)

        'Retrieve reportPoint stream and create corresponding report point item
        Dim myReportPoint As ReportPointItem
        For Each rptPointStream As String In reportPointFileStream.Split(New Char(0) {ControlChars.Lf})
            If rptPointStream.Length > 0 Then
                myReportPoint = New ReportPointItem(curve)
                myReportPoint.ParseSaveStream(rptPointStream)
                Add(myReportPoint)
            End If
        Next
    End Sub
#End Region

#Region "Collection handling"
    Default Public Overloads ReadOnly Property Item(ByVal reportPointName As String) As ReportPointItem
        Get
            Return CType(MyBase.ItemNoException(reportPointName), ReportPointItem)
        End Get
    End Property

    Friend Overloads Sub Remove(ByVal rptName As String)
        MyBase.Remove(rptName)
    End Sub

    Friend Overloads Sub Add(ByVal rpt As ReportPointItem)
        MyBase.Add(rpt)
    End Sub

    ''' <summary>
    ''' Points every item in the collection at the given curve.
    ''' </summary>
    Friend Sub SetCurve(ByVal curve As CurveItemBase)
        For Each rpt As ReportPointItem In _reportPoints
            rpt.SetCurve(curve)
        Next
    End Sub
#End Region

#Region "Clone ReportPointItemCollection"

    ''' <summary>
    ''' Builds a new collection of item clones, all attached to the given curve.
    ''' </summary>
    Public Function Clone(ByVal curve As CurveItemBase) As ReportPointItemCollection

        Dim clonedRpts As New ReportPointItemCollection

        For Each rpt As ReportPointItem In _reportPoints
            clonedRpts.Add(rpt.Clone(curve))
        Next
        Return clonedRpts


    End Function
#End Region

End Class

#End Region
