' Creates on demand one ItemPreviousNextForm hosting the grid control passed to the constructor,
' and reuses it until it closes. The grid is removed from the form during FormClosing, and again
' by DisposeForm if still present. Because disposing a form also disposes its child controls, this
' keeps the grid alive for the next form. FormClosed disposes the form and clears the field, so
' the next GetExistingOrCreateNewForm call builds a new form with fresh handlers.
Imports Solrato.ExceptionManagement
Imports System.Windows.Forms

''' <exclude/>
Friend NotInheritable Class ItemPreviousNextFormProvider
    Implements IDisposable

    Private ReadOnly _grid As Control
    Private _form As ItemPreviousNextForm

    Public Sub New(ByVal grid As Control)
        _grid = grid
    End Sub

    Public Function GetExistingOrCreateNewForm() As ItemPreviousNextForm
        If (_form Is Nothing) Then
            _form = New ItemPreviousNextForm()
            _form.Controls.Add(_grid)

            AddHandler _form.FormClosing, AddressOf FormClosing
            AddHandler _form.FormClosed, AddressOf FormClosed
        End If

        Return _form
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        DisposeForm()
    End Sub

    Private Sub DisposeForm()
        If (Not _form Is Nothing) Then
            If (_form.Controls.Contains(_grid)) Then
                _form.Controls.Remove(_grid)
            End If

            RemoveHandler _form.FormClosing, AddressOf FormClosing
            RemoveHandler _form.FormClosed, AddressOf FormClosed

            _form.Dispose()
            _form = Nothing
        End If
    End Sub

    Private Sub FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        Try
            _form.Controls.Remove(_grid)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub

    Private Sub FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        Try
            DisposeForm()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Nothing, ex)
        End Try
    End Sub
End Class
