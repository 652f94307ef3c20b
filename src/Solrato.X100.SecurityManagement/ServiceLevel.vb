''' <summary>
''' Members run from lowest to highest access; Service0 is zero, the default for unset values.
''' </summary>
Public Enum ServiceLevel
    Service0                          ' Cannot sign in. Used if authentication succeeds but no record exists in database
    Service1                          ' Internal
    Service2                          ' Intermediate
    Service3                          ' Advanced
    Service4                          ' Factory (highest security level)
End Enum
