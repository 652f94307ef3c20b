' Holds string name/value pairs and stores them as key=value lines in a storage stream named
' "Environment". Open appends the stored pairs to the dictionary, and Save writes the whole
' dictionary back. Indexed keys are plain names formed by appending the index to the key's name.
Imports System.Text
Imports Solrato.Data.DataManagementBase
Imports Solrato.S200.SharedModules.Bdata2

Class EnvironmentVariableCollection

#Region "Variables"

  Private _variables As Dictionary(Of String, String)

#End Region 'Variables

#Region "Constructor"

  Friend Sub New()
    _variables = New Dictionary(Of String, String)
  End Sub 'New

#End Region

#Region "Code"

  Friend Sub Save(ByVal storageHandle As Integer)
    ' An empty collection writes nothing, so any earlier stream is left as it was.
    If _variables.Count Then
      Dim builder As New StringBuilder
      For Each key As String In _variables.Keys
        Dim value As String = _variables.Item(key)
        If builder.Length > 0 Then
          ' Lines are joined with CR LF; Open drops the CR and splits on the line feed.
          builder.Append(Ascii.CRLineFeed)
        End If

        builder.Append(key & "=" & value)
      Next
      ' Any status other than bOK becomes a BDataException naming the failing call.
      Dim bResult As Integer = dStmSave(storageHandle, "Environment", builder.ToString, builder.Length)
      If bResult <> bOK Then Throw New BDataException(bResult, "dStmSave")
    End If
  End Sub

  Friend Sub Open(ByVal storageHandle As Integer)
    Dim bResult As Integer
    Dim lengthInBytes As Integer
    Dim data As String
    Dim index As Integer
    bResult = dStmGetSize(storageHandle, "Environment", lengthInBytes)
    ' A missing stream is not an error: the collection simply stays as it is.
    If bResult = bErrInfoStgName Then Return
    If bResult = bOK Then
      ' Read back the stored string
      data = Space(lengthInBytes + 1)
      ' The buffer is one character longer than the stored size, and the string is cut back to the
      ' length the load reports.
      bResult = dStmLoad(storageHandle, "Environment", data, data.Length, lengthInBytes)
      If bResult <> bOK Then Throw New BDataException(bResult, "dStmLoad")
      data = data.Substring(0, lengthInBytes)

      ' Parse the string
      Dim split As String() = data.Replace(ControlChars.Cr, "").Split(Ascii.LineFeed)
      For Each line As String In split
        If line.Length > 0 Then
          index = line.IndexOf("=")
          ' Splits at the first "=", so values may contain "=" but keys may not. Every non-empty
          ' line needs an "=". A key already present makes Add throw, so Open expects an empty
          ' collection.
          _variables.Add(line.Substring(0, index), line.Substring(index + 1))
        End If
      Next
    Else
      Throw New BDataException(bResult, "dStmGetSize")
    End If

  End Sub

  Friend Function Contains(ByVal key As EnvironmentVariableKey) As Boolean
    Return _variables.ContainsKey(key.ToString)
  End Function

  Friend Function Contains(ByVal key As EnvironmentVariableKey, ByVal index As Integer) As Boolean
    ' The key's name followed directly by the index, e.g. index 2 looks up the name with "2"
    ' appended.
    Return _variables.ContainsKey(key.ToString & index)
  End Function

  Friend Function GetValue(ByVal key As EnvironmentVariableKey) As String
    ' Throws when the key is absent; check with Contains first.
    Return _variables(key.ToString)
  End Function

  Friend Function GetValue(ByVal key As EnvironmentVariableKey, ByVal index As Integer) As String
    Return _variables(key.ToString & index)
  End Function

  Friend Sub UpdateValue(ByVal key As EnvironmentVariableKey, ByVal newValue As String)
    ' Remove then Add turns this into insert-or-replace; Remove does nothing when the key is
    ' absent.
    _variables.Remove(key.ToString)
    _variables.Add(key.ToString, newValue)
  End Sub

  Friend Sub UpdateValue(ByVal key As EnvironmentVariableKey, ByVal index As Integer, ByVal newValue As String)
    _variables.Remove(key.ToString & index)
    _variables.Add(key.ToString & index, newValue)
  End Sub

  Friend Sub Clear()
    _variables.Clear()
  End Sub


#End Region

End Class
