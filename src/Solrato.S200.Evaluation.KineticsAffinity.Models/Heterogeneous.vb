' Defines predefined kinetics models, each loading its definition from an XML file named after its
' runtime type (for example OneToOne.xml) and copying base state through MyBase.Clone. OneToOne
' adds a quality-control stage: after a successful base fit it runs QualityControl.Test on itself,
' keeps the resulting U-value, and later shows the QC verdicts and residual limit lines, saving
' and restoring that QC state in the same model section as the base data. HeterogeneousLigand and
' HeterogeneousAnalyte split a single Rmax into one per subset when several subsets are fitted
' together. Their three Update...ForMultipleSubsets overrides must agree on names: the expression
' uses Rmax1_k, Rmax2_k and i_k, the template creates exactly those parameters, and the report
' list is rewritten to match.
Imports Solrato.Math
Imports Solrato.Framework
Imports Solrato.S200.SharedModules
Imports System.Drawing
Imports System.Math
Imports System.Resources
Imports System.Xml.XPath


''' <summary>
''' Kinetics model whose results include a quality-control assessment held in _qc.
''' </summary>
Public Class OneToOne
    Inherits ModelKineticsPreDefined

    ''' <summary>
    ''' Latest QC results; it is replaced by a new instance on every fit, reset and open, so
    ''' verdicts from an earlier state never carry over.
    ''' </summary>
    Dim _qc As QualityControl

#Region " Public Methods "

    Public Sub New()
        MyBase.New()
        ' GetType reports the runtime type even through MyBase, so this resolves to OneToOne.xml.
        MyBase.ReadFromXML(MyBase.GetType(), MyBase.GetType().Name & ".xml")
        _qc = New QualityControl
    End Sub

#End Region

#Region " Protected Methods "

    Protected Overrides Function Clone() As ModelBase
        Dim result As New OneToOne
        MyBase.Clone(result)
        result._qc = _qc.Clone
        Return result
    End Function

    Protected Overrides Function Fit(ByVal fitModel As IFitModelView, ByRef message As String) As Boolean
        ' QC runs only after the base fit succeeds; both paths call ClearTemporary before
        ' returning, and on success that call comes after Test, which receives this model.
        If MyBase.Fit(fitModel, message) Then

            fitModel.ProgressLabelText = "Quality control..."

            _qc = New QualityControl
            _qc.Test(Me)
            ' The QC U-value is copied into the inherited _uValue field so the base model carries
            ' it with its other results.
            _uValue = _qc.UValue

            MyBase.ClearTemporary(fitModel)
            fitModel.ProgressLabelText = ""

            Return True
        Else
            MyBase.ClearTemporary(fitModel)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Adds nothing to the base behaviour; it only forwards the call.
    ''' </summary>
    Protected Overrides Sub ClearTemporary(ByVal fitModel As IFitModelView)
        MyBase.ClearTemporary(fitModel)
    End Sub

    Protected Overrides ReadOnly Property ShowQCTabPage() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Sub ResetParameters()
        MyBase.ResetParameters()
        _qc = New QualityControl
    End Sub

    Protected Overrides Sub DisplayResults(ByVal fitControl As IKineticAndAffinityFitView)
        MyBase.DisplayResults(fitControl)

        ' The instrument-limits text serves as the marker that QC has produced output; the five
        ' result panels are filled in a fixed order, from index 0 (instrument limits) to 4
        ' (residuals).
        If _qc IsNot Nothing AndAlso Not String.IsNullOrEmpty(_qc.InstumentLimitsText) Then
            fitControl.QCResultControl(0).QCResult(_qc.InstumentLimitsColor, _qc.InstumentLimitsText)
            fitControl.QCResultControl(1).QCResult(_qc.UValueColor, _qc.UValueText)
            fitControl.QCResultControl(2).QCResult(_qc.RIColor, _qc.RIText)
            fitControl.QCResultControl(3).QCResult(_qc.CurvatureColor, _qc.CurvatureText)
            fitControl.QCResultControl(4).QCResult(_qc.ResidualsColor, _qc.ResidualsText)

            ' Residual limits are drawn symmetrically about zero, green at ±ResidualLimitLow and
            ' red at ±ResidualLimitHigh; for example, low 2 and high 5 give lines at -5, -2, 2 and
            ' 5. BeginUpdate/EndUpdate bracket all four cursors.
            fitControl.ResidualsChart.BeginUpdate()
            fitControl.ResidualsChart.CreateFixedHorizontalCursor(_qc.ResidualLimitLow, Color.Green)
            fitControl.ResidualsChart.CreateFixedHorizontalCursor(-1 * _qc.ResidualLimitLow, Color.Green)
            fitControl.ResidualsChart.CreateFixedHorizontalCursor(_qc.ResidualLimitHigh, Color.Red)
            fitControl.ResidualsChart.CreateFixedHorizontalCursor(-1 * _qc.ResidualLimitHigh, Color.Red)
            fitControl.ResidualsChart.EndUpdate()
        End If
    End Sub

    Protected Overrides Sub Save(ByVal modelSection As XmlManagement.XmlSection)
        MyBase.Save(modelSection)
        ' QC data is written into the same section, after the base model content.
        _qc.SaveXML(modelSection)
    End Sub

    Protected Overrides Sub Open(ByVal modelSection As XmlManagement.XmlSection, ByVal curveSet As CurveSetItem)
        MyBase.Open(modelSection, curveSet)
        ' A new QualityControl is created before reading, so the values read from the section do
        ' not mix with the previous instance.
        _qc = New QualityControl
        _qc.OpenFromXML(modelSection)
    End Sub

    Protected Overrides Function HasQC() As Boolean
        Return True
    End Function

