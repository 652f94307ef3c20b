' Event data carrying a sequence of ModelFit objects, set when it is created and replaceable
' afterwards.
Imports System.Collections.Generic

Public Class ItemsChangedEventArgs
    Inherits EventArgs
    Public Property Models As IEnumerable(Of ModelFit)

    Public Sub New(ByVal models As IEnumerable(Of ModelFit))
        Me.Models = models
    End Sub
End Class
