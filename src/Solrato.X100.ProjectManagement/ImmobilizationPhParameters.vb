' Holds a wizard's immobilization pH settings as a WizardResult tree. The root's value is the
' wizard name; it has one child keyed "immobilization" whose value is that same key, and under
' that child are leaves for pH, flow rate, buffer name and comment. One constructor builds this
' tree from plain values, and the other adopts an existing tree, which TryParse can check first.
' Every property reads back through the same two-level lookup. The IDefaultParameter members
' expose, merge, format and test the tree, and the static helpers format and validate pH text.
Imports Solrato.X100.SharedModules

Public Class ImmobilizationPhParameters
    Implements IDefaultParameter

#Region "Conditions, results and place holders  identifiers"

    ''' <summary>
    ''' This root is shared by every property. Only IsEmpty and HaveEditedValues check it for
    ''' Nothing; the other members dereference it directly.
    ''' </summary>
    Private _wizardResult As WizardResult

    Private Const RESULTS As String = "immobilization"
    Private Const RESULTS_pHVALUE As String = "pHValue"
    Private Const RESULTS_FLOWRATE As String = "FlowRate"
    Private Const RESULTS_BUFFERNAME As String = "BufferName"
    Private Const RESULTS_COMMENT As String = "Comment"
#End Region


    Public Sub New(ByVal wizardName As String, ByVal bufferName As String, ByVal pHValue As Single, ByVal flowRate As Integer, ByVal comment As String)
        _wizardResult = New WizardResult("Wizard", wizardName, ResultType.StringResult)
        Dim control As New WizardResult(RESULTS, RESULTS, ResultType.StringResult)
        _wizardResult.AddSubResult(control)

        ' The pH is written with invariant culture, so a value of 7.4 is stored as "7.4" even
        ' where the current culture uses a decimal comma.
        control.AddSubResult(New WizardResult(RESULTS_pHVALUE, pHValue.ToString(System.Globalization.NumberFormatInfo.InvariantInfo), ResultType.DoubleResult))
        control.AddSubResult(New WizardResult(RESULTS_FLOWRATE, flowRate.ToString, ResultType.IntegerResult))
        control.AddSubResult(New WizardResult(RESULTS_BUFFERNAME, bufferName.ToString, True))
        control.AddSubResult(New WizardResult(RESULTS_COMMENT, comment, True))

    End Sub

    Public Sub New(ByVal wizardResults As WizardResult)
        _wizardResult = wizardResults
    End Sub

    Public ReadOnly Property pHValue() As Double
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_pHVALUE).DoubleValue
        End Get
    End Property
    Public ReadOnly Property BufferName() As String
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_BUFFERNAME).Value
        End Get
    End Property
    Public ReadOnly Property FlowRate() As Integer
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_FLOWRATE).IntegerValue
        End Get
    End Property
    Public ReadOnly Property Comment() As String Implements IDefaultParameter.Comment
        Get
            Dim str As String = _wizardResult.GetResult(RESULTS).GetResult(RESULTS_COMMENT).Value
            ' Bare LF breaks become CRLF, so "a" LF "b" turns into "a" CR LF "b". If the text
            ' already contains any CR, it is returned as stored, so existing CRLF pairs are not
            ' doubled.
            If Not str.Contains(ControlChars.Cr) Then
                str = str.Replace(ControlChars.Lf, ControlChars.CrLf)
            End If
            Return str
        End Get
    End Property

    Public Shared ReadOnly Property ResultsParameterId() As String
        Get
            Return ImmobilizationPhParameters.RESULTS
        End Get
    End Property

    Public Shared Function TryParse(ByVal wizardResult As WizardResult) As Boolean

        ' AndAlso skips the GetResult call when the child is missing. The child's value must also
        ' equal its own key, which is how the first constructor writes it.
        Return wizardResult.ContainsResult(ImmobilizationPhParameters.RESULTS) _
         AndAlso wizardResult.GetResult(ImmobilizationPhParameters.RESULTS).Value = ImmobilizationPhParameters.RESULTS

    End Function

