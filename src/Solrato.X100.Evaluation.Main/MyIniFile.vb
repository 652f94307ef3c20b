' Lets callers read and write INI settings by naming sections, and optionally keys, with the
' ConfigSections and ConfigKeys enumerations instead of raw strings. Each member turns the enum
' into text with ToString and hands it to the same-named IniFile method, so section and key names
' in the file must match the enum member names. Reading, writing and default handling all happen
' in IniFile.
Imports Solrato.X100.SharedModules

Friend Class MyIniFile
  Inherits IniFile

  ''' <summary>
  ''' Both arguments go straight to IniFile, which alone decides what readWriteMode means.
  ''' </summary>
  Public Sub New(ByVal fileName As String, ByVal readWriteMode As Boolean)
    MyBase.New(fileName, readWriteMode)
  End Sub


  ''' <summary>
  ''' Overloads keeps the inherited string-based GetString callable beside this one. Enum ToString
  ''' gives the member name, or only digits for a value that matches no member, which would then be
  ''' used as the section name.
  ''' </summary>
  Public Overloads Function GetString(ByVal section As ConfigSections, ByVal keyName As String, Optional ByVal defaultValue As String = "") As String
    Return MyBase.GetString(section.ToString, keyName, defaultValue)
  End Function

  ''' <summary>
  ''' The ConfigKeys form converts the key the same way, so a key name in the file must also equal
  ''' the enum member name.
  ''' </summary>
  Public Overloads Function GetString(ByVal section As ConfigSections, ByVal key As ConfigKeys, Optional ByVal defaultValue As String = "") As String
    Return MyBase.GetString(section.ToString, key.ToString, defaultValue)
  End Function

  ''' <summary>
  ''' Unlike GetString, the default has to be given, since it has no optional fallback.
  ''' </summary>
  Public Overloads Function GetInteger(ByVal section As ConfigSections, ByVal keyName As String, ByVal defaultValue As Integer) As Integer
    Return MyBase.GetInteger(section.ToString, keyName, defaultValue)
  End Function

  Public Overloads Function GetInteger(ByVal section As ConfigSections, ByVal key As ConfigKeys, ByVal defaultValue As Integer) As Integer
    Return MyBase.GetInteger(section.ToString, key.ToString, defaultValue)
  End Function

  Public Overloads Function GetBoolean(ByVal section As ConfigSections, ByVal keyName As String, ByVal defaultValue As Boolean) As Boolean
    Return MyBase.GetBoolean(section.ToString, keyName, defaultValue)
  End Function

  Public Overloads Function GetBoolean(ByVal section As ConfigSections, ByVal key As ConfigKeys, ByVal defaultValue As Boolean) As Boolean
    Return MyBase.GetBoolean(section.ToString, key.ToString, defaultValue)
  End Function

  ''' <summary>
  ''' The section text is whatever IniFile.GetSection returns for the enum's name.
  ''' </summary>
  Public Overloads Function GetSection(ByVal section As ConfigSections) As String
    Return MyBase.GetSection(section.ToString)
  End Function

  ''' <summary>
  ''' The value is stored under the enum's member name, so GetString with the same section and key
  ''' reads it back.
  ''' </summary>
  Public Overloads Sub SetString(ByVal section As ConfigSections, ByVal keyName As String, ByVal value As String)
    MyBase.SetString(section.ToString, keyName, value)
  End Sub

  Public Overloads Sub SetString(ByVal section As ConfigSections, ByVal key As ConfigKeys, ByVal value As String)
    MyBase.SetString(section.ToString, key.ToString, value)
  End Sub

  Public Overloads Sub SetInteger(ByVal section As ConfigSections, ByVal keyName As String, ByVal value As Integer)
    MyBase.SetInteger(section.ToString, keyName, value)
  End Sub

  Public Overloads Sub SetInteger(ByVal section As ConfigSections, ByVal key As ConfigKeys, ByVal value As Integer)
    MyBase.SetInteger(section.ToString, key.ToString, value)
  End Sub

  Public Overloads Sub SetBoolean(ByVal section As ConfigSections, ByVal keyName As String, ByVal value As Boolean)
    MyBase.SetBoolean(section.ToString, keyName, value)
  End Sub

End Class
