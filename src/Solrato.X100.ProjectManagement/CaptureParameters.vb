Imports System.Globalization
Imports System.Text

''' <summary>
''' Wraps a WizardResult tree: a root "Wizard" node whose value is the wizard name, holding one
''' "Capture" node with flow rate, contact time, concentration, concentration unit,
''' stabilization period and comment entries.
''' </summary>
Public Class CaptureParameters
    Implements IDefaultParameter

    ''' <summary>
    ''' The whole tree lives in this one field, and every property reads it again on each call. The
    ''' field is Nothing when the tree-taking constructor was given Nothing.
    ''' </summary>
    Private _wizardResult As WizardResult
    ''' <summary>
    ''' "Capture" is used both as the node's key and as its value. TryParse checks for both, and
    ''' ResultsParameterId hands the same string out.
    ''' </summary>
    Private Const RESULTS As String = "Capture"
    Private Const RESULTS_FLOWRATE As String = "FlowRate"
    Private Const RESULTS_CONTACTTIME As String = "ContactTime"
    Private Const RESULTS_CONCENTRATION As String = "Concentration"
    Private Const RESULTS_CONCUNIT As String = "ConcentrationUnit"
    Private Const RESULTS_STABILIZATIONPERIOD As String = "StabilizationPeriod"
    Private Const RESULTS_COMMENT As String = "Comment"

    Public Sub New(ByVal wizardName As String, ByVal flowRate As Integer, ByVal contactTime As Integer, _
                   ByVal concentration As Double, ByVal concentrationUnit As String, _
                   ByVal stabilizationPeriod As Integer, ByVal comment As String)
        ' The root node's value is the wizard name, and WizardId returns it from there.
        _wizardResult = New WizardResult("Wizard", wizardName, ResultType.StringResult)
        Dim captureResults As New WizardResult(RESULTS, RESULTS, ResultType.StringResult)
        _wizardResult.AddSubResult(captureResults)

        captureResults.AddSubResult(New WizardResult(RESULTS_FLOWRATE, flowRate.ToString, ResultType.IntegerResult))
        captureResults.AddSubResult(New WizardResult(RESULTS_CONTACTTIME, contactTime.ToString, ResultType.IntegerResult))
        ' The invariant culture keeps the decimal separator a period, so 1.5 is stored as "1.5"
        ' and not "1,5". The Concentration getter parses it back with the same culture.
        captureResults.AddSubResult(New WizardResult(RESULTS_CONCENTRATION, concentration.ToString(NumberFormatInfo.InvariantInfo), ResultType.DoubleResult))
        captureResults.AddSubResult(New WizardResult(RESULTS_CONCUNIT, concentrationUnit, ResultType.StringResult))
        captureResults.AddSubResult(New WizardResult(RESULTS_STABILIZATIONPERIOD, stabilizationPeriod.ToString, ResultType.IntegerResult))
        captureResults.AddSubResult(New WizardResult(RESULTS_COMMENT, comment, True))
    End Sub

    ''' <summary>
    ''' Holds the given tree by reference; it may be Nothing (IsEmpty).
    ''' </summary>
    Public Sub New(ByVal wizardResults As WizardResult)
        _wizardResult = wizardResults
    End Sub

    Public ReadOnly Property FlowRate() As Integer
        Get
            ' Each numeric getter walks root, then "Capture", then its entry. It therefore needs a
            ' tree shaped like the one the first constructor builds.
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_FLOWRATE).IntegerValue
        End Get
    End Property

    Public ReadOnly Property ContactTime() As Integer
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_CONTACTTIME).IntegerValue
        End Get
    End Property

    Public ReadOnly Property Concentration() As Double
        Get
            Return Double.Parse(_wizardResult.GetResult(RESULTS).GetResult(RESULTS_CONCENTRATION).Value, NumberFormatInfo.InvariantInfo)
        End Get
    End Property

    Public ReadOnly Property ConcentrationUnit() As String
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_CONCUNIT).Value
        End Get
    End Property

    Public ReadOnly Property StabilizationPeriod() As Integer
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_STABILIZATIONPERIOD).IntegerValue
        End Get
    End Property

    Public ReadOnly Property Comment() As String Implements IDefaultParameter.Comment
        Get
            ' Text with no carriage return has each bare line feed widened, so "a" & vbLf & "b"
            ' becomes "a" & vbCrLf & "b". Text that already contains a carriage return is returned
            ' unchanged.
            Dim t As String = _wizardResult.GetResult(RESULTS).GetResult(RESULTS_COMMENT).Value
            If t.Contains(vbCr) = False Then
                t = t.Replace(vbLf, vbCrLf)
            End If
            Return t
        End Get
    End Property

    Public Shared ReadOnly Property ResultsParameterId() As String
        Get
            Return RESULTS
        End Get
    End Property

    ''' <summary>
    ''' True when the "Capture" node exists with the value "Capture", as the constructor writes it.
    ''' </summary>
    Public Shared Function TryParse(ByVal wizardResult As WizardResult) As Boolean
        ' AndAlso calls GetResult only after ContainsResult has found the node. The result is only
        ' a yes or no; no values are read out.
        Return wizardResult.ContainsResult(RESULTS) AndAlso wizardResult.GetResult(RESULTS).Value = RESULTS
    End Function

    Public Function Merge(ByVal otherParameter As IDefaultParameter) As WizardResult Implements IDefaultParameter.Merge
        ' Both trees go to the shared merge routine, and its result is returned as a new
        ' WizardResult. Neither parameter's field is reassigned here.
        Return Common.MergeDefaultParameters(_wizardResult, otherParameter.WizardResult)
    End Function

    Public ReadOnly Property WizardResult() As WizardResult Implements IDefaultParameter.WizardResult
        Get
            Return _wizardResult
        End Get
    End Property

    Public ReadOnly Property WizardId() As String Implements IDefaultParameter.WizardId
        Get
            ' This is the root value, which is the wizard name the first constructor was given.
            Return _wizardResult.Value
        End Get
    End Property

    Public ReadOnly Property FormattedResults() As String Implements IDefaultParameter.FormattedResults
        Get
            Dim sb As New StringBuilder
            Try
                ' Each line is written only for a value of zero or more, so a negative value drops
                ' its line. The order here is concentration, contact time, flow rate, then
                ' stabilization period.
                If Concentration >= 0 Then
                    sb.Append("Capture concentration: ")
                    ' For display, the number uses the current culture, unlike the invariant form
                    ' it is stored in.
                    sb.Append(Concentration.ToString())
                    sb.Append(" ")
                    sb.AppendLine(ConcentrationUnit)
                End If
                If ContactTime >= 0 Then
                    sb.Append("Contact time: ")
                    sb.Append(ContactTime.ToString)
                    sb.AppendLine(" s")
                End If
                If FlowRate >= 0 Then
                    sb.Append("Flow rate: ")
                    sb.Append(FlowRate.ToString)
                    sb.AppendLine(" µl/min")
                End If
                If StabilizationPeriod >= 0 Then
                    sb.Append("Stabilization period: ")
                    sb.Append(StabilizationPeriod.ToString)
                    sb.AppendLine(" s")
                End If
            Catch ex As Exception
                ' Any exception from the getters ends the whole text with this fixed message,
                ' including a missing node or a concentration that will not parse. Lines already
                ' built are discarded.
                Return "Error while generating results"
            End Try
            Return sb.ToString
        End Get
    End Property

    ''' <summary>
    ''' A number that is zero or greater counts as entered; the blank parameter holds zeros.
    ''' </summary>
    Public ReadOnly Property HaveEditedValues() As Boolean Implements IDefaultParameter.HaveEditedValues
        Get
            ' Checking for Nothing first returns False before any getter would walk a missing
            ' tree.
            If _wizardResult Is Nothing Then Return False
            ' Only values above zero count here. All zeros gives False, while a flow rate of 10
            ' with everything else zero gives True.
            Return Concentration > 0 OrElse ContactTime > 0 OrElse FlowRate > 0 OrElse StabilizationPeriod > 0
        End Get
    End Property

    Public Function IsEmpty() As Boolean Implements IDefaultParameter.IsEmpty
        ' An instance counts as empty only when it was built from a Nothing tree.
        Return _wizardResult Is Nothing
    End Function

End Class
