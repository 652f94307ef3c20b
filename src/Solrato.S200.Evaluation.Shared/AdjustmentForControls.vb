' Groups the valid curves of a caller-supplied table into adjustment items keyed by file number
' and curve name, fits each item's positive-control data against a negative control or a fixed
' baseline response, and draws original and adjusted curves on charts. The constructor builds the
' item table. OpenSettingsForm stores control names, model, curve selection and colors, then shows
' the settings dialog. PerformAdjustment fits every item and sets the shared validity flag.
' UpdateCharts, AdjustedCurves and the expression getters return adjusted results only after that
' flag is set, and UpdateCharts also needs the selection and colors that OpenSettingsForm
' prepares.
Imports Solrato.Math.Expression
Imports Solrato.S200.SharedModules

Public Class AdjustmentForControls
    ''' <summary>
    ''' Each item collects every valid curve that shares one file number and curve name, so one key
    ''' can hold several curve components.
    ''' </summary>
    Private _adjustmentItemTable As Dictionary(Of FileCurveKey, AdjustmentItem)
    Private _reportpointName As String
    Private _responseType As String
    ''' <summary>
    ''' Stays Nothing until OpenSettingsForm or the CurveNameList setter assigns it, so
    ''' CurveNameLabel and UpdateCharts need one of those called first.
    ''' </summary>
    Private _curveNameList As ArrayList

    Private _afcCurveTable As Dictionary(Of String, AFCCurveItem)

    Private _model As Model
    Private _posControlName As String
    Private _negControlName As String
    ''' <summary>
    ''' Baseline response handed to each fit when no negative control name is chosen; it starts at
    ''' 0.
    ''' </summary>
    Private _response0WhenNoNegControlIsSelected As Single

