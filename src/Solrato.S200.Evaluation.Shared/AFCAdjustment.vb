' Runs the adjustment for controls as a report-point adjustment, with the calculation held in one
' AdjustmentForControls instance that both classes share. InitalizeSpecific builds that engine
' from the valid points of every AFCCurveAdjustment, keyed by file, cycle and curve. The settings
' form or PerformAdjustment runs it, and ReadAFCData then writes its results back into each curve
' adjustment's PointItemsAdjusted. Save and Open store the control names, the zero-level response,
' the model and the curve-name list in an XmlSection. The properties, Save, Open and
' PerformAdjustment all use the engine field, so InitalizeSpecific must have run before any of
' them.
Imports System.Text
Imports Solrato.S200.Evaluation.Evadata
Imports System.Windows.Forms
Imports Solrato.XmlManagement
Imports Solrato.Data.EvaluationDataManagement
Imports System.Globalization

''' <summary>
''' Every curve adjustment held by the base class is cast to AFCCurveAdjustment, so the base must
''' hold only that type for this adjustment.
''' </summary>
Public Class AFCAdjustment
    Inherits AdjustmentBase

#Region "Private members section"

    ''' <summary>
    ''' Assigned only in LoadAFCData, so it stays Nothing, and any member that uses it throws, until
    ''' InitalizeSpecific has run.
    ''' </summary>
    Private _adjustmentForControls As AdjustmentForControls

    Private Const _POS_CONTROL_NAME_NODE As String = "positiveControlName"
    Private Const _NEG_CONTROL_NAME_NODE As String = "negativeControlName"
    Private Const _RESPONSE_0_WHEN_NO_NEG_CONTROL_IS_SELECTED As String = "response0WhenNoNegControlIsSelected"
    Private Const _MODEL_NAME_NODE As String = "modelName"
    Private Const _CURVE_NAME_NODE As String = "curveName"
    ''' <summary>
    ''' Must match the root tag of the literal used in Save, because Open finds the curve-name
    ''' section by this name.
    ''' </summary>
    Private Const _CURVE_NAMES_XML_SECTION As String = "curveNameXmlSection"

#End Region


#Region "Constructor Section"

    Public Sub New(ByVal reportPointAdjustment As ReportPointAdjustment)
        MyBase.New(reportPointAdjustment, AdjustmentType.AFCAdjustment)
        MyBase.Name = "Adjustment For Controls"
    End Sub

#End Region


