Option Explicit On 

Imports System.Xml
Imports Solrato.ConfigurationManagement

''' <summary>
''' This <c>Module</c> provides means to retrieve configurable settings.
''' </summary>
Friend Module ReportPointTableConfigSettings
    
    ''' <summary>
    ''' Parallel to _displayKeywordName: the entry at index i there is the display name for the
    ''' keyword at index i here.
    ''' </summary>
    Private _keywordsToRename As List(Of String)
    Private _displayKeywordName As List(Of String)
	Private _keywordsToHide As List(Of String)

	''' <summary>
	''' Initializes the lists of keywords to rename and to hide
	''' </summary>
	''' <remarks>Keywords are read from the configuration and placed
	''' in the list of keywords to rename or to hide.</remarks>
	Friend Sub Initialize()
		' Each call starts from new, empty lists. The functions below fail with a null reference
		' if this never ran.
		_keywordsToRename = New List(Of String)
		_displayKeywordName = New List(Of String)
		_keywordsToHide = New List(Of String)
		Dim xmls1 As XmlManagement.XmlSection = _
					CType(ConfigurationManager.Instance.GetSection("KeywordsToRename"), XmlManagement.XmlSection)
		Dim xmls2, xmls3 As XmlManagement.XmlSection
		Dim xn As XmlNode
		For Each xn In xmls1.GetChildNodes("")
			xmls2 = New XmlManagement.XmlSection(xn)
			If xmls2 IsNot Nothing Then
				' Key and display name are added together so the two lists keep the same indexes.
				_keywordsToRename.Add(xmls2.GetString("Key"))
				_displayKeywordName.Add(xmls2.GetString("DisplayName"))
			End If
		Next
		
		xmls1 = _
				CType(ConfigurationManager.Instance.GetSection("KeywordsToHide"), XmlManagement.XmlSection)
		' Hidden keywords are the children of a "Keyword" subsection. Without it the list stays
		' empty and nothing is hidden.
		xmls2 = xmls1.GetSection("Keyword")
		If Not xmls2 Is Nothing Then
			For Each xn In xmls2.GetChildNodes("")
				xmls3 = New XmlManagement.XmlSection(xn)
				_keywordsToHide.Add(xmls3.GetString)
			Next
		End If
	End Sub

    ''' <summary>
    ''' Gets a <c>List</c> of all keywords to rename.
    ''' </summary>
    ''' <remarks>Keywords to rename are read from the configuration
    ''' at startup. The display names are kept in the same order as 
    ''' the keywords in the <c>List</c>.</remarks>
    Friend ReadOnly Property KeywordsToRename() As List(Of String)
        Get
            Return _keywordsToRename
        End Get
    End Property

	''' <summary>
	''' Gets a <c>List</c> of all keywords to hide.
	''' </summary>
	Friend ReadOnly Property KeywordsToHide() As List(Of String)
		Get
			Return _keywordsToHide
		End Get
	End Property

    ''' <summary>
    ''' Determines whether to hide a keyword or not
    ''' </summary>
    ''' <param name="keyword">The keyword in question</param>
    ''' <returns>Whether or not to hide the keyword</returns>
    Public Function HideKeyword(ByVal keyword As String) As Boolean
        Dim toHide As Boolean = False
        If _keywordsToHide.Contains(keyword) Then
            toHide = True
        End If
        Return toHide
    End Function

    ''' <summary>
    ''' Replaces a given keyword by its display name.
    ''' </summary>
    ''' <param name="keyword"></param>
    ''' <remarks>If the keyword given as argument is in the list of 
    ''' keywords to rename, the corresponding display name will be 
    ''' returned - otherwise, the keyword itself is returned.</remarks>
    Public Function GetDisplayName(ByVal keyword As String) As String
        ' Matching is exact and case-sensitive. With a duplicated key, IndexOf finds the first
        ' one, so its display name wins.
        If _keywordsToRename.Contains(keyword) Then
            Return _displayKeywordName(_keywordsToRename.IndexOf(keyword))
        Else
            Return keyword
        End If
    End Function

End Module
