Namespace XmlManagement
    ''' <summary>
    ''' CDATA is value zero, so it is the default for unassigned variables.
    ''' </summary>
    Public Enum XmlSectionValueNodeType
        CDATA
        ''' <summary>
        ''' Text takes the value one, the next value after CDATA, so the enum has only two distinct
        ''' values.
        ''' </summary>
        Text
        ''' <summary>
        ''' Each alias down to valueCDATA equals CDATA, so comparisons cannot tell these names
        ''' apart, and ToString on zero may return any of them.
        ''' </summary>
        CDataNode = CDATA
        CDataSection = CDATA
        CDataType = CDATA
        NodeTypeCDataSection = CDATA
        StringCData = CDATA
        valueCDATA = CDATA
        ''' <summary>
        ''' Every name from here to the end equals Text.
        ''' </summary>
        Attibute = Text
        Attribute = Text
        DefaultString = Text
        Element = Text
        IsText = Text
        List = Text
        Node = Text
        NodeString = Text
        nodeTypeValue = Text
        NotDefined = Text
        NotNull = Text
        OneAttribute = Text
        PlainText = Text
        SimpleEnum = Text
        [String] = Text
        Tag = Text
        TextNode = Text
        Value = Text
        ValueNode = Text
        XmlAttribute = Text
        XmlSectionValueNodeString = Text
    End Enum
End Namespace
