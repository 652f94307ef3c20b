' Wraps a report preview viewer in a user control with toolbar buttons for paging, zooming,
' printing and closing. SetPreviewFile hands the control a PreviewFile, and the viewer displays
' that file's preview file name. The control owns the PreviewFile from then on and disposes it in
' ClearPreviewFile. Print and close both clear the file and then raise ClosePreview. Page changes
' in the viewer update the page text box and are passed on through SelectedPageChanged.
Imports combit.ListLabel14

Public Class PreviewControl
    Inherits UserControl

    ''' <summary>
    ''' Raised after the held preview file has been cleared and disposed, from either the close or
    ''' the print button.
    ''' </summary>
    Public Event ClosePreview(ByVal sender As Object, ByVal e As EventArgs)
	''' <summary>
	''' Carries the viewer's zero-based page index.
	''' </summary>
	Public Event SelectedPageChanged(ByVal sender As Object, ByVal e As SelectedPageChangedEventArgs)

	''' <summary>
	''' Owned by this control and disposed by ClearPreviewFile, so callers must not reuse it after
	''' handing it over.
	''' </summary>
	Private _previewFile As PreviewFile

	Public Sub New()
		MyBase.New()

		InitializeComponent()
	End Sub

	Public Sub SetPreviewFile(ByVal previewFile As PreviewFile)
		' Any previous file is disposed first, so passing Nothing just empties the viewer.
		ClearPreviewFile()
		If previewFile Is Nothing Then
			Return
		End If

		_previewFile = previewFile
		_listLabelViewerControl.FileName = _previewFile.ListLabelPreview.Filename
	End Sub

	Public Sub ClearPreviewFile()
		' The viewer is blanked even when no file is held, so repeated calls do nothing more.
		_listLabelViewerControl.FileName = ""

		If _previewFile Is Nothing Then
			Return
		End If

		_previewFile.Dispose()
		_previewFile = Nothing
	End Sub

	Private Sub _homeButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _homeToolStripButton.Click
		Try
			_listLabelViewerControl.GotoFirst()

		Catch ex As Exception
			' Each handler reports errors through ExceptionManager, using the parent form as
			' owner, instead of letting them escape the click event.
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm(), ex)
		End Try
	End Sub

	Private Sub _previousButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _previousToolStripButton.Click
		Try
			_listLabelViewerControl.GotoPrevious()

		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm(), ex)
		End Try
	End Sub

	Private Sub _nextButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _nextToolStripButton.Click
		Try
			_listLabelViewerControl.GotoNext()

		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm(), ex)
		End Try
	End Sub

	Private Sub _endButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _endToolStripButton.Click
		Try
			_listLabelViewerControl.GotoLast()

		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm(), ex)
		End Try
	End Sub

	Private Sub _closeButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _closeToolStripButton.Click
		Try
			ClearPreviewFile()

			RaiseEvent ClosePreview(Me, New EventArgs())

		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm(), ex)
		End Try
	End Sub

	Private Sub _printButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _printToolStripButton.Click
		Try
			' The viewer is detached and the file reloaded before printing, and this needs a file
			' set by SetPreviewFile.
			_listLabelViewerControl.FileName = ""
			_previewFile.ReloadPreviewFile()

			Dim previewPrinter As PreviewPrinter = New PreviewPrinter(_previewFile)
			previewPrinter.Print()
			previewPrinter = Nothing

			ClearPreviewFile()

			RaiseEvent ClosePreview(Me, New EventArgs())

		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm(), ex)
		End Try
	End Sub

	Private Sub _listLabelViewerControl_PageChanged(ByVal sender As Object, ByVal e As ListLabelPreviewControl.PageChangedEventArgs) Handles _listLabelViewerControl.PageChanged
		Try
			' NewIndex is zero-based, so index 0 in a five-page preview shows "Page 1 of 5".
			_pageOfToolStripTextBox.Text = String.Format("Page {0} of {1}", (e.NewIndex + 1).ToString(), _listLabelViewerControl.PageCount.ToString())
            RaiseEvent SelectedPageChanged(Me, New SelectedPageChangedEventArgs(e.NewIndex))

		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm(), ex)
		End Try
	End Sub

	Private Sub _zoomResetButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _zoomResetToolStripButton.Click
		Try
			_listLabelViewerControl.ZoomReset()

		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm(), ex)
		End Try
	End Sub

	Private Sub _zoomInButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _zoomInToolStripButton.Click
		Try
			_listLabelViewerControl.ZoomTimes2()

		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm(), ex)
		End Try
	End Sub

	Private Sub _zoomOutButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _zoomOutToolStripButton.Click
		Try
			_listLabelViewerControl.ZoomRevert()

		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.ParentForm(), ex)
		End Try
	End Sub

End Class
