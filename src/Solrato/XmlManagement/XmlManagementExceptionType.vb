' Declares fifteen XML management failure values, numbered implicitly from zero.
Namespace XmlManagement

#Region " Enums "

    Public Enum XmlManagementExceptionType
        ''' <summary>
        ''' EmptySource is 0 and XmlManagement_CannotWriteXmlFile is 14; declaration order fixes
        ''' each value.
        ''' </summary>
        EmptySource
        AttributeNotFound
        NodeNotFound
        CannotRemoveRootNode
        NodeIsReadonly
        InvalidOperation
        InvalidArgument
        InvalidXmlSource
        InvalidNodeType
        InvalidChildNodeType
        InvalidOwnerDocument
        DublicateChildrenNames
        DuplicateSettingFound
        InvalidXml
        XmlManagement_CannotWriteXmlFile
    End Enum

#End Region

End Namespace
