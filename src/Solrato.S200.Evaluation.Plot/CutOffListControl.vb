' Shows a stacked list of cut-off rows, one per curve, built around the designer row
' _cutOffControl. Initialize rebuilds the rows from a list of curve names, reuses that designer
' row as the first row, and wires each row's events to this control. Row events come back out as
' list-level CutOffChanged and CheckedChanged events. When a row is checked, every other row is
' unchecked. UpdateInformation raises CutOffUpdating for each curve and fills two info labels from
' binding statistics.
Option Strict On
Option Infer Off

Imports System.Globalization
Imports Syncfusion.Windows.Forms.Grid
Imports Solrato.Math
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.Framework.Collections

Friend Class CutOffListControl

    Public Event CutOffChanged As EventHandler(Of CutOffChangedEventArgs)
    Public Event CutOffUpdating As EventHandler(Of CutOffEventArgs)
    Public Event CheckedChanged As EventHandler

    ''' <summary>
    ''' Hold the designer texts of the two info labels, read once on the first Initialize and then
    ''' used as composite format strings. Reading them again after a format call would lose the
    ''' placeholders.
    ''' </summary>
    Private _info1Format, _info2Format As String

    Public Sub New()
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The getter returns the name of the first checked row, or Nothing when no row is checked. The
    ''' setter needs an exact ordinal name match, because First throws when no row matches.
    ''' </summary>
    Public Property CheckedCurveName() As String
        Get
            For Each control As CutOffControl In CutOffControls
                If control.Checked Then
                    Return control.CurveName
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal value As String)
            CutOffControls.First(Function(c) String.Equals(c.CurveName, value, StringComparison.Ordinal)).Checked = True
        End Set
    End Property

    Public ReadOnly Property IdealHeight() As Integer
        Get
            ' Adds the row heights to a margin of three times the template's top offset. For
            ' example, 3 rows of height 30 with top 4 give 90 + 12 = 102.
            Return _cutOffControl.Height * CutOffControls.Count + 3 * _cutOffControl.Top
        End Get
    End Property

    Private ReadOnly Property CutOffControls() As IEnumerable(Of CutOffControl)
        Get
            Return Controls.OfType(Of CutOffControl)()
        End Get
    End Property

    Public Sub Initialize(ByVal curveNames As System.Collections.Generic.List(Of String), ByVal numericalFormat As String, ByVal isReadOnly As Boolean)
        If _info1Format Is Nothing Then
            _info1Format = _info1Label.Text
            _info2Format = _info2Label.Text
        End If

        ' The curve name is shown only when there is more than one curve to tell apart.
        _cutOffControl.CurveVisible = curveNames.Count > 1
        Dim left As Integer = _cutOffControl.Left
        Dim top As Integer = _cutOffControl.Top
        Dim height As Integer = _cutOffControl.Height
        ' Remembered so that CheckedChanged is raised only if the rebuild leaves a different curve
        ' checked.
        Dim oldCheckedCurveName As String = Me.CheckedCurveName
        Me.SuspendLayout()
        Try
            ' Disposes every row except the one at position 0, going backwards because each
            ' removal shifts the later positions.
            For i As Integer = CutOffControls.Count - 1 To 1 Step -1
                Dim control As CutOffControl = CutOffControls(i)
                Me.Controls.Remove(control)
                control.Dispose()
            Next
            For i As Integer = 0 To curveNames.Count - 1
                Dim curveName As String = curveNames(i)
                Dim control As CutOffControl
                ' The template row is reused for the first curve and checked, so a fresh list
                ' starts with the first curve selected.
                If i = 0 Then
                    control = _cutOffControl
                    control.Checked = True
                Else
                    control = New CutOffControl()
                    Me.Controls.Add(control)
                    ' Rows stack directly under the template. For example, with top 4 and height
                    ' 30, row 2 is placed at y = 64.
                    control.SetBounds(left, top + i * height, _cutOffControl.Width, _cutOffControl.Height)
                End If
                control.Initialize(curveName, numericalFormat)
                ' Raised after the row has its curve name, so listeners can look it up with
                ' SetLevel or SetReadOnly.
                RaiseEvent CutOffUpdating(Me, New CutOffEventArgs(curveName))
                control.IsReadOnly = isReadOnly
                ' Removing the handlers before adding them keeps the reused template row from
                ' getting duplicate handlers across repeated Initialize calls.
                RemoveHandler control.CutOffChanged, AddressOf CutOffControl_CutOffChanged
                RemoveHandler control.CheckedChangedToChecked, AddressOf CutOffControl_CheckedChangedToChecked
                AddHandler control.CutOffChanged, AddressOf CutOffControl_CutOffChanged
                AddHandler control.CheckedChangedToChecked, AddressOf CutOffControl_CheckedChangedToChecked
            Next
        Finally
            Me.ResumeLayout()
        End Try

        If (Not String.Equals(Me.CheckedCurveName, oldCheckedCurveName, StringComparison.Ordinal)) Then
            RaiseEvent CheckedChanged(Me, EventArgs.Empty)
        End If
    End Sub

    Public Sub SetLevel(ByVal curveName As String, ByVal level As Double)
        ' Throws if no row has this exact curve name.
        CutOffControls.First(Function(c) String.Equals(c.CurveName, curveName, StringComparison.Ordinal)).Level = level
    End Sub

    Public Sub SetReadOnly(ByVal curveName As String, ByVal isReadOnly As Boolean)
        CutOffControls.First(Function(c) String.Equals(c.CurveName, curveName, StringComparison.Ordinal)).IsReadOnly = isReadOnly
    End Sub

    Public Sub SetAllReadOnly(ByVal isReadOnly As Boolean)
        For Each control As CutOffControl In CutOffControls
            control.IsReadOnly = isReadOnly
        Next
    End Sub

    Public Sub UpdateInformation(ByVal statistics As BindingStatistics)
        For Each control As CutOffControl In CutOffControls
            RaiseEvent CutOffUpdating(Me, New CutOffEventArgs(control.CurveName))
        Next
        ' A Nothing value hides both labels and leaves their old text in place.
        Dim hasStatistics As Boolean = (statistics IsNot Nothing)
        _info1Label.Visible = hasStatistics
        _info2Label.Visible = hasStatistics
        If (hasStatistics) Then
            _info1Label.Text = String.Format(NumberFormatInfo.CurrentInfo, _info1Format, statistics.IncludedAbove, statistics.IncludedTotal, statistics.IncludedPercentAbove)
            _info2Label.Text = String.Format(NumberFormatInfo.CurrentInfo, _info2Format, statistics.IncludedAboveWithoutMarkers)
        End If
    End Sub

    ''' <summary>
    ''' An exception thrown by a CutOffChanged listener is shown in a dialog instead of being passed
    ''' back to the row that raised it.
    ''' </summary>
    Private Sub CutOffControl_CutOffChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim control As CutOffControl = DirectCast(sender, CutOffControl)
            RaiseEvent CutOffChanged(Me, New CutOffChangedEventArgs(control.CurveName, control.Level))
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub CutOffControl_CheckedChangedToChecked(ByVal sender As Object, ByVal e As EventArgs)
        Try
            For Each control As CutOffControl In CutOffControls
                ' The sender stays checked and all the other rows are cleared, so at most one row
                ' remains checked.
                If Not Object.ReferenceEquals(control, sender) Then
                    control.Checked = False
                End If
            Next
            RaiseEvent CheckedChanged(Me, EventArgs.Empty)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

End Class
