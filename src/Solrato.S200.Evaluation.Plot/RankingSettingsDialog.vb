' Modal dialog that edits an existing ranking of a RankingCutOff or creates a new one. DoModal
' records the cut-off and number format, fills the fields in Initialize and shows the form. The
' footer's CloseForm event then validates input through VerifySettings before the dialog may close
' with OK. A new ranking is added to the cut-off's RankingList only after validation succeeds,
' while an edited ranking is changed in place.
Imports Solrato.S200.Evaluation.Shared

Public Class RankingSettingsDialog

    Private _rankingCutOff As RankingCutOff
    Private _ranking As Ranking
    Private _editMode As Boolean
    Private _numericalFormat As String
    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Public methods"
    ''' <summary>
    ''' An editId of -1, the default, selects create mode; any other value is looked up as the Id of
    ''' an existing ranking.
    ''' </summary>
    Public Function DoModal(ByVal parent As Form, ByVal rankingCutOff As RankingCutOff, ByVal numericalFormat As String, Optional ByVal editId As Integer = -1) As DialogResult

        _rankingCutOff = rankingCutOff
        _numericalFormat = numericalFormat
        'Get the icon.  Do not change this to the EvaluationApplication icon.
        Icon = parent.Icon
        If editId = -1 Then
            _editMode = False
        Else
            _editMode = True
        End If
        StartPosition = FormStartPosition.CenterParent
        Initialize(editId)
        _modalFormFooterControl.HelpTopic = HelpTopic.RankingSettings
        DialogResult = ShowDialog(parent)
        Return DialogResult

    End Function
#End Region

#Region "Private Methods"
    Private Sub Initialize(ByVal editId As Integer)
        If (_editMode) Then

            ' FirstOrDefault yields Nothing when no ranking has this Id, so editId must belong to
            ' a ranking in RankingList.
            Me._ranking = (From r In Me._rankingCutOff.RankingList Where r.Id = editId Select r).FirstOrDefault
            Me._nameTextBox.Text = Me._ranking.Name

            ' Equals is used because NaN = NaN is False, whereas Double.Equals treats two NaN
            ' values as equal; a NaN level is shown as 'NA' and cannot be edited.
            If (Me._ranking.Level.Equals(Double.NaN)) Then
                Me._levelTextBox.Enabled = False
                Me._levelTextBox.Text = "NA"
            Else
                Me._levelTextBox.Text = Me._ranking.Level.ToString(_numericalFormat, Globalization.CultureInfo.CurrentCulture)
            End If

            Me._valueTextBox.Text = Me._ranking.Value.ToString(Globalization.CultureInfo.CurrentCulture)
        Else

            Me._ranking = Me._rankingCutOff.CreateRanking()

            ' Defaults for a new ranking are a name built from its Id, level 0, and a value one
            ' above the current maximum. For example, a maximum of 3 proposes 4, and a maximum
            ' that is not positive proposes 1.
            Me._nameTextBox.Text = "Ranking" + Me._ranking.Id.ToString(Globalization.CultureInfo.CurrentCulture)
            Me._levelTextBox.Text = "0"
            If (Me._rankingCutOff.MaxRankingValue > 0) Then
                Me._valueTextBox.Text = (Me._rankingCutOff.MaxRankingValue + 1).ToString(Globalization.CultureInfo.CurrentCulture)
            Else
                Me._valueTextBox.Text = "1"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Name, Level and Value are written into _ranking only when all three are valid, so a failure
    ''' leaves the ranking as it was.
    ''' </summary>
    Private Function VerifySettings() As Boolean
        Dim level As Double = Me._ranking.Level
        Dim value As Integer
        If Me._nameTextBox.Text = "" Then
            Me._nameTextBox.Select()
            Util.EvalMessageBox("Please enter a valid name.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        ' The lowest range skips level parsing and keeps its current level, which was initialised
        ' above from _ranking.Level.
        If (Not Me._ranking.IsLowestRange) Then
            If Not Double.TryParse(Me._levelTextBox.Text, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.CurrentInfo, level) Then
                Me._levelTextBox.Select()
                Me._levelTextBox.SelectionStart = 0
                Me._levelTextBox.SelectionLength = Me._levelTextBox.TextLength
                Util.EvalMessageBox("Please enter a numeric response.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        End If
        ' Value is parsed as a whole number in the current culture, so text such as '2.5' is
        ' rejected.
        If Not Integer.TryParse(Me._valueTextBox.Text, value) Then
            Me._valueTextBox.Select()
            Me._valueTextBox.SelectionStart = 0
            Me._valueTextBox.SelectionLength = Me._valueTextBox.TextLength
            Util.EvalMessageBox("Please enter a numeric value.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Else
            Me._ranking.Name = Me._nameTextBox.Text
            Me._ranking.Level = level
            Me._ranking.Value = value
            Return True
        End If
    End Function

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, _
                                               ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' Enter anywhere in the form, including inside a text box, clicks OK and is consumed by
        ' returning True.
        If (keyData = Keys.Enter) Then
            Me._modalFormFooterControl._okButton.PerformClick()
            Return True
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function

#End Region

#Region "Event Handlers"

    Private Sub OnModalFormFooterControl_CloseForm(ByVal sender As Object, ByVal e As CloseFormEventArgs) Handles _modalFormFooterControl.CloseForm
        Try
            If (e.DialogResult = DialogResult.OK) Then
                ' For OK the dialog closes only if validation passes; in create mode the new
                ' ranking joins the list at this point, so cancelling never adds it.
                If (VerifySettings()) Then
                    If (Not _editMode) Then
                        Me._rankingCutOff.RankingList.Add(_ranking)
                    End If
                Else
                    'Don't close the dialog unless the user enters the correct parameters
                    Return
                End If
            End If
            ' Setting DialogResult on a modal form closes it and becomes the value DoModal
            ' returns.
            DialogResult = e.DialogResult
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
#End Region

End Class
