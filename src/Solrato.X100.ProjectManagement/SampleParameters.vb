' Stores sample settings as a two-level WizardResult tree: a root "Wizard" node whose value is the
' wizard name, holding a "Sample" node whose children are named entries, one per field. The first
' constructor builds that tree from typed values, turning each into a string. The second wraps an
' existing tree, and TryParse can check beforehand that a tree has the expected "Sample" node.
' Every property reads back through the same root-then-Sample lookup, so both constructors must
' yield that layout. FormattedResults and HaveEditedValues treat negative numbers and empty names
' as unset.
Imports System.Globalization
Imports System.Text

''' <summary>
''' This class contains sample parameters
''' </summary>
Public Class SampleParameters
    Implements IDefaultParameter


#Region " Class member "

    Private _wizardResult As WizardResult
    Private Const RESULTS As String = "Sample"
    Private Const RESULTS_SOLUTIONNAME As String = "SolutionName"
    Private Const RESULTS_FLOWRATE As String = "FlowRate"
    ''' <summary>
    ''' The key text must match exactly what stored trees use, or ContactTime lookups on existing
    ''' trees will not find their entry.
    ''' </summary>
    Private Const RESULTS_CONTACTTIME As String = "ConctactTime"
    Private Const RESULTS_CONCENTRATION As String = "Concentration"
    Private Const RESULTS_CONCUNIT As String = "ConcentrationUnit"
    Private Const RESULTS_REGENNEEDED As String = "RegenerationNeeded"
    Private Const RESULTS_DISSOCIATIONPERIOD As String = "DissociationPeriod"
    Private Const RESULTS_COMMENT As String = "Comment"

#End Region

#Region " Constructor "

    Public Sub New(ByVal wizardName As String, ByVal solutionName As String, ByVal flowRate As Integer, ByVal contactTime As Integer, _
                   ByVal concentration As Double, ByVal concentrationUnit As String, ByVal regenerationNeeded As Boolean, _
                   ByVal dissociationPeriod As Integer, ByVal comment As String)

        _wizardResult = New WizardResult("Wizard", wizardName, ResultType.StringResult)

        ' The Sample node takes its own key as its value, which is what TryParse checks to
        ' recognise it.
        Dim results As New WizardResult(SampleParameters.RESULTS, SampleParameters.RESULTS, ResultType.StringResult)
        _wizardResult.AddSubResult(results)

        results.AddSubResult(New WizardResult(RESULTS_SOLUTIONNAME, solutionName, True))
        results.AddSubResult(New WizardResult(RESULTS_FLOWRATE, flowRate.ToString, ResultType.IntegerResult))
        results.AddSubResult(New WizardResult(RESULTS_CONTACTTIME, contactTime.ToString, ResultType.IntegerResult))

        ' Written with the invariant culture so the Concentration getter, which parses with
        ' InvariantInfo, reads it back under any current culture; for example, 1.5 is stored as
        ' "1.5", never "1,5".
        results.AddSubResult(New WizardResult(RESULTS_CONCENTRATION, concentration.ToString(NumberFormatInfo.InvariantInfo), ResultType.DoubleResult))

        results.AddSubResult(New WizardResult(RESULTS_CONCUNIT, concentrationUnit, ResultType.StringResult))
        results.AddSubResult(New WizardResult(RESULTS_REGENNEEDED, regenerationNeeded.ToString, ResultType.BooleanResult))
        results.AddSubResult(New WizardResult(RESULTS_DISSOCIATIONPERIOD, dissociationPeriod.ToString, ResultType.IntegerResult))
        results.AddSubResult(New WizardResult(RESULTS_COMMENT, comment, True))

    End Sub

    Public Sub New(ByVal wizardResults As WizardResult)

        ' The tree is used as given, with no checks; callers can run TryParse first to confirm the
        ' Sample node is present.
        _wizardResult = wizardResults

    End Sub

#End Region


#Region " Properties "

    Public ReadOnly Property SolutionName() As String
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_SOLUTIONNAME).Value
        End Get
    End Property

    Public ReadOnly Property FlowRate() As Integer
        Get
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
            Dim d, t As Double
            ' On a successful parse d is returned unchanged; on failure TryParse leaves d at zero,
            ' so formatting and converting it back yields 0.
            If Not Double.TryParse(_wizardResult.GetResult(RESULTS).GetResult(RESULTS_CONCENTRATION).Value, _
                                    Globalization.NumberStyles.Any, System.Globalization.NumberFormatInfo.InvariantInfo, d) Then
                t = CDbl(d.ToString("##0.0", NumberFormatInfo.CurrentInfo))
            Else
                t = d
            End If
            Return t
        End Get
    End Property

    Public ReadOnly Property ConcentrationUnit() As String
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_CONCUNIT).Value
        End Get
    End Property

    Public ReadOnly Property Comment() As String Implements IDefaultParameter.Comment
        Get
            Dim t As String
            t = _wizardResult.GetResult(RESULTS).GetResult(RESULTS_COMMENT).Value
            ' Bare LF endings become CRLF only when no CR is present, so text already using CRLF
            ' is not turned into CR CR LF; "a" LF "b" becomes "a" CRLF "b".
            If t.Contains(vbCr) = False Then
                t = t.Replace(vbLf, vbCrLf)
            End If
            Return t
        End Get
    End Property

    Public ReadOnly Property RegenerationNeeded() As Boolean
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_REGENNEEDED).BooleanValue
        End Get
    End Property

    Public ReadOnly Property DissociationPeriod() As Integer
        Get
            Return _wizardResult.GetResult(RESULTS).GetResult(RESULTS_DISSOCIATIONPERIOD).IntegerValue
        End Get
    End Property

    ''' <summary>
    ''' Exposes the "Sample" key so other code can find this node in a tree.
    ''' </summary>
    Public Shared ReadOnly Property ResultsParameterId() As String
        Get
            Return RESULTS
        End Get
    End Property

