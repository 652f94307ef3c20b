''' <summary>
''' Public enumeration of different help topic identifiers to be used with Help eventargs.
''' Different help topic identifiers can be used to get help doing different things from
''' a given form.
''' </summary>
''' <remarks></remarks>
Public Enum HelpTopic
    ''' <summary>
    ''' Get help on selecting your table columns.
    ''' </summary>
    TableColumns
End Enum
