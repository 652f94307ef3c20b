' Builds an XmlHashTable from a configuration section's XML node, so that the section's add
' elements are read as string key and value settings.
Imports System.Configuration
Imports System.Xml

Imports Solrato.XmlManagement

Namespace XmlManagement.SectionHandlers
    Public Class XmlHashtableSectionHandler
        Implements IConfigurationSectionHandler

        Public Overridable Function Create(ByVal parent As Object, ByVal configContext As Object, ByVal section As XmlNode) As Object Implements IConfigurationSectionHandler.Create

            Return New XmlHashTable(section)

        End Function

    End Class
End Namespace