#End Region

End Class

Public Class HeterogeneousLigand
    Inherits ModelKineticsPreDefined

#Region " Public Methods "

    Public Sub New()
        MyBase.New()
        MyBase.ReadFromXML(MyBase.GetType(), MyBase.GetType().Name & ".xml")
    End Sub

    ''' <summary>
    ''' Builds a sum of per-subset Rmax terms, each weighted by its indicator constant; with 3
    ''' subsets, replace becomes "Rmax_1*i1+Rmax_2*i2+Rmax_3*i3", and with 1 subset the loop does
    ''' not run, leaving "Rmax_1*i1".
    ''' </summary>
    Protected Overrides Sub UpdateModelDefinitionForMultipleSubsets()
        'first with Rmax1_1
        Dim replace As String = "Rmax_1*i1"
        ', then Rmax1_1+Rmax1_2*i2... etc
        For i As Integer = 2 To _curveSet.NoSubsets
            replace = replace & "+Rmax_" & i.ToString & "*i" & i.ToString
        Next
        Dim Rmax1 As String
        Rmax1 = replace.Replace("Rmax", "Rmax1")
        ' Every "Rmax1" in the current expression becomes "Rmax1_1*i1+Rmax1_2*i2+…"; the inserted
        ' text contains no "Rmax2", so the following replacement touches only the original Rmax2
        ' terms.
        _baseExpression = _baseExpression.Replace("Rmax1", Rmax1)

        Dim Rmax2 As String
        Rmax2 = replace.Replace("Rmax", "Rmax2")
        _baseExpression = _baseExpression.Replace("Rmax2", Rmax2)
    End Sub

    ''' <summary>
    ''' Replaces the Rmax1 and Rmax2 template entries, each with N copies built from the original
    ''' item under the names Rmax1_1..Rmax1_N and Rmax2_1..Rmax2_N. It then appends the indicator
    ''' constants i1..iN that the expression refers to.
    ''' </summary>
    Protected Overrides Sub UpdateParametersTemplateForMultipleSubsets()

        ' Rmax1
        Dim curveNumber As Integer = 0
        For Each templateParameterItem As TemplateParameterItem In _parametersTemplate
            If templateParameterItem.Name = "Rmax1" Then
                ' The loop exits right after changing the collection, so enumeration never
                ' continues over the modified list; if no "Rmax1" entry exists, nothing changes.
                _parametersTemplate.Remove(templateParameterItem)
                For i As Integer = 1 To _curveSet.NoSubsets
                    _parametersTemplate.Insert(curveNumber, New TemplateParameterItem(templateParameterItem, "Rmax1_" & i.ToString))
                    curveNumber = curveNumber + 1
                Next
                Exit For
            End If
            ' curveNumber is the index of the current item, so the copies land where the original
            ' stood; with [ka1, Rmax1, kd1] and 2 subsets, the result is [ka1, Rmax1_1, Rmax1_2,
            ' kd1].
            curveNumber = curveNumber + 1
        Next

        ' Rmax2
        curveNumber = 0
        For Each templateParameterItem As TemplateParameterItem In _parametersTemplate
            If templateParameterItem.Name = "Rmax2" Then
                _parametersTemplate.Remove(templateParameterItem)
                For i As Integer = 1 To _curveSet.NoSubsets
                    _parametersTemplate.Insert(curveNumber, New TemplateParameterItem(templateParameterItem, "Rmax2_" & i.ToString))
                    curveNumber = curveNumber + 1
                Next
                Exit For
            End If
            curveNumber = curveNumber + 1
        Next

        'i1...
        For i As Integer = 1 To _curveSet.NoSubsets
            ' Each indicator is a constant with default value "0" and injection mode Always.
            _parametersTemplate.Add(New TemplateParameterItem("i" & i.ToString, ParameterFit.Constant, False, "0", PrmFormat.User, "", PrmInjection.Always, True))
        Next

    End Sub

    ''' <summary>
    ''' Swaps the "Rmax1 (RU)" and "Rmax2 (RU)" report rows for per-subset rows at the same
    ''' positions; the list is expected to contain both rows, because their positions come from
    ''' IndexOf.
    ''' </summary>
    Protected Overrides Sub UpdateReportParametersForMultipleSubsets()

        Dim reportParameterNew1 As List(Of ReportParameterItem) = New List(Of ReportParameterItem)
        Dim reportParameterNew2 As List(Of ReportParameterItem) = New List(Of ReportParameterItem)
        Dim reportParameterOld1 As ReportParameterItem = Nothing
        Dim reportParameterOld2 As ReportParameterItem = Nothing

        For i As Integer = 1 To _curveSet.NoSubsets
            reportParameterNew1.Add(New ReportParameterItem("Rmax1_" & i.ToString & " (RU)", "Rmax1_" & i.ToString, PrmFormat.ThreeDecimal))
            reportParameterNew2.Add(New ReportParameterItem("Rmax2_" & i.ToString & " (RU)", "Rmax2_" & i.ToString, PrmFormat.ThreeDecimal))
        Next

        For Each reportParameterItem As ReportParameterItem In _reportParameters

            If reportParameterItem.Name = "Rmax1 (RU)" Then
                reportParameterOld1 = reportParameterItem
            End If

            If reportParameterItem.Name = "Rmax2 (RU)" Then
                reportParameterOld2 = reportParameterItem
            End If

        Next
        ' Inserting before the old row and then removing it leaves the new rows in its place; the
        ' second IndexOf runs after the first change, so it sees the updated positions.
        _reportParameters.InsertRange(_reportParameters.IndexOf(reportParameterOld1), reportParameterNew1)
        _reportParameters.Remove(reportParameterOld1)

        _reportParameters.InsertRange(_reportParameters.IndexOf(reportParameterOld2), reportParameterNew2)
        _reportParameters.Remove(reportParameterOld2)
    End Sub


    Protected Overrides Function Clone() As ModelBase
        Dim result As New HeterogeneousLigand
        MyBase.Clone(result)
        Return result
    End Function

#End Region

End Class

''' <summary>
''' Variant in which only Rmax2 is a fitted parameter per subset; Rmax1 is reported as a value
''' derived from it.
''' </summary>
Public Class HeterogeneousAnalyte
    Inherits ModelKineticsPreDefined

#Region " Public Methods "

    Public Sub New()
        MyBase.New()
        MyBase.ReadFromXML(MyBase.GetType(), MyBase.GetType().Name & ".xml")
    End Sub

#End Region

#Region " Protected Methods "

    ''' <summary>
    ''' With 2 subsets, replace becomes "Rmax2_1*i1+Rmax2_2*i2".
    ''' </summary>
    Protected Overrides Sub UpdateModelDefinitionForMultipleSubsets()
        'first with Rmax2_1
        Dim replace As String = "Rmax2_1*i1"
        ', then Rmax2_1+Rmax2_2*i2... etc
        For i As Integer = 2 To _curveSet.NoSubsets
            replace = replace & "+Rmax2_" & i.ToString & "*i" & i.ToString
        Next
        ' Starts from _model rather than the current _baseExpression, so each call replaces Rmax2
        ' in that source text instead of in an already-expanded expression.
        _baseExpression = _model.Replace("Rmax2", replace)
    End Sub

    Protected Overrides Sub UpdateParametersTemplateForMultipleSubsets()

        ' Rmax2
        Dim curveNumber As Integer = 0
        ' Same in-place split as the ligand model: Rmax2 becomes Rmax2_1..Rmax2_N at its old
        ' index, and the loop exits right after the change.
        For Each templateParameterItem As TemplateParameterItem In _parametersTemplate
            If templateParameterItem.Name = "Rmax2" Then
                _parametersTemplate.Remove(templateParameterItem)
                For i As Integer = 1 To _curveSet.NoSubsets
                    _parametersTemplate.Insert(curveNumber, New TemplateParameterItem(templateParameterItem, "Rmax2_" & i.ToString))
                    curveNumber = curveNumber + 1
                Next
                Exit For
            End If
            curveNumber = curveNumber + 1
        Next

        'i1...
        For i As Integer = 1 To _curveSet.NoSubsets
            _parametersTemplate.Add(New TemplateParameterItem("i" & i.ToString, ParameterFit.Constant, False, "0", PrmFormat.User, "", PrmInjection.Always, True))
        Next

    End Sub

    ''' <summary>
    ''' Rmax1 rows are computed from the fitted Rmax2 of each subset; Rmax2 rows report the fitted
    ''' value directly.
    ''' </summary>
    Protected Overrides Sub UpdateReportParametersForMultipleSubsets()

        Dim reportParameterNew As List(Of ReportParameterItem) = Nothing
        Dim reportParameterOld As ReportParameterItem = Nothing

        For Each reportParameterItem As ReportParameterItem In _reportParameters
            If reportParameterItem.Name = "Rmax1 (RU)" Then

                reportParameterNew = New List(Of ReportParameterItem)
                For i As Integer = 1 To _curveSet.NoSubsets
                    ' Rmax1_i is reported as the expression Rmax2_i*Mw1*rcf/Mw2, which scales each
                    ' subset's Rmax2 by Mw1*rcf/Mw2.
                    reportParameterNew.Add(New ReportParameterItem("Rmax1_" & i.ToString & " (RU)", "Rmax2_" & i.ToString & "*Mw1*rcf/Mw2", PrmFormat.ThreeDecimal))
                Next
                reportParameterOld = reportParameterItem
                Exit For
            End If
        Next
        ' The list is changed only after the loop has exited, so each search runs over an
        ' unmodified list; the new rows take the old row's position.
        _reportParameters.InsertRange(_reportParameters.IndexOf(reportParameterOld), reportParameterNew)
        _reportParameters.Remove(reportParameterOld)

        For Each reportParameterItem As ReportParameterItem In _reportParameters
            If reportParameterItem.Name = "Rmax2 (RU)" Then

                reportParameterNew = New List(Of ReportParameterItem)
                For i As Integer = 1 To _curveSet.NoSubsets
                    reportParameterNew.Add(New ReportParameterItem("Rmax2_" & i.ToString & " (RU)", "Rmax2_" & i.ToString, PrmFormat.ThreeDecimal))
                Next
                reportParameterOld = reportParameterItem
                Exit For
            End If
        Next
        _reportParameters.InsertRange(_reportParameters.IndexOf(reportParameterOld), reportParameterNew)
        _reportParameters.Remove(reportParameterOld)
    End Sub


    Protected Overrides Function Clone() As ModelBase
        Dim result As New HeterogeneousAnalyte
        MyBase.Clone(result)
        Return result
    End Function

