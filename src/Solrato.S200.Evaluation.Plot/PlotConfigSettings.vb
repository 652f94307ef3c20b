' Loads plot keyword and binding-behaviour settings from configuration once and serves them from
' module-level state. Initialize must run before any property or lookup is used, because every
' list stays Nothing until then. Rename entries are kept in two parallel lists whose positions
' match, which lets GetDisplayName and GetRealKeywordName translate in both directions. Each
' binding-behaviour setting is parsed into a list of numbers plus the index of the value marked as
' its default.
Imports Solrato.XmlManagement
Imports System.Xml
Imports Solrato.ConfigurationManagement
Imports System.Collections.ObjectModel

Friend Module PlotConfigSettings

    ''' <summary>
    ''' Parallel with _displayKeywordName: item i here is the configured key whose display name is
    ''' item i there.
    ''' </summary>
    Private _keywordsToRename As List(Of String)
    Private _displayKeywordName As List(Of String)
    Private _keywordsToHide As List(Of String)
    Private _slope As List(Of Double)
    Private _slowDiss As List(Of Double)
    Private _rLargerThanRmax As List(Of Double)

    ''' <summary>
    ''' Index into the matching list of the value flagged with '*' in configuration, or -1 when no
    ''' value is flagged.
    ''' </summary>
    Private _slopeDefaultIndex As Integer
    Private _slowDissDefaultIndex As Integer
    Private _rLargerThanRmaxDefaultIndex As Integer

    Friend Sub Initialize()

        _keywordsToRename = New List(Of String)
        _displayKeywordName = New List(Of String)
        _keywordsToHide = New List(Of String)


        'Get Rename keywords
        Dim configSection = CType(ConfigurationManager.Instance.GetSection("KeywordsToRename"), XmlSection)
        ' Each child node adds one Key and one DisplayName together, so the two lists keep the
        ' same length and order.
        For Each node As XmlNode In configSection.GetChildNodes("")
            Dim defaultSection As XmlSection = New XmlSection(node)
            If (defaultSection IsNot Nothing) Then
                'get the renamed key value
                _keywordsToRename.Add(defaultSection.GetString("Key"))
                'also add the display name
                _displayKeywordName.Add(defaultSection.GetString("DisplayName"))
            End If
        Next

        'Get Hide keywords
        configSection = CType(ConfigurationManager.Instance.GetSection("KeywordsToHide"), XmlSection)
        ' Hidden keywords are the child nodes under a 'Keyword' element; if that element is absent
        ' the hide list stays empty.
        Dim xmlSectionHide As XmlSection = configSection.GetSection("Keyword")
        If (xmlSectionHide IsNot Nothing) Then
            For Each node As XmlNode In xmlSectionHide.GetChildNodes("")
                Dim defaultSection As XmlSection = New XmlSection(node)
                _keywordsToHide.Add(defaultSection.GetString())
            Next
        End If


        'Set the binding behaviour
        configSection = CType(ConfigurationManager.Instance.GetSection("BindingBehavior"), XmlSection)
        ParseBindingBehavior(configSection.GetString("Slope"), _slope, _slopeDefaultIndex)
        ParseBindingBehavior(configSection.GetString("SlowDiss"), _slowDiss, _slowDissDefaultIndex)
        ParseBindingBehavior(configSection.GetString("RLargerThanRmax"), _rLargerThanRmax, _rLargerThanRmaxDefaultIndex)
    End Sub


    ''' <summary>
    ''' Splits on spaces, dropping empty entries, and parses each token with invariant culture, so
    ''' '.' is the decimal separator whatever the user locale. A leading '*' marks the default; for
    ''' example "0.5 *1 2" gives [0.5, 1, 2] with defaultIndex 1. If several tokens are starred the
    ''' last one wins, and with none the index remains -1.
    ''' </summary>
    Private Sub ParseBindingBehavior(ByVal text As String, ByRef list As List(Of Double), ByRef defaultIndex As Integer)

        list = New List(Of Double)
        defaultIndex = -1
        Dim i As Integer = 0
        For Each val As String In text.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)

            If (val.StartsWith("*")) Then
                defaultIndex = i
                val = val.Substring(1)
            End If
            list.Add(Double.Parse(val, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo))
            i += 1
        Next
    End Sub


    Friend ReadOnly Property KeywordsToRename As List(Of String)
        Get
            Return _keywordsToRename
        End Get
    End Property

    Friend ReadOnly Property DisplayKeywordName As List(Of String)
        Get
            Return _displayKeywordName
        End Get
    End Property

    Friend ReadOnly Property KeywordsToHide As List(Of String)
        Get
            Return _keywordsToHide
        End Get
    End Property


    ''' <summary>
    ''' Needs a starred value in the configuration; with defaultIndex -1 the list indexer throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Friend ReadOnly Property SlopeDefault As Double
        Get
            Return _slope(_slopeDefaultIndex)
        End Get
    End Property

    Friend ReadOnly Property SlowDissDefault As Double
        Get
            Return _slowDiss(_slowDissDefaultIndex)
        End Get
    End Property

    Friend ReadOnly Property RLargerThanRmaxDefault As Double
        Get
            Return _rLargerThanRmax(_rLargerThanRmaxDefaultIndex)
        End Get
    End Property


    ''' <summary>
    ''' Wraps the live list in a new read-only view on each call, whereas the keyword properties
    ''' above hand out the lists themselves.
    ''' </summary>
    Friend ReadOnly Property SlopeValues As ReadOnlyCollection(Of Double)
        Get
            Return New ReadOnlyCollection(Of Double)(_slope)
        End Get
    End Property

    Friend ReadOnly Property SlowDissValues As ReadOnlyCollection(Of Double)
        Get
            Return New ReadOnlyCollection(Of Double)(_slowDiss)
        End Get
    End Property

    Friend ReadOnly Property RLargerThanRmaxValues As ReadOnlyCollection(Of Double)
        Get
            Return New ReadOnlyCollection(Of Double)(_rLargerThanRmax)
        End Get
    End Property


    Public Function HideKeyword(ByVal keyword As String) As Boolean


        Dim bFalg As Boolean = False

        ' The match is exact and case-sensitive, using default string equality.
        If (_keywordsToHide.Contains(keyword)) Then

            bFalg = True

        End If


        Return bFalg
    End Function

    Public Function GetDisplayName(ByVal keyword As String) As String


        Dim displayName As String
        'DisplayName is the same as the key until changed

        If (_keywordsToRename.Contains(keyword)) Then

            ' IndexOf returns the first match, so for a key configured twice the first display
            ' name is used.
            displayName = _displayKeywordName.Item(_keywordsToRename.IndexOf(keyword))

        Else

            displayName = keyword

        End If

        Return displayName
    End Function

    ''' <summary>
    ''' Inverse of GetDisplayName; a name not configured as a display name is returned unchanged, so
    ''' a keyword that was never renamed maps to itself.
    ''' </summary>
    Public Function GetRealKeywordName(ByVal displayName As String) As String

        Dim keywordName As String

        If (_displayKeywordName.Contains(displayName)) Then

            keywordName = _keywordsToRename.Item(_displayKeywordName.IndexOf(displayName))

        Else

            keywordName = displayName

        End If

        Return keywordName

    End Function

End Module
