' Represents one report variable: a name, a field type, and either a text value or a metafile.
' Values are set through SetValue or SetMetaFile. DefineVariable or DefineField later passes the
' item to a ListLabel object as a variable or as a table field. The metafile field type takes the
' handle path; every other type takes the text path.
Imports combit.ListLabel14
Imports System
Imports System.Drawing
Imports System.Drawing.Imaging

Public Class VariableItem ' Begin class VariableItem

#Region " Private Fields "

  Private _variableName As String = ""
  Private _contentType As LlFieldType
  Private _textValue As String = ""
  Private _metafile As Metafile

#End Region

#Region " Constructors and destructor "

  Friend Sub New(ByVal name As String, ByVal value As String)
    _variableName = name
    ' Fixes the type to one of the values SetVariable accepts for strings.
    _contentType = CType(&H10000000, LlFieldType)
    _textValue = value
  End Sub

  Friend Sub New(ByVal name As String, ByVal metaFile As Metafile)
    _variableName = name
    ' Uses the same type that the metafile overload of SetVariable checks for.
    _contentType = CType(&H20000001, LlFieldType)
    _metafile = metaFile
  End Sub

  Friend Sub New(ByVal name As String, ByVal type As LlFieldType)
    _variableName = name
    _contentType = type
  End Sub

#End Region

#Region " Public properties "

  Public ReadOnly Property Name() As String
    Get
      Return _variableName
    End Get
  End Property

  Public ReadOnly Property ContentType() As LlFieldType
    Get
      Return _contentType
    End Get
  End Property

  Public ReadOnly Property Value() As String
    Get
      Return _textValue
    End Get
  End Property

#End Region

#Region " Public Set value methods "

  Public Sub SetValue(ByVal value As String)
    ' Nothing first clears the stored text to empty and then throws, so a failed set leaves the
    ' old value gone.
    If value Is Nothing Then
      _textValue = ""
      Throw New PrepareReportException(PrepareReportExceptionType.VariableValueCannotBeNothing)
    Else
      _textValue = value
    End If
  End Sub

  Public Sub SetMetaFile(ByVal metaFile As Metafile)
    ' As in SetValue, a Nothing metafile clears the stored one before the exception is thrown.
    If metaFile Is Nothing Then
      _metafile = Nothing
      Throw New PrepareReportException(PrepareReportExceptionType.VariableValueCannotBeNothing)
    Else
      _metafile = metaFile
    End If
  End Sub

#End Region

#Region " Public ToString()"

  Public Overrides Function ToString() As String
    Return _variableName + "  [" + _contentType.ToString + "]"
  End Function

#End Region

#Region " Friend Set methods "

  Friend Sub SetName(ByVal newName As String)
    _variableName = newName
  End Sub

  Friend Sub SetContentType(ByVal newContentType As LlFieldType)
    _contentType = newContentType
  End Sub

#End Region

#Region " Friend DefineVariable method"

  Friend Sub DefineVariable(ByVal ll As ListLabel, ByVal isDefining As Boolean)
    If log.IsDebugEnabled Then
      log.Debug("      New Variable")
      log.Debug("      > Type:         " & ContentType.ToString)
      log.Debug("      > Name:         " & Name)
      log.Debug("      > Value:      """ & Value & """")
      log.Debug("      > len(Value): " & Len(Value))
    End If


    ' A metafile variable is registered with an empty handle whenever isDefining is set or no
    ' metafile was given; otherwise a clone of the metafile is passed, so ListLabel never receives
    ' this item's own instance.
    If ContentType = CType(&H20000001, LlFieldType) Then
      If (isDefining OrElse _metafile Is Nothing) Then
        ll.Core.LlDefineVariableExtHandle(_variableName, New IntPtr(0), CType(&H20000000, LlFieldType))
      Else
        ll.Variables.Add(_variableName, CType(_metafile.Clone(), Metafile))
      End If
      If log.IsDebugEnabled Then log.Debug("Definition OK of hContent")
    Else
      ' Other types always pass Name, Value and ContentType, whether defining or not, so text set
      ' beforehand is sent in both modes.
      ll.Variables.Add(Name, Value, ContentType)
      If log.IsDebugEnabled Then log.Debug("Definition OK of szContent")
    End If
  End Sub

  ''' <summary>
  ''' Mirrors DefineVariable for table columns, using the Fields collection and the field-handle
  ''' call; the empty-handle registration passes a different type value than DefineVariable does.
  ''' </summary>
  Friend Sub DefineField(ByVal ll As ListLabel, ByVal isDefining As Boolean)

    If ContentType = CType(&H20000001, LlFieldType) Then
      If (isDefining OrElse _metafile Is Nothing) Then
        ll.Core.LlDefineFieldExtHandle(_variableName, New IntPtr(0), CType(&H20000006, LlFieldType))
      Else
        ll.Fields.Add(_variableName, CType(_metafile.Clone(), Metafile))
      End If
      If log.IsDebugEnabled Then log.Debug("Definition OK of hContent")
    Else
      ' Text columns, like text variables, ignore isDefining.
      ll.Fields.Add(Name, Value, ContentType)
    End If
  End Sub

#End Region

End Class
