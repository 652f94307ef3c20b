' A user control pairs one curve's name, shown as a radio button, with a cut-off level label, lets
' the user edit that level in a modal settings dialog, and raises events when the level changes or
' the curve becomes selected. The level lives only in the label text: the setter formats it with
' the format passed to Initialize and the getter parses it back. Initialize should therefore run
' before Level is set or edited. Clicking either label selects the radio button, which enables
' editing.
Imports System.Globalization
Imports Solrato.ExceptionManagement

Friend Class CutOffControl

    Public Event CutOffChanged As EventHandler
    Public Event CheckedChangedToChecked As EventHandler

    Private _numericalFormat As String

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

    End Sub

    Public Property Level() As Double
        Get
            Dim l As Double
            ' Parsing with the current culture reads back what the setter wrote; "NA" or any
            ' unparsable text yields NaN.
            If Double.TryParse(Me._levelLabel.Text, NumberStyles.Float, NumberFormatInfo.CurrentInfo, l) Then
                Return l
            Else
                Return Double.NaN
            End If
        End Get
        Set(ByVal value As Double)
            If Double.IsNaN(value) Then
                Me._levelLabel.Text = "NA"
            Else
                ' Formatting rounds the stored value, so Level later returns only the precision
                ' the format keeps.
                Me._levelLabel.Text = value.ToString(Me._numericalFormat, NumberFormatInfo.CurrentInfo)
            End If
        End Set
    End Property

    Public ReadOnly Property CurveName() As String
        Get
            Return Me._curveRadioButton.Text
        End Get
    End Property

    Public Property IsReadOnly() As Boolean
        Get
            Return Not Me._editCutOffButton.Visible
        End Get
        Set(ByVal value As Boolean)
            Me._editCutOffButton.Visible = Not value
        End Set
    End Property

    Public Property CurveVisible() As Boolean
        Get
            Return Me._leftPanel.Visible
        End Get
        Set(ByVal value As Boolean)
            Me._leftPanel.Visible = value
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Return Me._curveRadioButton.Checked
        End Get
        Set(ByVal value As Boolean)
            Me._curveRadioButton.Checked = value
        End Set
    End Property

    Public Sub Initialize(ByVal curveNameValue As String, ByVal numericalFormat As String)
        Me._curveRadioButton.Text = curveNameValue
        Me._numericalFormat = numericalFormat
    End Sub

    Private Sub _editCutOffButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _editCutOffButton.Click
        Try
            Dim editedCutOff As New CutOff
            editedCutOff.Level = Me.Level
            Using dialog As CutOffSettingsDialog = New CutOffSettingsDialog
                ' The dialog receives editedCutOff, and its Level is read afterwards; any result
                ' other than OK leaves the control unchanged and raises nothing.
                If dialog.DoModal(Me.FindForm, editedCutOff, Me._numericalFormat) <> DialogResult.OK Then
                    Return
                End If
            End Using
            ' An unchanged level, such as 2.5 edited to 2.5, gives a difference of 0 and raises no
            ' event; if either value is NaN the comparison is false, so the event still fires.
            If System.Math.Abs(Me.Level - editedCutOff.Level) < Double.Epsilon Then
                Return
            End If
            Me.Level = editedCutOff.Level
            RaiseEvent CutOffChanged(Me, EventArgs.Empty)
        Catch ex As Exception
            ' Exceptions are shown against the owning form instead of escaping the event handler.
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _curveRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _curveRadioButton.CheckedChanged
        Try
            ' Editing is allowed only for the selected curve, and the event fires only on becoming
            ' checked, not on unchecking.
            Me._editCutOffButton.Enabled = Me._curveRadioButton.Checked
            If Me._curveRadioButton.Checked Then
                RaiseEvent CheckedChangedToChecked(Me, EventArgs.Empty)
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _responseLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _responseLabel.Click
        Try
            ' Setting Checked goes through the CheckedChanged handler, so clicking a label enables
            ' editing and raises CheckedChangedToChecked like a direct click.
            Me._curveRadioButton.Checked = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

    Private Sub _levelLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _levelLabel.Click
        Try
            Me._curveRadioButton.Checked = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm, ex)
        End Try
    End Sub

End Class

''' <summary>
''' Carries the name of the curve an event concerns.
''' </summary>
Friend Class CutOffEventArgs : Inherits EventArgs

    Private ReadOnly _curveName As String
    Public ReadOnly Property CurveName() As String
        Get
            Return Me._curveName
        End Get
    End Property

    Public Sub New(ByVal curveNameValue As String)
        Me._curveName = curveNameValue
    End Sub

End Class

''' <summary>
''' Adds the new cut-off level to the curve name.
''' </summary>
Friend Class CutOffChangedEventArgs : Inherits CutOffEventArgs

    Private ReadOnly _level As Double
    Public ReadOnly Property Level() As Double
        Get
            Return Me._level
        End Get
    End Property

    Public Sub New(ByVal curveNameValue As String, ByVal levelValue As Double)
        MyBase.New(curveNameValue)
        Me._level = levelValue
    End Sub

End Class
