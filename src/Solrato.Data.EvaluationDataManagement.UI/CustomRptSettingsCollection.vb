''' <summary>
''' Holds custom report point settings items in order and converts them to and from XML text. Save
''' wraps each item's own XML under a CustomReportPoints root element. Open rebuilds the list from
''' the child nodes of the given text, giving each new item the data reader.
''' </summary>
Public Class CustomRptSettingsCollection
    Implements System.Collections.IEnumerable

    Private _customRptSettings As List(Of CustomRptSettingsItem)
    Private Const _CUSTOM_RPTS As String = "CustomReportPoints"

    Friend Sub New()
        _customRptSettings = New List(Of CustomRptSettingsItem)
    End Sub

    Friend Function Count() As Integer
        Return _customRptSettings.Count
    End Function

    Friend Sub Add(ByVal customRptSettings As CustomRptSettingsItem)
        _customRptSettings.Add(customRptSettings)
    End Sub

    Friend Sub Remove(ByVal customRptSettings As CustomRptSettingsItem)
        _customRptSettings.Remove(customRptSettings)
    End Sub

    Friend Sub Clear()
        _customRptSettings.Clear()
    End Sub

    ''' <summary>
    ''' The index must be between zero and Count minus one, or the List indexer throws.
    ''' </summary>
    Friend Function Item(ByVal index As Integer) As CustomRptSettingsItem
        Return _customRptSettings(index)
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _customRptSettings.GetEnumerator()
    End Function

    Friend Function Save() As String
        Dim xml As New Solrato.XmlManagement.XmlSection("<" & _CUSTOM_RPTS & "></" & _CUSTOM_RPTS & ">")

        For Each customRpt As CustomRptSettingsItem In _customRptSettings
            xml.AddChildSection(customRpt.Save())
        Next

        Return xml.ToXml()
    End Function

    Friend Sub Open(ByVal stream As String, ByVal dataReader As DataReader)
        ' Open replaces rather than merges, so calling it twice does not duplicate entries.
        _customRptSettings.Clear()
        Dim xml As New Solrato.XmlManagement.XmlSection(stream)
        Dim customRpt As CustomRptSettingsItem

        ' Every child node becomes an item whatever its element name, and the root's own name is
        ' never checked.
        For Each oneNode As System.Xml.XmlNode In xml.GetChildNodes()
            customRpt = New CustomRptSettingsItem(dataReader)
            customRpt.Open(New Solrato.XmlManagement.XmlSection(oneNode))
            _customRptSettings.Add(customRpt)
        Next

    End Sub
End Class
