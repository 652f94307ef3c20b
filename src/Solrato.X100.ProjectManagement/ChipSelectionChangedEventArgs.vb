''' <summary>
''' Carries the chip picked in a selection-changed event together with the workflow that
''' ProjectManager.Instance returns for that chip's name, looked up once when the arguments are
''' built.
''' </summary>
Friend Class ChipSelectionChangedEventArgs
    Inherits EventArgs

    Private _selectedChip As RecommendedChip
    Private _workFlow As Workflow

    Friend Sub New(ByVal chip As RecommendedChip)
        MyBase.New()
        Me._selectedChip = chip
        Me._workFlow = ProjectManager.Instance.GetWorkFlow(chip.ChipName)
    End Sub

    Public ReadOnly Property Chip() As RecommendedChip
        Get
            Return Me._selectedChip
        End Get
    End Property

    Public ReadOnly Property Workflow() As Workflow
        Get
            Return Me._workFlow
        End Get
    End Property
End Class
