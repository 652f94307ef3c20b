Imports System.Drawing
Imports System.Windows.Forms
Imports Solrato.ExceptionManagement

''' <summary>
''' Dialog for visualizing the effect of modified ka and kd values
''' </summary>
''' <remarks></remarks>
Friend Class CheckKineticDataDialog
    Inherits Form

#Region " Private constants "

    Private Const _KA As String = "ka"
    Private Const _KD As String = "kd"
#End Region

#Region "Private members"

    ' While the form is being constructed or initialized, events need to be ignored
    Private _ignoreEvents As Boolean = True

    Private _disposed As Boolean

    ' ModelKinetics
    Private _fit As ModelKinetics
    Private _higherFit As ModelKinetics
    Private _lowerFit As ModelKinetics

    ' ModelKinetics parameter lists 
    Private _higherParameters As List(Of FittedParameterItem)
    Private _lowerParameters As List(Of FittedParameterItem)

    ' The modification factor, M
    Private _modificationFactor As Double
    ''' <summary>
    ''' True only after InitResiduals has built all four residual lists. It is set last, so a
    ''' failure partway leaves it False and Dispose skips lists that may not exist.
    ''' </summary>
    Private _residualsExist As Boolean

    ' Curve lists on reduced Y scale for sensorgram data responses 
    ' One list for original data
    Private _originalCurves As CheckKineticDataCurveList
    ' One list for original residuals
    Private _residuals As CheckKineticDataCurveList
    ' One list for averaged residuals
    Private _averagedResiduals As CheckKineticDataCurveList

    ' One list for modified (higher) curves
    Private _higherCurves As CheckKineticDataCurveList
    Private _lowerCurves As CheckKineticDataCurveList
    Private _higherResiduals As CheckKineticDataCurveList
    Private _lowerResiduals As CheckKineticDataCurveList

    ''' <summary>
    ''' Start and stop times of all included curves, kept only if no earlier entry lies within
    ''' 0.8 s.
    ''' </summary>
    Private _injectionStartAndStopTimes As List(Of Double)

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        InitializeComponent()
        '
        ' Must be set once only in constructor
        '
        With _chart
            .Init("Time", "s", "Response", "RU", False)
            .AllowLegend = False
        End With

        ' Initilization is completed
        _ignoreEvents = False
    End Sub

#End Region

#Region "Dispose"

    Public Overloads Sub Dispose()
        MyBase.Dispose()

        If Not _disposed Then
            _fit = Nothing
            _higherFit = Nothing
            _lowerFit = Nothing
            _higherParameters = Nothing
            _lowerParameters = Nothing

            _originalCurves.Dispose() : _originalCurves = Nothing
            _higherCurves.Dispose() : _higherCurves = Nothing
            _lowerCurves.Dispose() : _lowerCurves = Nothing
            If _residualsExist Then
                _residuals.Dispose() : _residuals = Nothing
                _averagedResiduals.Dispose() : _averagedResiduals = Nothing
                _higherResiduals.Dispose() : _higherResiduals = Nothing
                _lowerResiduals.Dispose() : _lowerResiduals = Nothing
            End If

            _injectionStartAndStopTimes = Nothing

            _disposed = True
        End If
    End Sub

#End Region

#Region "Public Method"

    ''' <summary>
    ''' Shows the dialog modally and then disposes it. ShowDialog does not dispose the form, so
    ''' the curve lists are released here.
    ''' </summary>
    Friend Sub DoModal(ByVal owner As Form, ByVal fit As ModelKinetics, ByVal curveSet As CurveSetItem)
        Try
            ' Get the bounds of the screen showing the owner
            Dim bounds As Rectangle = Screen.FromControl(owner).Bounds

            ' Change the height of the dialog if the screen resolution is high enough
            If bounds.Width > 1100 And bounds.Height > 800 Then
                ' Width grows in the same ratio as the height, 718/550. For example, 656
                ' becomes 856.
                Width = CInt(Width * 718 / 550)
                Height = 718
            Else
                Height = 550
            End If

            Icon = owner.Icon
            InitData(fit, curveSet)
            UpdateUI()
            ShowDialog(owner)
            ' Runs only after the dialog has closed. An exception skips it, leaving cleanup to
            ' the form's own disposal.
            Dispose()
        Catch ex As Exception
            ' When the failure comes after the dialog is shown, the message is parented to the
            ' dialog rather than to the owner behind it.
            If Visible Then
                ExceptionManager.Instance.ShowDialog(Me, ex)
            Else
                ExceptionManager.Instance.ShowDialog(owner, ex)
            End If
        End Try
    End Sub

