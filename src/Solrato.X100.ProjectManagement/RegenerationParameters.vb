''' <summary>
''' Holds a wizard's regeneration settings as a WizardResult tree. The root holds the wizard name;
''' it has one child keyed "Regeneration" whose value repeats that key. Under that child are leaves
''' for the injection count, two sets of solution, contact time and flow rate, the stabilization
''' period, an enhancement flag and a comment. One constructor builds the tree from values, and the
''' other adopts an existing tree, which TryParse can check first. All accessors read through the
''' same two-level lookup. NumberOfInjections decides whether FormattedResults and HaveEditedValues
''' take the second solution set into account.
''' </summary>
Public Class RegenerationParameters
    Implements IDefaultParameter

#Region "Condition and result identifiers"

    ''' <summary>
    ''' This root is shared by every accessor. Only IsEmpty and HaveEditedValues check it for
    ''' Nothing; the other members dereference it directly.
    ''' </summary>
    Private _wizardResult As WizardResult

    Private Const RESULTS As String = "Regeneration"
    Private Const RESULTS_NUMBEROFINJECTIONS As String = "NoOfInjections"
    Private Const RESULTS_SOLUTION1 As String = "SolutionName1"
    Private Const RESULTS_CONTACTTIME1 As String = "ContactTime1"
    Private Const RESULTS_FLOWRATE1 As String = "FlowRate1"
    Private Const RESULTS_SOLUTION2 As String = "SolutionName2"
    Private Const RESULTS_CONTACTTIME2 As String = "ContactTime2"
    Private Const RESULTS_FLOWRATE2 As String = "FlowRate2"
    Private Const RESULTS_STABILIZATIONPERIOD As String = "StabilizationPeriod"
    Private Const RESULTS_ENHANCEMENT As String = "Enhancement"
    Private Const RESULTS_COMMENT As String = "Comment"

#End Region

    ''' <summary>
    ''' The parameters list flow rate before contact time for each set, while the leaves below are
    ''' added contact time first. Callers must follow the parameter order, not the order in which
    ''' the leaves are stored.
    ''' </summary>
    Public Sub New(ByVal wizardName As String, ByVal numberOfInjects As Integer, ByVal solutionName1 As String, _
                   ByVal flowRate1 As Integer, _
                   ByVal contactTime1 As Integer, ByVal solutionName2 As String, _
                   ByVal flowRate2 As Integer, _
                   ByVal contactTime2 As Integer, ByVal stabilizationPeriod As Integer, _
                   ByVal enhancement As Boolean, ByVal comment As String)

        _wizardResult = New WizardResult("Wizard", wizardName, ResultType.StringResult)
        Dim control As New WizardResult(RESULTS, RESULTS, ResultType.StringResult)
        _wizardResult.AddSubResult(control)

        control.AddSubResult(New WizardResult(RESULTS_NUMBEROFINJECTIONS, numberOfInjects))
        control.AddSubResult(New WizardResult(RESULTS_SOLUTION1, solutionName1, True))
        control.AddSubResult(New WizardResult(RESULTS_CONTACTTIME1, contactTime1))
        control.AddSubResult(New WizardResult(RESULTS_FLOWRATE1, flowRate1))
        control.AddSubResult(New WizardResult(RESULTS_SOLUTION2, solutionName2, True))
        control.AddSubResult(New WizardResult(RESULTS_CONTACTTIME2, contactTime2))
        control.AddSubResult(New WizardResult(RESULTS_FLOWRATE2, flowRate2))
        control.AddSubResult(New WizardResult(RESULTS_STABILIZATIONPERIOD, stabilizationPeriod))
        control.AddSubResult(New WizardResult(RESULTS_ENHANCEMENT, enhancement))
        control.AddSubResult(New WizardResult(RESULTS_COMMENT, comment, True))

    End Sub

    Public Sub New(ByVal wizardResults As WizardResult)
        _wizardResult = wizardResults

    End Sub

    Public Shared ReadOnly Property ResultsParameterId() As String
        Get
            Return RegenerationParameters.RESULTS
        End Get
    End Property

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

    Public Shared Function TryParse(ByVal wizardResult As WizardResult) As Boolean

        ' AndAlso skips the GetResult call when the child is missing. The child's value must also
        ' equal its own key, which the first constructor guarantees.
        Return wizardResult.ContainsResult(RegenerationParameters.RESULTS) _
         AndAlso wizardResult.GetResult(RegenerationParameters.RESULTS).Value = RegenerationParameters.RESULTS

    End Function


    Public Shared Function AreParametersEqual(ByVal params1 As RegenerationParameters, ByVal params2 As RegenerationParameters) As Boolean
        ' The same reference or two Nothings count as equal, and exactly one Nothing counts as
        ' unequal. Otherwise two separately built objects are equal when their trees give the same
        ' ToString text.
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

    Public ReadOnly Property FormattedResults() As String Implements IDefaultParameter.FormattedResults
        Get
            Dim results As New System.Text.StringBuilder
            ' Any exception from the lookups is caught below, and the whole text is replaced with
            ' a fixed error message.
            Try
                ' Exactly one injection prints unnumbered labels for the first set only. Any other
                ' count, including 0 or 3, prints numbered labels for both sets. Empty names and
                ' negative times are skipped in both cases. For example, one injection with a
                ' contact time of 30 and a period of -1 yields the solution line, if a name is
                ' set, plus "Contact time: 30 s".
                If NumberOfInjections = 1 Then
                    If Not String.IsNullOrEmpty(Me.SolutionName1) Then
                        results.Append("Regeneration solution: ")
                        results.AppendLine(Me.SolutionName1)
                    End If
                    If Me.ContactTime1 >= 0 Then
                        results.Append("Contact time: ")
                        results.Append(Me.ContactTime1)
                        results.AppendLine(" s")
                    End If

                Else
                    If Not String.IsNullOrEmpty(Me.SolutionName1) Then
                        results.Append("Regeneration solution 1: ")
                        results.AppendLine(Me.SolutionName1)
                    End If
                    If Me.ContactTime1 >= 0 Then
                        results.Append("Contact time 1: ")
                        results.Append(Me.ContactTime1)
                        results.AppendLine(" s")
                    End If
                    If Not String.IsNullOrEmpty(Me.SolutionName2) Then
                        results.Append("Regeneration solution 2: ")
                        results.AppendLine(Me.SolutionName2)
                    End If
                    If Me.ContactTime2 >= 0 Then
                        results.Append("Contact time 2: ")
                        results.Append(Me.ContactTime2)
                        results.AppendLine(" s")
                    End If

                End If

                ' A negative period leaves this line out. The line ends without a line break,
                ' unlike the lines above it.
                If Me.StabilizationPeriod >= 0 Then
                    results.Append("Regeneration stabilization period: ")
                    results.Append(Me.StabilizationPeriod)
                    results.Append(" s")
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
                ' With one injection, only the first set and the period are checked. With two,
                ' both sets and the period are checked, and any other count reports no edits. An
                ' empty name or a negative number counts as unedited, so one injection with a
                ' contact time of 0 counts as edited.
                If NumberOfInjections = 1 Then ' 1 regeneration 
                    If Not String.IsNullOrEmpty(Me.SolutionName1) Or _
                      Me.ContactTime1 >= 0 Or _
                      Me.StabilizationPeriod >= 0 Then
                        Return True
                    End If
                    Return False
                ElseIf NumberOfInjections = 2 Then
                    If Not String.IsNullOrEmpty(Me.SolutionName1) Or _
                      Me.ContactTime1 >= 0 Or _
                      Not String.IsNullOrEmpty(Me.SolutionName2) Or _
                      Me.ContactTime2 >= 0 Or _
                      StabilizationPeriod >= 0 Then
                        Return True
                    End If
                Else
                    Return False
                End If
            End If
            Return False
        End Get
    End Property

