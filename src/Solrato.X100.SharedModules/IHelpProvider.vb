''' <summary>
''' Lets a class expose two read-only strings that name its help content page and its tutorial page.
''' </summary>
Public Interface IHelpProvider
    ReadOnly Property ContentPage() As String
    ReadOnly Property TutorialPage() As String
End Interface
