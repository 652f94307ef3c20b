''' <summary>
''' Lists three drop-down behaviours; None comes first, so it is value 0 and the default for an
''' unset field of this type.
''' </summary>
Public Enum DropDownStyle
    None
    Simple
    Always
End Enum
