Imports System.Configuration
Imports System.XMl

Namespace XmlManagement.SectionHandlers
    ''' <summary>
    ''' This is a section handler that can be used to retrieve settings stored in
    ''' xml under a  node. The name of the node is important 
    ''' as this is how its related to the settings retrieved from this hander
    ''' by a settings file client.
    ''' 
    ''' This settings handler has no knowlege of of the name used to register
    ''' it with the store.
    ''' </summary>
    Public Class XmlSectionHandler
        Implements IConfigurationSectionHandler

        ''' <summary>
        ''' Like the hashtable handler, ignores parent and configContext and builds its result only
        ''' from the section node passed in.
        ''' </summary>
        Public Overridable Function Create(ByVal parent As Object, ByVal configContext As Object, ByVal section As XmlNode) As Object Implements IConfigurationSectionHandler.Create
            Return New XmlSection(section)
        End Function

    End Class

End Namespace