#End Region

#Region "InitData and InitUI functions"

    ''' <summary>
    ''' Initializes the data
    ''' </summary>
    ''' <param name="fit">The fit</param>
    ''' <param name="curveSet">The curveset</param>
    ''' <remarks></remarks>
    Private Sub InitData(ByVal fit As ModelKinetics, ByVal curveSet As CurveSetItem)

        '
        ' Just in case
        '
        _modificationFactor = 1.0#
        _residualsExist = False
        '
        ' Fit object will be the original one assigned to the active curve set.
        _fit = fit
        ' The original fit is bound to the active curve set before cloning, and each clone is
        ' bound again explicitly below.
        _fit.CurveSet = curveSet

        ' Clone fit to create higher curve. Assign active curve set.
        _higherFit = CType(_fit.Clone, ModelKinetics)
        _higherFit.CurveSet = curveSet

        ' Extract the ka- and kd-parameters from this _higherFit object and
        ' generate one list with the relevant parameters
        _higherParameters = ExtractParameters(_higherFit)

        ' Clone fit to create lower curve. Assign active curve set.
        _lowerFit = CType(_fit.Clone, ModelKinetics)
        _lowerFit.CurveSet = curveSet

        ' Extract the ka- and kd-parameters from this _lowerFit object and
        ' generate one list with the relevant parameters
        _lowerParameters = ExtractParameters(_lowerFit)

        '
        ' Initiate
        '
        _originalCurves = New CheckKineticDataCurveList

        ' The original, higher and lower lists get one item per included curve, built in the
        ' same loop. Later lookups by subset index and cycle name rely on every list holding
        ' the same keys.
        _higherCurves = New CheckKineticDataCurveList
        _lowerCurves = New CheckKineticDataCurveList
        ' Initiate user defined vertical cursors (injections start and stop)
        _injectionStartAndStopTimes = New List(Of Double)

        For subsetIndex As Integer = 0 To fit.CurveSet.NoSubsets - 1
            Dim subset As SampleSubSetItem = fit.CurveSet.GetSubset(subsetIndex)
            For Each curve As KinCurveItem In subset
                If curve.Included Then
                    ' Generate the original Curves
                    '
                    Dim originalCurve As New CheckKineticDataCurveItem(subsetIndex, _
                        curve.FileNumber, curve.CycleNumber)
                    originalCurve.InitReducedCurve(curve)
                    _originalCurves.Add(originalCurve)

                    ' Generate the higher Curves
                    '
                    Dim higherCurve As New CheckKineticDataCurveItem(subsetIndex, _
                       curve.FileNumber, curve.CycleNumber)
                    higherCurve.InitReducedCurve(curve)
                    _higherCurves.Add(higherCurve)

                    ' Generate the lower Curves
                    '
                    Dim lowerCurve As New CheckKineticDataCurveItem(subsetIndex, _
                       curve.FileNumber, curve.CycleNumber)
                    lowerCurve.InitReducedCurve(curve)
                    _lowerCurves.Add(lowerCurve)

                    ' Extract user defined vertical cursors (injections start and stop)
                    For injection As Integer = 0 To curve.NoInjections - 1
                        ' Add unique values to the _injectionStartAndStopTimes list
                        AddInjectionTime(_injectionStartAndStopTimes, curve(injection))
                        ' Both start and stop times go through the same check, so a stop time
                        ' close to another curve's start time is stored only once.
                        AddInjectionTime(_injectionStartAndStopTimes, curve.InjectionStopTime(injection))
                    Next
                End If
            Next
        Next

        ' Update the original, higher and lower curves
        UpdateCurves(_fit, _originalCurves)
        UpdateCurves(_higherFit, _higherCurves)
        ' The slider starts at 10, which gives M = 1.0, so the higher and lower curves first
        ' match the original fit.
        UpdateCurves(_lowerFit, _lowerCurves)
    End Sub

    ''' <summary>
    ''' Helper method to find unique values 
    ''' </summary>
    ''' <param name="injectionList">
    ''' The initiated list
    ''' </param>
    ''' <param name="injectionTime">
    ''' The value to be added
    ''' </param>
    ''' <remarks></remarks>
    Private Shared Sub AddInjectionTime(ByVal injectionList As List(Of Double), ByVal injectionTime As Double)

        For Each existingTime As Single In injectionList
            ' The first time seen is kept. For example, with 120.0 stored, 120.5 is dropped
            ' and 121.0 is added.
            If System.Math.Abs(injectionTime - existingTime) < 0.8! Then
                ' Time is already added
                Return
            End If
        Next

        ' new value
        injectionList.Add(injectionTime)
    End Sub

    ''' <summary>
    ''' Extract the relevant parameters
    ''' </summary>
    ''' <param name="fit">
    ''' The fit to modify
    ''' </param>
    ''' <returns>
    ''' List of parameters
    ''' </returns>
    ''' <remarks></remarks>
    Private Shared Function ExtractParameters(ByVal fit As ModelKinetics) As List(Of FittedParameterItem)
        ' Create local parameter list
        Dim parameters As New List(Of FittedParameterItem)

        ' subsets
        For subsetIndex As Integer = 0 To fit.CurveSet.NoSubsets - 1
            ' curves
            For Each cycleName As String In fit.CurveSet.GetSubset(subsetIndex).SortedIncludedCycleNames
                ' Parameters for a specific sample
                '
                ' Add ka
                parameters.Add(fit.GetParameter(subsetIndex, cycleName, _KA))

                ' Add kd
                parameters.Add(fit.GetParameter(subsetIndex, cycleName, _KD))
            Next
        Next

        ' Holds ka then kd for each included cycle, in sorted cycle order, so its length is
        ' twice the number of included cycles.
        Return parameters
    End Function

    ''' <summary>
    ''' Update the curves
    ''' </summary>
    ''' <param name="fit">
    ''' The fit to evaluate
    ''' </param>
    ''' <param name="curves">
    ''' The curves to be updated
    ''' </param>
    ''' <remarks></remarks>
    Private Shared Sub UpdateCurves(ByVal fit As ModelKinetics, ByVal curves As CheckKineticDataCurveList)
        ' subset
        For subsetIndex As Integer = 0 To fit.CurveSet.NoSubsets - 1
            ' curve
            For Each cycleName As String In fit.CurveSet.GetSubset(subsetIndex).SortedIncludedCycleNames
                ' The item must exist in the list for every included cycle. The lists are
                ' filled from the same included curves that SortedIncludedCycleNames reports.
                Dim clonedCurve As CheckKineticDataCurveItem = curves.Item(subsetIndex, cycleName)

                ' Generate fitted curves
                fit.GenerateFittedCurve(clonedCurve, subsetIndex, cycleName)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Init the residuals
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitResiduals()
        ' Built lazily, the first time the residuals view is chosen. Sensorgram-only use never
        ' pays for the full-scale residuals.
        _residuals = New CheckKineticDataCurveList
        _averagedResiduals = New CheckKineticDataCurveList
        _higherResiduals = New CheckKineticDataCurveList
        _lowerResiduals = New CheckKineticDataCurveList
        ' subset
        For subsetIndex As Integer = 0 To _fit.CurveSet.NoSubsets - 1
            Dim subset As SampleSubSetItem = _fit.CurveSet.GetSubset(subsetIndex)
            ' curve
            For Each curve As KinCurveItem In subset
                If curve.Included Then
                    Dim residual As CheckKineticDataCurveItem
                    Dim averagedResidual As CheckKineticDataCurveItem
                    Dim temp As CheckKineticDataCurveItem
                    '
                    ' Residuals on full scale
                    '
                    residual = New CheckKineticDataCurveItem(subsetIndex, _
                        curve.FileNumber, curve.CycleNumber)
                    ' The experimental residuals use the full curve. The higher and lower
                    ' residuals below use the reduced scale, like the modified curves they are
                    ' compared with.
                    residual.InitFullCurve(curve)
                    ' Calculate residuals
                    _fit.GenerateResidualCurve(residual, subsetIndex, curve.CycleName)
                    _residuals.Add(residual)
                    '
                    ' Averaged residuals
                    '
                    averagedResidual = New CheckKineticDataCurveItem(subsetIndex, _
                        curve.FileNumber, curve.CycleNumber)
                    averagedResidual.InitAverageCurve(residual)
                    _averagedResiduals.Add(averagedResidual)
                    '
                    ' Generate a dummy higher reduced scale curves
                    '
                    temp = New CheckKineticDataCurveItem(subsetIndex, _
                       curve.FileNumber, curve.CycleNumber)
                    temp.InitReducedCurve(curve)
                    ' These placeholders carry no residual values until UpdateResiduals fills
                    ' them for the current M.
                    _higherResiduals.Add(temp)

                    ' Generate a dummy lower reduced scale curves
                    '
                    temp = New CheckKineticDataCurveItem(subsetIndex, _
                       curve.FileNumber, curve.CycleNumber)
                    temp.InitReducedCurve(curve)
                    _lowerResiduals.Add(temp)
                End If
            Next
        Next
        _residualsExist = True
    End Sub

    ''' <summary>
    ''' Update the residuals
    ''' </summary>
    ''' <param name="originalCurves">The original curves</param>
    ''' <param name="modifiedCurves">The modified curves</param>
    ''' <param name="residualCurves">The residual curves</param>
    ''' <remarks></remarks>
    Private Shared Sub UpdateResiduals(ByVal originalCurves As CheckKineticDataCurveList, _
        ByVal modifiedCurves As CheckKineticDataCurveList, _
        ByVal residualCurves As CheckKineticDataCurveList)

        ' Driven by the residual list, so only cycles that have a residual item are
        ' recalculated.
        For Each residualCurve As CheckKineticDataCurveItem In residualCurves
            Dim subsetIndex As Integer = residualCurve.SubsetIndex
            Dim cycleName As String = residualCurve.CycleName
            '
            ' Get the reduced original and modified Curve
            '
            Dim origCurve As CheckKineticDataCurveItem = originalCurves.Item(subsetIndex, cycleName)
            Dim modiCurve As CheckKineticDataCurveItem = modifiedCurves.Item(subsetIndex, cycleName)
            '
            ' Calculate reduced Y residual
            '
            residualCurve.CalculateResidual(origCurve, modiCurve)
        Next
    End Sub

    ''' <summary>
    ''' Updates the graphical elements
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateUI()
        Try
            _chart.BeginUpdate()
            _chart.Clear()
            ' Setting Checked here would raise CheckedChanged and re-enter UpdateUI, so events
            ' are suppressed while the option states are forced.
            _ignoreEvents = True
            If _sensorgramRadioButton.Checked Then
                ' Limit guides and averaged residuals only apply to the residuals view. In
                ' sensorgram mode they are unchecked as well as disabled, so they are off when
                ' the user switches back.
                _limitCheckBox.Enabled = False
                _limitCheckBox.Checked = False
                _averagedCheckBox.Enabled = False
                _averagedCheckBox.Checked = False
            End If
            If _residualsRadioButton.Checked Then
                _limitCheckBox.Enabled = True
                _averagedCheckBox.Enabled = True
            End If
            _ignoreEvents = False
            '
            ' Original
            If _sensorgramRadioButton.Checked Then
                ' The chart was cleared above, so each visible list must be linked again on
                ' every call.
                _originalCurves.LinkToChart(_chart, Color.Black)
                '
                ' Higher
                _higherCurves.LinkToChart(_chart, Color.Blue)
                '
                ' Lower
                _lowerCurves.LinkToChart(_chart, Color.Red)
            End If
            '
            ' Display residuals
            If _residualsRadioButton.Checked Then
                '
                ' Init the residual curves if not already done
                '
                If Not _residualsExist Then
                    ' Must run before any residual list is linked, because those lists do not
                    ' exist until then.
                    InitResiduals()
                End If

                '
                ' The averaged or full residual values
                '
                If _averagedCheckBox.Checked Then
                    _averagedResiduals.LinkToChart(_chart, Color.Green)
                Else
                    _residuals.LinkToChart(_chart, Color.Black)
                End If

                ' Update the residuals
                UpdateData(True)
                ' The residuals were recalculated just above, so the higher and lower
                ' residuals are linked with values for the current M.
                _higherResiduals.LinkToChart(_chart, Color.Blue)

                ' Lower
                _lowerResiduals.LinkToChart(_chart, Color.Red)
            End If

            ' Add user defined vertical cursors (start and stop time unique values)
            If _injectionCheckBox.Checked Then
                For Each time As Double In _injectionStartAndStopTimes
                    _chart.CreateFixedVerticalCursor(time, Color.Purple, False, "")
                Next
            End If

            ' Y horizontal cursors
            If _limitCheckBox.Checked Then
                ' Only reachable in the residuals view, since sensorgram mode clears this box.
                _chart.CreateHorisontalMirrorCursors(10.0#, Color.Brown)
            End If
        Finally
            _chart.EndUpdate()
        End Try

    End Sub

#End Region

#Region "UpdateData function - called when track bar is scrolled, radio buttons are selected etc"

    ''' <summary>
    ''' Update the data 
    ''' </summary>
    ''' <remarks>The higher ka and kd are multiplied and the lower divided by the modification
    ''' factor, the curves are updated and then the parameters are restored</remarks>
    Private Sub UpdateData(ByVal alsoResiduals As Boolean)
        '
        ' Modify the parameter array with M
        '
        For Each parameter As FittedParameterItem In _higherParameters
            ' Both ka and kd are scaled by the same M, so their ratio kd/ka is unchanged in
            ' the higher and lower fits. For example, with M = 2.5, ka 1e5 becomes 2.5e5
            ' (higher) and 4e4 (lower).
            parameter.Value *= _modificationFactor
        Next
        For Each parameter As FittedParameterItem In _lowerParameters
            parameter.Value /= _modificationFactor
        Next
        '
        ' Update the higher and lower modified curves and their
        ' residuals
        '
        UpdateCurves(_higherFit, _higherCurves)
        UpdateCurves(_lowerFit, _lowerCurves)
        ' Only the residuals view needs these. Skipping them in sensorgram mode avoids
        ' touching lists that may not exist yet.
        If alsoResiduals Then
            UpdateResiduals(_originalCurves, _higherCurves, _higherResiduals)
            UpdateResiduals(_originalCurves, _lowerCurves, _lowerResiduals)
        End If

        '
        ' Restore the parameter array
        '
        For Each parameter As FittedParameterItem In _higherParameters
            ' The values are put back after every update, so each call scales from the fitted
            ' values. Without this, successive slider moves would compound, e.g. M = 2 twice
            ' would give 4.
            parameter.Value /= _modificationFactor
        Next
        For Each parameter As FittedParameterItem In _lowerParameters
            parameter.Value *= _modificationFactor
        Next
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub _trackBar_Scroll(ByVal sender As Object, ByVal e As EventArgs) Handles _trackBar.Scroll
        Try
            ' The designer sets up the controls before the data lists exist. While the flag is
            ' set, a scroll would otherwise reach lists that are still Nothing.
            If _ignoreEvents Then
                Return
            End If

            ' Update the modification factor M
            _modificationFactor = _trackBar.Value / 10.0#
            ' Update the data
            _chart.BeginUpdate()
            ' Only the values of the curves already linked to the chart are recalculated.
            ' Nothing is relinked, and the residuals follow only when they are shown.
            UpdateData(_residualsRadioButton.Checked)
            _chart.EndUpdate()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
    Handles _averagedCheckBox.CheckedChanged, _limitCheckBox.CheckedChanged, _injectionCheckBox.CheckedChanged, _
    _sensorgramRadioButton.CheckedChanged, _residualsRadioButton.CheckedChanged
        Try
            If _ignoreEvents Then
                Return
            End If

            ' Switching radio buttons raises CheckedChanged on both buttons. Ignoring the one
            ' being unchecked means UpdateUI runs once per switch, with the new state.
            If TypeOf sender Is RadioButton AndAlso Not CType(sender, RadioButton).Checked Then Return

            ' Update the User Interface
            UpdateUI()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.CheckKineticData)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

#End Region

End Class
