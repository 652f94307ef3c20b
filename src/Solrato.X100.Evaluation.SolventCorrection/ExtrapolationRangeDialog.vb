' Modal dialog that edits an extrapolation range as text and hands back a checked integer. DoModal
' fills in and shows the form. The OK handler checks the text and sets OK only when it parses to a
' value in 0-100000, so DoModal can parse it again without failing.
Imports Solrato.X100.Evaluation.Shared


Friend Class ExtrapolationRangeDialog
	
#Region " Windows Form Designer generated code "
	
	Friend Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
	End Sub
	
#End Region
	
	''' <summary>
	''' The caller's value is overwritten through ByRef only on OK; on any other result it stays as
	''' passed and Cancel is returned.
	''' </summary>
	Friend Function DoModal(ByVal parent As Form, ByRef extrapolationRange As Integer) As DialogResult
		Me.Icon = parent.Icon
		Me.Text = "Solvent Correction - Extrapolation Range"
		_extrapolationRangeTb.Text = extrapolationRange
		_extrapolationRangeTb.SelectAll()
		Me.StartPosition = FormStartPosition.CenterScreen
		SolventCorrection.ShowHelpTopic(Me, HelpTopic.ExtrapolationRange, False)
		Me.ShowDialog(parent)
		If Me.DialogResult = DialogResult.OK Then
			extrapolationRange = Int32.Parse(_extrapolationRangeTb.Text)
			Return DialogResult.OK
		End If
		
		Return DialogResult.Cancel
	End Function
	
	Private Sub _helpBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpBtn.Click
		Try
			SolventCorrection.ShowHelpTopic(Me, HelpTopic.ExtrapolationRange, True)
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub
	
	Private Sub _cancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelBtn.Click
		Try
			DialogResult = DialogResult.Cancel
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub
	
	Private Sub _OKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _OKBtn.Click
		Try
			Try
				' A non-numeric or overflowing entry makes Parse throw, and the empty catch sends
				' it to the same message as an out-of-range value.
				Dim extrapolationRange As Integer = Int32.Parse(_extrapolationRangeTb.Text)
				' Bounds are inclusive: 0 and 100000 pass, while -1 or 100001 fall through to the
				' message and the form stays open.
				If extrapolationRange >= 0 And extrapolationRange <= 100000 Then
					DialogResult = DialogResult.OK
					Exit Sub
				End If
			Catch generatedExceptionName As Exception
			End Try
			
			Util.EvalMessageBox("Invalid extrapolation range. Expecting integer value in range 0-100000.", MessageBoxButtons.OK, MessageBoxIcon.Information)
			_extrapolationRangeTb.SelectAll()
			_extrapolationRangeTb.Focus()
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
		End Try
	End Sub
End Class