#Region "Constructor"

    ''' <summary>
    ''' Constructor used by calling module.
    ''' </summary>
    Public Sub New(ByVal afcCurveTable As Dictionary(Of String, AFCCurveItem), ByVal reportpointName As String, ByVal responseType As String)
        ' The dictionary reference is stored as is, so AdjustedCurves later hands back this same
        ' table, not a copy.
        _afcCurveTable = afcCurveTable
        _reportpointName = reportpointName
        _responseType = responseType
        _posControlName = ""
        _negControlName = ""
        _response0WhenNoNegControlIsSelected = 0
        _model = Solrato.S200.Evaluation.[Shared].Model.Linear
        ' Stays False until PerformAdjustment gets at least one successful fit.
        _validAdjustment = False
        ' Builds the item table right away, so every other member can rely on it being
        ' non-Nothing.
        LoadCurveData()
    End Sub

#End Region

    Friend ReadOnly Property GetControlSampleNames() As ArrayList
        Get
            Return GetControlSampleNameList()
        End Get
    End Property

    ''' <summary>
    ''' Gives Nothing until an adjustment has succeeded, even though the table itself always exists.
    ''' </summary>
    Public ReadOnly Property AdjustedCurves() As Dictionary(Of String, AFCCurveItem)
        Get
            If _validAdjustment Then
                Return _afcCurveTable
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Property Model() As Model
        Get
            Return _model
        End Get
        Set(ByVal Value As Model)
            _model = Value
        End Set
    End Property

    Public Property positiveControlName() As String
        Get
            Return _posControlName
        End Get
        Set(ByVal Value As String)
            _posControlName = Value
        End Set
    End Property

    Public Property NegativeControlName() As String
        Get
            Return _negControlName
        End Get
        Set(ByVal Value As String)
            _negControlName = Value
        End Set
    End Property

    Public Property Response0WhenNoNegControlIsSelected() As Single
        Get
            Return _response0WhenNoNegControlIsSelected
        End Get
        Set(ByVal Value As Single)
            _response0WhenNoNegControlIsSelected = Value
        End Set
    End Property

    Private _validAdjustment As Boolean

    Public ReadOnly Property ValidAdjustment() As Boolean
        Get
            Return _validAdjustment
        End Get
    End Property

    ''' <summary>
    ''' One selected curve yields its own name; an empty list or several names both yield
    ''' "&lt;Overlay&gt;".
    ''' </summary>
    Friend ReadOnly Property CurveNameLabel() As String
        Get
            If _curveNameList.Count = 1 Then
                Return _curveNameList(0).ToString
            Else
                Return "<Overlay>"
            End If
        End Get
    End Property

    Friend Property CurveNameList() As ArrayList
        Get
            Return _curveNameList
        End Get
        Set(ByVal Value As ArrayList)
            _curveNameList = Value
        End Set
    End Property

    Friend ReadOnly Property AdjustmentItemTable() As Dictionary(Of FileCurveKey, AdjustmentItem)
        Get
            Return _adjustmentItemTable
        End Get
    End Property

    ''' <summary>
    ''' Lazily built cache that PerformAdjustment clears, so it is recomputed from item validity
    ''' after each new fit.
    ''' </summary>
    Private _validAdjustments As List(Of FileCurveKey)
    Friend ReadOnly Property ValidAdjustments() As List(Of FileCurveKey)
        Get
            If _validAdjustments Is Nothing Then
                ' Keeps only the keys whose item reports its own fit as valid, in dictionary
                ' order.
                _validAdjustments = (From adj In AdjustmentItemTable Where adj.Value.ValidAdjustment Select adj.Key).ToList()
            End If
            Return _validAdjustments
        End Get
    End Property

    Private _positiveColors As Dictionary(Of String, Drawing.Color)
    Public Function OpenSettingsForm(ByVal parentForm As System.Windows.Forms.Form, ByVal icon As Drawing.Icon, ByVal selecteddCurveNames As ArrayList, ByVal variable As String, ByVal xAxisLabel As XAxisLabel, ByVal yAxisUnit As String, ByVal yAxisNumberFormat As String, ByRef isActive As Boolean, Optional ByVal yAxisLabel As String = Nothing, Optional ByVal posControlName As String = Nothing,
        Optional ByVal negControlName As String = Nothing, Optional ByVal model As Model = Model.None, Optional ByVal openReadonly As Boolean = False, Optional ByVal acceptQuestion As String = Nothing,
        Optional ByVal mode As AdjustmentForControlsMode = AdjustmentForControlsMode.AdjustmentForControls, Optional ByVal response0WhenNoNegControlIsSelected As System.Nullable(Of Single) = Nothing, Optional confirmAdjustmentDelegate As Func(Of Boolean) = Nothing) As System.Windows.Forms.DialogResult

        Dim form As New AdjustmentSettingsForm(Me)
        ' Optional arguments left as Nothing, or the model left as None, keep the values already
        ' stored, so settings persist between dialog openings.
        If posControlName IsNot Nothing Then
            _posControlName = posControlName
        End If
        If negControlName IsNot Nothing Then
            _negControlName = negControlName
        End If
        If response0WhenNoNegControlIsSelected IsNot Nothing Then
            _response0WhenNoNegControlIsSelected = response0WhenNoNegControlIsSelected.Value
        End If
        If model <> Model.None Then
            _model = model
        End If

        ' Replaces the selection; UpdateCharts draws only items whose curve name appears in this
        ' list.
        _curveNameList = selecteddCurveNames

        If mode <> AdjustmentForControlsMode.AdjustmentForControls Then

            ' In non-default modes the names are sorted and cycle through three colors; names C,
            ' A, D, B sort to A, B, C, D and get red, blue, dark green, then red again because
            ' index 3 mod 3 is 0.
            Dim positiveColors As Drawing.Color() = New Drawing.Color() {Drawing.Color.Red, Drawing.Color.Blue, Drawing.Color.DarkGreen}
            ' Use case: lines with same coloures are used for positive curves non-normalized concentration values in a CDE. Rmax vs. concentration is displayed.
            _positiveColors = _curveNameList.OfType(Of String)().OrderBy(Function(n) n).Select(Function(n, i) New With {.n = n, .i = i}).ToDictionary(Function(s) s.n, Function(s) positiveColors(s.i Mod positiveColors.Length))
        Else
            ' In the default mode every selected curve is red; ToDictionary throws if the
            ' selection holds the same name twice, and non-string entries are skipped.
            _positiveColors = _curveNameList.OfType(Of String)().ToDictionary(Function(n) n, Function(n) Drawing.Color.Red)
        End If

        ' isActive is passed on by reference, so the dialog can change the caller's variable.
        Dim result As System.Windows.Forms.DialogResult = form.ShowModal(parentForm, icon, isActive, _reportpointName, _responseType, variable, xAxisLabel, yAxisLabel, yAxisUnit, yAxisNumberFormat, openReadonly, acceptQuestion, mode, confirmAdjustmentDelegate)
        form = Nothing

        Return result
    End Function

    ''' <summary>
    ''' Perform adjustment of Positive control data using negative control data.
    ''' </summary>
    ''' <returns>
    ''' True if at least one adjustment is valid.
    ''' False if no adjustment is valid.
    ''' </returns>
    Public Function PerformAdjustment(ByVal posControlName As String, ByVal negControlName As String, ByVal response0WhenNoNegControlIsSelected As Single, ByVal model As Model, ByRef message As String) As Boolean
        Dim msgitem As New MessageItem
        Dim adjustmentItemMsg As MessageItem

        Dim isLastError As Boolean
        ' Both the flag and the cached key list are reset first, so a rerun in which every fit
        ' fails leaves no earlier result visible.
        _validAdjustment = False
        _validAdjustments = Nothing

        ' An empty table gives only this message and a False result.
        If _adjustmentItemTable.Count = 0 Then
            msgitem.AppendMessage("No points exist for adjustment")
        Else
            For Each adjustmentItem As AdjustmentItem In _adjustmentItemTable.Values

                adjustmentItemMsg = New MessageItem
                ' Fit returns True on success; a single successful item is enough to mark the
                ' whole adjustment valid, e.g. one success among three items returns True.
                isLastError = Not adjustmentItem.Fit(posControlName, negControlName, response0WhenNoNegControlIsSelected, model, adjustmentItemMsg)
                If Not isLastError Then
                    _validAdjustment = True
                End If

                ' Results are loaded for every item, whether its fit succeeded or failed.
                adjustmentItem.LoadAdjustmentResults()

                ' Messages from all items are joined in dictionary order into the one ByRef
                ' message.
                msgitem.AppendMessage(adjustmentItemMsg.Message)
            Next
        End If

        message = msgitem.Message

        If _validAdjustment Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Nothing comes back when no adjustment is valid overall, when no item matches the key, or
    ''' when that item's own fit failed.
    ''' </summary>
    Public Function GetPositiveControlExpression(ByVal fileNumber As Integer, ByVal curveName As String) As ExpressionBase
        Dim adj As AdjustmentItem = GetAdjustment(fileNumber, curveName)

        If adj Is Nothing Then
            Return Nothing
        End If

        Return adj.GetPositiveControlExpression()
    End Function

    Public Function GetNegativeControlExpression(ByVal fileNumber As Integer, ByVal curveName As String) As ExpressionBase
        Dim adj As AdjustmentItem = GetAdjustment(fileNumber, curveName)

        If adj Is Nothing Then
            Return Nothing
        End If

        Return adj.GetNegativeControlExpression()
    End Function

    Friend Sub UpdateCharts(ByVal originalChart As AxBchartLib.AxBchart, ByVal correctedChart As AxBchartLib.AxBchart, ByVal toolTipOriginalTable As Dictionary(Of Integer, String), _
         ByVal toolTipAdjustedTable As Dictionary(Of Integer, String), rmaxMode As Boolean, ByRef updatedOriginalChart As Boolean, ByRef updatedAdjustedChart As Boolean)

        ' The set is created only in rmax mode and shared across all UpdateOriginalChart calls;
        ' otherwise those calls receive Nothing.
        Dim lastXaxisInnerPointIds As HashSet(Of String) = Nothing
        If rmaxMode Then
            lastXaxisInnerPointIds = New HashSet(Of String)
        End If

        updatedOriginalChart = False
        updatedAdjustedChart = False
        For Each key As FileCurveKey In _adjustmentItemTable.Keys
            If _curveNameList.Contains(key.CurveName) Then
                ' Item throws if a selected name has no color; colors are built only in
                ' OpenSettingsForm, so changing CurveNameList afterwards without reopening the
                ' form can leave a name uncovered.
                Dim clr As Drawing.Color = _positiveColors.Item(key.CurveName)
                _adjustmentItemTable.Item(key).UpdateOriginalChart(originalChart, toolTipOriginalTable, clr, lastXaxisInnerPointIds)
                updatedOriginalChart = True

                If _validAdjustment Then
                    ' The adjusted chart counts as updated only when some item reports that it
                    ' actually drew on it.
                    If _adjustmentItemTable.Item(key).UpdateAdjustedChart(correctedChart, toolTipAdjustedTable, clr) Then

                        updatedAdjustedChart = True
                    End If
                End If
            End If
        Next

        'cursor
        Dim adjs As IEnumerable(Of AdjustmentItem) = _adjustmentItemTable.Values()
        ' The cursor step looks at all items, not only the selected ones, and is skipped when the
        ' table is empty.
        If adjs.Count <> 0 Then
            If rmaxMode Then
                ' Lowest FirstCycle over all items becomes the x position of the extra point.
                Dim minCycleNum As Integer = (From adj In adjs Select adj.FirstCycle).Min()

                Const yDefault As Double = 0
                Dim pt As New BchartLib.bcPointItemClass
                With pt
                    .AllowExport = 0
                    .x = minCycleNum
                    .y = yDefault
                    ' The extra point is neither exported nor shown, and it is added to the
                    ' original chart only.
                    CType(CType(pt.Data, BchartLib.IbcPointData).Style, BchartLib.IbcPointStyle).MarkerStyle = CType(0, BchartLib.psMarkerStyle) 'marker invisible

                    ' A negative return code from the chart library is turned into a
                    ' BChartException naming the failing call.
                    Dim ret As Integer = BChart5.cPointAdd(originalChart.lChart, pt)
                    If ret < 0 Then
                        Throw New BChartException("cPointAdd", ret)
                    End If
                End With
            Else
                ' Single throws unless all items share one negative control name, which holds
                ' after PerformAdjustment because it passes the same name to every fit; an empty
                ' name means the baseline response was used, so a cursor marks it.
                If String.IsNullOrEmpty((From a As AdjustmentItem In adjs Select a.NegControlName).Distinct.Single()) Then
                    ' Baseline response and negative color must likewise be identical across
                    ' items, or Single throws.
                    Dim response0WhenNoNegControlIsSelected As Single = (From a In adjs Select r = a.Response0WhenNoNegControlIsSelected).Distinct.Single()
                    Dim negativeColor As Drawing.Color = (From a In adjs Select c = a.NegativeColor).Distinct.Single()
                    CreateCursor(originalChart, response0WhenNoNegControlIsSelected, negativeColor)
                End If
            End If
        End If

    End Sub

    Private Shared Function CreateCursor(ByVal chart As AxBchartLib.AxBchart, ByVal yValue As Double, ByVal clr As Drawing.Color) As Integer
        ' The .NET color is packed into an RGB integer for the chart library; a negative handle
        ' means creation failed.
        Dim createdCursor As Integer = BChart5.cCursorCreate(chart.lChart, 2, RGB(clr.R, clr.G, clr.B))
        If createdCursor < 0 Then
            Throw New BChartException("cCursorCreate", createdCursor)
        End If
        Const xDefault As Double = 0
        ' Only the y value matters for the cursor here; x is fixed at 0.
        Dim ret As Integer = BChart5.cCursorMove(chart.lChart, createdCursor, xDefault, yValue)
        If ret < 0 Then
            Throw New BChartException("cCursorMove", ret)
        End If
        Return createdCursor
    End Function

#Region "Private Methods"

    ''' <summary>
    ''' Sample names of control curves, without duplicates, in table order; curves are not checked
    ''' for validity here.
    ''' </summary>
    Private Function GetControlSampleNameList() As ArrayList
        Dim controlSampleNames As New ArrayList

        For Each afcCurve As AFCCurveItem In _afcCurveTable.Values
            If afcCurve.IsControlSample AndAlso Not controlSampleNames.Contains(afcCurve.SampleName) Then
                controlSampleNames.Add(afcCurve.SampleName)
            End If
        Next

        Return controlSampleNames
    End Function

    Private Sub LoadCurveData()

        _adjustmentItemTable = New Dictionary(Of FileCurveKey, AdjustmentItem)

        Dim adjustmentItem As AdjustmentItem
        Dim fileCurveKey As FileCurveKey

        For Each afcCurve As AFCCurveItem In _afcCurveTable.Values
            ' Every curve is initialized, including ones that then turn out invalid and are left
            ' out.
            afcCurve.initalize()

            If afcCurve.Valid Then
                ' Key is file number and curve name.
                fileCurveKey = New FileCurveKey(afcCurve.FileNumber, afcCurve.CurveName)

                ' A second curve with the same file number and name joins the existing item
                ' instead of creating a new one.
                If _adjustmentItemTable.ContainsKey(fileCurveKey) Then
                    adjustmentItem = _adjustmentItemTable(fileCurveKey)
                Else
                    adjustmentItem = New AdjustmentItem(fileCurveKey)
                    _adjustmentItemTable.Add(fileCurveKey, adjustmentItem)
                End If

                ' Load report point data for the category.
                adjustmentItem.AddCurveComponent(afcCurve)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A valid overall adjustment, a matching key and a valid item are all required, so callers
    ''' only ever receive successfully fitted items.
    ''' </summary>
    Private Function GetAdjustment(ByVal fileNumber As Integer, ByVal curveName As String) As AdjustmentItem
        If Not _validAdjustment Then
            Return Nothing
        End If
        Dim adjustmentItem As AdjustmentItem = Nothing

        If _adjustmentItemTable.TryGetValue(New FileCurveKey(fileNumber, curveName), adjustmentItem) Then
            If Not adjustmentItem.ValidAdjustment Then
                Return Nothing
            End If
        Else
            Return Nothing
        End If
        Return adjustmentItem
    End Function

#End Region


End Class
