Namespace XmlManagement
    
#Region " IXmlSerializable "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Interface with Serialization functionality that makes objects serializable
    ''' to Xml format, storable in the Database. Deserialization is done using
    ''' a special constructor.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Interface IXmlSerializable
#Region " Properties "

        ''' <summary>
        ''' Shares its name with System.Xml.Serialization.IXmlSerializable, so qualify the namespace
        ''' where both are imported.
        ''' </summary>
        ReadOnly Property IsDirty() As Boolean

#End Region

#Region " Methods "

        ''' <summary>
        ''' No deserialization member exists here; implementers restore state through a constructor
        ''' instead.
        ''' </summary>
        Function ToXml() As String

#End Region

    End Interface

#End Region
End Namespace
