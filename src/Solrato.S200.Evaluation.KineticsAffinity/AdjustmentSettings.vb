' Builds and keeps the adjustment-for-controls settings. It collects, from a data reader, one plot
' point per included control-cycle curve, with the report point's relative response as y and a
' running cycle position across result files as x, and passes that table to AdjustmentForControls.
' ApplyAdjustment then copies the chosen model and positive control name, and the fitted
' expression for each file and curve pair, which CalculateAdjustedRmax uses to rescale Rmax.
' InitializeAdjustmentForControls or Open must run before ApplyAdjustment or Save, because both
' read the curve table those methods create. All state goes to and from an XmlSection, and Clone
' and CopyTo reuse that Save-then-Open round trip.
Imports System.Xml
Imports System.Xml.Linq
Imports Solrato.XmlManagement
Imports Solrato.Math.Expression
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports System.Globalization
Imports Solrato.S200.Evaluation.Shared

Friend Class AdjustmentSettings
Implements IAdjustmentSettings

    ''' <summary>
    ''' GetReportPointName uses the first name when the data reader has any report point of that
    ''' name, and the second name otherwise.
    ''' </summary>
    Private Const _REPORT_POINT_NAME_1 As String = "binding_late"
    Private Const _REPORT_POINT_NAME_2 As String = "binding"

    ''' <summary>
    ''' Save and Open share these node and attribute names, so changing one changes the stored
    ''' layout and breaks reading settings saved earlier.
    ''' </summary>
    Private Const _REPORT_POINT_NAME_NODE As String = "reportPointName"

    Private Const _ADJUSTMENT_ENABLED_NODE As String = "adjustmentEnabled"

    Private Const _ADJUSTMENT_FOR_CONTROLS_SECTION As String = "adjustmentForControls"

    Private Const _MODEL_NODE As String = "model"

    Private Const _POSITIVE_CONTROL_NAME_NODE As String = "positiveControlName"
    Private Const _POSITIVE_CONTROL_EXPRESSIONS_SECTION As String = "positiveControlExpressions"

    Private Const _TYPE_ATTRIBUTE As String = "TYPE"

    Private Const _CURVES_SECTION As String = "curves"
    Private Const _CURVE_SECTION As String = "curve"
    Private Const _KEY_ATTRIBUTE As String = "key"

    Private Const _CYCLE_INCLUDED_NODE As String = "cycleIncluded"

    Private Const _IS_CONTROL_SAMPLE_NODE As String = "isControlSample"
    Private Const _SAMPLE_NAME_NODE As String = "sampleName"

    Private Const _VALID_NODE As String = "valid"

    Private Const _POINT_SECTION As String = "point"

    Private Const _FILE_NUMBER_NODE As String = "fileNumber"
    Private Const _CYCLE_NUMBER_NODE As String = "cycleNumber"
    Private Const _CURVE_NAME_NODE As String = "curveName"
    Private Const _X_NODE As String = "x"
    Private Const _Y_NODE As String = "y"

    Private Const _LINEAR_MODEL As String = "Linear"
    Private Const _POLYNOMIAL_MODEL As String = "Polynomial"

    ''' <summary>
    ''' Name of the report point used as Y value in adjustment for controls. 
    ''' </summary>
    Private _reportPointName As String

    ''' <summary>
    ''' Used for initialize adjustment for controls.
    ''' </summary>
    Private _afcCurveTable As Dictionary(Of String, AFCCurveItem)

    ''' <summary>
    ''' When False, CalculateAdjustedRmax skips the expression lookup and returns the initial Rmax
    ''' unchanged.
    ''' </summary>
    Public Property AdjustmentEnabled As Boolean Implements IAdjustmentSettings.AdjustmentEnabled

    ''' <summary>
    ''' InitializeAdjustmentForControls and OpenAdjustmentForControls each create a new instance
    ''' over the current curve table; ApplyAdjustment reads the user's choices back from it.
    ''' </summary>
    Public Property AdjustmentForControls As AdjustmentForControls Implements IAdjustmentSettings.AdjustmentForControls

    Public Property Model As Model Implements IAdjustmentSettings.Model

    Public ReadOnly Property ModelName As String Implements IAdjustmentSettings.ModelName
        Get
            ' Any Model value other than Linear or Polynomial shows as "N/A".
            Select Case Model
                Case Solrato.S200.Evaluation.Shared.Model.Linear
                    Return _LINEAR_MODEL
                Case Solrato.S200.Evaluation.Shared.Model.Polynomial
                    Return _POLYNOMIAL_MODEL
                Case Else
                    Return "N/A"
            End Select
        End Get
    End Property

    Public Property PositiveControlName As String Implements IAdjustmentSettings.PositiveControlName

    ''' <summary>
    ''' Keys come from CreateKey as "fileNumber-curveName". SaveExpressions can only store
    ''' LinearRegressionExpression and SecondDegreePolynomial values.
    ''' </summary>
    Public Property PositiveControlExpressions As Dictionary(Of String, ExpressionBase)

    Public ReadOnly Property CurveNames As String() Implements IAdjustmentSettings.CurveNames
        Get
            If _afcCurveTable IsNot Nothing Then
                ' Gives the distinct curve names in sorted order; UpdateRequired and Update pass
                ' them back to InitializeAdjustmentForControls to rebuild over the same curves.
                Return (From curve As AFCCurveItem In _afcCurveTable.Values Select curve.PlotPointOriginal.CurveName).Distinct() _
                    .OrderBy(Function(n) n).ToArray()
            Else
                Return Enumerable.Empty(Of String).ToArray()
            End If
        End Get
    End Property

    Public ReadOnly Property NumberOfResultFiles As Integer Implements IAdjustmentSettings.NumberOfResultFiles
        Get
            If _afcCurveTable IsNot Nothing AndAlso _afcCurveTable.Count > 0 Then
                ' This is the highest file number among the points, not a count of files: points
                ' only in files 1 and 3 give 3.
                Return _afcCurveTable.Values.Max(Function(a) a.PlotPointOriginal.FileNumber)
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' The settings form's variable, y axis unit and number format: the control curves' Rmax in RU.
    ''' </summary>
    Public ReadOnly Property XAxisName As String Implements IAdjustmentSettings.XAxisName
        Get
            ' Fixed captions and number format for the settings form; they do not depend on the
            ' loaded data.
            Return "Rmax"
        End Get
    End Property

    Public ReadOnly Property YAxisName As String Implements IAdjustmentSettings.YAxisName
        Get
            Return "RU"
        End Get
    End Property

    Public ReadOnly Property YAxisFormat As String Implements IAdjustmentSettings.YAxisFormat
        Get
            Return "0.0"
        End Get
    End Property

    ''' <summary>
    ''' The curve table and AdjustmentForControls stay Nothing until InitializeAdjustmentForControls
    ''' or Open runs, so CurveNames is empty and NumberOfResultFiles is 0 until then.
    ''' </summary>
    Public Sub New()
        _reportPointName = String.Empty
        AdjustmentEnabled = False
        Model = Model.Linear
        PositiveControlName = Nothing
    End Sub

    ''' <summary>
    ''' The state is restored entirely from the section, in the layout that Save writes.
    ''' </summary>
    Public Sub New(section As XmlSection)
        Open(section)
    End Sub

    Public Sub Save(section As XmlSection)
        Dim document As XmlDocument = section.Document
        Dim childSection As XmlSection = Nothing

        ' The report point name comes first so that Open has it before it rebuilds
        ' AdjustmentForControls, which takes that name.
        section.AddChildNode(_REPORT_POINT_NAME_NODE, _reportPointName, XmlSectionValueNodeType.CData)

        section.AddChildNode(_ADJUSTMENT_ENABLED_NODE, AdjustmentEnabled)

        childSection = Util.CreateSection(_ADJUSTMENT_FOR_CONTROLS_SECTION, document)
        SaveAdjustmentForControls(childSection)
        section.AddChildSection(childSection)

        ' The enum member name is stored, and Open turns it back into a value with Enum.Parse.
        section.AddChildNode(_MODEL_NODE, Model.ToString(), XmlSectionValueNodeType.CData)

        ' A Nothing or empty name is not written, so it reopens as Nothing; the expressions
        ' section is likewise optional.
        If Not String.IsNullOrEmpty(PositiveControlName) Then
            section.AddChildNode(_POSITIVE_CONTROL_NAME_NODE, PositiveControlName, XmlSectionValueNodeType.CData)
        End If
        If PositiveControlExpressions IsNot Nothing Then
            childSection = Util.CreateSection(_POSITIVE_CONTROL_EXPRESSIONS_SECTION, document)
            SaveExpressions(childSection, PositiveControlExpressions)
            section.AddChildSection(childSection)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the whole curve table with one item per usable control curve. It then builds a new
    ''' AdjustmentForControls, which discards earlier user choices held there until ApplyAdjustment
    ''' copies them again.
    ''' </summary>
    Public Sub InitializeAdjustmentForControls(dataReader As DataReader, curveNames As IEnumerable(Of String))
        ' Reset the curve table
        _afcCurveTable = New Dictionary(Of String, AFCCurveItem)()

        ' Get the report point name that will be used
        _reportPointName = GetReportPointName(dataReader)

        ' The selection limits the query to the given curves and to control cycles.
        Dim dataSelection As New DataSelection
        For Each curveName As String In curveNames
            dataSelection.AddCurve(curveName)
        Next
        dataSelection.AddCycleASP(CycleASP.Controls)

        ' Only curves whose report points contain the chosen name are kept, because
        ' CalculateYValue looks the name up directly.
        Dim relevantCurves = dataReader.GetCurves(dataSelection).Where(Function(curve)
                                                                           Return curve.Cycle.IsIncluded _
                                                                               AndAlso curve.ReportPoints.ContainsKey(_reportPointName)
                                                                       End Function)

        ' Calculate the number of cycles per file up to and including result file i
        Dim numberOfCycles(dataReader.NumberOfResultFiles - 1) As Integer
        ' numberOfCycles(k) holds the total cycles in files 1 to k, which is the x offset for file
        ' k+1. Example: files of 10 and 8 cycles give {0, 10, 18}, so cycle 3 of file 2 gets x =
        ' 10 + 3 = 13. The data reader must report at least one result file for index 0 to exist.
        numberOfCycles(0) = 0
        For i = 2 To dataReader.NumberOfResultFiles
            numberOfCycles(i - 1) = numberOfCycles(i - 2) + dataReader.NumberOfCyclesInResultFile(i - 1)
        Next

        For Each curve In relevantCurves
            Dim yValue As Single = CalculateYValue(curve)
            ' Points without a valid relative response are dropped, so every item built here has
            ' Valid and CycleIncluded set to True; items read by Open can differ.
            If Single.IsNaN(yValue) Then Continue For

            Dim pp As New PlotPoint(curve.Cycle.FileNumber, curve.Cycle.CycleNumber, curve.Name, SortOrder.Ascending)
            ' Calculate consistent X-position for the curve
            pp.x = numberOfCycles(curve.Cycle.FileNumber - 1) + curve.Cycle.CycleNumber
            pp.y = yValue

            Dim item As New AFCCurveItem()
            item.CycleIncluded = curve.Cycle.IsIncluded
            item.IsControlSample = curve.Cycle.CycleASP = CycleASP.Controls
            item.PlotPointOriginal = pp
            item.SampleName = GetSampleName(curve)
            item.Valid = Not Single.IsNaN(pp.y)

            ' Keys are the insertion index as invariant text ("0", "1", …). They stay unique
            ' because the count grows with each Add.
            Dim key As String = _afcCurveTable.Count.ToString(NumberFormatInfo.InvariantInfo)
            _afcCurveTable.Add(key, item)
        Next

        AdjustmentForControls = New AdjustmentForControls(_afcCurveTable, _reportPointName, "RU")
    End Sub

    ''' <summary>
    ''' Rebuilds PositiveControlExpressions for every distinct curve and file pair found in the
    ''' table. Pairs for which AdjustmentForControls gives no expression are left out, and
    ''' CalculateAdjustedRmax then returns those curves unadjusted.
    ''' </summary>
    Public Sub ApplyAdjustment() Implements IAdjustmentSettings.ApplyAdjustment
        With AdjustmentForControls
            PositiveControlName = .positiveControlName
            Model = .Model

            ' Get positive control expressions
            Dim curveNames = (From valueItem As KeyValuePair(Of String, AFCCurveItem) In _afcCurveTable
                              Select valueItem.Value.PlotPointOriginal.CurveName).Distinct()
            Dim fileNumbers = (From valueItem As KeyValuePair(Of String, AFCCurveItem) In _afcCurveTable
                               Select valueItem.Value.PlotPointOriginal.FileNumber).Distinct()
            PositiveControlExpressions = New Dictionary(Of String, ExpressionBase)
            Dim expression As ExpressionBase
            For Each curveName As String In curveNames
                For Each fileNumber As Integer In fileNumbers
                    expression = .GetPositiveControlExpression(fileNumber, curveName)
                    If expression IsNot Nothing Then
                        PositiveControlExpressions.Add(CreateKey(fileNumber, curveName), expression)
                    End If
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' Returns Nothing for non-finite or non-positive Rmax or molecular weight, a file number below
    ''' 1, an empty curve name or an average cycle below 1. Otherwise it scales Rmax by
    ''' f(averageCycle)/f(1). Example: f(x) = 100 − 2x gives f(1) = 98 and f(10) = 80, so Rmax 50
    ''' becomes about 40.8. A molecular weight of 20000 then gives 20000 × 40.8 / 100 ≈ 8163.
    ''' </summary>
    Public Function CalculateAdjustedRmax(initialRmax As Double, fileNumber As Integer, curveName As String, _
            molecularWeight As Double, averageCycleNumber As Double) As AdjustmentResults _
            Implements IAdjustmentSettings.CalculateAdjustedRmax
        Dim expression As ExpressionBase

        If Double.IsInfinity(initialRmax) OrElse Double.IsNaN(initialRmax) OrElse _
                initialRmax <= 0.0 OrElse fileNumber < 1 OrElse String.IsNullOrEmpty(curveName) OrElse _
                Double.IsInfinity(molecularWeight) OrElse Double.IsNaN(molecularWeight) OrElse _
                molecularWeight <= 0.0 OrElse averageCycleNumber < 1 Then
            ' Do not calculate adjusted value
            Return Nothing
        End If

        expression = Nothing
        ' Once AdjustmentEnabled is True, PositiveControlExpressions must have been set by
        ' ApplyAdjustment or Open. A missing key leaves expression as Nothing.
        If AdjustmentEnabled Then PositiveControlExpressions.TryGetValue(CreateKey(fileNumber, curveName), expression)

        Dim adjustedRmax As Double
        If expression IsNot Nothing Then
            Dim f As Func(Of Double, Double) = Function(x) expression.Calculate(x)
            Dim fac As Double = f(1)
            ' Double.Epsilon is the smallest positive Double, so only f(1) = 0 returns Nothing
            ' here, which prevents division by zero.
            If System.Math.Abs(fac) < Double.Epsilon Then Return Nothing
            adjustedRmax = initialRmax * f(averageCycleNumber) / fac
        Else
            ' Expression for curve was not found in table => do not adjust
            adjustedRmax = initialRmax
        End If

        ' The adjusted molecular weight is the given weight multiplied by adjustedRmax / 100.
        Dim adjustedMolecularWeight As Double = molecularWeight * adjustedRmax / 100
        ' Infinite, NaN or negative results give Nothing instead of a result object.
        If Not Double.IsInfinity(adjustedMolecularWeight) AndAlso Not Double.IsNaN(adjustedMolecularWeight) AndAlso _
                adjustedMolecularWeight >= 0.0 Then
            Return New AdjustmentResults(initialRmax, adjustedRmax, adjustedMolecularWeight)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The XML round trip produces a copy that shares no table, items or expression objects with
    ''' this instance.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim section As XmlSection = Util.CreateSection(New XmlDocument())
        Save(section)
        Return New AdjustmentSettings(section)
    End Function

    ''' <summary>
    ''' The target must be an AdjustmentSettings, or DirectCast throws InvalidCastException. Open
    ''' replaces all of the target's state.
    ''' </summary>
    Public Sub CopyTo(adjustmentSettings As IAdjustmentSettings) Implements IAdjustmentSettings.CopyTo
        Dim section As XmlSection = Util.CreateSection(New XmlDocument())
        Save(section)
        DirectCast(adjustmentSettings, AdjustmentSettings).Open(section)
    End Sub

    ''' <summary>
    ''' Checks if adjustment for controls needs to be performed.
    ''' </summary>
    ''' <param name="dataReader">Origin data</param>
    ''' <returns>True if the curves used for the adjustment differ from the current curves in the data reader</returns>
    Public Function UpdateRequired(dataReader As DataReader) As Boolean
        ' A plot point is identified only by file, cycle and curve name, so changed y values or
        ' table keys do not count as a difference.
        Dim fPlotPointConverter As Func(Of PlotPoint, String) = _
            Function(p As PlotPoint)
                Return String.Format(NumberFormatInfo.InvariantInfo, "{0}-{1}-{2}", _
                    p.FileNumber, p.CycleNumber, p.CurveName)
            End Function

        Dim fHashValue As Func(Of Dictionary(Of String, AFCCurveItem), HashSet(Of String)) = _
            Function(d As Dictionary(Of String, AFCCurveItem))
                Return New HashSet(Of String)(From c As AFCCurveItem In d.Values Select fPlotPointConverter(c.PlotPointOriginal))
            End Function

        ' A fresh instance is initialized from the current data so that this one's table is left
        ' untouched by the comparison.
        Dim adjustmentSettingsOriginal As New AdjustmentSettings
        adjustmentSettingsOriginal.InitializeAdjustmentForControls(dataReader, CurveNames)

        Dim hashSetOfAdjustmentSettings As HashSet(Of String) = fHashValue(_afcCurveTable)
        Dim hashSetOfAdjustmentSettingsOriginal As HashSet(Of String) = _
            fHashValue(adjustmentSettingsOriginal._afcCurveTable)

        ' Returns True when the current data would give a different set of points from the stored
        ' table, in either direction.
        Return Not hashSetOfAdjustmentSettings.SetEquals(hashSetOfAdjustmentSettingsOriginal)
    End Function

    ''' <summary>
    ''' Turns adjustment off, then rebuilds the table and expressions from current data.
    ''' CalculateAdjustedRmax returns unadjusted values until AdjustmentEnabled is set again.
    ''' </summary>
    Public Sub Update(dataReader As DataReader)
        AdjustmentEnabled = False

        InitializeAdjustmentForControls(dataReader, CurveNames)
        ApplyAdjustment()
    End Sub

    ''' <summary>
    ''' Shared because it depends only on the data reader and the two constant names.
    ''' </summary>
    Private Shared Function GetReportPointName(dataReader As DataReader) As String
        Dim ds As New DataSelection
        ds.AddReportPoint(_REPORT_POINT_NAME_1)
        If dataReader.GetReportPoints(ds).Count > 0 Then
            Return _REPORT_POINT_NAME_1
        Else
            Return _REPORT_POINT_NAME_2
        End If
    End Function

    ''' <summary>
    ''' The report point name is read before OpenAdjustmentForControls because that method passes it
    ''' to AdjustmentForControls.
    ''' </summary>
    Private Sub Open(section As XmlSection)
        _reportPointName = section.GetString(_REPORT_POINT_NAME_NODE)

        AdjustmentEnabled = section.GetBoolean(_ADJUSTMENT_ENABLED_NODE)

        Dim childSection As XmlSection
        childSection = section.GetSection(_ADJUSTMENT_FOR_CONTROLS_SECTION)
        OpenAdjustmentForControls(childSection)

        ' A stored name that is not a Model member makes Enum.Parse throw.
        Model = DirectCast([Enum].Parse(GetType(Model), section.GetString(_MODEL_NODE)), Model)

        ' Missing optional entries become Nothing, the same as after the default constructor.
        If section.ContainsSetting(_POSITIVE_CONTROL_NAME_NODE) Then
            PositiveControlName = section.GetString(_POSITIVE_CONTROL_NAME_NODE)
        Else
            PositiveControlName = Nothing
        End If
        If section.ContainsSetting(_POSITIVE_CONTROL_EXPRESSIONS_SECTION) Then
            PositiveControlExpressions = OpenExpressions(section.GetSection(_POSITIVE_CONTROL_EXPRESSIONS_SECTION))
        Else
            PositiveControlExpressions = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Writes a curves section with one curve child per table entry. Each child carries its key
    ''' attribute, the item flags and sample name, and a nested point section.
    ''' </summary>
    Private Sub SaveAdjustmentForControls(section As XmlSection)
        Dim document As XmlDocument = section.Document

        Dim tempSection As XmlSection = Util.CreateSection(_CURVES_SECTION, document)
        For Each keyValuePair As KeyValuePair(Of String, AFCCurveItem) In _afcCurveTable
            Dim childSection As XmlSection = Util.CreateSection(_CURVE_SECTION, document)
            childSection.AddAttribute(_KEY_ATTRIBUTE, keyValuePair.Key)
            Dim item As AFCCurveItem = keyValuePair.Value
            childSection.AddChildNode(_CYCLE_INCLUDED_NODE, item.CycleIncluded)
            childSection.AddChildNode(_IS_CONTROL_SAMPLE_NODE, item.IsControlSample)
            childSection.AddChildNode(_SAMPLE_NAME_NODE, item.SampleName, XmlSectionValueNodeType.CData)
            childSection.AddChildNode(_VALID_NODE, item.Valid)
            Dim tempSection1 As XmlSection = Util.CreateSection(_POINT_SECTION, document)
            Dim pp As PlotPoint = item.PlotPointOriginal
            tempSection1.AddChildNode(_FILE_NUMBER_NODE, pp.FileNumber)
            tempSection1.AddChildNode(_CYCLE_NUMBER_NODE, pp.CycleNumber)
            tempSection1.AddChildNode(_CURVE_NAME_NODE, pp.CurveName, XmlSectionValueNodeType.CData)
            ' x and y are Single values widened to Double for storage; Open narrows them back with
            ' CSng.
            tempSection1.AddChildNode(_X_NODE, CDbl(pp.x))
            tempSection1.AddChildNode(_Y_NODE, CDbl(pp.y))
            childSection.AddChildSection(tempSection1)
            tempSection.AddChildSection(childSection)
        Next
        section.AddChildSection(tempSection)
    End Sub

    ''' <summary>
    ''' Keys are restored from the stored key attribute, not renumbered, so a repeated key makes
    ''' Dictionary.Add throw.
    ''' </summary>
    Private Sub OpenAdjustmentForControls(section As XmlSection)
        ' Reset the curve table
        _afcCurveTable = New Dictionary(Of String, AFCCurveItem)()

        Dim tempSection As XmlSection = section.GetSection(_CURVES_SECTION)
        For Each node As Xml.XmlNode In tempSection.GetChildNodes()
            Dim curveSection As XmlSection = Util.CreateSection(node)
            Dim item As New AFCCurveItem()

            item.CycleIncluded = curveSection.GetBoolean(_CYCLE_INCLUDED_NODE)
            item.IsControlSample = curveSection.GetBoolean(_IS_CONTROL_SAMPLE_NODE)
            item.SampleName = curveSection.GetString(_SAMPLE_NAME_NODE)
            item.Valid = curveSection.GetBoolean(_VALID_NODE)

            Dim pointSection As XmlSection = curveSection.GetSection(_POINT_SECTION)
            item.PlotPointOriginal = New PlotPoint(pointSection.GetInteger(_FILE_NUMBER_NODE), _
                                       pointSection.GetInteger(_CYCLE_NUMBER_NODE), _
                                       pointSection.GetString(_CURVE_NAME_NODE), SortOrder.Ascending)
            ' Setting x and y after construction keeps the stored cycle position and response, and
            ' does not recompute them from the data.
            item.PlotPointOriginal.x = CSng(pointSection.GetDouble(_X_NODE))
            item.PlotPointOriginal.y = CSng(pointSection.GetDouble(_Y_NODE))

            _afcCurveTable.Add(curveSection.GetAttribute(_KEY_ATTRIBUTE).Value, item)
        Next

        AdjustmentForControls = New AdjustmentForControls(_afcCurveTable, _reportPointName, "RU")
    End Sub

    ''' <summary>
    ''' Takes the keyword value of the curve's first sample injection as the sample name, or an
    ''' empty string when that keyword is absent.
    ''' </summary>
    Private Shared Function GetSampleName(curve As Data.EvaluationDataManagement.CurveItem) As String
        Dim keyword As Data.EvaluationDataManagement.KeywordItem = _
            curve.GetKeyword(Data.EvaluationDataManagement.KeywordType.SAM_Injection, curve.FirstSampleInjectionName)
        If keyword IsNot Nothing Then
            Return keyword.Value
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Returns NaN unless both the report point and its relative response are valid; the caller
    ''' skips NaN points.
    ''' </summary>
    Private Function CalculateYValue(curve As Data.EvaluationDataManagement.CurveItem) As Single
        Dim item As Data.EvaluationDataManagement.ReportPointItem = curve.ReportPoints.Item(_reportPointName)
        If item.IsValid AndAlso item.IsRelativeResponseValid Then
            Return CSng(item.RelativeResponse)
        Else
            Return Single.NaN
        End If
    End Function

    ''' <summary>
    ''' Each expression's XML gets a key attribute holding its dictionary key. The type check is
    ''' exact, so a derived class of either supported type throws.
    ''' </summary>
    Private Shared Sub SaveExpressions(section As XmlSection, expressions As Dictionary(Of String, ExpressionBase))
        For Each keyValuePair As KeyValuePair(Of String, ExpressionBase) In expressions
            Dim f As ExpressionBase = keyValuePair.Value
            Dim tempSection As XmlSection
            If f.GetType() Is GetType(LinearRegressionExpression) Then
                tempSection = New XmlSection(DirectCast(f, LinearRegressionExpression).ToXml().ToXml())
            ElseIf f.GetType() Is GetType(SecondDegreePolynomial) Then
                tempSection = New XmlSection(DirectCast(f, SecondDegreePolynomial).ToXml().ToXml())
            Else
                Throw New InvalidOperationException("Cannot save expression.")
            End If
            tempSection.AddAttribute(_KEY_ATTRIBUTE, keyValuePair.Key)
            section.AddChildSection(tempSection)
        Next
    End Sub

    ''' <summary>
    ''' Each child must have key and TYPE attributes. TYPE must be "LinearRegression" or the
    ''' SecondDegreePolynomial class name, or the method throws. A repeated key makes Add throw.
    ''' </summary>
    Private Shared Function OpenExpressions(section As XmlSection) As Dictionary(Of String, ExpressionBase)
        Dim dictionary As New Dictionary(Of String, ExpressionBase)

        For Each node As Xml.XmlNode In section.GetChildNodes()
            Dim expressionSection As XmlSection = Util.CreateSection(node)
            Dim key As String = expressionSection.GetAttribute(_KEY_ATTRIBUTE).Value

            Dim expression As ExpressionBase
            Select Case expressionSection.GetAttribute(_TYPE_ATTRIBUTE).Value
                Case "LinearRegression"
                    expression = New LinearRegressionExpression(expressionSection)
                Case GetType(SecondDegreePolynomial).Name
                    expression = New SecondDegreePolynomial(expressionSection)
                Case Else
                    Throw New InvalidOperationException("Cannot open expression.")
            End Select
            dictionary.Add(key, expression)
        Next
        Return dictionary
    End Function

    ''' <summary>
    ''' The key joins the file number and curve name with a hyphen in invariant culture: file 2 and
    ''' curve "A" give "2-A".
    ''' </summary>
    Private Shared Function CreateKey(fileNumber As Integer, curveName As String) As String
        Return String.Format(NumberFormatInfo.InvariantInfo, "{0}-{1}", fileNumber, curveName)
    End Function

End Class