#Region "Ph value functions"

    ''' <summary>
    ''' Format a pH value to at most 6 digits
    ''' </summary>
    Public Shared Function FormatPHValue(ByVal pH As Double) As String

        Return NumberFormatter.FormatToMaxDigits(pH, 6, Nothing)
    End Function

    Public Shared Function TryParsePhValue(ByVal pHText As String, ByRef pH As Double, Optional ByRef errorMessage As String = "") As Boolean
        ' Parsing uses the current culture, unlike the invariant storage, and accepts only values
        ' from 0.1 to 14 inclusive: "14" passes, while "0.05" and "15" fail. When the number
        ' parses but is out of range, pH still holds it, so callers must rely on the return value.
        If Double.TryParse(pHText, _
               System.Globalization.NumberStyles.Float, _
               System.Globalization.NumberFormatInfo.CurrentInfo, _
               pH) AndAlso pH >= 0.1 AndAlso pH <= 14 Then

            errorMessage = ""
            Return True
        Else
            ' The bounds in the message go through FormatPHValue, so they appear in the same
            ' format as displayed pH values.
            Dim errorBuilder As New System.Text.StringBuilder("Invalid pH value. Valid range ")
            errorBuilder.Append(FormatPHValue(0.1)).Append(" - ")
            errorBuilder.Append(FormatPHValue(14))

            errorMessage = errorBuilder.ToString()
            Return False
        End If

    End Function

#End Region

    Public Shared Function AreParametersEqual(ByVal params1 As ImmobilizationPhParameters, ByVal params2 As ImmobilizationPhParameters) As Boolean
        ' A shared reference, including two Nothings, counts as equal, and exactly one Nothing
        ' counts as unequal. Otherwise the two trees are compared by their ToString text.
        If params1 Is params2 Then
            Return True
        ElseIf params1 Is Nothing Or params2 Is Nothing Then
            Return False
        ElseIf params1.WizardResult.ToString = params2.WizardResult.ToString Then
            Return True
        Else
            Return False
        End If
    End Function

#Region "IDefaultParameter implementation"

    Public Function Merge(ByVal otherParameter As IDefaultParameter) As WizardResult Implements IDefaultParameter.Merge
        ' otherParameter must not be Nothing, because its WizardResult is read before the merge.
        Return Common.MergeDefaultParameters(Me._wizardResult, otherParameter.WizardResult)

    End Function

    Public ReadOnly Property WizardResult() As WizardResult Implements IDefaultParameter.WizardResult
        Get
            Return _wizardResult
        End Get
    End Property

    Public ReadOnly Property WizardId() As String Implements IDefaultParameter.WizardId
        Get
            ' This is the wizard name that the first constructor stored as the root's value.
            Return _wizardResult.Value
        End Get
    End Property

    ''' <summary>
    ''' Returns a formatted string representing the results
    ''' </summary>
    Public ReadOnly Property FormattedResults() As String Implements IDefaultParameter.FormattedResults
        Get
            Dim results As New System.Text.StringBuilder
            ' Any exception from the lookups below replaces the whole text with a fixed error
            ' message.
            Try
                If Not String.IsNullOrEmpty(Me.BufferName) Then
                    results.Append("Immobilization buffer: ")
                    results.AppendLine(Me.BufferName)
                End If
                ' A negative pH leaves out the pH line. The value is printed with the current
                ' culture's ToString, not with FormatPHValue.
                If Me.pHValue >= 0 Then
                    results.Append("pH: ")
                    results.AppendLine(Me.pHValue.ToString)
                End If

            Catch ex As Exception
                Return "Error while generating results"
            End Try
            Return results.ToString

        End Get
    End Property

    ''' <summary>
    ''' Returns true if user has edited and container for wizard values
    ''' </summary>
    Public ReadOnly Property HaveEditedValues() As Boolean Implements IDefaultParameter.HaveEditedValues
        Get
            If Not Me._wizardResult Is Nothing Then
                ' Or evaluates both sides, so the pH lookup runs even when a buffer name is
                ' present. Any non-empty buffer name or a pH of zero or more counts as edited.
                If Not String.IsNullOrEmpty(Me.BufferName) Or Me.pHValue >= 0 Then
                    Return True
                End If
            End If
            Return False
        End Get
    End Property

    Public Function IsEmpty() As Boolean Implements IDefaultParameter.IsEmpty
        ' Only a Nothing tree counts as empty. A tree whose leaves are blank still counts as
        ' non-empty.
        Return Me._wizardResult Is Nothing

    End Function

#End Region


End Class