#Region "Properties Section"

    Public ReadOnly Property PositiveControlName() As String
        Get
            Return _adjustmentForControls.positiveControlName
        End Get
    End Property

    Public ReadOnly Property NegativeControlName() As String
        Get
            Return _adjustmentForControls.NegativeControlName
        End Get
    End Property

    Public ReadOnly Property Response0WhenNoNegControlIsSelected() As Single
        Get
            Return _adjustmentForControls.Response0WhenNoNegControlIsSelected
        End Get
    End Property

    ''' <summary>
    ''' The enum member name written here is the text that Open turns back into a Model with
    ''' Enum.Parse.
    ''' </summary>
    Public ReadOnly Property ModelName() As String
        Get
            Return _adjustmentForControls.Model.ToString
        End Get
    End Property

    ''' <summary>
    ''' Gives the format AddSettingsInfo uses for the zero-level response.
    ''' </summary>
    Friend ReadOnly Property NumericalFormat() As String
        Get
            Return ReportPointAdjustment.NumericalFormat
        End Get
    End Property

#End Region


#Region "Public and Friend Function Related Section"

    Friend Function OpenSettingsForm(ByVal parentForm As Form, ByVal icon As Icon, ByVal selecteddCurveNames As ArrayList, ByVal xAxisVariable As String, ByVal yAxisLabel As String, ByVal yAxisUnit As String, ByVal yAxisNumberFormat As String, ByVal openReadOnly As Boolean, Optional ByVal acceptQuestion As String = Nothing) As DialogResult
        'Shows the settings form for the AFC report point adjustment
        Dim axisLabel As XAxisLabel
        ' With two or more file-cycle entries, the x axis shows file and cycle. With one or none,
        ' it shows the cycle only.
        If FileCyclesTable.Count > 1 Then
            axisLabel = XAxisLabel.FileAndCycle
        Else
            axisLabel = XAxisLabel.Cycle
        End If

        ' Results are copied back to the curves only on OK. Cancel or any other result leaves the
        ' earlier PointItemsAdjusted as they were.
        Dim dr As DialogResult = _adjustmentForControls.OpenSettingsForm(parentForm, icon, selecteddCurveNames, xAxisVariable, axisLabel, yAxisUnit, yAxisNumberFormat, IsActive, yAxisLabel, Nothing, Nothing, Model.None, openReadOnly, acceptQuestion, AdjustmentForControlsMode.AdjustmentForControls, Nothing, Nothing)
        If dr = System.Windows.Forms.DialogResult.OK Then
            ReadAFCData()
        End If
        Return dr
    End Function

    Private Sub LoadAFCData()
        ' A new table on each call, filled by every curve. Dictionary.Add throws if two curves
        ' produce the same key.
        Dim afcCurvesTable As New Dictionary(Of String, AFCCurveItem)
        Dim curveAdj As AFCCurveAdjustment
        For Each curveAdj In MyBase.CurveAdjustments.Values
            CType(curveAdj, AFCCurveAdjustment).LoadAFCData(afcCurvesTable)
        Next
        ' Replaces any earlier engine with one built from the new table, the report-point name and
        ' the response type's display name.
        _adjustmentForControls = New AdjustmentForControls(afcCurvesTable, Me.ReportPointAdjustment.ReportpointName, Me.ReportPointAdjustment.ResponseTypeDisplayName)
    End Sub

    Private Sub ReadAFCData()
        'Reads the AFC curve adjsutments with info added in the AdjustmentForControls class
        Dim curveAdj As AFCCurveAdjustment
        ' Each curve rebuilds its adjusted points from the engine's valid file-curve keys and its
        ' adjusted items.
        For Each curveAdj In MyBase.CurveAdjustments.Values
            CType(curveAdj, AFCCurveAdjustment).ReadAFCData(_adjustmentForControls.ValidAdjustments, _adjustmentForControls.AdjustedCurves)
        Next
    End Sub

    Friend Overrides Sub InitalizeSpecific()
        LoadAFCData()
    End Sub

    Public Overrides Function AffectsAdjustment(ByVal currentCycles As IEnumerable(Of CycleItem)) As Boolean
        ' Only control sample cycles can affect the adjustment, and only when their sample name
        ' matches the positive or the negative control name.
        Dim affectingCycleItems As List(Of CycleItem) = (From c As CycleItem In currentCycles Where c.CycleASP = CycleASP.ControlSample Select c).ToList
        ' An input with no control-sample cycles can never affect the adjustment.
        If Not affectingCycleItems Is Nothing AndAlso affectingCycleItems.Count > 0 Then
            For Each affectingCycleItem As CycleItem In affectingCycleItems
                ' The sample name is read from a single curve of the cycle, the one AnyCurve
                ' returns.
                Dim affectingSampleNameKeyword As KeywordItem = affectingCycleItem.Curves.AnyCurve.GetKeyword(KeywordType.SampleName)
                If Not affectingSampleNameKeyword Is Nothing Then
                    ' The negative name is compared only when it is set, so an empty negative name
                    ' does not match an empty sample name on that side.
                    If (affectingSampleNameKeyword.Value = Me.PositiveControlName) Or (Not String.IsNullOrEmpty(Me.NegativeControlName) AndAlso affectingSampleNameKeyword.Value = Me.NegativeControlName) Then
                        Return True
                    End If
                End If
            Next
            Return False
        Else
            Return False
        End If
    End Function

    Friend Overrides Sub AddSettingsInfo(ByVal settingsInfo As StringBuilder)
        ' This method is used to make traceable data
        If Me.IsActive Then
            settingsInfo.Append(Me.Name & Environment.NewLine)
            settingsInfo.Append("Positive Control name: " & Me.PositiveControlName & Environment.NewLine)
            ' IIf evaluates both branches and returns Object, which is why ToString is applied. In
            ' VB a Nothing string equals "", so a missing name also prints as [None].
            settingsInfo.Append("Negative Control name: " & IIf(Me.NegativeControlName = "", "[None]", Me.NegativeControlName).ToString & Environment.NewLine)
            If String.IsNullOrEmpty(Me.NegativeControlName) Then
                ' The zero level is listed only when no negative control is set, because it is
                ' used in place of one.
                settingsInfo.Append("Response set as zero level: " & Me.Response0WhenNoNegControlIsSelected.ToString(Me.NumericalFormat, System.Globalization.NumberFormatInfo.CurrentInfo) & Environment.NewLine)
            End If
            settingsInfo.Append("Fitting Function: " & Me._adjustmentForControls.Model.ToString & Environment.NewLine & Environment.NewLine)
        End If
    End Sub

    Public Overrides Function PerformAdjustment() As Boolean
        Dim errMessage As String = ""
        ErrorMessage = New StringBuilder
        ' The engine runs again with its own current settings, for example the ones restored by
        ' Open.
        Dim ret As Boolean = _adjustmentForControls.PerformAdjustment(_adjustmentForControls.positiveControlName, _adjustmentForControls.NegativeControlName, _adjustmentForControls.Response0WhenNoNegControlIsSelected, _adjustmentForControls.Model, errMessage)
        If ret Then
            ReadAFCData()
        Else
            ' On failure, the message is added to a fresh ErrorMessage that was reset at the start
            ' of the call.
            ErrorMessage.AppendLine(errMessage)
        End If
        ' A failed run makes the adjustment inactive and leaves the curves' PointItemsAdjusted
        ' from the previous run.
        IsActive = ret
        Return ret
    End Function


    Friend Overrides Sub Save(ByVal section As XmlSection)
        Dim i As Integer = 0
        MyBase.Save(section) 'super save

        section.AddChildNode(_POS_CONTROL_NAME_NODE, _adjustmentForControls.positiveControlName, XmlSectionValueNodeType.Text)
        section.AddChildNode(_NEG_CONTROL_NAME_NODE, _adjustmentForControls.NegativeControlName, XmlSectionValueNodeType.Text)
        ' No node type is given here, unlike the text nodes. Open reads the value with GetDouble
        ' and narrows it to Single.
        section.AddChildNode(_RESPONSE_0_WHEN_NO_NEG_CONTROL_IS_SELECTED, _adjustmentForControls.Response0WhenNoNegControlIsSelected)
        section.AddChildNode(_MODEL_NAME_NODE, _adjustmentForControls.Model.ToString, XmlSectionValueNodeType.Text)


        Dim curveNamesSection As New XmlSection("<curveNameXmlSection></curveNameXmlSection>")
        For Each name As String In _adjustmentForControls.CurveNameList
            ' Names are numbered from zero with invariant digits and no gaps, so three names
            ' become curveName0, curveName1 and curveName2.
            curveNamesSection.AddChildNode(_CURVE_NAME_NODE & i.ToString(CultureInfo.InvariantCulture), name, XmlSectionValueNodeType.Text)
            i += 1
        Next
        section.AddChildSection(curveNamesSection)
    End Sub

    Friend Overrides Sub Open(ByVal section As XmlSection)
        Dim i As Integer = 0
        Dim retName As String = ""
        MyBase.Open(section) 'super open

        _adjustmentForControls.positiveControlName = section.GetString(_POS_CONTROL_NAME_NODE)
        _adjustmentForControls.NegativeControlName = section.GetString(_NEG_CONTROL_NAME_NODE)
        _adjustmentForControls.Response0WhenNoNegControlIsSelected = CType(section.GetDouble(_RESPONSE_0_WHEN_NO_NEG_CONTROL_IS_SELECTED), Single)
        ' Enum.Parse throws ArgumentException if the stored text is not a Model member name.
        _adjustmentForControls.Model = CType([Enum].Parse(GetType(Model), section.GetString(_MODEL_NAME_NODE)), Model)

        Dim curveSection As XmlSection = section.GetSection(_CURVE_NAMES_XML_SECTION)
        ' Any curve names held before are discarded and rebuilt from the section.
        _adjustmentForControls.CurveNameList = New ArrayList

        Do
            retName = curveSection.GetString(_CURVE_NAME_NODE & i.ToString(CultureInfo.InvariantCulture))
            ' Reading stops at the first missing index. If curveName0 and curveName1 exist but
            ' curveName2 does not, the list holds two names.
            If retName Is Nothing Then
                Exit Do
            End If

            _adjustmentForControls.CurveNameList.Add(retName)
            i += 1
        Loop
    End Sub


#End Region


End Class


'This class is the real information bearing class for the AFCAdjustment
Public Class AFCCurveAdjustment
    Inherits CurveAdjustmentBase

#Region "Constructors Section"

    ''' <summary>
    ''' Holds one curve's points for the AFC adjustment and moves them into and out of the shared
    ''' engine.
    ''' </summary>
    Friend Sub New(ByVal adjustmenBase As AdjustmentBase, ByVal curveName As String)
        MyBase.New(adjustmenBase, curveName)
    End Sub

#End Region

#Region "Public Method Section"

    ''' <summary>
    ''' Adds one AFCCurveItem for each valid point that has a sample name. Invalid points are left
    ''' out completely.
    ''' </summary>
    Friend Sub LoadAFCData(ByVal afcCurvesTable As Dictionary(Of String, AFCCurveItem))
        'Populate the Dictionary of AfcCurveItem, a class with info transfered from adjustment of curves
        Dim ppA As PlotPoint
        Dim afcc As AFCCurveItem
        Dim sampleNameKeyword As KeywordItem
        For Each pointItem As PointItem In PointItems
            If pointItem.IsValid Then
                ' The plot point keeps the file, cycle and curve. The label is hidden, and the
                ' tooltip is kept as the label text.
                ppA = New PlotPoint(pointItem.FileNumber, pointItem.CycleNumber, CurveName, SortOrder.AsDefined)
                ppA.y = CType(pointItem.YValue, Single)
                ' The unrounded x value is kept in DefaultXValue, while x and y are narrowed to
                ' Single.
                ppA.DefaultXValue = pointItem.XValue
                ppA.x = CType(pointItem.XValue, Single)
                ppA.Data.Label = pointItem.ToolTip
                ppA.LabelVisible = BchartLib.IbcTriState.tsFalse
                afcc = New AFCCurveItem
                afcc.PlotPointOriginal = ppA
                afcc.CycleIncluded = pointItem.IsIncluded
                ' A point counts as a control sample only if it comes from a control sample cycle
                ' and is also included.
                afcc.IsControlSample = ((pointItem.CycleASP = CycleASP.ControlSample) AndAlso pointItem.IsIncluded)
                sampleNameKeyword = pointItem.Curve.GetKeyword(KeywordType.SampleName)
                If Not sampleNameKeyword Is Nothing Then
                    afcc.SampleName = sampleNameKeyword.Value
                Else
                    ' A valid point whose curve has no sample-name keyword is skipped. Points
                    ' after it are still added to the table.
                    Continue For
                End If
                ' The curve part of the key comes from the first point's curve and the file number
                ' of its cycle. File 1, cycle 3 and curve "A" in file 1 give
                ' "File_1_Cycle_3_Curve_1_A". Two points with the same file and cycle make Add
                ' throw.
                afcCurvesTable.Add(GetUniqueCurveName(pointItem.FileNumber.ToString(CultureInfo.InvariantCulture), pointItem.CycleNumber.ToString(CultureInfo.InvariantCulture), GetAFCCurveKey(PointItems.Item(0).Curve)), afcc)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Rebuilds PointItemsAdjusted as clones, one for each original point, so the adjusted list
    ''' always matches PointItems in count and order.
    ''' </summary>
    Friend Sub ReadAFCData(ByVal validAdjustments As List(Of FileCurveKey), ByVal adjustedCurves As Dictionary(Of String, AFCCurveItem))

        PointItemsAdjusted.Clear()
        Dim afcC As AFCCurveItem
        Dim adjustedItem As PointItem
        For Each pointItem As PointItem In PointItems
            adjustedItem = CType(pointItem.Clone, PointItem)

            ' A point gets an adjusted value only if its file and curve pair is among the engine's
            ' valid adjustments.
            If validAdjustments.Contains(New FileCurveKey(pointItem.FileNumber, pointItem.CurveName)) Then
                Dim xvalToSearch As Integer = pointItem.XValue
                Dim curveNameToSearch As String = CurveName
                ' Items are found by their values, not by the dictionary key. The first item with
                ' the same x and the same curve name is used.
                afcC = (From item As AFCCurveItem In adjustedCurves.Values
                       Where item.PlotPointOriginal.x = xvalToSearch AndAlso
                       item.CurveName = curveNameToSearch
                       Select item).FirstOrDefault

                ' No match, or a match the engine marked invalid, gives the same result: NaN and
                ' an invalid point.
                If afcC Is Nothing Then
                    'Add a dummy point with invalid adjusted Y value (NaN)
                    adjustedItem.YValue = Double.NaN
                    adjustedItem.IsValid = False
                ElseIf afcC.Valid Then
                    'Map yvalue to this curve
                    adjustedItem.YValue = afcC.ResponseAdjusted
                Else
                    'Add a dummy point with invalid adjusted Y value (NaN)
                    adjustedItem.YValue = Double.NaN
                    adjustedItem.IsValid = False
                End If
            Else
                'Add a dummy point with invalid adjusted Y value (NaN)
                adjustedItem.YValue = Double.NaN
                adjustedItem.IsValid = False
            End If
            PointItemsAdjusted.Add(adjustedItem)
        Next
        ' True whenever the curve has at least one point, even if every adjusted value is NaN.
        IsValid = PointItemsAdjusted.Count > 0
    End Sub


#End Region

#Region "Private method section"

    ''' <summary>
    ''' Joins the parts with fixed labels. ("2", "4", "2_B") gives "File_2_Cycle_4_Curve_2_B".
    ''' </summary>
    Private Overloads Shared Function GetUniqueCurveName(ByVal file As String, ByVal cycle As String, ByVal curve As String) As String
        Dim sb As New StringBuilder
        sb.Append("File_")
        sb.Append(file)
        sb.Append("_Cycle_")
        sb.Append(cycle)
        sb.Append("_Curve_")
        sb.Append(curve)
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Combines the file number of the curve's cycle with the curve name, so the same curve name in
    ''' two files gives different keys, such as "1_A" and "2_A".
    ''' </summary>
    Private Overloads Shared Function GetAFCCurveKey(ByVal curve As CurveItem) As String
        Return curve.Cycle.FileNumber.ToString(CultureInfo.InvariantCulture) & "_" & curve.Name
    End Function

#End Region

End Class
