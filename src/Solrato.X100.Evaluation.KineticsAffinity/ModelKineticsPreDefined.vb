Option Strict On
Option Explicit On
Option Infer Off

Imports Solrato.XmlManagement
Imports Solrato.Math
Imports System.Collections.Generic
Imports System.Linq
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports System.IO

''' <summary>
''' Base for models whose definition is read from an embedded XML resource. When a curve set has
''' several subsets, the single Rmax is expanded into one Rmax per component.
''' </summary>
Public MustInherit Class ModelKineticsPreDefined
    Inherits ModelKinetics

    ''' <summary>
    ''' This constructor is only used to deserialize a model from xml.
    ''' </summary>
    Protected Sub New()

    End Sub

    ''' <summary>
    ''' Reads the model from a embedded resource (XML) file.
    ''' </summary>
    ''' <param name="model">Function shared with the calling class to track the assembly containing the embedded XML file.</param>
    ''' <param name="embeddedResourceXMLName">The name of the embeded resource containing the model XML. Should be in the format Namespace.XMLFileName </param>
    Protected Sub ReadFromXML(ByVal model As Type, ByVal embeddedResourceXMLName As String)
        ' The resource name is resolved relative to the namespace of model. A missing resource
        ' gives Nothing, and the StreamReader constructor then throws.
        Dim xmlString As String
        Using xmlStream As Stream = model.Assembly.GetManifestResourceStream(model, embeddedResourceXMLName)
            Using reader As New StreamReader(xmlStream)
                xmlString = reader.ReadToEnd()
            End Using
        End Using
        Dim section As XmlSection = New XmlSection(xmlString)
        Me.ReadModelFromXML(section)
    End Sub

    ''' <summary>
    ''' See base class documentation.
    ''' </summary>
    ''' <remarks> This class adds model specifix processing after adding the curve set. </remarks>
    Protected Friend Overrides Function AddCurveSet(ByVal curveSet As CurveSetItem, ByRef message As String) As Boolean

        ' The base class must accept the curve set first, because the expansions below read
        ' _curveSet.NoSubsets.
        If Not MyBase.AddCurveSet(curveSet, message) Then
            Return False
        End If

        ' With one subset the model keeps its plain Rmax. The model definition, parameter
        ' template and report parameters are expanded together so that the names
        ' Rmax_1..Rmax_N and i1..iN match across all three.
        If _curveSet.NoSubsets > 1 Then
            UpdateModelDefinitionForMultipleSubsets()
            UpdateParametersTemplateForMultipleSubsets()
            UpdateReportParametersForMultipleSubsets()
        End If

        Return True

    End Function

    ''' <summary>
    ''' See base class documentation.
    ''' </summary>
    ''' <remarks>Ensures that the model parameters are initialized. For models with multiple subsets, also 
    ''' ensures that the correct component parameters are set to 1.</remarks>
    Friend Overrides Function Prepare(ByVal allowParametersDialog As Boolean, ByVal parametersDialogOwner As Form, ByRef message As String) As Boolean

        ' Ensure that the parameters are initialized 
        InitParameters()

        ' In case there are multiple subsets, set the class responses to 1
        If _curveSet.NoSubsets > 1 Then
            ' The template adds i1..iN as constants with start value "0". Here subset k (zero
            ' based) gets its own label i(k+1) set to 1 for each included cycle, so only
            ' Rmax_(k+1) contributes to its expression.
            For i As Integer = 0 To _curveSet.NoSubsets - 1
                Dim sample As SampleSubSetItem = _curveSet.GetSubset(i)
                Dim classLabel As String = "i" & (i + 1).ToString
                Dim allIncludedSubsetCycles() As String = sample.AllIncludedCycleNames.Split(";"c)
                For Each cycleName As String In allIncludedSubsetCycles
                    GetParameter(i, cycleName, classLabel).Value = 1
                Next
            Next
        End If

        ' Returns True at once when every parameter has a start value; the dialog is shown
        ' only otherwise.
        If Not AtLeastOneParameterIsMissingStartValue() Then
            Return True
        End If
        If allowParametersDialog Then
            Dim parametersDlg As ParametersDialog = New ParametersDialog(Me)
            ' When the dialog is not confirmed, the function reaches its end and returns the
            ' default False with message unchanged.
            If parametersDlg.DoModal(parametersDialogOwner) = DialogResult.OK Then
                Return True
            End If
        Else
            message = "At least one parameter is missing start value"
            Return False
        End If

    End Function

    ''' <summary>
    ''' See base class documentation.
    ''' </summary>
    ''' <remarks> This class is always pre-defined. </remarks>
    Friend Overrides Function IsPreDefined() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Processing needed after adding a curve set for models with multiple component,
    ''' i.e. with several subsets, is to update the Rmax parameter to have one rmax_n
    ''' for each component.
    ''' </summary>
    ''' <remarks> Should be overridden by inheriting class if model have multiple Rmax.
    ''' </remarks>
    Protected Overridable Sub UpdateModelDefinitionForMultipleSubsets()
        ' With 3 subsets this builds "Rmax_1*i1+Rmax_2*i2+Rmax_3*i3".
        Dim newRmaxDef As String = "Rmax_1*i1"
        For index As Integer = 2 To _curveSet.NoSubsets
            newRmaxDef += "+Rmax_" & index.ToString & "*" & "i" & index.ToString
        Next
        ' String.Replace substitutes every occurrence of "Rmax" in the expression, not only
        ' whole names.
        _baseExpression = _baseExpression.Replace("Rmax", newRmaxDef)
    End Sub

    ''' <summary>
    ''' Processing needed after adding a curve set for models with multiple component,
    ''' i.e. with several subsets, is to update the Rmax parameter to have one rmax_n
    ''' for each component.
    ''' </summary>
    ''' <remarks> Should be overridden by inheriting class if model have multiple Rmax.
    ''' </remarks>
    Protected Overridable Sub UpdateParametersTemplateForMultipleSubsets()
        ' position tracks the index of tp, so the new Rmax_n items take the place of the
        ' removed Rmax, in order.
        Dim position As Integer = 0
        For Each tp As TemplateParameterItem In _parametersTemplate
            If tp.Name = "Rmax" Then
                _parametersTemplate.Remove(tp)
                For i As Integer = 1 To _curveSet.NoSubsets
                    _parametersTemplate.Insert(position, New TemplateParameterItem(tp, ("Rmax_" & i.ToString)))
                    position += 1
                Next
                ' Leaving the loop right after changing the list is required, because
                ' continuing to enumerate a modified List throws.
                Exit For
            End If
            position += 1
        Next
        ' The i labels are appended at the end as constants starting at "0", one per subset,
        ' whether or not Rmax was found.
        For index As Integer = 1 To _curveSet.NoSubsets
            _parametersTemplate.Add(New TemplateParameterItem("i" & index.ToString, ParameterFit.Constant, False, "0", EnumsAndHelp.PrmFormat.User, "", EnumsAndHelp.PrmInjection.Always))
        Next
    End Sub

    ''' <summary>
    ''' Processing needed after adding a curve set for models with multiple component,
    ''' i.e. with several subsets, is to update the Rmax parameter to have one rmax_n
    ''' for each component.
    ''' </summary>
    ''' <remarks> Should be overridden by inheriting class if model have multiple Rmax.
    ''' </remarks>
    Protected Overridable Sub UpdateReportParametersForMultipleSubsets()
        Dim newReportparametersGroup As List(Of ReportParameterItem) = Nothing
        Dim oldReportParameter As ReportParameterItem = Nothing
        For Each prm As ReportParameterItem In _reportParameters
            If prm.Name = "Rmax (RU)" Then
                newReportparametersGroup = New List(Of ReportParameterItem)
                For index As Integer = 1 To _curveSet.NoSubsets
                    ' Each report value is the product Rmax_n*in, so it reports Rmax_n only
                    ' where in is 1.
                    newReportparametersGroup.Add(New ReportParameterItem("Rmax_" & index.ToString & " (RU)", "Rmax_" & index & "*" & "i" & index, EnumsAndHelp.PrmFormat.Response))
                Next
                oldReportParameter = prm
                Exit For
            End If
        Next

        ' The new group is inserted at the old entry's position before the old entry is
        ' removed, which keeps the report order.
        _reportParameters.InsertRange(_reportParameters.IndexOf(oldReportParameter), newReportparametersGroup)
        _reportParameters.Remove(oldReportParameter)

    End Sub

    ''' <summary>
    ''' Widens a relative step u until perturbing the parameters makes the residual sum grow
    ''' past KinAffSettings.SquaredResidualsLimit. Parameters named in parameterNames1 are
    ''' scaled by 1 + factor1*u and those in parameterNames2 by 1 + factor2*u, for all four sign
    ''' combinations. uValue is both the starting step and the result. Returns False when a
    ''' perturbed evaluation yields imaginary results.
    ''' </summary>
    Friend Function CalculateUValue(ByVal parameterNames1 As List(Of String), ByVal parameterNames2 As List(Of String), ByRef uValue As Double) As Boolean

        ' Reference sum for the unperturbed parameters; each perturbed sum is compared to it
        ' as a ratio.
        Dim squaredResidualsSum As Double = CalculateSquaredResidualSum()

        ' Find parameters to apply factor
        Dim parameters1 As New List(Of FittedParameterItem)
        Dim parameters2 As New List(Of FittedParameterItem)
        For Each fPrm As FittedParameterItem In _parameters.Values
            ' A name that appears in both lists is only perturbed with factor1.
            If parameterNames1.Contains(fPrm.Name) Then
                parameters1.Add(fPrm)
            ElseIf parameterNames2.Contains(fPrm.Name) Then
                parameters2.Add(fPrm)
            End If
        Next

        'This list is used to keep track of all areas that seems to be non normal behaviour.
        Dim anomalies As New List(Of String)

        ' Find uValue
        Dim uValue_ As Double = uValue
        Dim squaredResidualsSum_ As Double
        Dim anomalyKey As String
        Do
            For factor1 As Integer = -1 To 1 Step 2
                For factor2 As Integer = -1 To 1 Step 2
                    ' Keys are "-1_-1", "-1_1", "1_-1" and "1_1". Once flagged, a combination
                    ' is not evaluated again at a larger u.
                    anomalyKey = factor1 & "_" & factor2
                    ' Only calculate points where no anomalies has been discovered okey as a similar point wich is even more off would also fail.
                    If Not anomalies.Contains(anomalyKey) Then
                        ' Apply factors
                        For Each prm As FittedParameterItem In parameters1
                            ' With u = 0.05 and factor1 = -1, each value is multiplied by
                            ' 0.95, and the division below divides by the same 0.95 to restore
                            ' it.
                            prm.Value *= 1 + factor1 * uValue_
                        Next
                        For Each prm As FittedParameterItem In parameters2
                            prm.Value *= 1 + factor2 * uValue_
                        Next

                        ' Ensures that the parameters are within allowed ranges.
                        Try
                            ' The residual sum is evaluated with the perturbed values, so the
                            ' undo below must come after it.
                            squaredResidualsSum_ = CalculateSquaredResidualSum()
                        Catch ex As SolratoMathException
                            If ex.Type = SolratoMathExceptionType.OperationYieldsImaginaryResults Then
                                For Each prm As FittedParameterItem In parameters1
                                    prm.Value /= 1 + factor1 * uValue_
                                Next
                                For Each prm As FittedParameterItem In parameters2
                                    prm.Value /= 1 + factor2 * uValue_
                                Next
                                Return False
                            Else
                                Throw
                            End If
                        End Try

                        ' Undo factors
                        For Each prm As FittedParameterItem In parameters1
                            prm.Value /= 1 + factor1 * uValue_
                        Next
                        For Each prm As FittedParameterItem In parameters2
                            prm.Value /= 1 + factor2 * uValue_
                        Next

                        ' Check that the difference is big enough
                        If squaredResidualsSum_ / squaredResidualsSum > KinAffSettings.SquaredResidualsLimit Then
                            anomalies.Add(anomalyKey)
                        End If
                        ' If all cases is to be calculated, the following row should be commented.
                        If uValue_ >= KinAffSettings.UValueStop Then
                            ' Once u reaches UValueStop, the loop ends after the first
                            ' combination still unflagged, so the remaining combinations are
                            ' not evaluated at that u.
                            Exit Do
                        End If
                    End If
                Next
            Next


            ' If all cases is to be calculated, the following row should be commented.
            If anomalies.Count = 4 Then
                ' All four combinations exceeded the limit, so u is final.
                Exit Do
            End If
            ' u grows geometrically: with u = 0.01 and an increment of 2, the steps are 0.01,
            ' 0.02, 0.04 and so on.
            uValue_ *= KinAffSettings.UValueIncrement
        Loop

        uValue = uValue_

        Return True

    End Function

    ''' <summary>
    ''' Single-group form of the search above. All named parameters are scaled together by 1 - u
    ''' and by 1 + u, and the search ends when both directions exceed the limit or u reaches
    ''' UValueStop.
    ''' </summary>
    Friend Function CalculateUValue(ByVal parameterNames As List(Of String), ByRef uValue As Double) As Boolean

        Dim squaredResidualsSum As Double = CalculateSquaredResidualSum()

        ' Find parameters to apply factor
        Dim parameters As New List(Of FittedParameterItem)
        For Each fPrm As FittedParameterItem In _parameters.Values
            If parameterNames.Contains(fPrm.Name) Then
                parameters.Add(fPrm)
            End If
        Next

        'This list is used to keep track of all areas that seems to be non normal behaviour.
        Dim anomalies As New List(Of Integer)

        ' Find uValue
        Dim uValue_ As Double = uValue
        Dim squaredResidualsSum_ As Double
        Do
            For factor As Integer = -1 To 1 Step 2
                ' Only calculate points where no anomalies has been discovered okey as a similar point wich is even more off would also fail.
                If Not anomalies.Contains(factor) Then
                    ' Apply factors
                    For Each prm As FittedParameterItem In parameters
                        prm.Value *= 1 + factor * uValue_
                    Next

                    ' Ensures that the parameters are within allowed ranges.
                    Try
                        squaredResidualsSum_ = CalculateSquaredResidualSum()
                    Catch ex As SolratoMathException
                        If ex.Type = SolratoMathExceptionType.OperationYieldsImaginaryResults Then
                            For Each prm As FittedParameterItem In parameters
                                prm.Value /= 1 + factor * uValue_
                            Next
                            Return False
                        Else
                            Throw
                        End If
                    End Try

                    ' Undo factors
                    For Each prm As FittedParameterItem In parameters
                        prm.Value /= 1 + factor * uValue_
                    Next

                    ' Check that the difference is big enough
                    If squaredResidualsSum_ / squaredResidualsSum > KinAffSettings.SquaredResidualsLimit Then
                        ' Factors -1 and 1 serve as their own anomaly keys.
                        anomalies.Add(factor)
                    End If
                    ' If all cases is to be calculated, the following row should be commented.
                    If uValue_ >= KinAffSettings.UValueStop Then
                        Exit Do
                    End If
                End If
            Next


            ' If all cases is to be calculated, the following row should be commented.
            If anomalies.Count = 2 Then
                Exit Do
            End If
            uValue_ *= KinAffSettings.UValueIncrement
        Loop

        uValue = uValue_

        Return True

    End Function

    ''' <summary>
    ''' Calculates the sum of squared residuals for all subsets.
    ''' </summary>
    ''' <returns>The squared residuals sum.</returns>
    ''' <remarks>May throw SolratoMathException if the
    ''' calculations generate imaginary number results. </remarks>
    Protected Friend Function CalculateSquaredResidualSum() As Double

        Dim xValues() As Double = Nothing
        Dim yValues() As Double = Nothing

        Dim subset As SampleSubSetItem
        Dim allIncludedCycles() As String


        Dim fittedValues() As Double
        Dim ssr As Double = 0

        ' Sums over every subset and every cycle in SortedCycleNames, using that subset's
        ' expression for each cycle. xValues and yValues are refilled through ByRef for each
        ' curve.
        For ind1 As Integer = 0 To _curveSet.NoSubsets - 1
            subset = _curveSet.GetSubset(ind1)
            allIncludedCycles = subset.SortedCycleNames
            For Each cycleName As String In allIncludedCycles
                subset.GetCurve(cycleName).GetDoubleArrays(True, xValues, yValues)
                fittedValues = CurveMathUtil.CurveCalculateRIODE(GetRIODEExpression(ind1, cycleName), xValues)

                ' fittedValues is indexed by the x positions, so it must be at least as long
                ' as xValues. Example: y = (2, 3) and fitted = (1, 3) add 1.
                For i As Integer = 0 To xValues.Length - 1
                    ssr += ((yValues(i) - fittedValues(i)) ^ 2)
                Next
            Next
        Next

        Return ssr

    End Function

End Class
