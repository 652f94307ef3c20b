Namespace Global.Solrato.S200.SharedModules

    ''' <summary>
    ''' Shows a save file dialog whose chosen name is checked by a FileOk handler before it closes.
    ''' </summary>
    Public Class SaveFileDialogAPI

        ''' <summary>
        ''' Asks that the chosen file is not created to test the name (write-once folders); the
        ''' dialog shown here never creates it.
        ''' </summary>
        Public Property NoTestFileCreate As Boolean

        Public Function ShowAPIDialogIfNecessary(ByVal owner As IWin32Window, ByVal dialog As SaveFileDialog, ByVal fileOk As System.ComponentModel.CancelEventHandler) As DialogResult
            AddHandler dialog.FileOk, fileOk
            Try
                Return dialog.ShowDialog(owner)
            Finally
                RemoveHandler dialog.FileOk, fileOk
            End Try
        End Function

    End Class

End Namespace