#Region "Regeneration parameters"
    ''' <summary>
    ''' Returns the Number of Injections
    ''' </summary>
    Public ReadOnly Property NumberOfInjections() As Integer
        Get
            ' The branches in FormattedResults and HaveEditedValues compare this value against 1
            ' and 2.
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_NUMBEROFINJECTIONS).IntegerValue
        End Get
    End Property

    Public ReadOnly Property SolutionName1() As String
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_SOLUTION1).Value
        End Get
    End Property

    Public ReadOnly Property FlowRate1() As Integer
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_FLOWRATE1).IntegerValue
        End Get
    End Property

    Public ReadOnly Property ContactTime1() As Integer
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_CONTACTTIME1).IntegerValue
        End Get
    End Property

    Public ReadOnly Property SolutionName2() As String
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_SOLUTION2).Value
        End Get
    End Property

    Public ReadOnly Property FlowRate2() As Integer
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_FLOWRATE2).IntegerValue
        End Get
    End Property

    Public ReadOnly Property ContactTime2() As Integer
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_CONTACTTIME2).IntegerValue
        End Get
    End Property


    Public ReadOnly Property StabilizationPeriod() As Integer
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_STABILIZATIONPERIOD).IntegerValue
        End Get
    End Property

    Public ReadOnly Property UseEnhancement() As Boolean
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_ENHANCEMENT).BooleanValue
        End Get
    End Property

    Public ReadOnly Property Comment() As String Implements IDefaultParameter.Comment
        Get
            Dim str As String = _wizardResult.GetResult(RESULTS).GetResult(RESULTS_COMMENT).Value
            ' Bare LF breaks become CRLF. If the text already contains any CR, it is returned as
            ' stored, so existing CRLF pairs are not doubled.
            If Not str.Contains(ControlChars.Cr) Then
                str = str.Replace(ControlChars.Lf, ControlChars.CrLf)
            End If
            Return str
        End Get

    End Property

#End Region


    Public Function IsEmpty() As Boolean Implements IDefaultParameter.IsEmpty

        ' Only a Nothing tree counts as empty. A tree whose leaves are all blank or negative is
        ' still non-empty, and HaveEditedValues is what tells those two cases apart.
        Return Me._wizardResult Is Nothing

    End Function

End Class
