' Environment variable entry that the collection creates and fills from one saved text line
' through the inherited parser.
Imports Solrato.Data.DataManagementBase

Public Class EnvironmentVariableItem
    Inherits EnvironmentVariableItemBase

#Region "Constructors"

    Friend Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "Methods"

    Friend Overloads Sub ParseSaveStream(ByVal stream As String)
        MyBase.ParseSaveStream(stream)
    End Sub

#End Region

End Class
