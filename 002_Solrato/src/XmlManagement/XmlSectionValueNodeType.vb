Namespace XmlManagement
    ''' <summary>
    ''' CDATA is value zero, so it is the default for unassigned variables.
    ''' </summary>
    Public Enum XmlSectionValueNodeType
        CDATA
        Text
    End Enum
End Namespace
