Imports System.Collections.Specialized
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.DataManagementBase

''' <summary>
''' Report variables offered for selection. Three lists are kept: display name to real name,
''' display names in the order they were added, and real name to keyword type.
''' </summary>
Public Class VariableItems
  Implements IComparable, ICloneable

#Region "Fields"

  Private _variables As Hashtable = New Hashtable
  Private _variablesAsArrayList As ArrayList = New ArrayList
  Private _variablesKeyWordTypes As New Hashtable
  Private _SAMPLE As String = "Sample_"

#End Region

#Region "Properties"

  ''' <summary>
  ''' Retrieves keyword types.
  ''' </summary>
  Public ReadOnly Property GetKeyWordTypes() As Hashtable
    Get
      Return _variablesKeyWordTypes
    End Get
  End Property

  ''' <summary>
  ''' Indexer; returns true if variableitems collectio contains the key.
  ''' </summary>
  Default Public ReadOnly Property Contains(ByVal item As Object) As Boolean
    Get
      ' Looks only at display names.
      Return _variablesAsArrayList.Contains(item)
    End Get
  End Property

  ''' <summary>
  ''' Returns the keyword type of the indicated key.
  ''' </summary>
  ''' <param name="key">The key of the keyword which type must be retrieved.</param>
  ''' <returns>The keyword type of the keyword.</returns>
  Public Function GetKeyWordType(ByVal key As String) As KeywordType
    ' An unknown key returns the default value of KeywordType.
    If (_variablesKeyWordTypes.Contains(key)) Then
      Return CType(_variablesKeyWordTypes(key), KeywordType)
    End If
  End Function

#End Region

#Region "Public Methods"

  ''' <summary>
  ''' Clears the list of selected items.
  ''' </summary>
  Public Sub Clear()
    _variables.Clear()
    _variablesAsArrayList.Clear()
    _variablesKeyWordTypes.Clear()
  End Sub

  ''' <summary>
  ''' Removes a variable using the "to be displayed"-name
  ''' </summary>
  ''' <remarks>This function will remove both the specific index as the name using only the name</remarks>
  Public Sub RemoveVariable(ByVal displayName As String)
    ' The display-name entries and the keyword type stored under the real name are removed.
    Dim realName As String = CType(_variables(displayName), String)
    _variables.Remove(displayName)
    _variablesAsArrayList.Remove(displayName)
    If realName IsNot Nothing Then
      _variablesKeyWordTypes.Remove(realName)
    End If
  End Sub

  ''' <summary>
  ''' Retrieves the name of the variable (instead of the displayname) 
  ''' </summary>
  ''' <param name="displayName">input name that needs to be resolved</param>
  Public Function GetRealName(ByVal displayName As String) As String
    Return CType(_variables(displayName), String)
  End Function

  ''' <summary>
  ''' Retrieves all variables in their displayname-format
  ''' </summary>
  Public Function GetDisplayNames() As ArrayList
    Return _variablesAsArrayList

  End Function

  ''' <summary>
  ''' Adds a variable to the Items
  ''' </summary>
  ''' <param name="realName">the name used in the report</param>
  ''' <param name="displayName">the name that needs to be displayed to the user</param>
  ''' <remarks>This function is used to make an easy change to the naming convention, theoratically
  ''' You could use this function to populate the names in a different language</remarks>
  Public Sub AddVariable(ByVal realName As String, ByVal displayName As String, _
                 ByVal keyWordType As KeywordType)
    ' Hashtable.Add throws on a duplicate display name or real name, so callers must check
    ' before adding.
    _variables.Add(displayName, realName)
    _variablesAsArrayList.Add(displayName)
    _variablesKeyWordTypes.Add(realName, keyWordType)
  End Sub

  ''' <summary>
  ''' Pre-fills the variableitems with all keywords attached to the indicated curves.
  ''' </summary>
  ''' <remarks>This functions assumes that the myDataReader is initialized with the right datafile</remarks>
  Public Sub PopulateVariablesForSelectedCurves(ByVal mySelectedCurveNames As List(Of String), ByVal myDataReader As DataReader)
    Dim selection As New DataSelection
    Dim curvekeywords As New KeywordItemCollection()   'to iterate through all curvekeywords

    ' Add all curves that we are working with to the selection
    selection.AddCurve(mySelectedCurveNames)
    'for each selected curve
    For Each curve As CurveItem In myDataReader.GetCurves(selection)
      curvekeywords = curve.KeyWords
      'loop through all curvekeywords
      For Each keyword As KeywordItem In curvekeywords
        'check whether the variable exists already
        If (Not _variables.Contains(RetrieveDisplayName(keyword.Key))) Then
          'verify keyword origin
          If String.IsNullOrEmpty(curve.FirstSampleInjectionName) Then
            ' Curves without a first sample injection name take every keyword.
            AddVariable(keyword.Key, RetrieveDisplayName(keyword.Key), keyword.Type)
          ElseIf (VerifyKeywordIsInFirstsampleInjection(keyword.Key, curve)) Then
            AddVariable(keyword.Key, RetrieveDisplayName(keyword.Key), keyword.Type)
          End If
        End If
      Next
    Next
  End Sub

  ''' <summary>
  ''' Verifies whether the keywords are part of the firstsampleinjectsion
  ''' </summary>
  ''' <remarks>2 things can happen:
  ''' When the keyword is a sample keyword
  ''' If it is, it will be shown as being valid for that specific curve
  ''' When its a keyword from the FileOverview or Curve Overview
  ''' It will be shown for all curves</remarks>
  Private Function VerifyKeywordIsInFirstsampleInjection(ByVal keywordRealName As String, ByVal curve As Solrato.Data.EvaluationDataManagement.CurveItem) As Boolean
    Dim firstsamplepartofkeyword As String
    firstsamplepartofkeyword = curve.FirstSampleInjectionName
    If firstsamplepartofkeyword Is Nothing Then
      Return False
    End If
    If (firstsamplepartofkeyword = "") Then
      Return False
    End If
    ' Spaces become underscores to match how the name appears inside keyword keys.
    firstsamplepartofkeyword = firstsamplepartofkeyword.Replace(" ", "_")
    If keywordRealName.StartsWith(_SAMPLE) Then
      If firstsamplepartofkeyword.Contains("#") Then
        ' The name is cut at the "#", together with one underscore just before it, e.g. "Abc_#2"
        ' and "Abc#2" become "Abc". The ":" cut below drops the character before the ":".
        Dim hashIndex As Integer = firstsamplepartofkeyword.IndexOf("#")
        If hashIndex > 0 AndAlso firstsamplepartofkeyword(hashIndex - 1) = "_"c Then
          hashIndex -= 1
        End If
        firstsamplepartofkeyword = firstsamplepartofkeyword.Substring(0, hashIndex)
      End If
      If firstsamplepartofkeyword.Contains(":") Then
        firstsamplepartofkeyword = firstsamplepartofkeyword.Substring(0, firstsamplepartofkeyword.IndexOf(":") - 1)
      End If
      'Check whether the firstsampleinjectionname is correct
      If keywordRealName.Contains(firstsamplepartofkeyword) Then
        Return True
      Else
        Return False
      End If
    Else
      ' Keywords that are not sample keywords are valid for every curve.
      Return True
    End If

  End Function

  ''' <summary>
  ''' Strips the name with the _SAMPLE before it
  ''' </summary>
  Public Function RetrieveDisplayName(ByVal realName As String) As String
    Dim position As Integer
    If (realName.StartsWith(_SAMPLE)) Then
      Dim maxLenght As Integer
      maxLenght = realName.Length
      ' InStr is 1-based, so the second underscore's 1-based position is the 0-based index just
      ' after it. For example, "Sample_1_Mass" has underscores at 7 and 9, and Substring(9, 4)
      ' gives "Mass". With no second underscore InStr returns 0 and the whole name is kept.
      position = InStr(realName, "_")
      position = InStr(position + 1, realName, "_")
      Return realName.Substring(position, maxLenght - position)
    Else
      Return realName
    End If

  End Function

  Private Function ConvertArrayListToStringArrayList(ByVal array As ArrayList) As StringCollection
    Dim result As StringCollection = New StringCollection
    For Each item As String In array
      result.Add(item)
    Next
    Return result
  End Function

  Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
  End Function

  Public Function Clone() As Object Implements System.ICloneable.Clone
    Dim copy As New VariableItems
    For Each key As String In _variables.Keys
    Next
    Return copy
  End Function

#End Region

End Class
