''' <summary>The possible statuses of a print report section (numbered as the items cast them:
''' 1 a visible section left out, 4 a section always printed).</summary>
Public Enum PrintInclusionStatus
    Uninitialized
    ''' <summary>Shown in the printer dialog, not printed</summary>
    No
    ''' <summary>Shown in the printer dialog, printed</summary>
    Yes
    ''' <summary>Not shown, not printed</summary>
    InvisibleAndNo
    ''' <summary>Not shown, always printed</summary>
    InvisibleAndYes
    ''' <summary>The names the printer dialog and the evaluation items use</summary>
    NotSelected = No
    Selected = Yes
    Included = Yes
    defaultOnByUser = Yes
    OPTIONAL_ENABLED = Yes
    BarChart = Yes
    UseOnlyResultsPictures = Yes
    AlwaysOn = InvisibleAndYes
    ''' <summary>No choice in the printer dialog: the Report Point Table prints its table whenever its item is printed</summary>
    NOPRINT = InvisibleAndYes
End Enum

''' <summary>
''' This is a plain holder for one report print section. No value is checked on assignment.
''' </summary>
Public Class PrintSection

    ''' <summary>
    ''' "Uninitialized" and PrintInclusionStatus.Uninitialized remain until the owner assigns
    ''' real values.
    ''' </summary>
    Protected _sectionName As String = "Uninitialized"
    Protected _sectionDisplayName As String = "Uninitialized"
    Protected _inclusion As PrintInclusionStatus = PrintInclusionStatus.Uninitialized

    Public Property SectionName() As String
        Get
            SectionName = _sectionName
        End Get
        Set(ByVal value As String)
            _sectionName = value
        End Set
    End Property

    Public Property SectionDisplayName() As String
        Get
            SectionDisplayName = _sectionDisplayName
        End Get
        Set(ByVal value As String)
            _sectionDisplayName = value
        End Set
    End Property

    Public Property Inclusion() As PrintInclusionStatus
        Get
            Inclusion = _inclusion
        End Get
        Set(ByVal value As PrintInclusionStatus)
            _inclusion = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

End Class
