' Holds one report section picked for a report: its display name, caller key, default-inclusion
' flag, and the section's metadata and optional layout from the shared ReportData.DataManager
' instance. The constructor builds its own valueless copies of the section's variables and column
' variables. Callers then fill values through Variables and TableRows without changing the shared
' metadata. DefineVariables later hands every variable to a ListLabel object.
Imports Solrato.Collections
Imports Solrato.Windows.Forms.ReportControl.ReportData
Imports combit.ListLabel14

''' <summary>
''' ReportSectionItem
''' </summary>
Public Class ReportSectionItem

#Region " Private fields "

  Private _displayName As String                      'displayname of the report section
  Private _includedByDefault As Boolean
  Private _key As Object                              'id or key for this report section
  Private _reportSectionParameters As rdReportSectionParameters    'reportsection meta data
  Private _reportSectionLayout As rdReportSectionLayoutItem
  Private _variables As VariableCollection
  Private _tableRows As TableRowCollection

#End Region


#Region " Constructors and destructor "

#Region " Public New() method "

  ''' <summary>
  ''' Shorter form passes an empty layout name, so no layout is loaded and ReportSectionLayout stays
  ''' Nothing until it is set.
  ''' </summary>
  Public Sub New(ByVal displayName As String, ByVal reportSectionName As String, ByVal key As Object, ByVal selectedInList As Boolean)
    Me.New(displayName, "", reportSectionName, key, selectedInList)
  End Sub

  ''' <summary>
  ''' Any DataManager failure is rethrown as a PrepareReportException with InvalidReportSectionName
  ''' or InvalidReportLayoutName, and the original exception is dropped. The parameters must load
  ''' first because the variable and column copies below are taken from them.
  ''' </summary>
  Public Sub New(ByVal displayName As String, ByVal ReportLayoutName As String, ByVal reportSectionName As String, ByVal key As Object, ByVal includedByDefault As Boolean)

    ' set fields
    _displayName = displayName
    _key = key
    _includedByDefault = includedByDefault

    ' load Report section meta data
    Try
      _reportSectionParameters = ReportData.DataManager.Instance.GetReportSectionParameters(reportSectionName)
    Catch ex As Exception
      Throw New PrepareReportException(PrepareReportExceptionType.InvalidReportSectionName)
    End Try

    'Load report layout
    Try
      ' A Nothing layout name throws a NullReferenceException here, which the Catch turns into
      ' InvalidReportLayoutName.
      If ReportLayoutName.Length > 0 Then
        _reportSectionLayout = ReportData.DataManager.Instance.GetReportSectionLayout(reportSectionName, ReportLayoutName)
      End If
    Catch ex As Exception
      Throw New PrepareReportException(PrepareReportExceptionType.InvalidReportLayoutName)
    End Try

    ' initialize my variables
    _variables = CType(_reportSectionParameters.Variables.Clone, VariableCollection)

    ' initialize my table rows
    _tableRows = New TableRowCollection(_reportSectionParameters.ColumnVariables)
  End Sub

#End Region

#End Region


#Region " Public properties "

  Public ReadOnly Property DisplayName() As String
    Get
      Return _displayName
    End Get
  End Property

  ''' <summary>
  ''' Read from the loaded parameters, not from the constructor argument.
  ''' </summary>
  Public ReadOnly Property ReportSectionName() As String
    Get
      Return _reportSectionParameters.ReportSectionName
    End Get
  End Property

  Public ReadOnly Property Key() As Object
    Get
      Return _key
    End Get
  End Property

  Public ReadOnly Property IncludedByDefault() As Boolean
    Get
      Return _includedByDefault
    End Get
  End Property

#End Region


#Region " Friend properties "

  Friend ReadOnly Property Variables() As VariableCollection
    Get
      Return _variables
    End Get
  End Property

  Friend ReadOnly Property TableRows() As TableRowCollection
    Get
      Return _tableRows
    End Get
  End Property

  Friend ReadOnly Property ReportSectionParameters() As rdReportSectionParameters
    Get
      Return _reportSectionParameters
    End Get
  End Property

  ''' <summary>
  ''' Settable so a layout can be attached after construction, for example when the short
  ''' constructor loaded none.
  ''' </summary>
  Friend Property ReportSectionLayout() As rdReportSectionLayoutItem
    Get
      Return _reportSectionLayout
    End Get

    Set(ByVal Value As rdReportSectionLayoutItem)
      _reportSectionLayout = Value
    End Set
  End Property

#End Region


#Region " Friend DefineVariables method"

  ''' <summary>
  ''' When isDefining is True, a variable definition is started on the ListLabel core before the
  ''' variables are passed; when False, that call is skipped. Each variable gets the same flag, and
  ''' VariableItem.DefineVariable uses it to register picture variables with an empty handle instead
  ''' of their metafile.
  ''' </summary>
  Friend Sub DefineVariables(ByVal LL As ListLabel, ByVal isDefining As Boolean)
    If (isDefining) Then LL.Core.LlDefineVariableStart()

    If log.IsDebugEnabled Then log.Debug("     Define Variables")

    Dim i As Object
    ' Order follows the Hashtable inside VariableCollection, not the order the variables were
    ' added.
    For Each i In _variables
      CType(i, VariableItem).DefineVariable(LL, isDefining)
    Next

  End Sub

#End Region

#Region " Public ToString()"

  ''' <summary>
  ''' Returns the display name so the item can be shown directly in lists.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return _displayName
  End Function

#End Region


End Class
