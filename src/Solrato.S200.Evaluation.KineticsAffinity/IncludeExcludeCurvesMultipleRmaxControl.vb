' Hosts a grid of curves with include checkboxes and fills it from the subsets of CurveSet. Call
' Init to set the grid mode, then assign CurveSet before calling UpdateGrid. When the grid reports
' a single or batch include change, the change is written to the matching subset. Any
' injection-end adjustment that has become invalid is then cleared, and listeners are notified
' through the events.
Imports System.Windows.Forms
Imports System.ComponentModel.Design
Imports log4net
Imports Solrato.ExceptionManagement
Imports Solrato.DataManagement.Domain
Imports Solrato.S200.Evaluation.EvaluationManagement.Domain.Services
Imports Solrato.DataManagement.Domain.Services


''' <summary>
''' Exclude/Include curves control. This user control contains a grid
''' of curves with "include curves" checkboxes
''' </summary>
Friend Class IncludeExcludeCurvesMultipleRmaxControl
    Inherits System.Windows.Forms.UserControl

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Raised after every successful include change, whether single or batch.
    ''' </summary>
    Public Event SelectionUpdated As EventHandler
    ''' <summary>
    ''' Raised only for batch changes, and always just before SelectionUpdated.
    ''' </summary>
    Public Event MultipleSelectionUpdated As EventHandler

    Public Sub Init(ByVal mode As EnumsAndHelp.WizardGridMode)
        Me._gridExcludeIncludeCurves.Init(mode)
    End Sub

    Public Sub UpdateGrid(ByVal readOnlyMode As Boolean, Optional ByVal resetScrollBars As Boolean = True)

        Me._gridExcludeIncludeCurves.BeginUpdate()
        Try
            Me._gridExcludeIncludeCurves.Clear()
            ' The row count is first set to the total of GridRowsWithBlanks over all subsets, so
            ' every display call has room. It is trimmed to the rows actually written once both
            ' passes finish.
            Dim noRows As Integer = 0

            For subsetIndex As Integer = 0 To Me.CurveSet.NoSubsets - 1
                noRows = noRows + Me.CurveSet.GetSubset(subsetIndex).GridRowsWithBlanks()
            Next
            Me._gridExcludeIncludeCurves.Grid.RowCount = noRows

            ' Passed to each display call so that grouping is shown only when there is more than
            ' one subset.
            Dim isMultiGroup As Boolean = (Me.CurveSet.NoSubsets > 1)
            ' One-based index of the next grid row, shared by both passes. After them, dispIndex -
            ' 1 is taken as the number of rows filled.
            Dim dispIndex As Integer = 1
            ' First pass: each subset writes its samples and its own blanks, with a one-based
            ' subset number (i + 1).
            For i As Integer = 0 To Me.CurveSet.NoSubsets - 1
                Me.CurveSet.GetSubset(i).DisplaySamplesAndOwnBlanksInGrid(EnumsAndHelp.WizardGridMode.SelectCurves, Me._gridExcludeIncludeCurves, dispIndex, i + 1, readOnlyMode, isMultiGroup)
            Next

            ' Second pass runs only after all samples are placed. The last argument is True only
            ' for the first subset.
            For i As Integer = 0 To Me.CurveSet.NoSubsets - 1
                Me.CurveSet.GetSubset(i).DisplayOtherBlanksInGrid(EnumsAndHelp.WizardGridMode.SelectCurves, Me._gridExcludeIncludeCurves, dispIndex, i + 1, readOnlyMode, isMultiGroup, (i = 0))
            Next

            Me._gridExcludeIncludeCurves.Grid.RowCount = dispIndex - 1

            ' Callers that refresh without resetting keep the user's current scroll position.
            If (resetScrollBars) Then
                Me._gridExcludeIncludeCurves.Grid.ScrollCellInView(1, 1)
            End If


        Finally
            ' Runs even if a display call throws, so the grid always leaves update mode.
            Me._gridExcludeIncludeCurves.EndUpdate()
        End Try

    End Sub

    ''' <summary>
    ''' Applies only to subsets with at most one injection, a nonzero injection-stop adjustment, and
    ''' IsMaxInjectionStopTimeDifferenceValid(0) returning False. The stop adjustment is reset to 0
    ''' while the start adjustment is kept. The message is shown once, however many subsets were
    ''' reset.
    ''' </summary>
    Private Sub VerifyInjectionStopAdjustment()
        Dim adjusted As Boolean = False
        For Each subset As SampleSubSetItem In Me.CurveSet
            ' Comparing the absolute value with Double.Epsilon treats only an exact zero as no
            ' adjustment.
            If ((subset.MaxNoInjections <= 1) AndAlso (Not (System.Math.Abs(subset.InjectionStopAdjustment) < Double.Epsilon)) AndAlso (Not (subset.IsMaxInjectionStopTimeDifferenceValid(0)))) Then
                subset.UpdateInjectionStartAndStopAdjustment(subset.InjectionStartAdjustment, 0.0)
                adjusted = True
            End If
        Next

        If (adjusted) Then
            Solrato.S200.Evaluation.[Shared].Util.EvalMessageBox("The adjustment of the injection end cannot be applied since the injection length differs between different curves in the data set." & vbNewLine & vbNewLine & _
            "The adjustment of the injection end has been removed.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' subsetIndex from this event is used directly as the zero-based subset index, unlike the
    ''' batch handler, which subtracts 1.
    ''' </summary>
    Private Sub _gridExcludeIncludeCurves_CurveIncludeStateChanged(ByVal subsetIndex As Integer, ByVal fileIndex As Integer, ByVal cycleNumber As Integer, ByVal includeState As Boolean) Handles _gridExcludeIncludeCurves.CurveIncludeStateChanged
        Try
            Me.CurveSet.GetSubset(subsetIndex).SetCurveIncludeState(fileIndex, cycleNumber, includeState)
            VerifyInjectionStopAdjustment()
            RaiseEvent SelectionUpdated(Me, EventArgs.Empty)
        Catch ex As Exception
            ' On failure the error is shown over the owning form and SelectionUpdated is not
            ' raised.
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _gridExcludeIncludeCurves_MultipleCurvesIncludeStateChanged(ByVal selectedCurves As System.Collections.Specialized.StringCollection, ByVal includeState As Boolean) Handles _gridExcludeIncludeCurves.MultipleCurvesIncludeStateChanged
        Try
            Dim subsetIndex As Integer
            Dim fileIndex As Integer
            Dim cycleNumber As Integer

            ' Each key has the form subset:file-cycle with a one-based subset number. For example,
            ' "2:5-3" gives subset 2 (GetSubset(1)), file 5 and cycle 3. A malformed key throws
            ' inside the loop, so keys before it stay applied.
            For Each curveKey As String In selectedCurves
                subsetIndex = Integer.Parse(curveKey.Substring(0, curveKey.IndexOf(":", StringComparison.Ordinal)))
                fileIndex = Integer.Parse(curveKey.Substring(curveKey.IndexOf(":", StringComparison.Ordinal) + 1, curveKey.IndexOf("-", StringComparison.Ordinal) - curveKey.IndexOf(":", StringComparison.Ordinal) - 1))
                cycleNumber = Integer.Parse(curveKey.Substring(curveKey.IndexOf("-", StringComparison.Ordinal) + 1))
                Me.CurveSet.GetSubset(subsetIndex - 1).SetCurveIncludeState(fileIndex, cycleNumber, includeState)
            Next

            ' Checked once after the whole batch rather than once per key.
            VerifyInjectionStopAdjustment()

            RaiseEvent MultipleSelectionUpdated(Me, EventArgs.Empty)
            RaiseEvent SelectionUpdated(Me, EventArgs.Empty)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private _CurveSet As CurveSetItem
    Public Property CurveSet() As CurveSetItem
        Get
            Return _CurveSet
        End Get
        Set(ByVal value As CurveSetItem)
            Me._CurveSet = value
        End Set
    End Property

End Class
