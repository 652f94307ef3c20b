Imports Solrato.XmlManagement

''' <summary>
''' Object stores data from user actions on Details Cut Page from wizard and from
''' Details Cut Dialog.
''' </summary>
Public Class CutSettings
    Implements ICutSettings

#Region "Constants"
    ''' <summary>
    ''' Section, node and attribute names define the stored file format. Changing any of them
    ''' stops earlier files from loading.
    ''' </summary>
    Private Const _CUTS_SUBSETS_SECTION As String = "cutsSubsets"

    Private Const _CUTS_NODE As String = "cuts"

Private Const _INDEX_ATTRIBUTE As String = "index"

    ' Reserved char to store details cut string.
Private Const _SEPARATOR As Char = "|"c

#End Region

#Region "Member Variables"
    ' Each subset represented by an array likes of cuts is indexed.
    Private ReadOnly _cutsSubsets As New Dictionary(Of Integer, String())
#End Region

#Region "Construction"
''' <summary>
''' Creates new empty instance.
''' </summary>
Public Sub New()
End Sub

''' <summary>
''' Creates new instance and load cut settings from configuration file.
''' </summary>
''' <param name="section">The configuration file section from which to load</param>
Public Sub New(ByVal section As XmlSection)
If (section Is Nothing) Then Throw New ArgumentNullException("section")

Dim cutsSubsetsSection As XmlSection = section.GetSection(_CUTS_SUBSETS_SECTION)
' One child node per subset, with its index parsed in invariant culture. A repeated
' index makes Dictionary.Add throw. An empty node value splits into one empty string,
' not an empty array. A cut string that contains "|" comes back as two cuts.
For Each node As System.Xml.XmlNode In cutsSubsetsSection.GetChildNodes
Dim cutsSubsetSection As XmlSection = Util.CreateSection(node)

            ' String containing all cuts can be empty.
            ' Cuts strings are split into array of strings, delimited by "|".
            _cutsSubsets.Add(Integer.Parse(cutsSubsetSection.GetAttribute(_INDEX_ATTRIBUTE).Value, _
                                           Globalization.NumberStyles.Integer, _
                                           Globalization.NumberFormatInfo.InvariantInfo), _
                                           cutsSubsetSection.GetString().Split(_SEPARATOR).ToArray)
        Next
    End Sub
#End Region

#Region "Interface"
Public Sub Save(ByVal section As XmlSection)
If (section Is Nothing) Then Throw New ArgumentNullException("section")

        Dim cutsSectionNew As XmlSection = Util.CreateSection(_CUTS_SUBSETS_SECTION, section.Document)

        ' Entries are written in ascending index order, so the output does not depend on the
        ' order they were set.
        For Each cutSet As KeyValuePair(Of Integer, String()) In _cutsSubsets.OrderBy(Function(p) p.Key)
            ' Store cuts string, delimited by "|" as node value.
            Dim nodeNew As XmlSection = Util.CreateSection(cutsSectionNew.AddChildNode(_CUTS_NODE, String.Join(_SEPARATOR, cutSet.Value), XmlManagement.XmlSectionValueNodeType.CDATA))

            ' Key at top level represents index of subset. 
            nodeNew.AddAttribute(_INDEX_ATTRIBUTE, cutSet.Key)

        Next

        section.AddChildSection(cutsSectionNew)

    End Sub

    ''' <summary>
    ''' Returns information if detail cuts data for specific sample subset exists.
    ''' </summary>
    Public Function DoSubsetSectionExist(ByVal subsetIndex As Integer) As Boolean Implements ICutSettings.DoSubsetSectionExist
        Return _cutsSubsets.ContainsKey(subsetIndex)
    End Function

    ''' <summary>
    ''' Returns a copy of the detail cuts stored for given subset.
    ''' </summary>
Public Function GetCuts(ByVal subsetIndex As Integer) As String() Implements ICutSettings.GetCuts
        Dim cuts As String() = Nothing
        ' A missing entry or a Nothing entry returns an empty array, never Nothing. A clone is
        ' returned so callers cannot change the stored array.
        If _cutsSubsets.TryGetValue(subsetIndex, cuts) AndAlso cuts IsNot Nothing Then
            Return DirectCast(cuts.Clone(), String())
        Else
            Return New String() {}
        End If
End Function

''' <summary>
''' Stores a copy of the cuts for given subset.
''' </summary>
Friend Sub SetCuts(ByVal subsetIndex As Integer, ByVal cuts As String())
        ' In case of empty set, make sure it goes away.
        _cutsSubsets.Remove(subsetIndex)
        ' A Nothing or empty array leaves no entry, so DoSubsetSectionExist returns False for
        ' that index. The stored array is a copy of the caller's.
        If cuts IsNot Nothing AndAlso cuts.Count > 0 Then
            _cutsSubsets.Add(subsetIndex, DirectCast(cuts.Clone, String()))
        End If
    End Sub

Private Sub _SetCuts(ByVal subsetIndex As Integer, ByVal cuts As String()) Implements ICutSettings.SetCuts
SetCuts(subsetIndex, cuts)
End Sub

''' <summary>
''' Clears all cuts for given subset.
''' </summary>
Friend Sub ClearCuts(ByVal subsetIndex As Integer)
        _cutsSubsets.Remove(subsetIndex)
End Sub

Private Sub _ClearCuts(ByVal subsetIndex As Integer) Implements ICutSettings.ClearCuts
ClearCuts(subsetIndex)
End Sub
#End Region

End Class
