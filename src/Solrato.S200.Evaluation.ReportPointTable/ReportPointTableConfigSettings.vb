''' <summary>
''' Holds the shared keyword rules used by the report point table: a list of keys that never become
''' columns and a map that renames some keys for display. Initialize must run before HideKeyword or
''' GetDisplayName, because both read the shared collections it creates; a second call discards the
''' collections and builds them again. ExportToXML writes both rules as numbered XML sections.
''' </summary>
Friend NotInheritable Class ReportPointTableConfigSettings
    Private Shared m_refCulture As Globalization.CultureInfo
    Private Shared m_hiddenKeywordList As List(Of String)
    Private Shared m_keywordDisplayNameList As Dictionary(Of String, String)

    Private Const KEYWORD_HIDE_LIST As String = "Hidden Keyword"
    Private Const KEYWORD_DISPLAY_LIST As String = "Display Keyword"
    Private Const KEYWORD_DISPLAY_NAME As String = "Display Name"
    Private Const KEYWORD_NAME As String = "Keyword"

    Friend Shared Sub Initialize()

        m_refCulture = Globalization.CultureInfo.CurrentCulture
        m_hiddenKeywordList = New List(Of String)
        m_keywordDisplayNameList = New Dictionary(Of String, String)

        m_hiddenKeywordList.Add("Mass Transfer_Mode")
        m_hiddenKeywordList.Add("Mass Transfer_kti")
        m_hiddenKeywordList.Add("Mass Transfer_Rsq")
        m_hiddenKeywordList.Add("Mass Transfer_kt")
        m_hiddenKeywordList.Add("Mass Transfer_ka")
        m_hiddenKeywordList.Add("Mass Transfer_kd")
        m_hiddenKeywordList.Add("Mass Transfer_Ct0")
        m_hiddenKeywordList.Add("Mass Transfer_Req")
        m_hiddenKeywordList.Add("Mass Transfer_Rct0")
        m_hiddenKeywordList.Add("Mass Transfer_Rmax")
        m_hiddenKeywordList.Add("Mass Transfer_Residuals")
        m_hiddenKeywordList.Add("Mass Transfer Fitted_Rsq")
        m_hiddenKeywordList.Add("Mass Transfer Fitted_Residuals")
        m_hiddenKeywordList.Add("FitFirstOrderKinetics_Rsq")
        m_hiddenKeywordList.Add("FitFirstOrderKinetics_Residuals")
        m_hiddenKeywordList.Add("FitFirstOrderKinetics_Kd")
        m_hiddenKeywordList.Add("FitFirstOrderKinetics_тd")
        m_hiddenKeywordList.Add("ePrompt Integrity")
        m_hiddenKeywordList.Add("ePrompt Integrity_Ligand No 0")


        ' The mapped display names become the data table column names, while the raw keys stay in
        ' the full column list.
        m_keywordDisplayNameList.Add("0-th order Regeneration_ResponseLoss", "%-th order Regeneration_ResponseLoss")
        m_keywordDisplayNameList.Add("0-th order Regeneration_ResponseLossRelative", "%-th order Regeneration_ResponseLossRelative")
        m_keywordDisplayNameList.Add("Mass Transfer_KDmod", "Mass Transfer_KD")

    End Sub

    ''' <summary>
    ''' Exact, case-sensitive match against the hidden list.
    ''' </summary>
    Friend Shared Function HideKeyword(ByVal keyword As String) As Boolean
        Return m_hiddenKeywordList.Contains(keyword)
    End Function

    ''' <summary>
    ''' Returns the mapped name when one exists, e.g. "Mass Transfer_KDmod" gives "Mass
    ''' Transfer_KD"; any other key is returned unchanged.
    ''' </summary>
    Friend Shared Function GetDisplayName(ByVal keyword As String) As String

        If m_keywordDisplayNameList.ContainsKey(keyword) Then
            Return m_keywordDisplayNameList.Item(keyword)
        Else
            Return keyword
        End If
    End Function

    ''' <summary>
    ''' Writes the hidden keys as Keyword1, Keyword2, … nodes under one section. It then writes a
    ''' second section with one numbered subsection per renamed key, each holding the key and its
    ''' display name.
    ''' </summary>
    Friend Shared Sub ExportToXML(ByRef setting As XmlManagement.XmlSection)

        Dim settingSection As XmlManagement.XmlSection

        ' Export keywords to be hidden
        Dim keywordCounter As Integer
        keywordCounter = 1
        settingSection = New XmlManagement.XmlSection("<" & KEYWORD_HIDE_LIST & "></" & KEYWORD_HIDE_LIST & ">")
        For Each keyword As String In m_hiddenKeywordList
            settingSection.AddChildNode(KEYWORD_NAME & CStr(keywordCounter), keyword, XmlManagement.XmlSectionValueNodeType.String)
            keywordCounter = keywordCounter + 1
        Next
        setting.AddChildSection(settingSection)

        ' Export keywords 
        keywordCounter = 1
        settingSection = New XmlManagement.XmlSection("<" & KEYWORD_DISPLAY_LIST & "></" & KEYWORD_DISPLAY_LIST & ">")
        For Each key As String In m_keywordDisplayNameList.Keys
            Dim section As XmlManagement.XmlSection = New XmlManagement.XmlSection("<Keyword" & CStr(keywordCounter) & "></Keyword" & CStr(keywordCounter) & ">")
            section.AddChildNode(KEYWORD_NAME, key, XmlManagement.XmlSectionValueNodeType.String)
            section.AddChildNode(KEYWORD_DISPLAY_NAME, m_keywordDisplayNameList.Item(key), XmlManagement.XmlSectionValueNodeType.String)
            settingSection.AddChildSection(section)
            keywordCounter = keywordCounter + 1
        Next
        setting.AddChildSection(settingSection)

    End Sub

End Class
