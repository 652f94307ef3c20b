''' <summary>
''' Reads the DisplayName node of the ASPDisplayName configuration section into a module-level
''' string when Initialize runs. If the section is missing, the property keeps whatever value it
''' already had, which is Nothing before any successful read.
''' </summary>
Friend Module CustomReportPointConfigSettings
	
	Private _ASPDisplayName As String
	
	Friend Sub Initialize()
		Dim xmlSection As Solrato.XmlManagement.XmlSection = CType(Solrato.ConfigurationManagement.ConfigurationManager.Instance.GetSection("ASPDisplayName"), Solrato.XmlManagement.XmlSection)
		
		If Not xmlSection Is Nothing Then
			_ASPDisplayName = (New Solrato.XmlManagement.XmlSection(xmlSection.GetNode("DisplayName"))).GetString()
		End If
	End Sub
	
	Friend ReadOnly Property ASPDisplayName() As String
		Get
			Return _ASPDisplayName
		End Get
	End Property
End Module
