''' <summary>
''' Manual or automatic cut-off; Manual is the implicit zero default.
''' </summary>
Public Enum CutOffMode
    Manual
    Automatic
End Enum
