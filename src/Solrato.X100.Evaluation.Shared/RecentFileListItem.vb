' Holds one recent-file entry: a file name paired with a project id, both readable and settable
' only from within the same assembly.
Option Strict On
Option Explicit On

Public Class RecentFileListItem
    Private _name As String
    Private _projectId As Long

    Public Sub New()
    End Sub

    Friend Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Friend Property ProjectId() As Long
        Get
            Return _projectId
        End Get
        Set(ByVal value As Long)
            _projectId = value
        End Set
    End Property
End Class