#End Region

End Class

''' <summary>
''' Adds nothing beyond loading BivalentAnalyte.xml and cloning, so its behaviour comes from that
''' definition and the base class.
''' </summary>
Public Class BivalentAnalyte
    Inherits ModelKineticsPreDefined

#Region " Public Methods "

    Public Sub New()
        MyBase.New()
        MyBase.ReadFromXML(MyBase.GetType(), MyBase.GetType().Name & ".xml")
    End Sub

#End Region

#Region " Protected Methods "

    Protected Overrides Function Clone() As ModelBase
        Dim result As New BivalentAnalyte
        MyBase.Clone(result)
        Return result
    End Function

#End Region

End Class

''' <summary>
''' Like BivalentAnalyte, it only loads TwoStateReaction.xml and clones through the base class.
''' </summary>
Public Class TwoStateReaction
    Inherits ModelKineticsPreDefined

#Region " Public Methods "

    Public Sub New()
        MyBase.New()
        MyBase.ReadFromXML(MyBase.GetType(), MyBase.GetType().Name & ".xml")
    End Sub

#End Region

#Region " Protected Methods "

    Protected Overrides Function Clone() As ModelBase
        Dim result As New TwoStateReaction
        MyBase.Clone(result)
        Return result
    End Function

#End Region

End Class
