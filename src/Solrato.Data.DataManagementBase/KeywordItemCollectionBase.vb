Option Strict On
Option Explicit On

Imports System.Collections.Generic

''' <summary>
''' Base for keyword collections keyed by string. Lookups ignore case under the invariant
''' culture, so "Conc" and "CONC" are the same key.
''' </summary>
Public MustInherit Class KeywordItemCollectionBase
    Implements IEnumerable, IDisposable

#Region " Member variables "
    Protected _keywords As New Dictionary(Of String, KeywordItemBase)(StringComparer.InvariantCultureIgnoreCase)
#End Region

#Region " Constructor "
    Protected Sub New()
        ' Nothing to do
    End Sub
#End Region

#Region " Public methods "

    ' Adds a new Keyword Item. Objects of type KeywordItem (generic without any predefined property) and
    ' SampleConcentrationKeywordItem (track the related concentration) are created internally.
    Protected Sub Add(ByVal keywordItem As KeywordItemBase)
        ' Throws ArgumentException if an item with the same key, ignoring case, is already
        ' present.
        _keywords.Add(keywordItem.Key, keywordItem)
    End Sub

''' <summary>
''' Returns Nothing for an unknown key, where the indexer would throw KeyNotFoundException.
''' </summary>
Protected Function ItemNoException(ByVal keywordKey As String) As KeywordItemBase

If ContainsKey(keywordKey) Then
Return _keywords(keywordKey)
Else
Return Nothing
End If

End Function

' Give access to the keywords via their unique key.
Default Public ReadOnly Property Item(ByVal keywordKey As String) As KeywordItemBase
Get
Return _keywords(keywordKey)
End Get
End Property

' Give access to the keywords via their related SystemKeywords-value.
Default Public ReadOnly Property Item(ByVal keyword As SystemKeywords) As KeywordItemBase
Get
' The key is the enum member name, so an item stored under that text is found by
' either overload.
Return Item(keyword.ToString)
End Get
End Property

' Checks wether a keyword with the given key exists or not.
Public Function ContainsKey(ByVal keywordKey As String) As Boolean
Return _keywords.ContainsKey(keywordKey)
End Function

' Checks wether a keyword with the given SystemKeywords-value exists or not.
Public Function ContainsKey(ByVal keyword As SystemKeywords) As Boolean
Return ContainsKey(keyword.ToString)
End Function

' Remove a KeywordItem from the collection. This is done internally by the 
' DataManagement_V20 class.
Protected Sub Remove(ByVal key As String)
_keywords.Remove(key)
End Sub

' Remove a KeywordItem from the collection. This is done internally by the 
' DataManagement_V20 class.
Protected Sub Remove(ByVal keyword As SystemKeywords)
Remove(keyword.ToString)
End Sub

' Gives the number of entries in the collection.
Public ReadOnly Property Count() As Integer
Get
Return _keywords.Count
End Get
End Property

#End Region

#Region " IEnumerable "
Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

' Only the items are enumerated, not the keys. Dictionary order is not guaranteed, so
' do not rely on insertion order.
Return _keywords.Values.GetEnumerator

End Function
#End Region

#Region " IDisposable "
Private disposedValue As Boolean = False        ' To detect redundant calls

Protected Overridable Sub Dispose(ByVal disposing As Boolean)
If Not Me.disposedValue Then
If disposing Then
	If Not _keywords Is Nothing Then
		' Items are owned by the collection and disposed with it. Afterwards
		' _keywords is Nothing, so any further use throws NullReferenceException.
		For Each s As KeywordItemBase In _keywords.Values
			s.Dispose()
		Next s
		_keywords = Nothing
	End If
End If
End If
Me.disposedValue = True
End Sub

Public Sub Dispose() Implements IDisposable.Dispose
Dispose(True)
GC.SuppressFinalize(Me)
End Sub
#End Region

End Class
