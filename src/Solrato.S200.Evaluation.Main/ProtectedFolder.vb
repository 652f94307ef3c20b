''' <summary>
''' File operations in folders that may be write-protected for the user, such as the backup
''' folder. Written from Util.Backup, its only caller.
''' </summary>
Friend NotInheritable Class ProtectedFolder

    Private Sub New()
    End Sub

    Friend Shared Sub FileCopy(ByVal sourceFileName As String, ByVal destFileName As String, ByVal overwrite As Boolean)
        System.IO.File.Copy(sourceFileName, destFileName, overwrite)
    End Sub

End Class
