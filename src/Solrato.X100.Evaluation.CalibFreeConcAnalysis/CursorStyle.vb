''' <summary>
''' Cursor line styles whose values 1, 2 and 2048 are distinct powers of two.
''' </summary>
Friend Enum CursorStyle
    Vertical = 1
    Horizontal = 2
    Dotted = 2048
End Enum