#End Region


#Region " Shared methods "

    Public Shared Function TryParse(ByVal wizardResult As WizardResult) As Boolean

        ' Only the Sample node and its value are checked; the individual field entries are not, so
        ' a tree that passes may still lack one.
        If Not wizardResult.ContainsResult(RESULTS) Then
            Return False
        End If

        If wizardResult.GetResult(RESULTS).Value <> RESULTS Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Checks if two sample parameters objects are equal
    ''' </summary>
    ''' <param name="params1">Sample parameters object1</param>
    ''' <param name="params2">Sample parameters object2</param>
    ''' <returns>True if parameters are equal; otherwise, false</returns>
    Public Shared Function AreParametersEqual(ByVal params1 As SampleParameters, ByVal params2 As SampleParameters) As Boolean

        ' Also covers both arguments being Nothing, which counts as equal.
        If params1 Is params2 Then
            Return True
        End If

        ' Reaching here means the references differ, so exactly one being Nothing makes them
        ' unequal.
        If params1 Is Nothing Or params2 Is Nothing Then
            Return False
        End If

        ' Compares the string form of the whole trees, so the wizard name must match as well as
        ' every field.
        If params1.WizardResult.ToString = params2.WizardResult.ToString Then
            Return True
        End If

        Return False

    End Function

#End Region


#Region " IDefaultParameter implementation "

    Public Function Merge(ByVal otherParameter As IDefaultParameter) As WizardResult Implements IDefaultParameter.Merge
        ' This tree is passed first and the other's second; otherParameter must not be Nothing
        ' because its WizardResult is read.
        Return Common.MergeDefaultParameters(_wizardResult, otherParameter.WizardResult)
    End Function

    Public ReadOnly Property WizardResult() As WizardResult Implements IDefaultParameter.WizardResult
        Get
            Return _wizardResult
        End Get
    End Property

    Public ReadOnly Property WizardId() As String Implements IDefaultParameter.WizardId
        Get
            ' The root value, which is the wizardName given to the first constructor.
            Return _wizardResult.Value
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Retrieves formatted sample results
    ''' </summary>
    Public ReadOnly Property FormattedResults() As String Implements IDefaultParameter.FormattedResults

        Get

            Dim sb As New StringBuilder

            ' Any exception while reading values gives the fixed error text instead of partial
            ' output.
            Try

                If String.IsNullOrEmpty(SolutionName) = False Then
                    sb.Append("Sample name: ")
                    sb.AppendLine(SolutionName)
                End If

                ' A negative value leaves its line out; for example, ContactTime -1 omits "Contact
                ' time". A concentration that failed to parse reads as 0 and is still printed.
                If Concentration >= 0 Then
                    sb.Append("Max sample concentration: ")
                    ' Formatted with the current culture here, unlike the invariant form stored in
                    ' the tree.
                    sb.Append(Concentration.ToString())
                    sb.Append(" ")
                    sb.AppendLine(ConcentrationUnit)
                End If

                If ContactTime >= 0 Then
                    sb.Append("Contact time: ")
                    sb.Append(ContactTime.ToString)
                    sb.AppendLine(" s")
                End If


                If DissociationPeriod >= 0 Then
                    sb.Append("Dissociation time: ")
                    sb.Append(DissociationPeriod.ToString)
                    sb.AppendLine(" s")
                End If

                ' The regeneration line is added only when some other field is set, and it has no
                ' trailing newline because it is always last.
                If HaveEditedValues Then
                    If RegenerationNeeded Then
                        sb.Append("Regeneration: Needed")
                    Else
                        sb.Append("Regeneration: Not needed")
                    End If
                End If

            Catch ex As Exception
                Return "Error while generating results"
            End Try
            Return sb.ToString


        End Get
    End Property

    ''' <summary>
    ''' Retrieves flag reporting if object has values edited by the user, in addition to defaults
    ''' </summary>
    Public ReadOnly Property HaveEditedValues() As Boolean Implements IDefaultParameter.HaveEditedValues

        Get

            ' Nothing here only when the wrapping constructor was given Nothing.
            If (_wizardResult Is Nothing) Then
                Return False
            End If

            ' Or evaluates all four getters even when an earlier one is already true, so each
            ' lookup must succeed.
            If (String.IsNullOrEmpty(SolutionName) = False) _
                    Or (Concentration >= 0) _
                    Or (ContactTime >= 0) _
                    Or (DissociationPeriod >= 0) Then
                Return True
            End If

            Return False

        End Get
    End Property


    Public Function IsEmpty() As Boolean Implements IDefaultParameter.IsEmpty

        ' A tree built by the first constructor is never Nothing, so only a wrapped Nothing
        ' reports empty.
        Return (_wizardResult Is Nothing)

    End Function

End Class
