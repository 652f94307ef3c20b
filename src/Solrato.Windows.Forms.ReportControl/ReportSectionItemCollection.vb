' Keeps a report's sections in an OrderedCollection keyed by the upper-cased display name, so
' every lookup by display name ignores case. Enumeration yields the stored ReportSectionItem
' objects from the collection's Values array.
Imports Solrato.Collections
Imports Solrato.Windows.Forms.ReportControl.ReportData
Imports System.Collections

''' <summary>
''' ReportSectionItemCollection
''' </summary>
Public Class ReportSectionItemCollection
  Implements IEnumerable

#Region " Private fields "

  Private _reportSections As OrderedCollection 'of ReportSectionItem

#End Region

#Region " Constructors and destructor "

  ''' <summary>
  ''' Constructor
  ''' </summary>
  Friend Sub New()
    ' Sections
    _reportSections = New OrderedCollection()

  End Sub

#End Region

#Region " Friend Add() method "

  Friend Sub Add(ByVal reportSection As ReportSectionItem)

    ' Key is DisplayName.ToUpper(), so Remove, Contains and Item need a display name, not the
    ' section's Key; "Sales" and "SALES" give the same key.
    _reportSections.Add(reportSection.DisplayName.ToUpper(), reportSection)

  End Sub

#End Region

#Region " Friend Remove() method "

  Friend Sub Remove(ByVal key As String)

    _reportSections.Remove(key.ToUpper)

  End Sub

#End Region

#Region " Friend Clear() method "

  Friend Sub Clear()

    ' Replaces the inner collection with a new, empty one.
    _reportSections = New OrderedCollection()

  End Sub

#End Region

#Region " Public Contains() method "

  Public Function Contains(ByVal displayName As String) As Boolean

    Return _reportSections.ContainsKey(displayName.ToUpper)

  End Function

#End Region

#Region " Public GetEnumerator() method "

  Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator

    ' Values is cast to Object(), so enumeration walks that array in the order OrderedCollection
    ' returns it.
    Return CType(_reportSections.Values, Object()).GetEnumerator()
  End Function

#End Region

#Region " Public Get item property (Const) "

  Default Public ReadOnly Property Item(ByVal key As String) As ReportSectionItem
    Get
      ' Upper-cases the key the same way Add does.
      Return CType(_reportSections(key.ToUpper), ReportSectionItem)
    End Get
  End Property

#End Region

#Region " Public Get count property (Const) "

  Public ReadOnly Property Count() As Integer
    Get
      Return _reportSections.Count
    End Get
  End Property

#End Region


End Class
